<?xml version="1.0" encoding="utf-8"?>
<!-- CSV export of a specification spreadsheet (commas are taken out of the data before the transform):
     Code,Title,Contract sum (the layout csvReader reads back; only contract items have a code),
     then per progress period its per cent complete and cost to date;
     the constructions, then the instruction items and the additional payments. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="windows-1252" />

  <xsl:template match="/Schedule">
    <xsl:text>Code,Title,Contract sum</xsl:text>
    <xsl:for-each select="ProgressPeriods/PP">
      <xsl:text>,"</xsl:text><xsl:value-of select="@title" /><xsl:text> % complete","</xsl:text>
      <xsl:value-of select="@title" /><xsl:text> cost to date"</xsl:text>
    </xsl:for-each>
    <xsl:text>&#13;&#10;</xsl:text>
    <xsl:apply-templates select="Prelims[@key]" />
    <xsl:apply-templates select="ProvSums[@key]" />
    <xsl:apply-templates select="Constructions/Construction" />
    <xsl:apply-templates select="Variations/Variation" />
    <xsl:apply-templates select="AdditionalPayments/Payment" />
    <xsl:text>,Tender sum,</xsl:text><xsl:value-of select="@tenderSum" /><xsl:text>&#13;&#10;</xsl:text>
    <xsl:text>,Contract sum,</xsl:text><xsl:value-of select="@contractSum" /><xsl:text>&#13;&#10;</xsl:text>
  </xsl:template>

  <xsl:template match="Prelims | ProvSums | Construction | Variation | Payment">
    <xsl:choose>
      <xsl:when test="self::Construction"><xsl:value-of select="@visKey" /></xsl:when>
    </xsl:choose>
    <xsl:text>,"</xsl:text><xsl:value-of select="@title" /><xsl:text>",</xsl:text>
    <xsl:choose>
      <xsl:when test="self::ProvSums"><xsl:value-of select="/Schedule/@provSumsCosts" /></xsl:when>
      <xsl:otherwise><xsl:value-of select="@contractCost | @agreedCost" /></xsl:otherwise>
    </xsl:choose>
    <xsl:call-template name="progress" />
    <xsl:text>&#13;&#10;</xsl:text>
  </xsl:template>

  <xsl:template name="progress">
    <xsl:variable name="item" select="." />
    <xsl:for-each select="/Schedule/ProgressPeriods/PP">
      <xsl:variable name="pp" select="@key" />
      <xsl:text>,</xsl:text><xsl:value-of select="$item/ProgressDetails/PD[@key = $pp]/@per" />
      <xsl:text>,</xsl:text><xsl:value-of select="$item/ProgressDetails/PD[@key = $pp]/@ctd" />
    </xsl:for-each>
  </xsl:template>

</xsl:stylesheet>
