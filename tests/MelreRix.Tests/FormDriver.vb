''' <summary>
''' Drives the part's modal dialogs from a timer so that no test blocks on ShowDialog.
''' </summary>
Friend Module FormDriver

    ''' <summary>
    ''' Runs action; on each tick, handle gets every open form and returns True once it has dealt
    ''' with it. Any form still open after ten seconds is closed.
    ''' </summary>
    Public Sub WhileShowing(ByVal handle As Func(Of Form, Boolean), ByVal action As Action)
        Dim datEnd As Date = Now.AddSeconds(10)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Visible Then Continue For
                                   If Now > datEnd OrElse handle(f) Then Exit For
                               Next
                               If Now > datEnd Then
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       f.Close()
                                   Next
                               End If
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Dispose()
        End Try
    End Sub

    Public Function Find(Of T As Control)(ByVal objParent As Control, ByVal strName As String) As T
        Return CType(objParent.Controls.Find(strName, True)(0), T)
    End Function

    ''' <summary>
    ''' Closes every message box the part opens, as a user pressing OK would.
    ''' </summary>
    Public Function CloseMessageBoxes(ByVal f As Form) As Boolean
        If f.GetType.Name.Contains("MessageBox") Then
            f.Close()
            Return True
        End If
        Return False
    End Function

End Module
