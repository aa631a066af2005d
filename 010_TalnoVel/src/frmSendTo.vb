' Lets the user pick an attachment format with two radio buttons and sends a given file as an
' email attachment through MAPI controls. ShowEmail signs on a MAPI session and hands its session
' ID to the message control. It then composes a message with the file name as subject and a body
' naming the file, and sends it. The session is signed off in Finally whenever a session ID was
' set, even if a step failed.
Imports System.IO

Public Class frmSendTo

    Private Sub frmSendTo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Settings.NBSCT_APPLICATION_TITLE
    End Sub

    ReadOnly Property AttachSpreadsheetFile()
        Get
            ' Declared without a type, so it returns Object; the value is True when the
            ' spreadsheet format button is checked.
            AttachSpreadsheetFile = Me.radFormat_Spread.Checked
        End Get
    End Property

    ReadOnly Property AttachCSVFile()
        Get
            AttachCSVFile = Me.radFormat_CSV.Checked
        End Get
    End Property

    Friend Sub ShowEmail(ByVal objAttachment As FileInfo)
        ' A Nothing attachment makes the call do nothing, with no message to the user.
        If objAttachment IsNot Nothing Then
            Dim strBody As String

            Try
                'Setup mail session
                Me.MAPISession1.SignOn()
                ' The message control acts inside the signed-on session, so the ID must be copied
                ' before Compose is called.
                Me.MAPIMessages1.SessionID = Me.MAPISession1.SessionID

                'Build formatted message text
                strBody = "Attached is the document """ & objAttachment.Name & """." & vbNewLine & vbNewLine
                strBody = strBody & "This spreadsheet can be viewed and edited using the software QUAVOVEX Perspective." & _
                    vbNewLine & vbNewLine
                strBody = strBody & "If you don't already have QUAVOVEX Perspective, you can download the free Project Edition now to view " & _
                    "and print these documents and many other file types. For more information see " & "http://www.vendor.example/viewer/project"


                'Call mail client
                With Me.MAPIMessages1
                    .Compose()
                    .MsgSubject = objAttachment.Name
                    .MsgNoteText = strBody
                    .AttachmentPathName = objAttachment.FullName
                    ' Passing True shows the mail client's own dialog, so the user can edit or
                    ' cancel before anything is sent.
                    .Send(True)
                End With
            Catch ex As Exception
                ' A user cancel surfaces as an exception with exactly this message and is ignored;
                ' any other failure shows a generic error box.
                If ex.Message <> "User cancelled process" Then
                    MessageBox.Show("Unable to generate email message",
                        My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Finally
                'Close mail session
                If Me.MAPISession1.SessionID <> 0 Then
                    Me.MAPISession1.SignOff()
                End If
            End Try
        End If
    End Sub

End Class
