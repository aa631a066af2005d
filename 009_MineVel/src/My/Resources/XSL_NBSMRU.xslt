<?xml version="1.0" encoding="utf-8"?>
<!-- The start page: the recently used documents (MRUList/mruItem) with links that call the
     control through window.external. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" indent="no"/>
  <xsl:template match="/MRUList">
    <html>
      <head><title>Annotator</title></head>
      <body style="font-family: verdana; font-size: 9pt; color: #666666">
        <h2 id="Title">Recently Used Documents</h2>
        <div id="mruBody">
          <xsl:call-template name="items"/>
        </div>
        <p><a href="#" onclick="window.external.WB_OpenDoc(); return false;">Open a document...</a></p>
        <p><a href="#" onclick="window.external.WB_OpenHelp(); return false;">Help</a></p>
        <div id="Update"></div>
      </body>
    </html>
  </xsl:template>
  <xsl:template name="items">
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
