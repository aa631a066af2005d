''' <summary>
''' Answers the modal dialogs a job opens: while the job runs, a timer hands each newly opened
''' form to the test's answer, and closes any form still open after the time limit so that no
''' test can hang. Texts of every dialog seen are kept for the assertions.
''' </summary>
Friend Class Modal
    Friend ReadOnly Seen As New List(Of String)
    Private ReadOnly m_colAnswered As New HashSet(Of Form)
    Private ReadOnly m_colSettling As New HashSet(Of Form)

    Friend Sub Run(ByVal job As Action, ByVal answer As Action(Of Form), Optional ByVal nSeconds As Integer = 20)
        Dim datLimit As Date = Date.Now.AddSeconds(nSeconds)
        Dim objTimer As New Timer With {.Interval = 150}
        Dim colOpenAtStart As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        AddHandler objTimer.Tick, Sub()
                                      For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                          If colOpenAtStart.Contains(f) OrElse Not f.Visible Then Continue For
                                          If Date.Now > datLimit Then Seen.Add("closed at time limit: " & f.Text) : f.Close() : Continue For
                                          ' A form is answered on the tick after it is first seen, once it has settled.
                                          If m_colSettling.Add(f) Then Continue For
                                          If m_colAnswered.Add(f) Then
                                              Seen.Add(f.Text & ": " & AllText(f) & DrawnText(f))
                                              If answer IsNot Nothing Then answer(f)
                                          End If
                                      Next
                                  End Sub
        objTimer.Start()
        Try
            job()
        Finally
            objTimer.Stop()
            objTimer.Dispose()
        End Try
    End Sub

    Friend Shared Function AllText(ByVal c As Control) As String
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Control In c.Controls
            If ch.Text <> "" Then sb.Append(ch.Text).Append(" | ")
            sb.Append(AllText(ch))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>Mono's message box draws its text: it is read from the form's own string fields.</summary>
    Private Shared Function DrawnText(ByVal f As Form) As String
        If f.GetType().Name <> "MessageBoxForm" Then Return ""
        Return String.Join(" | ", f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f))))
    End Function

    Friend Shared Function Find(Of T As Control)(ByVal c As Control, ByVal strName As String) As T
        Return CType(c.Controls.Find(strName, True).FirstOrDefault(), T)
    End Function

    ''' <summary>Clicks the first button whose text (without the accelerator) is strText.</summary>
    Friend Shared Sub Click(ByVal c As Control, ByVal strText As String)
        For Each ch As Control In c.Controls
            If TypeOf ch Is Button AndAlso ch.Text.Replace("&", "") = strText Then CType(ch, Button).PerformClick() : Return
            If ch.HasChildren Then Click(ch, strText)
        Next
    End Sub

    ''' <summary>Answers a file dialog (Mono's own form) with a full path.</summary>
    Friend Shared Sub ChooseFile(ByVal f As Form, ByVal strPath As String)
        Dim cboName As ComboBox = f.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).Last()
        cboName.Text = strPath
        Click(f, If(AllText(f).Contains("Save |"), "Save", "Open"))
    End Sub
End Class
