<?xml version="1.0" encoding="utf-8"?>
<!-- Preliminaries preview: each section heading with its clauses. A section carries its key as
     the element id, so the viewer can scroll to the section selected in the tree. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes" />
  <xsl:template match="/">
    <html>
      <head>
        <title>Preliminaries</title>
        <style>body { font-family: Arial, sans-serif; font-size: 10pt; }</style>
      </head>
      <body>
        <h1><xsl:value-of select="/*/@contract" /></h1>
        <xsl:apply-templates select="//SectionHeading" />
      </body>
    </html>
  </xsl:template>
  <xsl:template match="SectionHeading">
    <div class="section" id="{@key}">
      <h2><xsl:value-of select="concat(@key, ' ', @title)" /></h2>
      <xsl:for-each select="Clause">
        <h3><xsl:value-of select="@title" /></h3>
        <p><xsl:for-each select=".//Frag[@type='T']"><xsl:value-of select="concat(@value, ' ')" /></xsl:for-each></p>
      </xsl:for-each>
    </div>
  </xsl:template>
</xsl:stylesheet>
