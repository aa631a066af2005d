<?xml version="1.0" encoding="utf-8"?>
<!-- Assistant document page: the document's text, one paragraph per element. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" />
  <xsl:template match="/">
    <html>
      <body>
        <xsl:for-each select="//*[text()[normalize-space()]]">
          <p><xsl:value-of select="normalize-space(text())" /></p>
        </xsl:for-each>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
