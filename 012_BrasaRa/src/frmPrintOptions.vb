' Designer half of a partial Windows Forms print-options dialog. It declares the controls wired
' with WithEvents and five public events: preview, apply settings, print, save style sheet and
' load style sheet. It also holds the private state fields, the logo size limits and the RTF help
' texts. The Friend and Private fields belong to a partial class, so every part of the class can
' reach them, and they are the state that the layout and the handlers share. Dispose releases the
' designer component container before passing disposal to the base form.
Imports SchedData
Imports ActiveReports
Imports ActiveReports.Export.Pdf
Imports ActiveReports.Document
Imports System.Drawing.Printing
Imports ActiveReports.Export.Rtf

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs if disposing the component
        ' container throws, so the form's own handle and resources are always handed to the base
        ' class for release.
        Try
            ' Managed components are disposed only on an explicit Dispose call (disposing True).
            ' On a finalizer pass they may already have been finalized, and a container left as
            ' Nothing is skipped rather than dereferenced.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any part of this partial class attach handlers to these controls with
    ''' Handles clauses. Assigning a different control instance to one of these fields moves those
    ''' handlers to the new instance.
    ''' </summary>
    Friend WithEvents chkLayoutDisplayHFOnTOC As System.Windows.Forms.CheckBox
    Friend WithEvents chkLayoutDisplayHFOnTitlePage As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    ''' <summary>
    ''' The cash-column labels and text boxes pair up by their shared numeric suffix (02, 03 and
    ''' 04), so a change to one column's label usually has a matching text box with the same number.
    ''' </summary>
    Friend WithEvents llCashColumn04 As System.Windows.Forms.Label
    Friend WithEvents llCashColumn02 As System.Windows.Forms.Label
    Friend WithEvents llCashColumn03 As System.Windows.Forms.Label
    Friend WithEvents txtCashColumn04 As System.Windows.Forms.TextBox
    Friend WithEvents txtCashColumn02 As System.Windows.Forms.TextBox
    Friend WithEvents txtCashColumn03 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents btnHFLoadStyleSheet As System.Windows.Forms.Button
    Friend WithEvents btnHFSaveStyleSheet As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkHFFontStrikeout As System.Windows.Forms.CheckBox
    Friend WithEvents chkHFFontUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents comboHFFontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents comboHFFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents comboHFFont As System.Windows.Forms.ComboBox
    Friend WithEvents comboHFName As System.Windows.Forms.ComboBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents btnStyleFontColour As System.Windows.Forms.Button
    Friend WithEvents dtpIssueDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents pnlCashColumns As System.Windows.Forms.Panel
    Friend WithEvents btnHFFontColour As System.Windows.Forms.Button
    Friend WithEvents chkSectionPageBreak As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkLayoutIncludeSectionSummary As System.Windows.Forms.CheckBox
    Friend WithEvents pnlWholeDoc As System.Windows.Forms.Panel
    Friend WithEvents pnlHFAll As System.Windows.Forms.Panel
    Friend WithEvents cbStylesHideNRTrade As System.Windows.Forms.CheckBox
    Friend WithEvents rtbInfo As TransparentRichTextBox
    Friend WithEvents chkThumbTabs As System.Windows.Forms.CheckBox
    Friend WithEvents chkHFDisplayLine As System.Windows.Forms.CheckBox
    Friend WithEvents cbCheckForIncompleateContent As System.Windows.Forms.CheckBox

    ' Events
    Public Event PreviewDocument As PreviewDocumentEventHandler
    ''' <summary>
    ''' Each event has its own delegate type, so handler signatures are fixed by those delegates.
    ''' Raising an event that has no subscribers does nothing, so a request is only acted on if the
    ''' host form attaches a handler.
    ''' </summary>
    Public Event ApplySettings As ApplySettingsEventHandler
    Public Event PrintDocument As PrintDocumentEventHandler
    Public Event SaveStyleSheet As SaveStyleSheetEventHandler
    Public Event LoadStyleSheet As LoadStyleSheetEventHandler

    Private m_boolExport As Boolean
    Private m_docTypeSelected As PrintDocumentType
    Private m_strNameOfDocumentLower As String
    Private m_strNameOfDocumentCamelCase As String
    Private m_printStyleSheet As clsPrintStyleSheet

    ''' <summary>
    ''' These are two independent slots of the same clsPrintStyleElement type. Storing an element in
    ''' one does not change the other, so the two selections can differ at the same time.
    ''' </summary>
    Private m_selectedStyleElement As clsPrintStyleElement
    Private m_selectedHFElement As clsPrintStyleElement
    Private m_tbActiveHeaderFooter As RichTextBox
    ''' <summary>
    ''' Boolean fields start as False in Visual Basic. Until code sets them, the preview counts as
    ''' not ready and preview scrolling is not suppressed.
    ''' </summary>
    Private m_boolPreviewReady As Boolean
    Private m_boolSuppressPreviewScroll As Boolean
    ''' <summary>
    ''' This holds Nothing until it is assigned. ColorDialog is a component, so an instance held
    ''' here is not in the designer's components container and is not released by Dispose above.
    ''' </summary>
    Private m_colourPicker As ColorDialog

    ''' <summary>
    ''' These cap logo dimensions in whatever unit the sizing code applies. Width has a single cap
    ''' of 400, while a footer logo's height cap of 100 is half the general height cap of 200.
    ''' </summary>
    Private Const MAX_LOGO_WIDTH As Integer = 400
    Private Const MAX_LOGO_HEIGHT As Integer = 200
    Private Const MAX_LOGO_FOOTER_HEIGHT As Integer = 100

    ''' <summary>
    ''' Each INLINE_HELP constant is a complete RTF document, with a font table, bold runs switched
    ''' by \b and \b0, and breaks written as \par. It must be given to a rich text box through its
    ''' Rtf property, not Text; otherwise the control codes appear as literal characters instead of
    ''' formatted help.
    ''' </summary>
    Private Const INLINE_HELP_REF_SPEC_ALL As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}}{\*\generator Msftedit 5.41.15.1507;}\viewkind4\uc1\pard\b\f0\fs16 Reference specification for this project\par\par What will this do?\par\b0 Choosing\~\b Reference specification for this project\b0  will print only the sections that are relevant to this project. The sections in the reference specification are added automatically as you write the schedule of work and this content is automatically updated. \par\par At the point of tender QUAVOVEX recommend you export this to PDF as a record at that point in time. \lang1033 Copies should either be supplied to all tenderers or made available for inspection during the tender process.\lang2057\par\pard\li720\par\pard Select this option if you wish to print the entire reference specification for this project\par} "
    Private Const INLINE_HELP_REF_SPEC_SELECTION As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}{\f1\fswiss\fcharset0 Arial;}}{\*\generator Msftedit 5.41.15.1507;}\viewkind4\uc1\pard\b\f0\fs16 Reference specification - Selection of sections\par\par What will this do?\par\b0 Choosing\~ \b Selection of sections\b0  will print all clauses from the sections checked.\par\par Select this option if you wish to print only a selection of document sections.\f1\fs20\par}"
    ''' <summary>
    ''' The reference specification, the preliminaries and the schedule of work each have a pair of
    ''' help texts. One describes printing a selection of sections and the other describes printing
    ''' the whole document.
    ''' </summary>
    Private Const INLINE_HELP_PRELIM_SELECTION As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}}{\*\generator Msftedit 5.41.15.1507;}\viewkind4\uc1\pard\b\f0\fs16 Preliminaries - Selection of sections\par\par What will this do?\par\b0 Choosing\~ \b Selection of sections\b0  will print all included clauses from the sections checked.\par\par Select this option if you wish to print only a selection of document sections.\par\par}"
    Private Const INLINE_HELP_PRELIM_ALL As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}}{\*\generator Msftedit 5.41.15.1507;}\viewkind4\uc1\pard\b\f0\fs16 Preliminaries - Entire set of preliminaries\par\b0\par\b What will this do?\par\b0 Choosing \b Entire set of preliminaries\b0  will print all included clauses in the current document\par\par Select this option if you wish to print the entire document.\par\par}"
    Private Const INLINE_HELP_SCHEDULE_SELECTION As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}}{\*\generator Msftedit 5.41.15.1507;}\viewkind4\uc1\pard\b\f0\fs16 Schedule of work - Selection of sections\par\par What will this do?\par\b0 Choosing\~ \b Selection of sections\b0  will print all of the headings, constructions, work items and properties from the sections checked.\par\par Select this option if you wish to print only a selection of document sections.\par\par}"
    Private Const INLINE_HELP_SCHEDULE_ALL As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}}{\*\generator Msftedit 5.41.15.1507;}\viewkind4\uc1\pard\b\f0\fs16 Schedule of work - Entire schedule of work\par\par What will this do?\par\b0 Choosing \b Entire schedule of work\b0  will print all of the headings, constructions, work items and properties in the current document.\par\par It will not print the reference specification or preliminaries. These documents should be printed separately.\par\par}"
    ''' <summary>
    ''' Doubled quotes inside the literal are Visual Basic's escape for a single quotation mark, so
    ''' the rendered help shows "Styles" in quotes. This is the only help text here for a choice
    ''' other than a section selection or the whole document: it covers a report limited to one
    ''' trade.
    ''' </summary>
    Private Const INLINE_HELP_SCHEDULE_TRADES As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}}{\*\generator Msftedit 5.41.15.1507;}\viewkind4\uc1\pard\b\f0\fs16 Schedule of work - Trades report\par\par What will this do?\par\b0 Choosing\~ \b Trades report\b0  will print only the constructions that have work items associated with the selected trade. You may change the style of the work items not relevant to the selected trade in the ""Styles"" tab of this dialog.\par\par Select this option if you wish to print out a document that contains constructions only relevant to a specific trade.\par\par}"

End Class
