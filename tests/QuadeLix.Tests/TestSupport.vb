''' <summary>
''' Drives forms without blocking.
''' </summary>
Friend Module FormDriver

    ''' <summary>
    ''' Runs action; every message box it opens is closed at once and its caption kept.
    ''' </summary>
    Public Function CloseMessageBoxes(ByVal action As Action) As List(Of String)
        Dim lstCaptions As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType.Name.Contains("MessageBox") AndAlso f.Visible Then
                                       lstCaptions.Add(f.Text)
                                       f.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Dispose()
        End Try
        Return lstCaptions
    End Function

    ''' <summary>
    ''' Pumps messages until done returns True, for at most ten seconds.
    ''' </summary>
    Public Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        Dim datEnd As Date = Now.AddSeconds(10)
        While Not done() AndAlso Now < datEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function

    Public Function Ctl(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    Public Sub CallPrivate(ByVal obj As Object, ByVal name As String, ByVal ParamArray args As Object())
        obj.GetType.GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(obj, args)
    End Sub

End Module
