<?xml version="1.0" encoding="utf-8"?>
<!-- The outline of the spreadsheet in the Quick Navigation window: a link to each row of the main
     table (tr_con_<key>, tr_var_<key>, tr_pay_<key>), which OFS_NavigateMain brings into view. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" indent="no" />

  <xsl:template match="/Schedule">
    <table id="tblQuickNav" class="tblQuickNav" cellspacing="0" cellpadding="1">
      <xsl:if test="Prelims/@key">
        <xsl:call-template name="link"><xsl:with-param name="id" select="'tr_con_00'" /><xsl:with-param name="title" select="Prelims/@title" /></xsl:call-template>
      </xsl:if>
      <xsl:if test="ProvSums/@key">
        <xsl:call-template name="link"><xsl:with-param name="id" select="'tr_con_PS'" /><xsl:with-param name="title" select="ProvSums/@title" /></xsl:call-template>
      </xsl:if>
      <xsl:if test="Constructions/Construction">
        <tr><td class="tdQNHead">Constructions</td></tr>
        <xsl:for-each select="Constructions/Construction">
          <xsl:call-template name="link">
            <xsl:with-param name="id" select="concat('tr_con_', @key)" />
            <xsl:with-param name="title" select="concat(@visKey, ' ', @title)" />
          </xsl:call-template>
        </xsl:for-each>
      </xsl:if>
      <xsl:if test="Variations/Variation">
        <tr><td class="tdQNHead">Instruction items</td></tr>
        <xsl:for-each select="Variations/Variation">
          <xsl:call-template name="link"><xsl:with-param name="id" select="concat('tr_var_', @key)" /><xsl:with-param name="title" select="@title" /></xsl:call-template>
        </xsl:for-each>
      </xsl:if>
      <xsl:if test="AdditionalPayments/Payment">
        <tr><td class="tdQNHead">Additional payments</td></tr>
        <xsl:for-each select="AdditionalPayments/Payment">
          <xsl:call-template name="link"><xsl:with-param name="id" select="concat('tr_pay_', @key)" /><xsl:with-param name="title" select="@title" /></xsl:call-template>
        </xsl:for-each>
      </xsl:if>
    </table>
  </xsl:template>

  <xsl:template name="link">
    <xsl:param name="id" />
    <xsl:param name="title" />
    <tr>
      <td class="tdQNItem"><a id="qn_{$id}" href="javascript:window.external.OFS_NavigateMain('{$id}')"><xsl:value-of select="normalize-space($title)" /></a></td>
    </tr>
  </xsl:template>

</xsl:stylesheet>
