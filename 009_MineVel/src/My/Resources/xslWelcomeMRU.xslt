<?xml version="1.0" encoding="utf-8"?>
<!-- The recently used documents as one table, put into the start page's mruBody. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml" omit-xml-declaration="yes" indent="no"/>
  <xsl:template match="/MRUList">
    <table id="OFSMRU">
      <xsl:for-each select="mruItem">
        <tr>
          <td><img src="{@imagePath}" alt=""/></td>
          <td><a href="#" onclick="window.external.WB_OFSOpenLaunch('{@idNum}'); return false;"><xsl:value-of select="@shortName"/></a></td>
          <td><xsl:value-of select="@lastDate"/></td>
        </tr>
      </xsl:for-each>
    </table>
  </xsl:template>
</xsl:stylesheet>
