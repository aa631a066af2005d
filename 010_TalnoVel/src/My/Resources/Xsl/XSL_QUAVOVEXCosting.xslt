<?xml version="1.0" encoding="utf-8"?>
<!-- The main table of the spreadsheet, written into tdContent of NBSCT_SpreadSheetMain.htm.
     Input: CostTrackingSpreadSheet.ReturnXML with the root attributes resourcePath, currencySymbol,
     filterBy (a progress period key, or "-" for all) and runMode. Element ids are those the
     SpreadSheetManager reads: con_<key> (tender sums), <key>_<pp> and <key>_<pp>_cost (per cent
     complete and cost to date, in cells td_<key>_<pp>_perc and td_<key>_<pp>), var_ for instruction
     items, td_TenderSum, tdPPTotal_<pp>, tdTotal_<pp>, tr_con_<key>, divMoveorRemove<key> and
     aAddContractItem. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" indent="no" />

  <xsl:variable name="cur" select="/Schedule/@currencySymbol" />
  <xsl:variable name="filter" select="/Schedule/@filterBy" />
  <xsl:variable name="spec" select="/Schedule/@isSpecifierSpreadSheet = 'True'" />
  <xsl:variable name="pps" select="/Schedule/ProgressPeriods/PP[$filter = '-' or $filter = '' or not($filter) or @key = $filter]" />
  <xsl:variable name="lastPP" select="/Schedule/ProgressPeriods/PP[last()]/@key" />

  <xsl:template match="/Schedule">
    <table id="tblSpreadSheet" class="tblSheet" cellspacing="0" cellpadding="2">
      <xsl:choose>
        <xsl:when test="count(ProgressPeriods/PP) = 0">
          <xsl:call-template name="tender" />
        </xsl:when>
        <xsl:otherwise>
          <xsl:call-template name="progress" />
        </xsl:otherwise>
      </xsl:choose>
    </table>
  </xsl:template>

  <!-- Tender stage: the tender sum of each item can be typed in. -->
  <xsl:template name="tender">
    <tr class="trHead">
      <td class="tdHead">Item</td>
      <td class="tdHead">Title</td>
      <td class="tdHead">Tender sum (<xsl:value-of select="$cur" />)</td>
    </tr>
    <xsl:for-each select="Prelims[@key]"><xsl:call-template name="tenderRow" /></xsl:for-each>
    <xsl:for-each select="ProvSums[@key]"><xsl:call-template name="tenderRow" /></xsl:for-each>
    <xsl:for-each select="Constructions/Construction"><xsl:call-template name="tenderRow" /></xsl:for-each>
    <tr class="trTotal">
      <td></td>
      <td class="tdTotalTitle">Tender sum</td>
      <td id="td_TenderSum" class="tdCost"><b><xsl:value-of select="$cur" /><xsl:value-of select="@tenderSum" /></b></td>
    </tr>
    <tr>
      <td colspan="3" class="tdLinks">
        <xsl:if test="$spec">
          <a id="aAddContractItem" href="javascript:window.external.OFS_AddContractItem()">Add contract item</a>&#160;|&#160;
        </xsl:if>
        <a id="aAddProgressPeriod" href="javascript:window.external.OFS_AddProgressPeriod()">Add progress period</a>
      </td>
    </tr>
  </xsl:template>

  <xsl:template name="tenderRow">
    <xsl:variable name="key" select="@key" />
    <xsl:variable name="inpId">
      <xsl:choose>
        <xsl:when test="$key = 'PS'">con_PS</xsl:when>
        <xsl:otherwise>con_<xsl:value-of select="$key" /></xsl:otherwise>
      </xsl:choose>
    </xsl:variable>
    <xsl:variable name="value">
      <xsl:choose>
        <xsl:when test="$key = 'PS'"><xsl:value-of select="/Schedule/@provSumsCosts" /></xsl:when>
        <xsl:otherwise><xsl:value-of select="@contractCost" /></xsl:otherwise>
      </xsl:choose>
    </xsl:variable>
    <tr id="tr_con_{$key}" onmouseover="window.external.OFS_RowMouseOver('{$key}')" onmouseout="window.external.OFS_RowMouseOut('{$key}')"
        oncontextmenu="return RightClick('con_{$key}', false);">
      <td class="tdKey"><xsl:call-template name="itemNumber" /></td>
      <td class="tdTitle">
        <xsl:choose>
          <xsl:when test="$spec and name() = 'Construction'">
            <a href="javascript:window.external.OFS_RenameConstructionItem('{$key}')" class="aItem"><xsl:value-of select="@title" /></a>
            <div id="divMoveorRemove{$key}" class="divInline" style="display:none;">
              <a href="javascript:window.external.OFS_MoveContractItemUp('{$key}')" title="Move up">up</a>&#160;
              <a href="javascript:window.external.OFS_MoveContractItemDown('{$key}')" title="Move down">down</a>&#160;
              <a href="javascript:window.external.OFS_DeleteContractItem('{$key}')" title="Delete">delete</a>
            </div>
          </xsl:when>
          <xsl:otherwise><xsl:value-of select="@title" /></xsl:otherwise>
        </xsl:choose>
      </td>
      <td class="tdCost">
        <input type="text" id="{$inpId}" class="inpCost" value="{$value}"
               onfocus="window.external.OFS_FocusTenderInputBox(this.id)"
               onblur="window.external.OFS_BlurTenderInputBox(this.id)"
               onkeyup="window.external.OFS_DoTenderCalculations(this.id)"
               onselect="TextSelected()" />
      </td>
    </tr>
  </xsl:template>

  <!-- Construction stage: per cent complete and cost to date for each progress period. -->
  <xsl:template name="progress">
    <tr class="trHead">
      <td class="tdHead">Item</td>
      <td class="tdHead">Title</td>
      <td class="tdHead">Contract sum (<xsl:value-of select="$cur" />)</td>
      <xsl:for-each select="$pps">
        <td class="tdHead" colspan="2">
          <a href="javascript:window.external.OFS_AmendPPTitle('{@key}')" class="aPP"><xsl:value-of select="@title" /></a>
        </td>
      </xsl:for-each>
    </tr>
    <xsl:for-each select="Prelims[@key] | ProvSums[@key] | Constructions/Construction">
      <xsl:sort select="number(name() != 'Prelims') + number(name() = 'Construction')" data-type="number" />
      <xsl:call-template name="row">
        <xsl:with-param name="prefix" select="''" />
        <xsl:with-param name="rcId" select="concat('con_', @key)" />
        <xsl:with-param name="cost" select="@contractCost" />
      </xsl:call-template>
    </xsl:for-each>
    <xsl:if test="Variations/Variation">
      <tr class="trSection"><td colspan="{3 + 2 * count($pps)}">Instruction items</td></tr>
      <xsl:for-each select="Variations/Variation">
        <xsl:call-template name="row">
          <xsl:with-param name="prefix" select="'var_'" />
          <xsl:with-param name="rcId" select="concat('var_', @key)" />
          <xsl:with-param name="cost" select="@agreedCost" />
          <xsl:with-param name="link" select="concat('OFS_AmendVariation(&quot;', @key, '&quot;)')" />
        </xsl:call-template>
      </xsl:for-each>
    </xsl:if>
    <xsl:if test="AdditionalPayments/Payment">
      <tr class="trSection"><td colspan="{3 + 2 * count($pps)}">Additional payments</td></tr>
      <xsl:for-each select="AdditionalPayments/Payment">
        <xsl:call-template name="row">
          <xsl:with-param name="prefix" select="''" />
          <xsl:with-param name="rcId" select="concat('pay_', @key)" />
          <xsl:with-param name="cost" select="@contractCost" />
          <xsl:with-param name="link" select="concat('OFS_AmendAdditionalPayment(&quot;', @key, '&quot;)')" />
        </xsl:call-template>
      </xsl:for-each>
    </xsl:if>
    <tr class="trTotal">
      <td></td>
      <td class="tdTotalTitle">Total cost of work completed</td>
      <td class="tdCost"><xsl:value-of select="$cur" /><xsl:value-of select="@contractSum" /></td>
      <xsl:for-each select="$pps">
        <td id="tdTotal_{@key}" class="tdCost" colspan="2">
          <xsl:value-of select="$cur" />
          <xsl:value-of select="format-number(number(translate(@costToDate, ',', '')) + number(translate(@costAmountDue, ',', '')), '#,##0.00')" />
        </td>
      </xsl:for-each>
    </tr>
    <tr class="trTotal">
      <td></td>
      <td class="tdTotalTitle">Total for progress period</td>
      <td></td>
      <xsl:for-each select="$pps">
        <td id="tdPPTotal_{@key}" class="tdCost" colspan="2"><xsl:value-of select="$cur" /><xsl:value-of select="@costAmountDue" /></td>
      </xsl:for-each>
    </tr>
    <tr>
      <td colspan="{3 + 2 * count($pps)}" class="tdLinks">
        <a href="javascript:window.external.OFS_AddVariation()">Add instruction item</a>&#160;|&#160;
        <a href="javascript:window.external.OFS_AddAdditionalPayment()">Add additional payment</a>&#160;|&#160;
        <a id="aAddProgressPeriod" href="javascript:window.external.OFS_AddProgressPeriod()">Add progress period</a>
      </td>
    </tr>
  </xsl:template>

  <!-- One item row: its PD children give the per cent and cost to date of each period. -->
  <xsl:template name="row">
    <xsl:param name="prefix" />
    <xsl:param name="rcId" />
    <xsl:param name="cost" />
    <xsl:param name="link" select="''" />
    <xsl:variable name="key" select="@key" />
    <xsl:variable name="item" select="." />
    <tr id="tr_{$rcId}" oncontextmenu="return RightClick('{$rcId}', true);">
      <td class="tdKey"><xsl:call-template name="itemNumber" /></td>
      <td class="tdTitle">
        <xsl:choose>
          <xsl:when test="$link != ''">
            <a href="javascript:window.external.{$link}" class="aItem"><xsl:value-of select="@title" /></a>
          </xsl:when>
          <xsl:otherwise><xsl:value-of select="@title" /></xsl:otherwise>
        </xsl:choose>
      </td>
      <td class="tdCost"><xsl:value-of select="$cur" /><xsl:value-of select="$cost" /></td>
      <xsl:for-each select="$pps">
        <xsl:variable name="pp" select="@key" />
        <xsl:variable name="pd" select="$item/ProgressDetails/PD[@key = $pp]" />
        <xsl:variable name="id" select="concat($prefix, $key, '_', $pp)" />
        <xsl:variable name="done">
          <xsl:if test="$pd/@isComp = 'True' or $pd/@complete = 'True'">Complete</xsl:if>
        </xsl:variable>
        <xsl:variable name="ro">
          <xsl:if test="$pp != $lastPP">ro</xsl:if>
        </xsl:variable>
        <td id="td_{$id}_perc" class="tdPPPer{$done}">
          <input type="text" id="{$id}" class="inpPer" value="{$pd/@per}"
                 onfocus="window.external.OFS_FocusPPInputBox(this.id)"
                 onblur="window.external.OFS_BlurPPInputBox(this.id)"
                 onkeyup="window.external.OFS_DoPPCalculations(this.id)"
                 onselect="TextSelected()">
            <xsl:if test="$ro = 'ro'"><xsl:attribute name="readonly">readonly</xsl:attribute></xsl:if>
          </input>%
        </td>
        <td id="td_{$id}" class="tdPPCostToDate{$done}">
          <input type="text" id="{$id}_cost" class="inpCost" value="{$pd/@ctd}"
                 onfocus="window.external.OFS_FocusCostInputBox(this.id)"
                 onblur="window.external.OFS_BlurCostInputBox(this.id)"
                 onkeyup="window.external.OFS_DoCostCalculations(this.id)"
                 onselect="TextSelected()">
            <xsl:if test="$ro = 'ro'"><xsl:attribute name="readonly">readonly</xsl:attribute></xsl:if>
          </input>
        </td>
      </xsl:for-each>
    </tr>
  </xsl:template>

  <xsl:template name="itemNumber">
    <xsl:choose>
      <xsl:when test="@key = '00' or @key = 'PS' or starts-with(@key, 'var') or starts-with(@key, 'pay')"></xsl:when>
      <xsl:when test="$spec"><xsl:value-of select="@visKey" /></xsl:when>
      <xsl:otherwise><xsl:value-of select="@key" /></xsl:otherwise>
    </xsl:choose>
  </xsl:template>

</xsl:stylesheet>
