Option Explicit On
Option Strict On

Imports SchedData
Imports System.Xml.Xsl

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.DataSources
Imports DataDynamics.ActiveReports.Section

''' <summary>
''' Prints a list of headings, each as a nested arTradesSection with a bookmark and a progress
''' message.
''' </summary>
Public Class arTradesSubSection
    Inherits DataDynamics.ActiveReports.ActiveReport

    Private m_xslDoc As XslCompiledTransform
    Private m_intCurrent As Integer = 0

    Private m_lstSection As List(Of SDHeading)

    Private m_printStyleSheet As clsPrintStyleSheet
    Private m_strParentPath As String
    Private m_strTradeName As String
    Private m_singPseudoRightMargin As Single


    Public Sub New(ByRef xslDoc As XslCompiledTransform, ByRef sSheet As clsPrintStyleSheet, _
                    ByVal lstHeadings As List(Of SDHeading), ByVal parentPath As String, _
                    ByVal strTradeName As String)
        MyBase.New()
        InitializeReport()

        m_printStyleSheet = sSheet
        m_strTradeName = strTradeName
        m_xslDoc = xslDoc
        m_lstSection = lstHeadings

        ' One Detail row is printed per heading, so an empty list prints no rows.
        DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(lstHeadings)
        ' Must run before SetControlsSize, which reads the margins set here.
        SetMargins()
        SetControlsSize()
        m_strParentPath = parentPath


    End Sub

#Region " ActiveReports Designer generated code "

    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Dim srHeading As DataDynamics.ActiveReports.SubReport


    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, "BrasaRa.arTradesSubSection.rpx")
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        ' The sub-report is taken as the first control of Detail, so the layout must keep it at
        ' index 0.
        srHeading = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.SubReport)

    End Sub

#End Region

    Private Sub SetMargins()
        With Me.PageSettings.Margins
            ' Uses the same 0.39 scaling and thumb tab rule as arTradesSection, so nested reports
            ' line up with their parent.
            .Top = CSng(m_printStyleSheet.MarginTop * 0.39)
            .Bottom = CSng(m_printStyleSheet.MarginBottom * 0.39)
            .Left = CSng(m_printStyleSheet.MarginLeft * 0.39)

            m_singPseudoRightMargin = CSng(m_printStyleSheet.MarginRight * 0.39)

            If m_printStyleSheet.DisplayThumbTabs Then
                .Right = 0.078F
            Else
                .Right = CSng(m_printStyleSheet.MarginRight * 0.39)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Set the width of the controls on this report
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetControlsSize()
        With Me.PageSettings

            ' Calculate the width of the report and the subreports based only on the widths of the physical page of the printer, minus margins.
            ' Do not take into account report engine page adjustments.
            Me.PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left
            srHeading.Width = .PaperWidth - .Margins.Right - .Margins.Left - srHeading.Left

            ' CASH COLUMN
            If m_printStyleSheet.CashColumnTotal > 0 Then
                Dim totalCashColumns As Integer = m_printStyleSheet.CashColumnTotal
                Dim singCashWidth As Single = CSng(m_printStyleSheet.CashColumnWidth * 0.39)
                Dim i As Integer

                For i = 0 To totalCashColumns - 1
                    ' NO CASH COLUMN HERE AT MOMENT.
                Next i
            End If

        End With
    End Sub


    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        Dim sect As SDHeading
        ' Relies on Format firing once per heading in list order, and the counter is never reset.
        If m_intCurrent < m_lstSection.Count Then
            sect = m_lstSection(m_intCurrent)
            m_intCurrent += 1
            modProgress.UpdateProgress("Processing section: " & sect.Number & " " & sect.Title)

            ' The same path string goes to the child as its parent path, so bookmarks nest by
            ' heading. Example: "Trades" with heading 2 "Roof" gives "Trades\2 Roof", and its
            ' sub-headings go beneath that.
            Detail.AddBookmark(m_strParentPath & "\" & sect.Number & " " & sect.Title)

            Dim objSubRpt As New arTradesSection(m_xslDoc, m_printStyleSheet, m_strParentPath & "\" & sect.Number & " " & sect.Title, m_strTradeName)
            ' Must run before the report is attached, since it builds the construction list the
            ' child prints.
            objSubRpt.ReInitalise(sect)

            srHeading.Report = objSubRpt
        End If
    End Sub
End Class
