<?xml version="1.0" encoding="utf-8"?>
<!-- Turns the description of a form or window (XmlForm.XmlDocument) into its help topic page. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" />

  <xsl:template match="/*">
    <html>
      <head>
        <title><xsl:value-of select="@Text" /></title>
      </head>
      <body>
        <h1><xsl:value-of select="@Text" /></h1>
        <xsl:if test="@Description != ''"><p><xsl:value-of select="@Description" /></p></xsl:if>
        <xsl:call-template name="picture">
          <xsl:with-param name="parts" select="Body/Controls/* | ToolStrips/* | ToolBars/* | StatusStrips/* | StatusBars/*" />
        </xsl:call-template>
        <xsl:if test="Menus/* | ContextMenus/*">
          <h2>Menus</h2>
          <ul><xsl:apply-templates select="Menus/* | ContextMenus/*" mode="list" /></ul>
        </xsl:if>
        <xsl:if test="ToolStrips/* | ToolBars/* | StatusStrips/* | StatusBars/*">
          <h2>Tool and status bars</h2>
          <ul><xsl:apply-templates select="ToolStrips/* | ToolBars/* | StatusStrips/* | StatusBars/*" mode="list" /></ul>
        </xsl:if>
        <h2>Controls</h2>
        <dl><xsl:apply-templates select="Body/Controls/*" /></dl>
      </body>
    </html>
  </xsl:template>

  <!-- The picture of a form or container, with an image map that links each part to its anchor. -->
  <xsl:template name="picture">
    <xsl:param name="parts" />
    <xsl:if test="@PicFileName != ''">
      <p><img src="{translate(@PicFileName, '\', '/')}" alt="{@Caption}{@Text}" usemap="#map_{@Name}" /></p>
      <map name="map_{@Name}">
        <xsl:for-each select="$parts[@HotSpot]">
          <area shape="rect" coords="{@HotSpot}" href="#{@Bookmark}" alt="{@Caption}" />
        </xsl:for-each>
      </map>
    </xsl:if>
  </xsl:template>

  <!-- One entry a bookmark: a field that shares its label's bookmark is told of by the label. -->
  <xsl:template match="*">
    <xsl:if test="not(preceding::*[@Bookmark = current()/@Bookmark])">
      <dt><a name="{@Bookmark}"><b><xsl:value-of select="@Caption" /></b></a></dt>
      <dd>
        <xsl:value-of select="@Description" />
        <xsl:call-template name="picture">
          <xsl:with-param name="parts" select="Controls/*" />
        </xsl:call-template>
      </dd>
    </xsl:if>
    <xsl:apply-templates select="Controls/*" />
  </xsl:template>

  <xsl:template match="*" mode="list">
    <li>
      <a name="{@Bookmark}"><xsl:value-of select="@Caption" /></a>
      <xsl:if test="ToolStripControls/* | Controls/*">
        <ul><xsl:apply-templates select="ToolStripControls/* | Controls/*" mode="list" /></ul>
      </xsl:if>
    </li>
  </xsl:template>

</xsl:stylesheet>
