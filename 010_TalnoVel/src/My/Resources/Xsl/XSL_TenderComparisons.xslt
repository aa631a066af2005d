<?xml version="1.0" encoding="utf-8"?>
<!-- The tender comparison (frmCostTrackingCompare.BuildComparisonXML) as an Excel XML spreadsheet:
     a column for each spreadsheet, with each price and its difference from the estimate. -->
<xsl:stylesheet version="1.0"
                xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
                xmlns="urn:schemas-microsoft-com:office:spreadsheet"
                xmlns:ss="urn:schemas-microsoft-com:office:spreadsheet">
  <xsl:output method="xml" indent="yes" encoding="windows-1252" />

  <xsl:template match="/Comparison">
    <xsl:processing-instruction name="mso-application">progid="Excel.Sheet"</xsl:processing-instruction>
    <Workbook>
      <Styles>
        <Style ss:ID="sBold"><Font ss:Bold="1" /></Style>
      </Styles>
      <Worksheet ss:Name="Tender comparison">
        <Table>
          <Row><Cell ss:StyleID="sBold"><Data ss:Type="String"><xsl:value-of select="@title" /></Data></Cell></Row>
          <Row>
            <Cell ss:StyleID="sBold"><Data ss:Type="String">Item</Data></Cell>
            <Cell ss:StyleID="sBold"><Data ss:Type="String">Priceable items</Data></Cell>
            <xsl:for-each select="Spreadsheet">
              <Cell ss:StyleID="sBold"><Data ss:Type="String"><xsl:value-of select="@title" /></Data></Cell>
              <Cell ss:StyleID="sBold"><Data ss:Type="String">%</Data></Cell>
            </xsl:for-each>
          </Row>
          <xsl:for-each select="Construction">
            <Row>
              <Cell><Data ss:Type="String"><xsl:value-of select="@visKey" /></Data></Cell>
              <Cell><Data ss:Type="String"><xsl:value-of select="@title" /></Data></Cell>
              <xsl:for-each select="Item">
                <Cell><Data ss:Type="Number"><xsl:value-of select="translate(@price, ',', '')" /></Data></Cell>
                <Cell><Data ss:Type="String"><xsl:value-of select="@per" /></Data></Cell>
              </xsl:for-each>
            </Row>
          </xsl:for-each>
          <Row>
            <Cell />
            <Cell ss:StyleID="sBold"><Data ss:Type="String">Tender sum</Data></Cell>
            <xsl:for-each select="Spreadsheet">
              <Cell ss:StyleID="sBold"><Data ss:Type="Number"><xsl:value-of select="translate(@contractSum, ',', '')" /></Data></Cell>
              <Cell ss:StyleID="sBold"><Data ss:Type="String"><xsl:value-of select="@per" /></Data></Cell>
            </xsl:for-each>
          </Row>
        </Table>
      </Worksheet>
    </Workbook>
  </xsl:template>

</xsl:stylesheet>
