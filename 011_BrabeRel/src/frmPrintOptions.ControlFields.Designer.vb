Partial Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents tsbUGUnderline As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbUGItalic As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbUGStrikethrough As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscbFontHeader As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tscbFontSizeHeader As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents rtbHeadLeft As System.Windows.Forms.RichTextBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents cboSelectedHeader As System.Windows.Forms.ComboBox
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents tsUGSeperator As System.Windows.Forms.ToolStripButton
    Friend WithEvents tscbFontColourHeader As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents chCost As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkTSTitleOverride As System.Windows.Forms.CheckBox
    Friend WithEvents tbTSTitleOverride As System.Windows.Forms.TextBox
    Friend WithEvents cboTSSymbol As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkTSHideRevision As System.Windows.Forms.CheckBox
    Friend WithEvents chkClauseRevisionDetails As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents pnlHFHeaders As System.Windows.Forms.Panel
    Friend WithEvents pnlHFFooters As System.Windows.Forms.Panel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents rtbFootLeft As System.Windows.Forms.RichTextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents rtbFootCentre As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbFootRight As System.Windows.Forms.RichTextBox
    Friend WithEvents UcDocumentView1 As ucDocumentView
End Class
