<?xml version="1.0" encoding="utf-8"?>
<!-- Contract administration job data page: one section per child element of the job file, with
     the element name as its id (JobDetails, TeamList, SubContracts, SecComp, Forms), so the
     viewer can scroll to the link selected in the tree. Attributes and leaf elements are listed
     as name and value. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes" />
  <xsl:template match="/*">
    <html>
      <head>
        <title>Job Overview</title>
        <style>body { font-family: Arial, sans-serif; font-size: 10pt; } td { vertical-align: top; padding-right: 8px; }</style>
      </head>
      <body>
        <h1 id="JobData">Job Overview</h1>
        <table>
          <xsl:for-each select="@*[name() != 'ImagePath' and name() != 'JSImagePath' and name() != 'FilePath']">
            <tr><td><xsl:value-of select="name()" /></td><td><xsl:value-of select="." /></td></tr>
          </xsl:for-each>
        </table>
        <xsl:for-each select="*">
          <div class="section" id="{local-name()}">
            <h2><xsl:value-of select="local-name()" /></h2>
            <xsl:apply-templates select="." mode="rows" />
          </div>
        </xsl:for-each>
      </body>
    </html>
  </xsl:template>
  <xsl:template match="*" mode="rows">
    <table>
      <xsl:for-each select="@*">
        <tr><td><xsl:value-of select="name()" /></td><td><xsl:value-of select="." /></td></tr>
      </xsl:for-each>
      <xsl:for-each select="*">
        <tr>
          <td><xsl:value-of select="local-name()" /></td>
          <td>
            <xsl:choose>
              <xsl:when test="* or @*"><xsl:apply-templates select="." mode="rows" /></xsl:when>
              <xsl:otherwise><xsl:value-of select="." /></xsl:otherwise>
            </xsl:choose>
          </td>
        </tr>
      </xsl:for-each>
    </table>
  </xsl:template>
</xsl:stylesheet>
