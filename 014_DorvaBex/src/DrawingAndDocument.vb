''' <summary>
''' Models a drawing or document in a specification: a reference, title, location, a type and a
''' purpose stored as nullable integers and exposed as enums, and an ID that serves as its identity.
''' Keywords link to it through DrawingAndDocumentLinkInfo records read from the specification's
''' cache. Add and Update pass the change on to the drawings-and-documents view model after the base
''' class. Remove first deletes each keyword link, then strips this document from the values of the
''' linked keywords loaded from the database, and only then removes the document itself.
''' </summary>
Public Class DrawingAndDocument
    Inherits QUAVOVEXSpecObject

#Region "Classes"
    Public Shared Function CreateDrawingAndDocument(ByVal objParent As Specification) As DrawingAndDocument
        Dim obj As New DrawingAndDocument
        ' Each new document gets a fresh GUID, so documents with the same details are still
        ' distinct.
        obj.DocumentID = Guid.NewGuid
        obj.ParentSpec = objParent
        Return obj
    End Function
#End Region
#Region "Members"
    Private m_objDocumentID As Guid
    Private m_EditorID As Guid
    Private m_strReference As String
    Private m_strTitle As String
    ''' <summary>
    ''' Starts at 0, which the Type property reads as DRAWING.
    ''' </summary>
    Private m_intType As Integer? = 0
    Private m_strLocation As String
    ''' <summary>
    ''' Starts at 0, which the Purpose property reads as OUTLINE.
    ''' </summary>
    Private m_intPurpose As Integer? = 0
