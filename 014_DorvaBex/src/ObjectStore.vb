''' <summary>
''' A file kept inside the specification (the ObjectStore table): its content, reference, title and original file name.
''' </summary>
Public Class ObjectStore
    Inherits QUAVOVEXSpecObject

#Region "Members"

    ''' <summary>
    ''' The ID is the record's identity: EntityKey, Equals and GetHashCode all read it, so changing
    ''' it on an object already in the cache leaves it filed under its old key.
    ''' </summary>
    Private m_objObjectID As Guid
    Private m_strReference As String
    Private m_strTitle As String
    Private m_strOriginalFileName As String
    Private m_objContent As Byte()

#End Region

#Region "Properties"

    Public Property ObjectID() As Guid
        Get
            Return m_objObjectID
        End Get
        Set(ByVal value As Guid)
            ' A change is recorded only when the value differs, and OnPropertyChanged keeps the
            ' value from before the first change, so setting A, then B, then A again still leaves
            ' an entry holding A.
            If Not m_objObjectID.Equals(value) Then
                Dim objOldValue As Guid = m_objObjectID
                m_objObjectID = value
                OnPropertyChanged("ObjectID", objOldValue)
            End If
        End Set
    End Property

    Public Property Reference() As String
        Get
            Return m_strReference
        End Get
        Set(ByVal value As String)
            ' VB string equality treats Nothing and "" as equal, so moving between them records no
            ' change; the same holds for Title and OriginalFileName.
            If Not value = m_strReference Then
                Dim objOldValue As String = m_strReference
                m_strReference = value
                OnPropertyChanged("Reference", objOldValue)
            End If
        End Set
    End Property

    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal value As String)
            If Not value = m_strTitle Then
                Dim objOldValue As String = m_strTitle
                m_strTitle = value
                OnPropertyChanged("Title", objOldValue)
            End If
        End Set
    End Property

    Public Property OriginalFileName() As String
        Get
            Return m_strOriginalFileName
        End Get
        Set(ByVal value As String)
            If Not value = m_strOriginalFileName Then
                Dim objOldValue As String = m_strOriginalFileName
                m_strOriginalFileName = value
                OnPropertyChanged("OriginalFileName", objOldValue)
            End If
        End Set
    End Property

    Public Property Content() As Byte()
        Get
            Return m_objContent
        End Get
        Set(ByVal value As Byte())
            ' Object.Equals compares array references here, so assigning a new array with the same
            ' bytes counts as a change, while editing the bytes of the held array in place records
            ' nothing.
            If Not Object.Equals(m_objContent, value) Then
                Dim objOldValue As Byte() = m_objContent
                m_objContent = value
                OnPropertyChanged("Content", objOldValue)
            End If
        End Set
    End Property

#End Region

#Region "Entity Key"

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' This is the hash of "ObjectStore|" plus the ID, the same key
            ' QUAVOVEXSpecObject.GetEntityKey(Of ObjectStore)(id) builds for a lookup.
            Return (Me.GetType.Name & "|" & Me.ObjectID.ToString()).GetHashCode()
        End Get
    End Property

#End Region

#Region "Equals Override"
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' An object of another runtime type falls back to the base comparison; the same type
        ' compares by ObjectID alone.
        If obj.GetType() IsNot Me.GetType() Then Return MyBase.Equals(obj)
        Return Object.Equals(Me.ObjectID, CType(obj, ObjectStore).ObjectID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Hashes on ObjectID, matching Equals.
        Return Me.ObjectID.GetHashCode()
    End Function
#End Region

End Class
