<?xml version="1.0" encoding="utf-8"?>
<!-- Turns a document's outline into the annotator's tree format:
     <TreeNodes DeepLoad="True"><TreeNode NodeType NodeText Title CopyText Code ...>.
     Inputs: a specification preview (Specification/Group/WS/Clause), schedule headings
     (Heading/Construction) or preliminaries sections (SectionHeading/Clause). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml" indent="no"/>

  <xsl:template match="/">
    <TreeNodes DeepLoad="True">
      <xsl:apply-templates select="*/Group | */Heading | */SectionHeading"/>
    </TreeNodes>
  </xsl:template>

  <xsl:template match="Group">
    <TreeNode NodeType="SpecGroup" NodeText="{@key} {@title}" Title="{@title}" CopyText="{@key} {@title}"
              groupCode="{@key}" Code="{@key}" reportCode="{@key}" isScheduleGroup="{@isScheduleGroup}"
              fractcomplete="{@fractcomplete}" signedoff="{@signedoff}">
      <xsl:apply-templates select="WS"/>
    </TreeNode>
  </xsl:template>

  <xsl:template match="WS">
    <xsl:variable name="g" select="../@key"/>
    <TreeNode NodeType="SpecWorksection" NodeText="{$g}{@key} {@title}" Title="{@title}" CopyText="{$g}{@key} {@title}"
              groupCode="{$g}" wsCode="{@key}" Code="{@key}" reportCode="{$g}_{@key}" isExcelTable="{@isExcelTable}"
              fractcomplete="{@fractcomplete}" signedoff="{@signedoff}">
      <xsl:apply-templates select="Clause"/>
    </TreeNode>
  </xsl:template>

  <xsl:template match="Clause[parent::WS]">
    <xsl:variable name="g" select="../../@key"/>
    <xsl:variable name="ws" select="../@key"/>
    <xsl:variable name="n" select="concat(@Number, @Suffix)"/>
    <TreeNode NodeType="SpecClause" NodeText="{$n} {@Title}" Title="{@Title}" CopyText="{$g}{$ws}/{$n} {@Title}"
              groupCode="{$g}" wsCode="{$ws}" Code="{$n}" reportCode="{$g}_{$ws}_{$n}" Status="{@Status}"/>
  </xsl:template>

  <xsl:template match="Heading">
    <TreeNode NodeType="SchedHeading" NodeText="{@Code} {@Title}" Title="{@Title}" CopyText="{@Code} {@Title}" Code="{@Code}">
      <xsl:apply-templates select="Heading | Construction"/>
    </TreeNode>
  </xsl:template>

  <xsl:template match="Construction">
    <TreeNode NodeType="SchedConstruction" NodeText="{@Number} {@Title}" Title="{@Title}" CopyText="{@Number} {@Title}"
              Code="{@Number}" GuID="{@GuID}"/>
  </xsl:template>

  <xsl:template match="SectionHeading">
    <TreeNode NodeType="SchedSectionHeading" NodeText="{@key} {@title}" Title="{@title}" CopyText="{@key} {@title}" Code="{@key}">
      <xsl:apply-templates select="Clause"/>
    </TreeNode>
  </xsl:template>

  <xsl:template match="Clause[parent::SectionHeading]">
    <TreeNode NodeType="SchedClause" NodeText="{@title}" Title="{@title}" CopyText="{../@key} {@title}" Code="{@id}"/>
  </xsl:template>
</xsl:stylesheet>