#End Region
#Region "Class Properties"

    Public Property DocumentID As Guid
        Get
            Return m_objDocumentID
        End Get
        Set(value As Guid)
            If value <> m_objDocumentID Then
                Dim objOldValue As Guid = m_objDocumentID
                m_objDocumentID = value
                Me.OnPropertyChanged("DocumentID", objOldValue)
            End If
        End Set
    End Property
    Public Property EditorID As Guid
        Get
            Return m_EditorID
        End Get
        Set(value As Guid)
            If Me.m_EditorID <> value Then
                Me.m_EditorID = value
            End If
        End Set
    End Property

    Public Property Reference As String
        Get
            Return m_strReference
        End Get
        Set(value As String)
            If value <> m_strReference Then
                Dim strOld As String = m_strReference
                m_strReference = value
                Me.OnPropertyChanged("Reference", strOld)
            End If
        End Set
    End Property
    Public Property Title As String
        Get
            Return m_strTitle
        End Get
        Set(value As String)
            If value <> m_strTitle Then
                Dim strOld As String = m_strTitle
                m_strTitle = value
                Me.OnPropertyChanged("Title", strOld)
            End If
        End Set
    End Property
    ''' <summary>
    ''' TypeInternal shares its backing field with Type, and both raise the "Type" notification, so
    ''' raw integers and the enum stay in step.
    ''' </summary>
    Friend Property TypeInternal As Integer?
        Get
            Return m_intType
        End Get
        Set(value As Integer?)
            ' Nullable Equals treats Nothing and Nothing as equal and Nothing and 0 as different,
            ' so setting Nothing over 0 is a change.
            If Not m_intType.Equals(value) Then
                Dim objOldValue As Integer? = m_intType
                m_intType = value
                Me.OnPropertyChanged("Type", objOldValue)
            End If
        End Set
    End Property
    Public Enum enumDrawingAndDocumentTypes
        DRAWING = 0
        DOCUMENT = 1
        BILL_OF_QUANTITIES = 2
    End Enum

    Public Property Type As enumDrawingAndDocumentTypes
        Get
            ' A stored Nothing reads back as 0, which is DRAWING. Integers outside the enum are
            ' cast through unchanged.
            Return CType(m_intType.GetValueOrDefault(), enumDrawingAndDocumentTypes)
        End Get
        Set(value As enumDrawingAndDocumentTypes)
            If CInt(value) <> m_intType Then
                Dim objOldValue As Integer? = m_intType
                m_intType = CInt(value)
                Me.OnPropertyChanged("Type", objOldValue)
            End If
        End Set
    End Property


    Public Property Location As String
        Get
            Return m_strLocation
        End Get
        Set(value As String)
            If value <> m_strLocation Then
                Dim strOld As String = m_strLocation
                m_strLocation = value
                Me.OnPropertyChanged("Location", strOld)
            End If
        End Set
    End Property

    Public Property PurposeInternal As Integer?
        Get
            Return m_intPurpose
        End Get
        Set(value As Integer?)
            ' Change detection here works the same way as for TypeInternal, using nullable Equals.
            If Not m_intPurpose.Equals(value) Then
                Dim objOldValue As Integer? = m_intPurpose
                m_intPurpose = value
                Me.OnPropertyChanged("PurposeEnum", objOldValue)
            End If
        End Set
    End Property
    Public Enum enumDrawingAndDocumentPurposes
        OUTLINE = 0
        PLANNING = 1
        BUILDING_CONTROL = 2
        TENDER = 3
    End Enum


    Public Function GetEntitiesUsingThisDocument() As List(Of Guid)
        ' The cache is primed for this document first, because the query below reads only what the
        ' cache already holds.
        ParentSpec.CacheAccessor.PrimeCacheForKeywordsByDocumentID(DocumentID)
        ' Each link's keyword is resolved from the cache, and its ParentEntityID is read with
        ' .Value. So every linked keyword must be cached and have a parent entity, and several
        ' keywords on one entity give one ID through Distinct.
        Dim entitiesIds = (From l In ParentSpec.CacheAccessor.Read(Of DrawingAndDocumentLinkInfo)()
                           Where l.DocumentID = Me.DocumentID
                           Select l.Keyword.ParentEntityID.Value).Distinct().ToList
        Return entitiesIds
    End Function


    Public Property Purpose As enumDrawingAndDocumentPurposes
        Get
            ' A stored Nothing reads back as OUTLINE, for the same reason as in Type.
            Return CType(m_intPurpose.GetValueOrDefault(), enumDrawingAndDocumentPurposes)
        End Get
        Set(value As enumDrawingAndDocumentPurposes)
            If CInt(value) <> m_intPurpose Then
                Dim objOldValue As Integer? = m_intPurpose
                m_intPurpose = CInt(value)
                Me.OnPropertyChanged("Purpose", objOldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each entry comes from a cache lookup on the link's keyword ID, so an entry is Nothing where
    ''' that keyword is not cached.
    ''' </summary>
    Public Function Keywords() As Keyword()
        Return (From l In Me.ParentSpec.CacheAccessor.Read(Of DrawingAndDocumentLinkInfo)()
                Where l.DocumentID = Me.DocumentID).
                Select(Function(l) l.Keyword).
                ToArray()
    End Function

    Public Function KeywordLinks() As DrawingAndDocumentLinkInfo()
        ' This returns the link records themselves, not the keywords. Remove relies on it to find
        ' the links it must delete.
        Return (From link In ParentSpec.CacheAccessor.Read(Of DrawingAndDocumentLinkInfo)()
                Where link.DocumentID = Me.DocumentID).Select(Function(link) link).ToArray
    End Function
#End Region
#Region "Constructors"
    Public Sub New()

    End Sub
#End Region
#Region "Methods"
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If obj.GetType IsNot Me.[GetType]() Then Return MyBase.Equals(obj)

        Dim other = DirectCast(obj, DrawingAndDocument)
        Return Object.Equals(Me.DocumentID, other.DocumentID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.DocumentID.GetHashCode
    End Function


    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            Return (Me.GetType.Name & "|" & Me.DocumentID.ToString).GetHashCode
        End Get
    End Property

    Public Overrides Sub Update(Optional objEditorIDs As System.Collections.Generic.List(Of System.Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        ' The base update runs before the view model update, and both get the same editor list and
        ' save type.
        MyBase.Update(objEditorIDs, saveQueueItemType)
        ParentSpec.DrawingsAndDocumentsViewModel().Update(objEditorIDs, saveQueueItemType)
    End Sub

    Public Overrides Sub Add(Optional suppressNotification As Boolean = False, Optional objEditorIDs As System.Collections.Generic.List(Of System.Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        ' This follows the same order as Update, with suppressNotification passed through to both
        ' calls.
        MyBase.Add(suppressNotification, objEditorIDs, saveQueueItemType)
        ParentSpec.DrawingsAndDocumentsViewModel().Add(suppressNotification, objEditorIDs, saveQueueItemType)
    End Sub


    Public Overrides Sub Remove(objEditorIDs As System.Collections.Generic.List(Of System.Guid), isStructural As Boolean, Optional hardRemove As Boolean = False, Optional removeFromCache As Boolean = False)
        ' Each keyword link is removed with the same flags as the document, before the keyword
        ' values are rewritten and before the document itself is removed.
        For Each LinkInfo In KeywordLinks()
            LinkInfo.Remove(objEditorIDs, isStructural, hardRemove, removeFromCache)
        Next
        RemoveLinksFromKeywords(isStructural)
        MyBase.Remove(objEditorIDs, isStructural, hardRemove, removeFromCache)
    End Sub

    Private Function RemoveLinksFromKeywords(ByVal isStructural As Boolean) As Boolean
        ' Link records for this document are primed into the cache so the keyword IDs can be
        ' collected from it.
        ParentSpec.CacheAccessor.PrimeDrawingAndDocumentLinks(Me.DocumentID)
        Dim keywordIds = (From x In Me.ParentSpec.CacheAccessor.Read(Of DrawingAndDocumentLinkInfo)()
                          Where x.DocumentID = Me.DocumentID
                          Select x.KeywordID).[Distinct]().ToList()
        Dim keywords As List(Of Keyword)
        ' The keywords are loaded from the database by ID on a separate connection, which is
        ' closed before any keyword is updated.
        Using connection As IDbConnection = Factories.ConnectionFactory.GetIDBConnection(Me.ParentSpec.URL)
            connection.Open()
            Using repsitory As New KeywordRepository(Me.ParentSpec, connection)
                keywords = repsitory.GetKeywordsForKeywordIdList(keywordIds).ToList
            End Using
            connection.Close()
        End Using
        For Each k As Keyword In keywords
            ' The reference to this document is taken out of each keyword's value by the XML
            ' helper, and then the keyword is saved.
            k.KeywordValue = KeywordXmlHelper.RemoveDocumentFromKeywordValue(k.KeywordValue, Me.DocumentID)
            ' Keyword updates are saved under the specification's space editor ID, with the
            ' Structural save type when the removal is structural and the Editor type otherwise.
            k.Update(True, False, False, {ParentSpec.SpaceEditorId}.ToList(), If(isStructural, SaveListItemType.Structural, SaveListItemType.Editor))
        Next
    End Function

#End Region
End Class
