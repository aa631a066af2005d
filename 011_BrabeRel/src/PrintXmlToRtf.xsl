<?xml version="1.0" encoding="utf-8"?>
<!-- Clause print XML (SpecData2 Worksection.GetPrintXML) to RTF for one clause, used by arContent.
     The root Section carries ThisClauseOnly (the clause's Pointer), PreviousClauseTitle (a heading
     printed before it), PrevClauseTitleRevisionText/PrevClauseTitleRevisionDelete and
     ClauseRevisionText (revision notes). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>

  <xsl:template match="/Section">
    <xsl:variable name="clause" select="Clauses/Clause[@Pointer = current()/@ThisClauseOnly]"/>
    <xsl:text>{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 </xsl:text>
    <xsl:if test="@PreviousClauseTitle != ''">
      <xsl:text>{\b </xsl:text>
      <xsl:call-template name="esc"><xsl:with-param name="s" select="@PreviousClauseTitle"/></xsl:call-template>
      <xsl:text>}\par </xsl:text>
      <xsl:if test="@PrevClauseTitleRevisionText != ''">
        <xsl:text>{\i </xsl:text>
        <xsl:call-template name="esc"><xsl:with-param name="s" select="@PrevClauseTitleRevisionText"/></xsl:call-template>
        <xsl:text>}\par </xsl:text>
      </xsl:if>
    </xsl:if>
    <xsl:for-each select="$clause">
      <xsl:if test="@HeadingOrder != '2'">
        <xsl:text>{\b </xsl:text>
        <xsl:if test="not(@Hidden = '1' or @Hidden = 'true' or @IsHidden = '1' or @IsHidden = 'true')">
          <xsl:value-of select="concat(@Number, @Suffix)"/>
          <xsl:text>\tab </xsl:text>
        </xsl:if>
        <xsl:call-template name="esc"><xsl:with-param name="s" select="@Title"/></xsl:call-template>
        <xsl:text>}\par </xsl:text>
      </xsl:if>
      <xsl:if test="/Section/@ClauseRevisionText != ''">
        <xsl:text>{\i </xsl:text>
        <xsl:call-template name="esc"><xsl:with-param name="s" select="/Section/@ClauseRevisionText"/></xsl:call-template>
        <xsl:text>}\par </xsl:text>
      </xsl:if>
      <xsl:for-each select="ClauseBody/Fragment | ClauseBody/Property/Value/Fragment">
        <xsl:call-template name="esc"><xsl:with-param name="s" select="normalize-space(.)"/></xsl:call-template>
        <xsl:text>\par </xsl:text>
      </xsl:for-each>
    </xsl:for-each>
    <xsl:text>}</xsl:text>
  </xsl:template>

  <!-- RTF escapes for \ { } -->
  <xsl:template name="esc">
    <xsl:param name="s"/>
    <xsl:choose>
      <xsl:when test="contains($s, '\')">
        <xsl:call-template name="esc"><xsl:with-param name="s" select="substring-before($s, '\')"/></xsl:call-template>
        <xsl:text>\\</xsl:text>
        <xsl:call-template name="esc"><xsl:with-param name="s" select="substring-after($s, '\')"/></xsl:call-template>
      </xsl:when>
      <xsl:when test="contains($s, '{')">
        <xsl:call-template name="esc"><xsl:with-param name="s" select="substring-before($s, '{')"/></xsl:call-template>
        <xsl:text>\{</xsl:text>
        <xsl:call-template name="esc"><xsl:with-param name="s" select="substring-after($s, '{')"/></xsl:call-template>
      </xsl:when>
      <xsl:when test="contains($s, '}')">
        <xsl:call-template name="esc"><xsl:with-param name="s" select="substring-before($s, '}')"/></xsl:call-template>
        <xsl:text>\}</xsl:text>
        <xsl:call-template name="esc"><xsl:with-param name="s" select="substring-after($s, '}')"/></xsl:call-template>
      </xsl:when>
      <xsl:otherwise><xsl:value-of select="$s"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
