Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Partial Public Class arTenderSummary
    Inherits DataDynamics.ActiveReports.ActiveReport
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter

    Private txtDocumentTitle As DataDynamics.ActiveReports.TextBox
    Private txtReportType As DataDynamics.ActiveReports.TextBox
    Private tbSign As DataDynamics.ActiveReports.TextBox
    Private txtAddtionalNotes As DataDynamics.ActiveReports.TextBox
    Private lnSign As DataDynamics.ActiveReports.Line
    Private tbBehalf As DataDynamics.ActiveReports.TextBox
    Private tbDate As DataDynamics.ActiveReports.TextBox
    Private lnBehalf As DataDynamics.ActiveReports.Line
    Private lnDate As DataDynamics.ActiveReports.Line
    Private lnSplit As DataDynamics.ActiveReports.Line

    Private m_objPrintOptions As clsPrintOptions

    Private m_xmlTenderSummary As Xml.XmlDocument

    Private Const SINGLE_ROW_HEIGHT As Single = 0.3
    Private Const SINGLE_SMALL_CELL_WIDTH As Single = 0.85

    Private m_intItemsPerPage As Integer
    Private m_intFinalCountOfItems As Integer
    Private m_bShowRevisions As Boolean
    Private m_bExtraLastPageFlag As Boolean
    Private m_lstOfItems As Queue(Of clsTenderItem)
    Private m_strTitleOverride As String
    Private m_bTitleOverride As Boolean
    Private m_strCurrencySymbol As String

    Private m_objFont As System.Drawing.Font
    Private m_objFontBold As System.Drawing.Font
    Private m_objFontColour As System.Drawing.Color

#Region " ActiveReports Designer generated code "

    <CLSCompliant(False)> _
    Public Sub New(ByVal objPrintOptions As BrabeRel.clsPrintOptions, _
                     ByRef objSpecification As SpecData2.Specification)
        MyBase.New()

        'This call is required by the ActiveReports Designer.
        InitializeReport()
        InitializeCustom(objPrintOptions, objSpecification)
        'Add any initialization after the InitializeReport() call.

    End Sub

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, "BrabeRel.arTenderSummary.rpx")
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)

        Me.txtDocumentTitle = CType(Me.ReportHeader.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtReportType = CType(Me.ReportHeader.Controls(1), DataDynamics.ActiveReports.TextBox)

        Me.tbSign = CType(Me.ReportFooter.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtAddtionalNotes = CType(Me.ReportFooter.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.lnSign = CType(Me.ReportFooter.Controls(2), DataDynamics.ActiveReports.Line)
        Me.tbBehalf = CType(Me.ReportFooter.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.tbDate = CType(Me.ReportFooter.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.lnBehalf = CType(Me.ReportFooter.Controls(5), DataDynamics.ActiveReports.Line)
        Me.lnDate = CType(Me.ReportFooter.Controls(6), DataDynamics.ActiveReports.Line)
        Me.lnSplit = CType(Me.ReportFooter.Controls(7), DataDynamics.ActiveReports.Line)
    End Sub

#End Region

End Class
