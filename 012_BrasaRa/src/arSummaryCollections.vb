' Lays out a report that emits one detail record per printed page of cash column sections. The
' constructor works out the page count from the number of sections and from whether signatures are
' shown, fills a list of page-number strings, binds it as the data source and forces a page break
' before each detail. Detail_Format then walks that list with the shared index m_intCurrent,
' writing one number per page into a hidden text box. InitializeReport must run first, because it
' loads the layout and binds the section fields the rest relies on.
Option Explicit On

Imports System
Imports SchedData
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Printing

Public Class arSummaryCollections
    Inherits DataDynamics.ActiveReports.ActiveReport

#Region "Member Variables"

    Private m_listCashColumnSections As Dictionary(Of String, CashColumnSectionInfo)
    Private m_printStyleSheet As SchedData.clsPrintStyleSheet

    Private m_intNumPages As Integer
    Private m_intCurrent As Integer = 0
    Private m_lstPageNumbers As List(Of String)

#End Region

#Region "Public"

    Public Sub New(ByVal sSheet As SchedData.clsPrintStyleSheet, _
                   ByVal lstCCSections As Dictionary(Of String, CashColumnSectionInfo))

        ' This call is required by the Windows Form Designer.
        Call InitializeReport()

        m_listCashColumnSections = lstCCSections
        m_printStyleSheet = sSheet

        'calculate total number of pages needed
        If sSheet.DisplaySignaturesOnFinalSummary Then
            ' With signatures up to 22 sections fit on one page, beyond that 16 per page, rounded
            ' up: 23 sections gives 23 \ 16 = 1 remainder 7, so 2 pages. Zero sections still gives
            ' 1 page.
            If lstCCSections.Count > 22 Then
                m_intNumPages = lstCCSections.Count \ 16
                If lstCCSections.Count Mod 16 <> 0 Then
                    m_intNumPages += 1
                End If
            Else
                m_intNumPages = 1
            End If
        Else
            ' Without signatures up to 25 fit on one page, beyond that 20 per page: 26 gives 1
            ' remainder 6, so 2 pages; 40 gives exactly 2.
            If lstCCSections.Count > 25 Then
                m_intNumPages = lstCCSections.Count \ 20
                If lstCCSections.Count Mod 20 <> 0 Then
                    m_intNumPages += 1
                End If
            Else
                m_intNumPages = 1
            End If
        End If

        m_lstPageNumbers = New List(Of String)

        For intCt As Integer = 1 To m_intNumPages
            m_lstPageNumbers.Add(CStr(intCt))
        Next


        ' Each page-number string becomes one detail record, so the record count drives the number
        ' of pages.
        Me.DataSource = New DataDynamics.ActiveReports.DataSources.ListDataSource(m_lstPageNumbers)


        ' Breaking before every detail puts each record, and so each page number, on its own page.
        Me.Detail.NewPage = DataDynamics.ActiveReports.NewPage.Before
    End Sub

    Public Sub InitializeReport()
        LoadLayout(Me.GetType, "BrasaRa.arSummaryCollections.rpx")

        Me.PageHeader = Me.Sections("PageHeader")
        Me.Detail = Me.Sections("Detail")
        Me.PageFooter = Me.Sections("PageFooter")
        ' Takes the first control of the Detail section by position, so it depends on the control
        ' order in the layout file.
        Me.TextBox = Me.Detail.Controls(0)

    End Sub

#End Region

#Region "Private"

    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter

    Private TextBox As DataDynamics.ActiveReports.TextBox

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' Guards the index so extra Format calls past the last record leave the text box
        ' unchanged.
        If m_intCurrent < m_lstPageNumbers.Count Then

            Dim intPageNumber As Integer = CInt(m_lstPageNumbers.Item(m_intCurrent))
            m_intCurrent += 1
            Me.TextBox.Text = intPageNumber.ToString
            ' The number only carries per-page state and is never shown on the page.
            Me.TextBox.Visible = False
        End If

    End Sub

#End Region

End Class
