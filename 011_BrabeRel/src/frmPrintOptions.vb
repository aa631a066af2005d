' Declares the controls, constants and working state of a Windows Forms dialog that sets how a
' specification is printed. It covers which sections, schedules or report to print, page margins,
' header and footer text, revision and subtitle options, the title page source and a tender
' summary list. The controls are declared WithEvents so that methods can attach to their events
' through Handles clauses. The private fields hold the workspace, specification, style sheet and
' page layout objects along with margin values and per-side change flags. Conversion constants
' relate twips to inches and centimetres, and three RTF strings hold the explanation shown for
' each print scope.
#Region " Imports "
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Diagnostics.Debug
Imports SpecData2.Data
Imports SpecData2.clsFilter
Imports SpecData2.LightText
Imports SpecData2.Views
Imports SpecData2.Utilities
Imports System.Runtime.InteropServices
Imports SpecData2
Imports MelreRix
Imports System.text
Imports Microsoft.Win32
Imports System.IO
Imports System.xml
#End Region

<Global.System.Runtime.InteropServices.ComVisibleAttribute(True), Global.System.Security.Permissions.PermissionSetAttribute(Global.System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control reachable from any code in the same assembly. WithEvents binds
    ''' Handles clauses to whatever object the field currently holds, so assigning a different
    ''' control to one of these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents chkShowHeaderOnSeperatorPg As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowHeaderOnTitlePg As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowHeaderOnTOC As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, while the printer margin fields further down are Single,
    ''' so moving a value between them involves a Decimal-to-Single conversion.
    ''' </summary>
    Friend WithEvents nudTopMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudLeftMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents nudBottomMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudRightMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkStrikeout As System.Windows.Forms.CheckBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents lnkLabelMain As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLabelGroup As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLabelTOC As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLabelFront As System.Windows.Forms.LinkLabel
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents numCCWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtCol2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCol1 As System.Windows.Forms.TextBox
    Friend WithEvents pnlHeaderFooter As System.Windows.Forms.Panel
    Friend WithEvents lblCCWidth As System.Windows.Forms.Label
    Friend WithEvents lblCCTitle As System.Windows.Forms.Label
    Friend WithEvents lblCC As System.Windows.Forms.Label
    Friend WithEvents lblCol1 As System.Windows.Forms.Label
    Friend WithEvents lblCol4 As System.Windows.Forms.Label
    Friend WithEvents lblCol3 As System.Windows.Forms.Label
    Friend WithEvents lblCol2 As System.Windows.Forms.Label
    Friend WithEvents numIndent As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblIndent As System.Windows.Forms.Label
    Friend WithEvents pnlIndent As System.Windows.Forms.Panel
    Friend WithEvents pnlSMReports As System.Windows.Forms.Panel
    Friend WithEvents cmdReportType As System.Windows.Forms.Button
    Friend WithEvents lblContentLayout As System.Windows.Forms.Label
    Friend WithEvents lblSMReports As System.Windows.Forms.Label
    ''' <summary>
    ''' These three radio buttons choose the print scope. INFO_ENTIRE, INFO_PARTIAL and INFO_REPORTS
    ''' describe the matching choices in turn: all sections, checked sections, or one report.
    ''' </summary>
    Friend WithEvents radReport As System.Windows.Forms.RadioButton
    Friend WithEvents radEntire As System.Windows.Forms.RadioButton
    Friend WithEvents radPartial As System.Windows.Forms.RadioButton
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents picLine As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' A RichTextBox renders RTF markup such as the INFO_ constants when the markup is assigned
    ''' through its Rtf property. Assigning the same string through Text would show the raw control
    ''' words instead.
    ''' </summary>
    Friend WithEvents lbInformation As System.Windows.Forms.RichTextBox
    Friend WithEvents chktreeWorksections As System.Windows.Forms.TreeView
    Friend WithEvents imlSpecNav As System.Windows.Forms.ImageList
    Friend WithEvents lvReports As System.Windows.Forms.ListBox
    Friend WithEvents ctxmnuWorksections As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblPartial As System.Windows.Forms.Label
    Friend WithEvents lblReports As System.Windows.Forms.Label
    Friend WithEvents pnlMargins As System.Windows.Forms.Panel
    Friend WithEvents pnlRevisions As System.Windows.Forms.Panel
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents chkDocSubtitle As System.Windows.Forms.CheckBox
    Friend WithEvents txtDocSubtitle As System.Windows.Forms.TextBox
    Friend WithEvents chkRevisionDetails As System.Windows.Forms.CheckBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents chkRevisionHistory As System.Windows.Forms.CheckBox
    Friend WithEvents chkClauseAmendments As System.Windows.Forms.CheckBox
    Friend WithEvents cmdDocumentSubtitle As System.Windows.Forms.Button
    Friend WithEvents cmdSectionRevisionDate As System.Windows.Forms.Button
    Friend WithEvents cmdSectionRevisionNumber As System.Windows.Forms.Button
    Friend WithEvents cmdSectionRevisionPurpose As System.Windows.Forms.Button
    Friend WithEvents pnlTitlePageOptions As System.Windows.Forms.Panel
    ''' <summary>
    ''' Three radio buttons set the title page source: automatic, custom or no cover. The path text
    ''' box and the browse button that follow sit with the custom choice.
    ''' </summary>
    Friend WithEvents radAutomaticTitle As System.Windows.Forms.RadioButton
    Friend WithEvents radCustomTitle As System.Windows.Forms.RadioButton
    Friend WithEvents txtCustomCoverPath As System.Windows.Forms.TextBox
    Friend WithEvents radNoCover As System.Windows.Forms.RadioButton
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseForCoverSheetFile As System.Windows.Forms.Button
    Friend WithEvents cmdSchedules As System.Windows.Forms.Button
    Friend WithEvents lblSchedInfo As System.Windows.Forms.Label
    Friend WithEvents lblCCVisible As System.Windows.Forms.Label
    Friend WithEvents llPerspectiveInformation As System.Windows.Forms.LinkLabel
    Friend WithEvents pbxHelp As System.Windows.Forms.PictureBox
    Friend WithEvents chkGroupSeperator As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A WebBrowser loads its document asynchronously, so its Document cannot be used straight
    ''' after navigation begins. The style browser state fields at the end of the class sit
    ''' alongside this control.
    ''' </summary>
    Friend WithEvents wbStyles As System.Windows.Forms.WebBrowser
    Friend WithEvents lblTenderSummary As System.Windows.Forms.Label
    Friend WithEvents pnlTenderSummary As System.Windows.Forms.Panel
    Friend WithEvents chkTSEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents UcDocumentView2 As BrabeRel.ucDocumentView
    ''' <summary>
    ''' lvTSItems has three column headers, chRev, chSrc and chItem. In Details view each
    ''' ListViewItem's Text fills the first column and its SubItems fill the rest, following the
    ''' order in which the headers were added to the list.
    ''' </summary>
    Friend WithEvents lvTSItems As System.Windows.Forms.ListView
    Friend WithEvents chRev As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSrc As System.Windows.Forms.ColumnHeader
    Friend WithEvents chItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtTSCustomItem As System.Windows.Forms.TextBox
    Friend WithEvents cmdTSAdd As System.Windows.Forms.Button
    Friend WithEvents cmdTSRemove As System.Windows.Forms.Button
    Friend WithEvents cmdTSAddCustom As System.Windows.Forms.Button
    Friend WithEvents chkTSNotes As System.Windows.Forms.CheckBox
    Friend WithEvents rtbTSNotes As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents cmdTSDown As System.Windows.Forms.Button
    Friend WithEvents cmdTSUp As System.Windows.Forms.Button
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents cbmnuTenderSummary As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiTSMoveUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiTSMoveDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiTSInsertSpace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiTSRemoveItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiTSEditItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdTSEditItem As System.Windows.Forms.Button
    Friend WithEvents cmdTSDeleteItem As System.Windows.Forms.Button
    Friend WithEvents cmdTSInsertSpace As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents llFinancialSummary As System.Windows.Forms.LinkLabel
    Friend WithEvents llFinancialSummaryMessage As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlNewHF As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents lblHFCentre As System.Windows.Forms.Label
    Friend WithEvents lblHFRight As System.Windows.Forms.Label
    Friend WithEvents lblHFLeft As System.Windows.Forms.Label
    Friend WithEvents rtbHeadRight As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbHeadCentre As System.Windows.Forms.RichTextBox
    Friend WithEvents tsUGRtfEditor As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbUGBold As System.Windows.Forms.ToolStripButton

#Region " Class Level Constants "
    ''' <summary>
    ''' A twip is a twentieth of a point and an inch is 72 points, so an inch is 72 × 20 = 1440
    ''' twips. For example, a 0.75 inch margin becomes 0.75 × 1440 = 1080 twips.
    ''' </summary>
    Const TWIPS_TOINCHES As Integer = 1440  ' Twentieths of a point/inch
    ''' <summary>
    ''' 567 is 1440 / 2.54 = 566.93 rounded up, so centimetre conversions come out slightly large.
    ''' For example, 2 cm gives 2 × 567 = 1134 twips, where the exact figure is about 1133.9.
    ''' </summary>
    Const TWIPS_TOCM As Integer = 567       ' Twentieths of a point/cm
    ''' <summary>
    ''' Each INFO_ string is a complete RTF document with its own font table, Tahoma for the body
    ''' and Arial for the trailing paragraph mark. Assigning one therefore replaces the whole
    ''' content of an RTF control rather than appending to it. \fs16 gives 8-point text because RTF
    ''' font sizes are counted in half points.
    ''' </summary>
    Const INFO_ENTIRE As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}{\f1\fswiss\fcharset0 Arial;}}{\*\generator Msftedit 5.41.15.1503;}\viewkind4\uc1\pard\b\f0\fs16 What will this do?\b0\par\par Choosing \b All sections \b0 will print all included clauses and all pending clauses in the current document.\par\par Select this option if you wish to print the entire document.\f1\fs20\par}"
    Const INFO_PARTIAL As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}{\f1\fswiss\fcharset0 Arial;}}{\*\generator Msftedit 5.41.15.1503;}\viewkind4\uc1\pard\b\f0\fs16 What will this do?\b0\par\par Choosing \b Selection of sections \b0 will print all included clauses and all pending clauses from the section checked.\par\par Select this option if you wish to print only a few sections of the document.\f1\fs20\par}"
    ''' <summary>
    ''' The report text adds a Symbol font entry, f2, used by the bullet list markers. Each bullet
    ''' paragraph uses \fi-284\li284, a 284-twip hanging indent that wraps lines under the text
    ''' rather than under the bullet. At 567 twips per centimetre, that indent is half a centimetre.
    ''' </summary>
    Const INFO_REPORTS As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}{\f1\fswiss\fcharset0 Arial;}{\f2\fnil\fcharset2 Symbol;}}{\*\generator Msftedit 5.41.15.1503;}\viewkind4\uc1\pard\b\f0\fs16 What will this do?\b0\par\par Choosing \b Reports \b0 will print all included clauses and all pending clauses associated with the selected report.\par\par Select this option if you wish to print one of the reports. Then select:\par\par\pard{\pntext\f2\'B7\tab}{\*\pn\pnlvlblt\pnf2\pnindent0{\pntxtb\'B7}}\fi-284\li284 Contract Administrator's Action Report lists the activities required of Contract Administrator with regard to exchange of information, approval of samples etc.\f1\fs20\par\pard{\pntext\f2\'B7\tab}{\*\pn\pnlvlblt\pnf2\pnindent0{\pntxtb\'B7}}\fi-284\li284\f0\fs16 Main Contractor's Action Report lists the activities required of Main Contractor with regard to exchange of information, approval of samples etc.\f1\fs20\par\pard{\pntext\f2\'B7\tab}{\*\pn\pnlvlblt\pnf2\pnindent0{\pntxtb\'B7}}\fi-284\li284\f0\fs16 Maintenance Log lists all clauses which show a maintenance requirement for the building.\f1\fs20\par\pard{\pntext\f2\'B7\tab}{\*\pn\pnlvlblt\pnf2\pnindent0{\pntxtb\'B7}}\fi-284\li284\f0\fs16 Manufacturer's Product Report lists all clauses containing a product.\f1\fs20\par\pard{\pntext\f2\'B7\tab}{\*\pn\pnlvlblt\pnf2\pnindent0{\pntxtb\'B7}}\fi-284\li284\f0\fs16 Health and Safety Considerations draws out all clauses with a health & safety angle.\f1\fs20\par}"
    ''' <summary>
    ''' The two logo limits keep a 2:1 width-to-height ratio. A 600 by 200 image would pass the
    ''' height limit but fail the width limit.
    ''' </summary>
    Const MAX_LOGO_WIDTH As Integer = 400   'File Req - This may change as software is updated
    Const MAX_LOGO_HEIGHT As Integer = 200  'File Req - This may change as software is updated

#End Region

#Region " Private Class Level Data Declarations "
    Private m_objWorkspace As SpecData2.Workspace
    Private m_bHaveRevisionsBeenMade As Boolean
    Private m_bTenderSummaryContainsBrokenQUAVOVEXItems As Boolean
    ''' <summary>
    ''' These are untyped Visual Basic Collection objects, which are 1-based and accept items of any
    ''' type. Code reading them must therefore cast each item and start indexes at 1, not 0.
    ''' </summary>
    Private m_colSelectedSections As Collection
    Private m_colSelectedSchedules As Collection
    Private m_colDirtySections As Collection 'Dirty sections have had extra lines added to cover changes in numbering or headings.  These extra lines can then be selected giving an invalid section listing for reports!!!
    Private m_colNonRevisedSections As Collection
    Private m_blnIsInitialised As Boolean
    Private m_bIsQuavovexPerspective As Boolean

#End Region

#Region " Private Class Structures, Enumerations and Classes "
    Private m_objSpecification As SpecData2.Specification
    ''' <summary>
    ''' Both operation fields use the same enuOperationType enumeration, so they can be compared
    ''' directly. Like any enumeration field, each holds the value 0 until assigned.
    ''' </summary>
    Private m_enuOpType As modPublicMethods.enuOperationType
    Private m_enuExportType As modPublicMethods.enuOperationType

    Private m_enuPrintTab As modPublicMethods.enuPrintTab

    ''' <summary>
    ''' Color is a structure, so these three fields start as Color.Empty rather than Nothing.
    ''' Color.Empty has all ARGB components at zero, so anything painted with it before assignment
    ''' is fully transparent.
    ''' </summary>
    Private m_activeColor As Color
    Private m_inactiveColor As Color
    Private m_listinactiveColor As Color
    Private m_currentStyle As clsStyle

    Private m_enuHeaderFooterStyle As m_HeaderFooterStyleElements
    ''' <summary>
    ''' This holds a reference to one of the header or footer RichTextBox controls. The start and
    ''' length fields beside it describe a character range in that box, and a length of 0 marks a
    ''' caret position with no text selected.
    ''' </summary>
    Private m_rtbCurrentHeaderFooter As RichTextBox
    Private m_intHandFSelectionStart As Integer
    Private m_intHandFSelectionLength As Integer

    ''' <summary>
    ''' Separate Booleans keep the header and footer separator line settings independent of each
    ''' other. Both start False.
    ''' </summary>
    Private m_boolHeaderSeperatorLine As Boolean
    Private m_boolFooterSeperatorLine As Boolean

    ''' <summary>
    ''' The style sheet and page layout fields start as Nothing, so any member access through them
    ''' before assignment raises NullReferenceException.
    ''' </summary>
    Private m_objStyleSheet As SpecData2.StyleSheet
    Private m_objPageLayout As SpecData2.PageLayout
    Private m_sngPrinterLeftMargin As Single
    Private m_sngPrinterRightMargin As Single
    Private m_sngPrinterTopMargin As Single
    Private m_sngPrinterBottomMargin As Single
    Private m_sngPrintWidth As Single
    Private m_sngPaperWidth As Single
    ''' <summary>
    ''' There is one changed flag per side, matching the four margin spinners, so each side's edit
    ''' is tracked on its own. All four start False.
    ''' </summary>
    Private m_blnLeftValueChanged As Boolean
    Private m_blnRightValueChanged As Boolean
    Private m_blnTopValueChanged As Boolean
    Private m_blnBottomValueChanged As Boolean
    Private m_rptPreview As arPreview
    Private m_enuStyleName As modPublicMethods.ReportStyles
#End Region


#Region " Event Declarations "
    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so raising ToolsShowHelp needs no
    ''' subscriber check beforehand.
    ''' </summary>
    Public Event ToolsShowHelp As ToolsShowHelpEventHandler
#End Region

#Region " Class Level Fields  "
    Private m_boolTSNotesDSA As Boolean
    Private m_boolStillSelecting As Boolean
    ''' <summary>
    ''' The constant fixes the name to one spelling, and because it is Private, only this class can
    ''' use it.
    ''' </summary>
    Private Const REGNAME_A4WARNING As String = "A4Warning"
    Private m_bShowSchedulesOnTOC As Boolean
    Private m_bShowSchedulesAppendix As Boolean
    Private m_boolSuppressHFReselect As Boolean
    Private m_boolSuppressHFFontUpdate As Boolean

#End Region

#Region " Style Browser And Preview State "
    ''' <summary>
    ''' This flag and the one below start False, as every Boolean field here does until assigned.
    ''' </summary>
    Private m_bWBStylesIsLoaded As Boolean
    Private m_bDisablePreviewScroll As Boolean

#End Region

End Class
