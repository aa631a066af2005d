' Sends one email through MAPI: the caller sets subject, body and recipient, adds attachment
' paths, then calls SendEmail, which signs on, composes and sends the message, and signs off
' again. The session and messages objects are either created here or taken from ActiveX controls
' already on a form. They are held as Object so both kinds can be used, with calls on them
' resolved at run time.
Imports System.IO

Public Class clsEmail

#Region " Member variables "
    Private m_MAPISession As Object
    Private m_MAPIMessages As Object
    Private m_strSubject As String
    Private m_strMessage As String
    Private m_strRecipDisplayName As String
    Private m_strRecipAddress As String
    ''' <summary>
    ''' One-based collection of file paths, in the order they will be attached.
    ''' </summary>
    Private m_colAttachments As Microsoft.VisualBasic.Collection
#End Region

#Region " Properties "
    Public Property Subject() As String
        Get
            Return m_strSubject
        End Get
        Set(ByVal strSubject As String)
            m_strSubject = strSubject
        End Set
    End Property

    Public Property Message() As String
        Get
            Return m_strMessage
        End Get
        Set(ByVal strMessage As String)
            m_strMessage = strMessage
        End Set
    End Property

    Public Property RecipDisplayName() As String
        Get
            Return m_strRecipDisplayName
        End Get
        Set(ByVal strRecipDisplayName As String)
            m_strRecipDisplayName = strRecipDisplayName
        End Set
    End Property

    Public Property RecipAddress() As String
        Get
            Return m_strRecipAddress
        End Get
        Set(ByVal strRecipAddress As String)
            m_strRecipAddress = strRecipAddress
        End Set
    End Property
#End Region

#Region " Public methods "
    ''' <summary>
    ''' Adds the path only if the file exists at call time, returning False otherwise; the same path
    ''' can be added more than once.
    ''' </summary>
    Public Function AddAttachment(ByVal strPath As String) As Boolean
        If File.Exists(strPath) Then
            m_colAttachments.Add(strPath)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sign-on must come first because it hands the session ID to the messages object; recipient
    ''' fields are set only when non-empty.
    ''' </summary>
    Public Sub SendEmail()
        Try
            Dim i As Integer

            MAPILogOn()

            With m_MAPIMessages
                .Compose()
                .MsgSubject() = m_strSubject
                .MsgNoteText() = m_strMessage
                If m_strRecipDisplayName <> "" Then .RecipDisplayName() = m_strRecipDisplayName
                If m_strRecipAddress <> "" Then .RecipAddress() = m_strRecipAddress
                ' The collection is one-based but MAPI attachment indexes start at zero, hence i -
                ' 1: two attachments get index and position 0 and 1.
                For i = 1 To m_colAttachments.Count
                    .AttachmentType() = MSMAPI.AttachTypeConstants.mapData
                    .AttachmentIndex() = i - 1
                    .AttachmentPosition() = i - 1
                    .AttachmentPathName() = m_colAttachments(i)
                Next i
                .Send(True)
            End With

            MAPILogOff()

        Catch ex As Exception
            ' Signs off on failure as well, then rethrows so the caller still sees the error.
            MAPILogOff()
            Throw
        End Try

        Finalize()

    End Sub

    ''' <summary>
    ''' Creates its own MAPI session and messages objects, with an empty attachment list.
    ''' </summary>
    Public Sub New()
        ' new instance of MAPI object to allow email
        m_MAPISession = New MSMAPI.MAPISessionClass
        m_MAPIMessages = New MSMAPI.MAPIMessagesClass
        m_colAttachments = New Collection
    End Sub

    ''' <summary>
    ''' Uses the form's controls instead of new objects; only the references are stored.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub New(ByRef objSession As AxMSMAPI.AxMAPISession, ByRef objMessages As AxMSMAPI.AxMAPIMessages)
        ' We may be using a form with MAPI API in use, so pass that instance to this object
        m_MAPISession = objSession
        m_MAPIMessages = objMessages
        m_colAttachments = New Collection
    End Sub
#End Region

#Region " Private methods "
    ''' <summary>
    ''' Copies the new session ID onto the messages object so Compose and Send run in this session.
    ''' </summary>
    Private Sub MAPILogOn()
        With m_MAPISession
            .SignOn()
            m_MAPIMessages.SessionID() = .SessionID
        End With
    End Sub

    Private Sub MAPILogOff()
        m_MAPISession.SignOff()
    End Sub
#End Region

End Class
