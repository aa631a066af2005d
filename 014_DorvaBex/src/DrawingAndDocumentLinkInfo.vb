' Records that one keyword refers to one drawing or document, holding both IDs and resolving each
' to its object from the specification's cache. The factory takes the specification from the
' keyword and marks the link as not excluded. The keyword and document IDs together define Equals,
' GetHashCode and the cache key, and EditorID plays no part in identity.
Imports System.Data
Public Class DrawingAndDocumentLinkInfo
    Inherits QUAVOVEXSpecObject

    Private m_objKeywordID As Guid
    Private m_objDocumentID As Guid
    Private m_EditorID As Guid

    Public Property KeywordID As Guid
        Get
            Return m_objKeywordID
        End Get
        Set(value As Guid)
            ' The setter raises a change notification with the old ID only when the ID really
            ' differs.
            If value <> m_objKeywordID Then
                Dim objOldValue As Guid = m_objKeywordID
                m_objKeywordID = value
                OnPropertyChanged("KeywordID", objOldValue)
            End If
        End Set
    End Property
    Public Property EditorID As Guid
        Get
            Return m_EditorID
        End Get
        Set(value As Guid)
            ' EditorID is stored without any change notification.
            If Me.m_EditorID <> value Then
                Me.m_EditorID = value
            End If
        End Set
    End Property
    Public ReadOnly Property Keyword() As Keyword
        Get
            Dim intKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of Keyword)(m_objKeywordID)
            ' This is a cache-only lookup, so it gives Nothing when the keyword has not been
            ' loaded into the cache.
            Return ParentSpec.CacheAccessor.Read(Of Keyword)(intKey)
        End Get
    End Property

    Public Property DocumentID As Guid
        Get
            Return m_objDocumentID
        End Get
        Set(value As Guid)
            If value <> m_objDocumentID Then
                Dim objOldValue As Guid = m_objDocumentID
                m_objDocumentID = value
                OnPropertyChanged("DocumentID", objOldValue)
            End If
        End Set
    End Property

    Public ReadOnly Property DrawingAndDocument() As DrawingAndDocument
        Get
            Dim intKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of DrawingAndDocument)(m_objDocumentID)
            ' The document is resolved the same way, from the cache only.
            Return ParentSpec.CacheAccessor.Read(Of DrawingAndDocument)(intKey)
        End Get
    End Property

    Public Shared Function CreateDrawingAndDocumentLinkInfo(objKeyword As Keyword, objDocument As DrawingAndDocument) As DrawingAndDocumentLinkInfo
        Dim objdrawingAndDocumentLink As New DrawingAndDocumentLinkInfo
        ' The specification comes from the keyword, so both arguments must be non-null.
        objdrawingAndDocumentLink.ParentSpec = objKeyword.ParentSpec
        objdrawingAndDocumentLink.KeywordID = objKeyword.KeywordID
        objdrawingAndDocumentLink.DocumentID = objDocument.DocumentID
        ' IsExcluded is set explicitly so a new link is active from the start.
        objdrawingAndDocumentLink.IsExcluded = False
        Return objdrawingAndDocumentLink
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' When the runtime types differ, the base comparison is used instead of the two IDs.
        If obj.GetType IsNot Me.[GetType]() Then Return MyBase.Equals(obj)

        Dim other = DirectCast(obj, DrawingAndDocumentLinkInfo)
        Return Object.Equals(Me.KeywordID, other.KeywordID) _
           And Object.Equals(Me.DocumentID, other.DocumentID)


    End Function

    Public Overrides Function GetHashCode() As Integer
        ' XOR of the two ID hashes. Swapping the IDs gives the same hash, and Equals still tells
        ' those links apart.
        Return Me.KeywordID.GetHashCode Xor Me.DocumentID.GetHashCode
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' The key is the type name, keyword ID and document ID joined by pipes and then
            ' hashed, so equal ID pairs share a key.
            Dim str As String = [GetType]().Name & "|" & Me.KeywordID.ToString() & "|" & Me.DocumentID.ToString
            Return str.GetHashCode()
        End Get
    End Property
End Class
