Imports System.Xml
Imports System.Xml.Xsl

''' <summary>
''' Compare Tender Sums: sets the tender sums of several spreadsheets side by side against the
''' first one (the pre-tender estimate), then prints the comparison or saves it as an Excel
''' spreadsheet or a CSV file.
''' </summary>
Public Class frmCostTrackingCompare
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The step picture follows the wizard: step 1 until at least two files are listed, step 2 once
    ''' output is possible, and step 3 left or right while printing or saving.
    ''' </summary>
    Friend WithEvents picbStep As New PictureBox
    Friend WithEvents lblFiles As New Label
    Friend WithEvents lstFiles As New ListBox
    Friend WithEvents btnAdd As New Button
    Friend WithEvents btnRemove As New Button
    Friend WithEvents btnPrint As New Button
    Friend WithEvents btnExcel As New Button
    Friend WithEvents btnCSV As New Button
    Friend WithEvents btnClose As New Button
    Friend WithEvents OpenFileDialog1 As New OpenFileDialog
    Friend WithEvents SaveFileDialog1 As New SaveFileDialog

    ''' <summary>
    ''' The layout is built in code. The Close button's Cancel result together with CancelButton
    ''' lets Escape close the dialog, and the closing call to EnableOutputButtons starts the form
    ''' with the output buttons off.
    ''' </summary>
    Public Sub New()
        Me.Text = "Compare Tender Sums"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(520, 300)
        picbStep.SetBounds(0, 0, 130, 300)
        picbStep.Image = My.Resources.compare_wizard_step1
        picbStep.SizeMode = PictureBoxSizeMode.StretchImage
        lblFiles.SetBounds(140, 10, 370, 30)
        lblFiles.Text = "Add the spreadsheets to compare. The first one is the pre-tender estimate the others are compared with."
        lstFiles.SetBounds(140, 45, 280, 200)
        btnAdd.SetBounds(430, 45, 80, 25) : btnAdd.Text = "Add..."
        btnRemove.SetBounds(430, 75, 80, 25) : btnRemove.Text = "Remove"
        btnPrint.SetBounds(140, 260, 80, 25) : btnPrint.Text = "Print..."
        btnExcel.SetBounds(225, 260, 80, 25) : btnExcel.Text = "Excel..."
        btnCSV.SetBounds(310, 260, 80, 25) : btnCSV.Text = "CSV..."
        btnClose.SetBounds(430, 260, 80, 25) : btnClose.Text = "Close"
        btnClose.DialogResult = DialogResult.Cancel
        Me.CancelButton = btnClose
        Me.Controls.AddRange(New Control() {picbStep, lblFiles, lstFiles, btnAdd, btnRemove, btnPrint, btnExcel, btnCSV, btnClose})
        EnableOutputButtons()
    End Sub

    ''' <summary>
    ''' A comparison needs the estimate plus at least one other spreadsheet, so output stays off
    ''' until two files are listed. Every change to the list or its selection calls this again to
    ''' keep the buttons current.
    ''' </summary>
    Private Sub EnableOutputButtons()
        Dim boolEnable As Boolean = lstFiles.Items.Count > 1
        btnPrint.Enabled = boolEnable
        btnExcel.Enabled = boolEnable
        btnCSV.Enabled = boolEnable
        btnRemove.Enabled = lstFiles.SelectedIndex >= 0
        picbStep.Image = If(boolEnable, My.Resources.compare_wizard_step2, My.Resources.compare_wizard_step1)
    End Sub

    ''' <summary>
    ''' Several files can be added at once, and the list is re-checked afterwards so that adding the
    ''' second file turns on the output buttons.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        With OpenFileDialog1
            .Filter = "Cost Tracking Spreadsheets (*." & My.Settings.NBSCT_FILE_EXTENSION & ")|*." & My.Settings.NBSCT_FILE_EXTENSION
            .Multiselect = True
            .InitialDirectory = StartUpFilePath
            If .ShowDialog(Me) = DialogResult.OK Then
                For Each strFile As String In .FileNames
                    ' Only a path with the same text as one already listed is skipped, so a file
                    ' reached by a differently written path can appear twice.
                    If Not lstFiles.Items.Contains(strFile) Then lstFiles.Items.Add(strFile)
                Next
            End If
        End With
        EnableOutputButtons()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        ' The guard covers a click with nothing selected; after removal the selection changes and
        ' the Remove button is re-evaluated.
        If lstFiles.SelectedIndex >= 0 Then lstFiles.Items.RemoveAt(lstFiles.SelectedIndex)
        EnableOutputButtons()
    End Sub

    Private Sub lstFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstFiles.SelectedIndexChanged
        EnableOutputButtons()
    End Sub

    ''' <summary>
    ''' Returns every listed path, not just the highlighted one, in list order, so the first file
    ''' added remains the pre-tender estimate that BuildComparisonXML treats as key 0.
    ''' </summary>
    Private Function SelectedFiles() As List(Of String)
        Dim lstPaths As New List(Of String)
        For Each strFile As String In lstFiles.Items
            lstPaths.Add(strFile)
        Next
        Return lstPaths
    End Function

    ''' <summary>
    ''' The comparison is rebuilt from disk on each click, so it reflects the files as they are now,
    ''' and it is handed to the print manager's wizard.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        picbStep.Image = My.Resources.compare_wizard_step3_left
        Dim objPManager As New clsPrintManager(Me)
        objPManager.CompareTenderPrintWizard(BuildComparisonXML(SelectedFiles))
    End Sub

    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExcel.Click
        SaveComparison("Excel spreadsheet (*.xml)|*.xml", My.Resources.XSL_TenderComparisons)
    End Sub

    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCSV.Click
        SaveComparison("CSV (Comma delimited) (*.csv)|*.csv", My.Resources.XSL_TenderComparisonsCSV)
    End Sub

    ''' <summary>
    ''' Nothing is loaded or written if the user cancels the dialog. Any exception from loading the
    ''' spreadsheets, transforming or writing is reported as one general error message.
    ''' </summary>
    Private Sub SaveComparison(ByVal strFilter As String, ByVal strXSL As String)
        picbStep.Image = My.Resources.compare_wizard_step3_right
        With SaveFileDialog1
            .Filter = strFilter
            .InitialDirectory = StartUpFilePath
            If .ShowDialog(Me) = DialogResult.OK Then
                Try
                    ExportComparison(BuildComparisonXML(SelectedFiles), strXSL, .FileName)
                    MessageBox.Show("Data successfully exported.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show("There has been an error when exporting.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes the comparison through one of the comparison stylesheets, in code page 1252.
    ''' </summary>
    Friend Shared Sub ExportComparison(ByVal objXML As XmlDocument, ByVal strXSL As String, ByVal strFilePath As String)
        Dim xTran As New XslCompiledTransform
        Dim XSL As New XmlDocument
        XSL.LoadXml(strXSL)
        ' These settings turn off the stylesheet's document() function and embedded script, and
        ' the null resolver stops it from fetching external resources.
        xTran.Load(XSL, New XsltSettings(False, False), Nothing)
        ' The False argument overwrites an existing file instead of appending to it.
        Using objWriter As New IO.StreamWriter(strFilePath, False, System.Text.Encoding.GetEncoding(1252))
            xTran.Transform(objXML, Nothing, objWriter)
        End Using
    End Sub

    ''' <summary>
    ''' The comparison that arCompare prints and the stylesheets export: a Spreadsheet element for
    ''' each file (key 0 is the first, the pre-tender estimate) and a Construction element for each
    ''' contract item of the first file, with an Item for each file's price of it. "per" is the
    ''' difference from the estimate in percent; "color" is its sign.
    ''' </summary>
    Friend Shared Function BuildComparisonXML(ByVal lstFiles As List(Of String)) As XmlDocument
        ' Every file is fully loaded before any XML is built. Index 0 requires at least one path,
        ' which the button rule guarantees.
        Dim lstSheets As New List(Of CostTrackingSpreadSheet)
        For Each strFile As String In lstFiles
            lstSheets.Add(CostTrackingSpreadSheet.LoadFromDisk(strFile))
        Next
        Dim objBase As CostTrackingSpreadSheet = lstSheets(0)

        Dim objXML As New XmlDocument
        Dim xmlRoot As XmlElement = objXML.CreateElement("Comparison")
        objXML.AppendChild(xmlRoot)
        xmlRoot.SetAttribute("title", "Tender comparison - " & objBase.Title)
        xmlRoot.SetAttribute("currencySymbol", objBase.NBSCurrencyString)
        xmlRoot.SetAttribute("isSpecifierSpreadSheet", objBase.isSpecifierSpreadSheet.ToString)
        xmlRoot.SetAttribute("ps", CostTrackingSpreadSheet.ReturnFormatedNumberAsString(objBase.ProvisionalSumsContractCost))

        ' The estimate's tender sum is read once and reused for every sheet's percentage.
        Dim dblBaseSum As Double = objBase.ReturnTenderSum
        For i As Integer = 0 To lstSheets.Count - 1
            Dim xmlSheet As XmlElement = objXML.CreateElement("Spreadsheet")
            xmlSheet.SetAttribute("key", CStr(i))
            xmlSheet.SetAttribute("title", If(i = 0, "Pre-tender estimate", lstSheets(i).Title))
            xmlSheet.SetAttribute("contractSum", CostTrackingSpreadSheet.ReturnFormatedNumberAsString(lstSheets(i).ReturnTenderSum))
            ' Only the compared sheets get "per". For example, an estimate of 200000 and a tender
            ' of 210000 give (10000 / 200000) * 100 = 5, written as "5".
            If i > 0 Then xmlSheet.SetAttribute("per", PercentDifference(dblBaseSum, lstSheets(i).ReturnTenderSum))
            xmlRoot.AppendChild(xmlSheet)
        Next

        ' Rows come only from the estimate's items, so an item found only in a later sheet is not
        ' shown.
        For Each objCon As Construction In objBase.Constructions
            Dim xmlCon As XmlElement = objXML.CreateElement("Construction")
            xmlCon.SetAttribute("code", objCon.Index)
            xmlCon.SetAttribute("visKey", objCon.VisibleKey)
            xmlCon.SetAttribute("title", objCon.Title)
            Dim dblBase As Double
            For i As Integer = 0 To lstSheets.Count - 1
                ' Items are matched across sheets by their Index code, and a sheet lacking that
                ' code is priced at 0 for the row.
                Dim objOther As Construction = lstSheets(i).Constructions(objCon.Index)
                Dim dblPrice As Double = If(objOther Is Nothing, 0, objOther.AgreedCost)
                ' A sheet holds its provisional sums itself, not in its "PS" item.
                If objCon.Index = "PS" Then dblPrice = lstSheets(i).ProvisionalSumsContractCost
                ' Because the loop starts at the estimate, dblBase is set before any later sheet
                ' is compared with it.
                If i = 0 Then dblBase = dblPrice
                Dim xmlItem As XmlElement = objXML.CreateElement("Item")
                xmlItem.SetAttribute("key", CStr(i))
                xmlItem.SetAttribute("price", CostTrackingSpreadSheet.ReturnFormatedNumberAsString(dblPrice))
                If i > 0 Then
                    xmlItem.SetAttribute("per", PercentDifference(dblBase, dblPrice))
                    ' Math.Sign gives -1, 0 or 1. For example, a price of 90 against a base of 100
                    ' gives -1, and the stylesheets can use this to colour a lower price.
                    xmlItem.SetAttribute("color", CStr(Math.Sign(dblPrice - dblBase)))
                End If
                xmlCon.AppendChild(xmlItem)
            Next
            xmlRoot.AppendChild(xmlCon)
        Next
        Return objXML
    End Function

    ''' <summary>
    ''' A zero base would mean dividing by zero, so "n/a" is returned instead of a number.
    ''' </summary>
    Private Shared Function PercentDifference(ByVal dblBase As Double, ByVal dblValue As Double) As String
        If dblBase = 0 Then Return "n/a"
        ' The "0" format shows a whole percent. For example, a value of 950 against 1000 gives -50
        ' / 1000 * 100 = -5, written as "-5".
        Return Format((dblValue - dblBase) / dblBase * 100, "0")
    End Function

End Class
