''' <summary>
''' Links a source document to a classification item by holding their two Guids plus a nullable
''' modification date, with each setter raising a change notification only on a real change.
''' SourceDocumentLink and ClassificationItemLink resolve the IDs through the specification's cache
''' on every read. CreateSourceDocumentCILinkInfo takes ParentSpec from the source document. Equals
''' needs both IDs to match, GetHashCode XORs them and EntityKey hashes the type name with both, so
''' the ID pair must be set before the link is cached or hashed.
''' </summary>
Public Class SourceDocumentCILinkInfo
    Inherits QUAVOVEXSpecObject

    Private m_objSourceID As Guid
    Private m_objClassificationItemID As Guid
    Private m_objDateModified As Nullable(Of Date)

    Public Property SourceID As Guid
        Get
            Return m_objSourceID
        End Get
        Set(value As Guid)
            If (value <> m_objSourceID) Then
                Dim objOldValue As Guid = m_objSourceID
                m_objSourceID = value
                OnPropertyChanged("SourceID", objOldValue)
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property SourceDocumentLink() As SourceDocument
        Get
            Return Me.ParentSpec.CacheAccessor.Read(Of SourceDocument)(GetEntityKey(Of SourceDocument)(m_objSourceID))
        End Get
    End Property

    Public Property ClassificationItemID As Guid
        Get
            Return m_objClassificationItemID
        End Get
        Set(value As Guid)
            If (value <> m_objClassificationItemID) Then
                Dim objOldValue As Guid = m_objClassificationItemID
                m_objClassificationItemID = value
                OnPropertyChanged("ClassificationItemID", objOldValue)
            End If
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property ClassificationItemLink() As ClassificationItem
        Get
            Return Me.ParentSpec.CacheAccessor.Read(Of ClassificationItem)(GetEntityKey(Of ClassificationItem)(m_objClassificationItemID))
        End Get
    End Property

    Public Property DateModified As Nullable(Of Date)
        Get
            Return m_objDateModified
        End Get
        Set(value As Nullable(Of Date))
            If Not m_objDateModified.Equals(value) Then
                Dim objOldValue = m_objDateModified
                m_objDateModified = value
                OnPropertyChanged("DateModified", objOldValue)
            End If
        End Set
    End Property


    Public Shared Function CreateSourceDocumentCILinkInfo(objClassificationItem As ClassificationItem, objSourceDocument As SourceDocument) _
                                          As SourceDocumentCILinkInfo
        Dim objSourceDocumentCILinkInfo As New SourceDocumentCILinkInfo
        With objSourceDocumentCILinkInfo
            .ParentSpec = objSourceDocument.ParentSpec
            .ClassificationItemID = objClassificationItem.ClassificationItemID
            .SourceID = objSourceDocument.SourceID
        End With
        Return objSourceDocumentCILinkInfo
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If obj.[GetType]() IsNot Me.GetType() Then Return MyBase.Equals(obj)
        Dim other = DirectCast(obj, SourceDocumentCILinkInfo)
        Return Object.Equals(Me.ClassificationItemID, other.ClassificationItemID) And Object.Equals(Me.SourceID, other.SourceID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.ClassificationItemID.GetHashCode() Xor Me.SourceID.GetHashCode()
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            Return (Me.GetType().Name & "|" & ClassificationItemID.ToString() & "|" & SourceID.ToString()).GetHashCode()
        End Get
    End Property
End Class
