<?xml version="1.0" encoding="utf-8"?>
<!-- The print stylesheet Helper.aspx uses when no xsl is posted: the posted form (GetFormDesignXML's List) as a
     table of its fields, each control's TargetFieldName and Value. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" />
  <xsl:template match="/">
    <html>
      <head><title><xsl:value-of select="List/@PrintCaption" /></title></head>
      <body>
        <table>
          <xsl:for-each select="List/Controls/Control[@TargetFieldName]">
            <tr><th><xsl:value-of select="@TargetFieldName" /></th><td><xsl:value-of select="@Value" /></td></tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
