' Stand-in for the form controls that host the Simple MAPI ActiveX objects (see MSMAPI.vb). They
' are invisible at run time, as the ActiveX ones are, and hand each call to the MSMAPI classes.
Imports System.ComponentModel

Namespace Global.AxMSMAPI

    Public Class AxMAPISession
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_objSession As New MSMAPI.MAPISessionClass

        Public Sub New()
            Visible = False
        End Sub

        ''' <summary>
        ''' The designer-saved state is only stored here and never applied, unlike AxHost.OcxState,
        ''' which loads the ActiveX control's persisted properties from it.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState As AxHost.State

        Public Property SessionID As Integer
            Get
                Return m_objSession.SessionID
            End Get
            Set(ByVal value As Integer)
                m_objSession.SessionID = value
            End Set
        End Property

        Public Sub SignOn()
            m_objSession.SignOn()
        End Sub

        Public Sub SignOff()
            m_objSession.SignOff()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class AxMAPIMessages
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_objMessages As New MSMAPI.MAPIMessagesClass

        Public Sub New()
            Visible = False
        End Sub

        ''' <summary>
        ''' As in AxMAPISession, this state is kept but never applied to the wrapped messages
        ''' object, unlike AxHost.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState As AxHost.State

        Public Property SessionID As Integer
            Get
                Return m_objMessages.SessionID
            End Get
            Set(ByVal value As Integer)
                m_objMessages.SessionID = value
            End Set
        End Property

        Public Property MsgSubject As String
            Get
                Return m_objMessages.MsgSubject
            End Get
            Set(ByVal value As String)
                m_objMessages.MsgSubject = value
            End Set
        End Property

        Public Property MsgNoteText As String
            Get
                Return m_objMessages.MsgNoteText
            End Get
            Set(ByVal value As String)
                m_objMessages.MsgNoteText = value
            End Set
        End Property

        Public Property RecipDisplayName As String
            Get
                Return m_objMessages.RecipDisplayName
            End Get
            Set(ByVal value As String)
                m_objMessages.RecipDisplayName = value
            End Set
        End Property

        Public Property RecipAddress As String
            Get
                Return m_objMessages.RecipAddress
            End Get
            Set(ByVal value As String)
                m_objMessages.RecipAddress = value
            End Set
        End Property

        Public Property AttachmentType As MSMAPI.AttachTypeConstants
            Get
                Return m_objMessages.AttachmentType
            End Get
            Set(ByVal value As MSMAPI.AttachTypeConstants)
                m_objMessages.AttachmentType = value
            End Set
        End Property

        Public Property AttachmentIndex As Integer
            Get
                Return m_objMessages.AttachmentIndex
            End Get
            Set(ByVal value As Integer)
                m_objMessages.AttachmentIndex = value
            End Set
        End Property

        Public Property AttachmentPosition As Integer
            Get
                Return m_objMessages.AttachmentPosition
            End Get
            Set(ByVal value As Integer)
                m_objMessages.AttachmentPosition = value
            End Set
        End Property

        Public Property AttachmentPathName As String
            Get
                Return m_objMessages.AttachmentPathName
            End Get
            Set(ByVal value As String)
                m_objMessages.AttachmentPathName = value
            End Set
        End Property

        Public Sub Compose()
            m_objMessages.Compose()
        End Sub

        Public Sub Send(Optional ByVal vDialog As Object = False)
            m_objMessages.Send(vDialog)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
