<?xml version="1.0" encoding="utf-8"?>
<!-- The tender comparison (frmCostTrackingCompare.BuildComparisonXML) as CSV: a line an item with
     each spreadsheet's price and its difference from the estimate in per cent. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="windows-1252" />

  <xsl:template match="/Comparison">
    <xsl:text>Item,Priceable items</xsl:text>
    <xsl:for-each select="Spreadsheet">
      <xsl:text>,"</xsl:text><xsl:value-of select="@title" /><xsl:text>",%</xsl:text>
    </xsl:for-each>
    <xsl:text>&#13;&#10;</xsl:text>
    <xsl:for-each select="Construction">
      <xsl:value-of select="@visKey" /><xsl:text>,"</xsl:text><xsl:value-of select="@title" /><xsl:text>"</xsl:text>
      <xsl:for-each select="Item">
        <xsl:text>,</xsl:text><xsl:value-of select="translate(@price, ',', '')" />
        <xsl:text>,</xsl:text><xsl:value-of select="@per" />
      </xsl:for-each>
      <xsl:text>&#13;&#10;</xsl:text>
    </xsl:for-each>
    <xsl:text>,Tender sum</xsl:text>
    <xsl:for-each select="Spreadsheet">
      <xsl:text>,</xsl:text><xsl:value-of select="translate(@contractSum, ',', '')" />
      <xsl:text>,</xsl:text><xsl:value-of select="@per" />
    </xsl:for-each>
    <xsl:text>&#13;&#10;</xsl:text>
  </xsl:template>

</xsl:stylesheet>
