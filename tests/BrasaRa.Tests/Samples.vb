Imports System.IO
Imports OpenMcdf
Imports SchedData
Imports System.Xml

''' <summary>
''' Schedule and prelims files made through SchedData's own clsFileAccessor, and a driver for the
''' modal windows the print wizard opens.
''' </summary>
Friend Module Samples

    ''' <summary>
    ''' A schedule of two headings with one construction each, built by SchedData from its XML on
    ''' a new compound file; bIncomplete leaves an "Insert Name" property in it.
    ''' </summary>
    Friend Function MakeSchedule(Optional ByVal bIncomplete As Boolean = False) As clsScheduleDocument
        Dim raw As New XmlDocument
        raw.LoadXml("<Outline>" &
            "<Heading ID='H10' Title='Groundworks' Code='10'><Construction ID='C1' Title='Walls' Number='1'>" &
            "<WorkItem ID='W1' Trade='Bricklayer' Title='Lay bricks'><Property ID='P1' Name='Colour' Value='Red' Hidden='False'/></WorkItem></Construction></Heading>" &
            "<Heading ID='H20' Title='Plumbing' Code='20'><Construction ID='C2' Title='Pipes' Number='2'>" &
            "<WorkItem ID='W2' Trade='Plumber' Title='Run pipes'><Property ID='P2' Name='" & If(bIncomplete, "Insert Name", "Size") & "' Value='15mm' Hidden='False'/></WorkItem></Construction></Heading>" &
            "<RefSpecRoot><Specification/></RefSpecRoot></Outline>")
        Return New clsScheduleDocument(NewFile(".sdl", "Schedules", "default"), raw)
    End Function

    Friend Function MakePrelims(Optional ByVal bIncomplete As Boolean = False) As clsPrelimDocument
        Dim raw As New XmlDocument
        raw.LoadXml("<Prelims><SectionHeading key='A10' title='Project particulars' chk='1'>" &
            "<Clause id='c1' key='A10/110' title='Site address' chk='1' disabled='0'><Frag type='T' value='" & If(bIncomplete, "Insert details", "The site") & "'/></Clause></SectionHeading>" &
            "<SectionHeading key='A20' title='Contract' chk='0'/></Prelims>")
        Return New clsPrelimDocument(NewFile(".plm", "Prelims"), raw)
    End Function

    ''' <summary>An empty compound file with the nested storages the document keeps its settings in.</summary>
    ''' <summary>
    ''' A new file name in a folder of this run's own: the file dialogs list that folder, and a
    ''' short listing keeps Mono's dialog from hanging on a button pressed while it still lists.
    ''' </summary>
    Friend Function NewPath(ByVal strExt As String) As String
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "BrasaRa.Tests." & Process.GetCurrentProcess().Id)
        Directory.CreateDirectory(strDir)
        Environment.CurrentDirectory = strDir
        Return Path.Combine(strDir, Guid.NewGuid().ToString("N") & strExt)
    End Function

    Private Function NewFile(ByVal strExt As String, ParamArray storages As String()) As String
        Dim strFile As String = NewPath(strExt)
        Using root As RootStorage = RootStorage.Create(strFile, OpenMcdf.Version.V3, StorageModeFlags.None)
            Dim stg As Storage = root
            For Each strName As String In storages
                stg = stg.CreateStorage(strName)
            Next
        End Using
        Return strFile
    End Function

    ''' <summary>
    ''' Runs body while a timer hands each newly shown form to onForm (posted, so that a modal
    ''' window it opens runs its own loop). After 30 seconds every open form is closed, so no
    ''' test can hang on a dialog. The progress window is left to the code that shows it.
    ''' </summary>
    Friend Sub WithForms(ByVal body As Action, ByVal onForm As Action(Of Form))
        OnUiThread(Sub() WithFormsHere(body, onForm))
    End Sub

    Private Sub WithFormsHere(ByVal body As Action, ByVal onForm As Action(Of Form))
        Dim seen As New HashSet(Of Form)
        Dim started As DateTime = DateTime.Now
        Dim failure As Exception = Nothing
        Dim t As New Timer With {.Interval = 150}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If (DateTime.Now - started).TotalSeconds > 30 Then
                        f.Close()
                    ElseIf f.Visible AndAlso Not TypeOf f Is MelreRix.frmProgressBar AndAlso seen.Add(f) Then
                        Dim frm As Form = f
                        frm.BeginInvoke(Sub()
                                            Try
                                                onForm(frm)
                                            Catch ex As Exception
                                                failure = If(failure, ex)
                                                For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                    open.Close()
                                                Next
                                            End Try
                                        End Sub)
                    End If
                Next
            End Sub
        t.Start()
        Try
            body()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New InvalidOperationException("A window's handling failed", failure)
    End Sub

    Private s_ui As Control
    Private ReadOnly s_uiLock As New Object()

    ''' <summary>
    ''' Runs the action on the one thread that makes every window of the tests (Mono's file
    ''' dialogs can hang when windows come from several threads) and rethrows what it throws.
    ''' </summary>
    Friend Sub OnUiThread(ByVal action As Action)
        SyncLock s_uiLock
            If s_ui Is Nothing Then
                Dim ready As New Threading.ManualResetEvent(False)
                Dim t As New Threading.Thread(
                    Sub()
                        s_ui = New Control()
                        s_ui.CreateControl()
                        ready.Set()
                        Application.Run()
                    End Sub)
                t.IsBackground = True
                t.SetApartmentState(Threading.ApartmentState.STA)
                t.Start()
                ready.WaitOne()
            End If
        End SyncLock
        If Not s_ui.InvokeRequired Then
            action()
            Return
        End If
        Dim failure As Exception = Nothing
        s_ui.Invoke(New MethodInvoker(
            Sub()
                Try
                    action()
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub))
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>The message text of a Mono message box form ("" for other forms).</summary>
    Friend Function MessageText(ByVal f As Form) As String
        Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(fld Is Nothing, "", CStr(fld.GetValue(f)))
    End Function

    ''' <summary>Clicks the button of a form whose text is one of the given captions.</summary>
    Friend Sub ClickButton(ByVal f As Form, ParamArray captions As String())
        For Each c As Control In AllControls(f)
            If TypeOf c Is Button AndAlso captions.Contains(c.Text.Replace("&", "")) Then
                DirectCast(c, Button).PerformClick()
                Return
            End If
        Next
        f.Close()
    End Sub

    Friend Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Dim result As New List(Of Control)
        For Each c As Control In parent.Controls
            result.Add(c)
            result.AddRange(AllControls(c))
        Next
        Return result
    End Function

    Friend Function PrivateField(ByVal obj As Object, ByVal name As String) As Object
        Return obj.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(obj)
    End Function

End Module

''' <summary>Answers the standard dialogs: file dialogs take a path, message boxes a button.</summary>
Friend Module Dialogs

    Friend Function IsFileDialog(ByVal f As Form) As Boolean
        Return f.GetType().FullName.Contains("CommonDialog+DialogForm")
    End Function

    ''' <summary>Types the path in the file name box (unless Nothing, keeping the one offered) and presses Save/Open.</summary>
    Friend Sub ChooseFile(ByVal f As Form, ByVal strPath As String)
        ' Mono's dialog lists the folder on a worker thread; pressing a button before the listing
        ' is done can leave the dialog hanging, so give it time first.
        Settle()
        If strPath IsNot Nothing Then
            For Each c As Control In AllControls(f)
                ' The file type list is set to the type naming the file's extension alone (Mono's
                ' dialog does not return on a typed name while a several-extension type is chosen);
                ' the file name box takes the path.
                Dim cbo As ComboBox = TryCast(c, ComboBox)
                If cbo Is Nothing OrElse Not cbo.Visible Then Continue For
                If cbo.GetType() Is GetType(ComboBox) AndAlso cbo.DropDownStyle = ComboBoxStyle.DropDownList Then
                    For i As Integer = 0 To cbo.Items.Count - 1
                        If cbo.Items(i).ToString().Contains("*" & Path.GetExtension(strPath) & ")") Then cbo.SelectedIndex = i
                    Next
                ElseIf cbo.DropDownStyle = ComboBoxStyle.DropDown Then
                    cbo.Text = strPath
                End If
            Next
            Settle()
        End If
        DirectCast(f.AcceptButton, Button).PerformClick()
    End Sub

    Private Sub Settle()
        Dim until As DateTime = DateTime.Now.AddMilliseconds(1000)
        While DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Module
