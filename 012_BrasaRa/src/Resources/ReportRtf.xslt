<?xml version="1.0" encoding="utf-8"?>
<!--
  Document XML to RTF for the print reports (My.Resources XSL_Schedule, XSL_Trades, XSL_Prelims and
  XSL_RefSpec). The font, colour and RTF open/close tags come from the first style under
  StyleSheet; the text is the content element's number, title, name and value, one paragraph per
  element. For TOCTitle and TOCBody the text is the placeholder TEXTTOREPLACE that arTOC replaces.
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:param name="DocumentElement"/>

  <xsl:template match="/">
    <xsl:variable name="style" select="(//StyleSheet//*[OpenTags])[1]"/>
    <xsl:text>{\rtf1\ansi\deff0{\fonttbl{\f0 </xsl:text>
    <xsl:value-of select="$style/OpenTags/@FontFamily"/>
    <xsl:text>;}}{\colortbl;</xsl:text>
    <xsl:value-of select="$style/OpenTags/@FontColour"/>
    <xsl:text>}\f0\cf1</xsl:text>
    <xsl:value-of select="$style/OpenTags"/>
    <xsl:text> </xsl:text>
    <xsl:choose>
      <xsl:when test="$DocumentElement = 'TOCTitle' or $DocumentElement = 'TOCBody'">TEXTTOREPLACE</xsl:when>
      <xsl:when test="/*/StyleSheet">
        <xsl:apply-templates select="/*/*[not(self::StyleSheet)]" mode="text"/>
      </xsl:when>
      <xsl:otherwise>
        <xsl:apply-templates select="/*" mode="text"/>
      </xsl:otherwise>
    </xsl:choose>
    <xsl:value-of select="$style/CloseTags"/>
    <xsl:text>}</xsl:text>
  </xsl:template>

  <xsl:template match="*" mode="text">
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
      <xsl:call-template name="escape">
        <xsl:with-param name="s" select="$line"/>
      </xsl:call-template>
      <xsl:if test="* or following::*[not(ancestor::StyleSheet)]">\par </xsl:if>
    </xsl:if>
    <xsl:apply-templates select="*[not(@Hidden = 'True' or @Hidden = 'true')]" mode="text"/>
  </xsl:template>

  <!-- Escapes \ { } for RTF, halving the string so that long texts recurse only a few levels. -->
  <xsl:template name="escape">
    <xsl:param name="s"/>
    <xsl:variable name="n" select="string-length($s)"/>
    <xsl:choose>
      <xsl:when test="not(contains($s, '\') or contains($s, '{') or contains($s, '}'))">
        <xsl:value-of select="$s"/>
      </xsl:when>
      <xsl:when test="$n &gt; 1">
        <xsl:call-template name="escape">
          <xsl:with-param name="s" select="substring($s, 1, floor($n div 2))"/>
        </xsl:call-template>
        <xsl:call-template name="escape">
          <xsl:with-param name="s" select="substring($s, floor($n div 2) + 1)"/>
        </xsl:call-template>
      </xsl:when>
      <xsl:otherwise>\<xsl:value-of select="$s"/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
