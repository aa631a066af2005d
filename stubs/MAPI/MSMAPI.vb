' Stand-in for the Simple MAPI mail controls (MSMAPI32.OCX), a Windows-only host that no registry
' serves. No mail client is started: Send keeps each composed message (recipients, subject, text
' and attachments) as a text file in the outbox folder, the MAPI_OUTBOX environment variable or
' %TEMP%\MAPIOutbox, with a copy of each attached file beside it. Only the members the parts call.
Imports System.IO
Imports System.Text

Namespace Global.MSMAPI

    Public Enum AttachTypeConstants
        mapData = 0
        mapEOLE = 1
        mapSOLE = 2
    End Enum

    Public Class MAPISessionClass
        Private Shared s_intLastSession As Integer

        Public Property SessionID As Integer

        Public Sub SignOn()
            s_intLastSession += 1
            SessionID = s_intLastSession
        End Sub

        Public Sub SignOff()
            SessionID = 0
        End Sub
    End Class

    Public Class MAPIMessagesClass
        Private m_colAttachments As New List(Of String)

        Public Property SessionID As Integer
        Public Property MsgSubject As String = ""
        Public Property MsgNoteText As String = ""
        Public Property RecipDisplayName As String = ""
        Public Property RecipAddress As String = ""
        Public Property AttachmentType As AttachTypeConstants
        Public Property AttachmentIndex As Integer
        Public Property AttachmentPosition As Integer

        Public Property AttachmentPathName As String
            Get
                If AttachmentIndex < m_colAttachments.Count Then Return m_colAttachments(AttachmentIndex)
                Return ""
            End Get
            Set(ByVal value As String)
                While m_colAttachments.Count <= AttachmentIndex
                    m_colAttachments.Add("")
                End While
                m_colAttachments(AttachmentIndex) = value
            End Set
        End Property

        Private Shared ReadOnly Property OutboxFolder As String
            Get
                Dim strFolder As String = Environment.GetEnvironmentVariable("MAPI_OUTBOX")
                If String.IsNullOrEmpty(strFolder) Then strFolder = Path.Combine(Path.GetTempPath(), "MAPIOutbox")
                Return strFolder
            End Get
        End Property

        ''' <summary>Starts a new message in the compose buffer.</summary>
        Public Sub Compose()
            MsgSubject = "" : MsgNoteText = "" : RecipDisplayName = "" : RecipAddress = ""
            AttachmentIndex = 0 : AttachmentPosition = 0
            m_colAttachments.Clear()
        End Sub

        ''' <summary>Writes the composed message to the outbox; vDialog is recorded, no dialog is shown.</summary>
        Public Sub Send(Optional ByVal vDialog As Object = False)
            If SessionID = 0 Then Throw New InvalidOperationException("Not logged on to a MAPI session")
            Directory.CreateDirectory(OutboxFolder)
            Dim strName As String = "message_" & DateTime.Now.ToString("yyyyMMdd_HHmmss_fffffff")
            Dim sb As New StringBuilder()
            sb.AppendLine("To: " & RecipDisplayName & If(RecipAddress <> "", " <" & RecipAddress & ">", ""))
            sb.AppendLine("Subject: " & MsgSubject)
            sb.AppendLine("Dialog: " & CBool(vDialog).ToString())
            For Each strPath As String In m_colAttachments
                If strPath = "" Then Continue For
                sb.AppendLine("Attachment: " & strPath)
                If File.Exists(strPath) Then
                    Dim strCopies As String = Path.Combine(OutboxFolder, strName)
                    Directory.CreateDirectory(strCopies)
                    File.Copy(strPath, Path.Combine(strCopies, Path.GetFileName(strPath)), True)
                End If
            Next
            sb.AppendLine()
            sb.Append(MsgNoteText)
            File.WriteAllText(Path.Combine(OutboxFolder, strName & ".txt"), sb.ToString())
        End Sub
    End Class

End Namespace
