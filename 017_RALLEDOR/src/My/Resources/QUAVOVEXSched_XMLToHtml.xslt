<?xml version="1.0" encoding="utf-8"?>
<!-- Schedule of work preview: the outline headings, their constructions and the work items with
     their properties. Headings and constructions carry their ID as the element id, so the
     viewer can scroll to the node selected in the tree. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes" />
  <xsl:template match="/">
    <html>
      <head>
        <title>Schedule of work</title>
        <style>body { font-family: Arial, sans-serif; font-size: 10pt; } td { vertical-align: top; padding-right: 8px; }</style>
      </head>
      <body>
        <xsl:apply-templates select="//Outline/Heading" />
      </body>
    </html>
  </xsl:template>
  <xsl:template match="Heading">
    <div class="heading" id="{@ID}">
      <h2><xsl:value-of select="concat(@Code, ' ', @Title)" /></h2>
      <xsl:apply-templates select="Heading | Construction" />
    </div>
  </xsl:template>
  <xsl:template match="Construction">
    <div class="construction" id="{@ID}">
      <h3><xsl:value-of select="concat(@Number, ' ', @Title)" /></h3>
      <table>
        <xsl:for-each select=".//WorkItem">
          <tr>
            <td><xsl:value-of select="@Title" /></td>
            <td><xsl:value-of select="@Trade" /></td>
            <td>
              <xsl:for-each select="Property">
                <xsl:value-of select="concat(@Name, ': ', @Value)" /><br />
              </xsl:for-each>
            </td>
          </tr>
        </xsl:for-each>
      </table>
    </div>
  </xsl:template>
</xsl:stylesheet>
