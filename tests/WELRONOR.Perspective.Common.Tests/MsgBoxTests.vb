Imports WELRONOR.Perspective.Common
Imports Xunit

Public Class MsgBoxTests

    ' Runs action on the open message box once ShowDialog is pumping, so no test blocks.
    Private Shared Function ShowAndDrive(action As Action(Of frmQUAVOVEXMsgBox), show As Func(Of DialogResult)) As DialogResult
        ' The tick runs on the UI thread while ShowDialog's modal loop pumps messages, so the box
        ' can be driven from inside show() without another thread.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   Dim box = TryCast(f, frmQUAVOVEXMsgBox)
                                   If box IsNot Nothing AndAlso box.Visible Then
                                       ' Stopping the timer first means the action runs only once,
                                       ' even if it takes longer than a tick.
                                       t.Stop()
                                       action(box)
                                       ' If the action left the box open, closing it here lets
                                       ' ShowDialog return, so the test cannot hang.
                                       If box.Visible Then box.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            Return show()
        Finally
            ' Disposing in the Finally stops the timer even when show throws.
            t.Dispose()
        End Try
    End Function

    Private Shared Function Ctl(Of T As Control)(box As Form, name As String) As T
        ' Find searches nested containers too and the first match is taken. A name that is not
        ' found throws, which fails the test.
        Return DirectCast(box.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub YesNoWithAcceptAndDontShowAgain_ReturnsYesAndSetsTheFlags()
        Dim dontShow As Boolean = False
        Dim accepted As Boolean = False
        ' This starts as True so that the False asserted later can only come from reading the
        ' button.
        Dim okEnabledBefore As Boolean = True
        Dim texts As String = ""
        Dim res = ShowAndDrive(Sub(box)
                                   Dim yes = Ctl(Of Button)(box, "btnYesOK")
                                   okEnabledBefore = yes.Enabled
                                   texts = yes.Text & "/" & Ctl(Of Button)(box, "btnNoCancel").Text
                                   ' Checking the accept box must enable btnYesOK, since
                                   ' PerformClick does nothing on a disabled button and the result
                                   ' is asserted as Yes. dontShow and accepted are passed ByRef
                                   ' and come back set from the two checkboxes.
                                   Ctl(Of CheckBox)(box, "chkAcceptMessage").Checked = True
                                   Ctl(Of CheckBox)(box, "chkDontShowAgain").Checked = True
                                   yes.PerformClick()
                               End Sub,
                               Function() frmQUAVOVEXMsgBox.QUAVOVEXMsgBox("Go on?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "T", "", Nothing,
                                                                            True, dontShow, False, "", True, "I agree", accepted))
        ' With the accept option on, the Yes button starts disabled. The YesNo style labels the
        ' btnYesOK and btnNoCancel buttons "Yes" and "No".
        Assert.False(okEnabledBefore)
        Assert.Equal("Yes/No", texts)
        Assert.Equal(DialogResult.Yes, res)
        Assert.True(dontShow)
        Assert.True(accepted)
    End Sub

    <Fact>
    Public Sub YesNoCancelAndOkCancel_ButtonsGiveTheirAnswers()
        ' Under YesNoCancel, btnCancel answers Cancel and btnNoCancel answers No. Under OkCancel,
        ' btnYesOK answers OK.
        Dim res = ShowAndDrive(Sub(box) Ctl(Of Button)(box, "btnCancel").PerformClick(),
                               Function() frmQUAVOVEXMsgBox.QUAVOVEXMsgBox("Save?", MsgBoxStyle.YesNoCancel))
        Assert.Equal(DialogResult.Cancel, res)
        res = ShowAndDrive(Sub(box) Ctl(Of Button)(box, "btnNoCancel").PerformClick(),
                           Function() frmQUAVOVEXMsgBox.QUAVOVEXMsgBox("Save?", MsgBoxStyle.YesNoCancel))
        Assert.Equal(DialogResult.No, res)
        res = ShowAndDrive(Sub(box) Ctl(Of Button)(box, "btnYesOK").PerformClick(),
                           Function() frmQUAVOVEXMsgBox.QUAVOVEXMsgBox("Sure?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation))
        Assert.Equal(DialogResult.OK, res)
    End Sub

    <Fact>
    Public Sub Links_FillUpToFiveSlotsAndTheFormShrinksWithoutThem()
        ' links(5) holds six entries, one more than the five label slots, so "Link 5" is never
        ' shown.
        Dim links(5) As frmQUAVOVEXMsgBox.sttLinkInfo
        For i As Integer = 0 To 5
            links(i) = New frmQUAVOVEXMsgBox.sttLinkInfo("Link " & i, "http://127.0.0.1/" & i, frmQUAVOVEXMsgBox.LinkTypes.Url)
        Next
        Using withLinks As New frmQUAVOVEXMsgBox("Message", MsgBoxStyle.OkOnly, "T", "Extra text", links)
            Using plain As New frmQUAVOVEXMsgBox("Message")
                For i As Integer = 1 To 5
                    Dim lbl = Ctl(Of LinkLabel)(withLinks, "LinkLabel" & i)
                    ' LinkLabel1 to LinkLabel5 show links 0 to 4 in order and each carries a Tag.
                    ' On a box built without links, every Tag stays Nothing.
                    Assert.Equal("Link " & (i - 1), lbl.Text)
                    Assert.NotNull(lbl.Tag)
                    Assert.Null(Ctl(Of LinkLabel)(plain, "LinkLabel" & i).Tag)
                Next
                Assert.Equal("Extra text", Ctl(Of Label)(withLinks, "txtExtraMessage").Text)
                ' The box without links or extra text is shorter than the one with them, and it
                ' still gets an icon.
                Assert.True(plain.Height < withLinks.Height)
                Assert.NotNull(plain.Icon)
            End Using
        End Using
    End Sub

End Class
