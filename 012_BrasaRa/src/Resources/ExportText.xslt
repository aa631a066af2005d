<?xml version="1.0" encoding="utf-8"?>
<!--
  Text export (My.Resources XSL_ExportTextSchedule, XSL_ExportTextPrelims, XSL_ExportTextRefSpec):
  the project title, then one line per heading, construction, work item, clause and visible
  property, indented by depth. Hidden properties are left out.
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text"/>

  <xsl:template match="/">
    <xsl:value-of select="/*/@ProjTitle"/>
    <xsl:text>&#13;&#10;&#13;&#10;</xsl:text>
    <xsl:apply-templates select="/*/*" mode="line"/>
  </xsl:template>

  <xsl:template match="*" mode="line">
    <xsl:variable name="line">
      <xsl:value-of select="normalize-space(concat(@number, @Number, @Code, @SectionKey, ' ', @title, @Title, @SectionTitle, @name, @Name))"/>
      <xsl:if test="@value or @Value">
        <xsl:if test="@name or @Name">: </xsl:if>
        <xsl:value-of select="concat(@value, @Value)"/>
      </xsl:if>
      <xsl:for-each select="text()">
        <xsl:value-of select="normalize-space(.)"/>
      </xsl:for-each>
    </xsl:variable>
    <xsl:if test="normalize-space($line) != ''">
      <xsl:for-each select="ancestor::*[position() &gt; 1]">
        <xsl:text>    </xsl:text>
      </xsl:for-each>
      <xsl:value-of select="$line"/>
      <xsl:text>&#13;&#10;</xsl:text>
    </xsl:if>
    <xsl:apply-templates select="*[not(@Hidden = 'True' or @Hidden = 'true')]" mode="line"/>
  </xsl:template>
</xsl:stylesheet>
