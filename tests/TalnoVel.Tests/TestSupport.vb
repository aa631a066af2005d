Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports TalnoVel

''' <summary>
''' Answers every modal form the code under test opens, from a timer: a form with a registered
''' answer is filled and closed with OK; any other (message boxes) is closed with MessageAnswer.
''' The type name and caption of each one is kept. A test never blocks.
''' </summary>
Friend NotInheritable Class Dialogs
    Implements IDisposable

    Private ReadOnly m_tmr As New Timer With {.Interval = 50}
    Private ReadOnly m_done As New HashSet(Of Form)
    Private ReadOnly m_answers As New Dictionary(Of Type, Action(Of Form))
    Public ReadOnly Shown As New List(Of String)
    Public MessageAnswer As DialogResult = DialogResult.Yes

    Public Sub New()
        AddHandler m_tmr.Tick, AddressOf Answer
        m_tmr.Start()
    End Sub

    ''' <summary>
    ''' Answers forms of type T: fillIn sets their fields, then okButton (if given) is pressed
    ''' once the timer tick is over (the form closes itself), else the form is closed with OK.
    ''' </summary>
    Public Function Fill(Of T As Form)(ByVal fillIn As Action(Of T), Optional ByVal okButton As Func(Of T, Button) = Nothing) As Dialogs
        m_answers(GetType(T)) = Sub(f)
                                    fillIn(DirectCast(f, T))
                                    If okButton Is Nothing Then
                                        f.DialogResult = DialogResult.OK
                                    Else
                                        f.BeginInvoke(New MethodInvoker(AddressOf okButton(DirectCast(f, T)).PerformClick))
                                    End If
                                End Sub
        Return Me
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not frm.Modal OrElse Not frm.Visible OrElse m_done.Contains(frm) Then Continue For
            m_done.Add(frm)
            ' A message box keeps its text in a field of its own rather than in a control.
            Dim strText As String = String.Join(" ", frm.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic) _
                .Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(frm))))
            Shown.Add(frm.GetType().Name & ": " & frm.Text & If(strText.Trim = "", "", " | " & strText.Trim))
            Dim objAnswer As Action(Of Form) = Nothing
            If m_answers.TryGetValue(frm.GetType(), objAnswer) Then
                Try
                    objAnswer(frm)
                Catch ex As Exception
                    Shown.Add(ex.ToString())
                    frm.DialogResult = DialogResult.Cancel
                End Try
            Else
                frm.DialogResult = MessageAnswer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tmr.Stop()
        m_tmr.Dispose()
    End Sub
End Class

''' <summary>
''' The program's main control and its managers, created as frmMain creates them (behind the
''' licence check), with a spreadsheet file to work on.
''' </summary>
Friend Class Program
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "ct" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Host As New Form
    Public ReadOnly Main As New ucMain
    Public ReadOnly Titles As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Host.Controls.Add(Main)
        Main.RunMode = NBSCTShared.CTRunMode.CostTracking
        Main.ParentWindow = Host
        AddHandler Main.ChangeTitleBar, Sub(s) Titles.Add(s)
    End Sub

    ReadOnly Property Manager As SpreadSheetManager
        Get
            Return CType(Member(Main, "m_objSpreadSheetManager"), SpreadSheetManager)
        End Get
    End Property

    ''' <summary>The spreadsheet model the manager is editing.</summary>
    ReadOnly Property Sheet As CostTrackingSpreadSheet
        Get
            Return CType(Member(Manager, "m_objSchedule"), CostTrackingSpreadSheet)
        End Get
    End Property

    ''' <summary>Saves the sheet in the folder and opens it, as File > Open does.</summary>
    Public Function Open(ByVal objSheet As CostTrackingSpreadSheet, Optional ByVal strName As String = "Job.sdlx") As String
        Dim strFile As String = Path.Combine(Folder, strName)
        CostTrackingSpreadSheet.SaveToDisk(objSheet, strFile)
        Main.OpenSpreadSheet(strFile)
        Return strFile
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Dispose()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

Friend Module Support

    ''' <summary>A private field or property (WithEvents fields are properties in VB).</summary>
    Public Function Member(ByVal obj As Object, ByVal strName As String) As Object
        Const FLAGS As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim objProp As PropertyInfo = obj.GetType().GetProperty(strName, FLAGS)
        If objProp IsNot Nothing Then Return objProp.GetValue(obj, Nothing)
        Return obj.GetType().GetField(strName, FLAGS).GetValue(obj)
    End Function

    ''' <summary>Runs a private method of the program.</summary>
    Public Function Run(ByVal obj As Object, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        Dim objMethod As MethodInfo = obj.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public) _
            .First(Function(m) m.Name = strName AndAlso m.GetParameters().Length = args.Length)
        Return objMethod.Invoke(obj, args)
    End Function

    Public Function NewConstruction(ByVal strIndex As String, ByVal strTitle As String, ByVal dblCost As Double, Optional ByVal strCode As String = "") As Construction
        Return New Construction With {.Index = strIndex, .Title = strTitle, .AgreedCost = dblCost, .VisibleKey = strCode}
    End Function

    ''' <summary>
    ''' A specifier sheet: prelims 1,000, provisional sums 500 and two contract items, 2,000 and
    ''' 3,000; with intPeriods progress periods, the items half done in each period in turn.
    ''' </summary>
    Public Function SampleSheet(Optional ByVal intPeriods As Integer = 0) As CostTrackingSpreadSheet
        Dim objSheet As New CostTrackingSpreadSheet With {.Title = "Job", .isSpecifierSpreadSheet = True, .ProvisionalSumsContractCost = 500}
        objSheet.Constructions.Add(NewConstruction("00", "Prelims", 1000))
        objSheet.Constructions.Add(NewConstruction("PS", "Provisional Sums", 0))
        objSheet.Constructions.Add(NewConstruction("1", "Walls", 2000, "F10"))
        objSheet.Constructions.Add(NewConstruction("2", "Roof", 3000, "H60"))
        For i As Integer = 1 To intPeriods
            objSheet.ProgressPeriods.Add(New ProgressPeriod With {.Index = CStr(i), .Title = "Month " & i})
            objSheet.SetItemCostToDate(SchedulerPriceableItemType.Construction, "1", CStr(i), 1000 * i)
            objSheet.SetItemCostToDate(SchedulerPriceableItemType.Construction, "2", CStr(i), 1500 * i)
        Next
        Return objSheet
    End Function

    ''' <summary>The main table the spreadsheet screen shows, from the program's own stylesheet.</summary>
    Public Function MainTable(ByVal objSheet As CostTrackingSpreadSheet, ByVal strFilter As String) As Xml.XmlDocument
        Dim xmlDoc As Xml.XmlDocument = objSheet.ReturnXML
        xmlDoc.DocumentElement.SetAttribute("currencySymbol", objSheet.NBSCurrencyString)
        xmlDoc.DocumentElement.SetAttribute("filterBy", strFilter)
        Dim xTran As New Xml.Xsl.XslCompiledTransform
        Dim xsl As New Xml.XmlDocument
        xsl.LoadXml(TalnoVel.My.Resources.XSL_QUAVOVEXCosting)
        xTran.Load(xsl)
        Dim xmlOut As New Xml.XmlDocument
        Using objWriter As Xml.XmlWriter = xmlOut.CreateNavigator().AppendChild()
            xTran.Transform(xmlDoc, Nothing, objWriter)
        End Using
        Return xmlOut
    End Function

End Module

Friend Module MoreSupport

    Public Sub SetMember(ByVal obj As Object, ByVal strName As String, ByVal value As Object)
        obj.GetType().GetField(strName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(obj, value)
    End Sub

    ''' <summary>
    ''' Runs an edit whose last step redraws the page in the browser. Under Mono the browser has no
    ''' document, so that redraw fails with a NullReferenceException once the model is changed.
    ''' </summary>
    Public Sub AfterRedraw(ByVal edit As Action)
        Try
            edit()
        Catch ex As NullReferenceException When ex.StackTrace.Contains("LoadAndDisplayModelFromObject")
        End Try
    End Sub

    ''' <summary>Pumps messages until done returns True, for at most ten seconds.</summary>
    Public Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        Dim datEnd As Date = Now.AddSeconds(10)
        While Not done() AndAlso Now < datEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function

End Module
