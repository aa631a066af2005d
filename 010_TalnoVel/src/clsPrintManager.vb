' Builds either a cost-tracking report or a tender-comparison report with ActiveReports, then
' prints or previews it through a print-options dialog. PrintWizard or CompareTenderPrintWizard
' must run first. Each one test-runs arCTD to decide whether page sizes are suppressed, stores its
' data source and shows the dialog without blocking. The dialog's PrintDocument and
' PreviewDocument events hand back settings. GenerateMainReport then builds the report chosen by
' m_boolIsComparison into m_report, which the handlers print or pass to a preview form.
Imports System.Xml
Imports DataDynamics.ActiveReports
Public Class clsPrintManager

  ''' <summary>
  ''' GetArWebKey decodes this from Base64 into ASCII text, and every report run here is licensed
  ''' with that result.
  ''' </summary>
  Private Const AR_WEB_KEY As String = ""

  Private m_report As DataDynamics.ActiveReports.Document.Document
  Private m_objPrintSpreadSheet As CostTrackingSpreadSheet

  Private WithEvents m_PrintOptions As frmPrintOptionsCostTracking
  Private m_PrintSettings As New clsPrintSettings

  Private m_objParentWindow As System.Windows.Forms.IWin32Window


  ''' <summary>
  ''' Chooses which report GenerateMainReport builds. Only CompareTenderPrintWizard sets it, so once
  ''' that has run, the instance stays in comparison mode.
  ''' </summary>
  Private m_boolIsComparison As Boolean
  Private m_objCompareXML As XmlDocument
  ''' <summary>
  ''' Is True unless the arCTD test run finished. It is passed both to the options form and to
  ''' whichever report gets built.
  ''' </summary>
  Private m_boolSuppressPageSizes As Boolean

  Public Function GetArWebKey() As String

    Return System.Text.Encoding.ASCII.GetString _
    (Convert.FromBase64String(AR_WEB_KEY))

  End Function

  Public Sub New(ByVal objParent As System.Windows.Forms.IWin32Window)
    MyBase.New()
    m_objParentWindow = objParent
  End Sub

  Public Sub PrintWizard(ByVal objPrintSpreadSheet As CostTrackingSpreadSheet)
    'Access for attachment sizing

    m_boolSuppressPageSizes = True
    ' Test run of the layout-only arCTD report. Any exception while constructing, licensing or
    ' running it leaves page sizes suppressed.
    Try
      Dim arSize As New arCTD()
      arSize.SetLicense(GetArWebKey())
      arSize.Run()
      m_boolSuppressPageSizes = False
    Catch ex As Exception
      m_boolSuppressPageSizes = True
    End Try


    m_objPrintSpreadSheet = objPrintSpreadSheet

    ' The cost-tracking dialog gets the sheet's progress periods, while the comparison path passes
    ' Nothing in their place.
    m_PrintOptions = New frmPrintOptionsCostTracking(m_PrintSettings, m_boolSuppressPageSizes, m_objPrintSpreadSheet.ProgressPeriods)
    m_PrintOptions.Show(m_objParentWindow)

  End Sub


  ''' <summary>
  ''' The report is rebuilt from the dialog's latest settings on each print request, so earlier
  ''' output is never reused.
  ''' </summary>
  Private Sub m_PrintOptions_PrintDocument(ByVal settings As clsPrintSettings) Handles m_PrintOptions.PrintDocument

    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    m_PrintSettings = settings 'Might change these in future
    GenerateMainReport()
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    m_report.Print()
  End Sub

  Private Sub m_PrintOptions_PreviewDocument(ByVal settings As clsPrintSettings) Handles m_PrintOptions.PreviewDocument
    m_PrintSettings = settings
    ShowPrintPreview()
  End Sub

  Private Sub ShowPrintPreview()

    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    GenerateMainReport()
    Dim frmPreviewDocument As frmPrintPreview = New frmPrintPreview(m_report)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    ' The options form owns the preview, so the preview stays in front of that dialog.
    frmPreviewDocument.Show(m_PrintOptions)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

  End Sub

  ''' <summary>
  ''' Leaves the finished document in m_report, which the print and preview paths read straight
  ''' afterwards. Both report kinds get the same settings and page-size flag.
  ''' </summary>
  Private Sub GenerateMainReport()
    If (m_boolIsComparison = False) Then

      Dim arCT As New arCostTrackMain(m_objPrintSpreadSheet, m_PrintSettings, _
                                  m_boolSuppressPageSizes)
      arCT.SetLicense(GetArWebKey())
      arCT.Run()

      m_report = arCT.Document
    Else
        Dim arCompareCT As New arCompare(m_objCompareXML, m_PrintSettings, _
                                    m_boolSuppressPageSizes)
        arCompareCT.SetLicense(GetArWebKey())
        arCompareCT.Run()
        m_report = arCompareCT.Document

    End If
  End Sub

    Public Sub CompareTenderPrintWizard(ByVal objXML As XmlDocument)
        m_boolIsComparison = True

        'a bogus report
        'Access for attachment sizing

        m_boolSuppressPageSizes = True
        Try
            Dim arSize As New arCTD()
            arSize.SetLicense(GetArWebKey())
            arSize.Run()
            m_boolSuppressPageSizes = False
        Catch ex As Exception
            m_boolSuppressPageSizes = True
        End Try


        m_objCompareXML = objXML

        m_PrintOptions = New frmPrintOptionsCostTracking(m_PrintSettings, m_boolSuppressPageSizes, Nothing)
        m_PrintOptions.Show(m_objParentWindow)

    End Sub


End Class
