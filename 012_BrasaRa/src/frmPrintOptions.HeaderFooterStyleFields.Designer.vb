Partial Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents rtbHeaderLeft As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbFooterRight As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbFooterCentre As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbFooterLeft As System.Windows.Forms.RichTextBox
    Friend WithEvents btnHFPageXOfY As System.Windows.Forms.Button
    Friend WithEvents btnHFPageNo As System.Windows.Forms.Button
    Friend WithEvents btnHFDate As System.Windows.Forms.Button
    Friend WithEvents btnHFDocumentTitle As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnHFPageTotal As System.Windows.Forms.Button
    Friend WithEvents btnHFLogo As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents llCashColumn01 As System.Windows.Forms.Label
    Friend WithEvents lblCCTitles As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txtCashColumn01 As System.Windows.Forms.TextBox
    Friend WithEvents nudCashColumnWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudNumberOfCashColumns As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkStyleFontStrikeout As System.Windows.Forms.CheckBox
    Friend WithEvents chkStyleFontUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents comboStylesFontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents comboStylesFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents comboStylesFont As System.Windows.Forms.ComboBox
    Friend WithEvents comboStylesName As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents btnStyleLoadStyleSheet As System.Windows.Forms.Button
    Friend WithEvents btnStyleSaveStyleSheet As System.Windows.Forms.Button
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents lnkStylesDoc As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkStylesTOC As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkStylesTitle As System.Windows.Forms.LinkLabel
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents wbPreview As System.Windows.Forms.WebBrowser
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

End Class
