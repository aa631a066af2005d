Partial Public Class Keyword

    ''' <summary>
    ''' The kind of a keyword as the older clause code reads it (Type); answered from the type
    ''' keyword's guidance ID and from KeywordType.
    ''' </summary>
    Public Enum enumItemType
        System = 0
        Universal = 1
        LocalRelational = 2
        ActiveRelational = 3
        UserGuidance = 4
        Repriviatization = 5
        FilterNotes = 6
        Workflow = 7
        Amendment = 8
    End Enum

    Public Enum InclusionTypes
        Included = 0
        Excluded = 1
    End Enum

    Public ReadOnly Property Type As enumItemType
        Get
            ' The type keyword (guidance "U_Tpe") carries the clause's type suffix.
            If Me.IsTypeKeyword Then Return enumItemType.Repriviatization
            Select Case Me.KeywordType
                Case KeywordTypes.Universal
                    Return enumItemType.Universal
                Case KeywordTypes.Relational
                    Return enumItemType.LocalRelational
                Case Else
                    Return enumItemType.System
            End Select
        End Get
    End Property

    Public ReadOnly Property TypeId As Integer
        Get
            Return CInt(Me.KeywordType)
        End Get
    End Property

    Public ReadOnly Property InclusionType As InclusionTypes
        Get
            Return If(Me.Excluded, InclusionTypes.Excluded, InclusionTypes.Included)
        End Get
    End Property

    ''' <summary>
    ''' The clause the keyword belongs to (ParentEntityID).
    ''' </summary>
    Public ReadOnly Property EntityID As Guid
        Get
            Return Me.ParentEntityID.GetValueOrDefault()
        End Get
    End Property

    Public ReadOnly Property ParentGuid As Guid
        Get
            Return Me.ParentEntityID.GetValueOrDefault()
        End Get
    End Property

    Public ReadOnly Property Parent As Entity
        Get
            Return Me.ParentEntity
        End Get
    End Property

    ''' <summary>
    ''' The keyword's place in the specification: its clause's notation and its guidance ID
    ''' (for example "..._U_Tpe" for a type keyword).
    ''' </summary>
    Public ReadOnly Property Notation As String
        Get
            Dim objParent As Entity = Me.ParentEntity
            Return If(objParent Is Nothing, Me.GuidanceID, objParent.Notation & "_" & Me.GuidanceID)
        End Get
    End Property

    ''' <summary>
    ''' "Univ" for universal keywords, else the guidance ID.
    ''' </summary>
    Public ReadOnly Property Tag As String
        Get
            Return If(Me.KeywordType = KeywordTypes.Universal, "Univ", Me.GuidanceID)
        End Get
    End Property

    Public ReadOnly Property Code As String
        Get
            Return Me.QUAVOVEXKeywordID
        End Get
    End Property

    Public ReadOnly Property KeywordData As KeywordData
        Get
            Return New KeywordData(Me)
        End Get
    End Property

    ''' <summary>
    ''' Set on a relational keyword once a clause it links to is found missing.
    ''' </summary>
    Public Property RLLinkMissingFromClause As String

    ''' <summary>
    ''' The editors (systems) that show this keyword's clause: the systems the clause is linked
    ''' under, and the clause itself when it is a system.
    ''' </summary>
    Public Function ParentSystemIDs() As List(Of Guid)
        Dim objParentID As Guid = Me.ParentEntityID.GetValueOrDefault()
        Dim lstIDs As List(Of Guid) = ParentSpec.CacheAccessor.Read(Of EntityParentSystemLinkInfo)().
            Where(Function(l) l.EntityID = objParentID).Select(Function(l) l.SystemID).Distinct().ToList()
        If Not lstIDs.Contains(objParentID) AndAlso TypeOf Me.ParentEntity Is SystemEntity Then lstIDs.Add(objParentID)
        Return lstIDs
    End Function

    Public Function EntityMatchesParent(ByVal objEntity As Entity) As Boolean
        Return objEntity IsNot Nothing AndAlso EntityMatchesParent(objEntity.EntityID)
    End Function

    Public Function EntityMatchesParent(ByVal objEntityID As Guid) As Boolean
        Return Me.ParentEntityID.HasValue AndAlso Me.ParentEntityID.Value = objEntityID
    End Function

    ''' <summary>
    ''' True when the keyword belongs to a system outline.
    ''' </summary>
    Public ReadOnly Property IsParentSystem As Boolean
        Get
            Dim objParent As Entity = Me.ParentEntity
            Return objParent IsNot Nothing AndAlso objParent.Type = Entity.enumEntityType.SystemOutline
        End Get
    End Property

    ''' <summary>
    ''' Queues the keyword's changes. With bUpdateMetaData the last-modified date and user are
    ''' stamped first; bIsStructural saves it with the structure; the update notification is raised
    ''' unless suppressed.
    ''' </summary>
    Public Overloads Sub Update(ByVal bSuppressNotification As Boolean, ByVal bIsStructural As Boolean, ByVal bUpdateMetaData As Boolean,
                                ByVal objEditorIDs As List(Of Guid), ByVal saveListItemType As SaveListItemType)
        If bUpdateMetaData Then
            Me.LastModifiedDate = Date.Now
            If QUAVOVEXSpecMan.LoggedInUser IsNot Nothing Then Me.LastModifiedUserID = QUAVOVEXSpecMan.LoggedInUser.UserID
        End If
        If bIsStructural Then saveListItemType = SaveListItemType.Structural
        MyBase.Update(objEditorIDs, saveListItemType)
        If Not bSuppressNotification Then Me.RaiseUpdateNotification()
    End Sub

    ''' <summary>
    ''' Puts the keyword that createKeyword makes from this one straight after this one among its
    ''' siblings (the later siblings move down one place) and queues it and the moved siblings.
    ''' </summary>
    Private Function InsertKeywordAfter(ByVal createKeyword As Func(Of Keyword, Keyword), ByVal bIsNewKeyword As Boolean,
                                        ByVal editorIds As List(Of Guid), ByVal isStructural As Boolean) As Object
        Dim saveType As SaveListItemType = If(isStructural, SaveListItemType.Structural, SaveListItemType.Editor)
        Dim intPosition As Integer = Me.SortOrder.GetValueOrDefault()
        Dim objParentKeywordID As Guid? = Me.ParentKeywordID
        Dim objParentEntityID As Guid? = Me.ParentEntityID

        Dim lstLater As List(Of Keyword) = ParentSpec.CacheAccessor.Read(Of Keyword)().
            Where(Function(k) Not k.Equals(Me) AndAlso Nullable.Equals(k.ParentEntityID, objParentEntityID) AndAlso
                      Nullable.Equals(k.ParentKeywordID, objParentKeywordID) AndAlso k.SortOrder.GetValueOrDefault() > intPosition).ToList()
        For Each objSibling As Keyword In lstLater
            objSibling.SortOrder = objSibling.SortOrder.GetValueOrDefault() + 1
            objSibling.Update(True, isStructural, False, editorIds, saveType)
        Next

        Dim objNew As Keyword = createKeyword(Me)
        objNew.SortOrder = intPosition + 1
        objNew.Add(False, editorIds, saveType)
        Return objNew
    End Function

    ''' <summary>
    ''' Copies this keyword, and its child keywords under the copy, to the clause objParentEntityID
    ''' (under the keyword objParentKeywordID, if any). The copies get new IDs unless bKeepIDs, and are
    ''' queued to be created when bAddToSpec.
    ''' </summary>
    Public Sub Clone(ByVal objParentEntityID As Guid, ByVal objParentKeywordID As Guid?, ByVal editorIds As List(Of Guid),
                     ByVal bAddToSpec As Boolean, ByVal bKeepIDs As Boolean)
        Dim objCopy As Keyword = CreateKeyword(Me.ParentSpec)
        With objCopy
            If bKeepIDs Then .KeywordID = Me.KeywordID
            .ParentEntityID = objParentEntityID
            .ParentKeywordID = objParentKeywordID
            .QUAVOVEXKeywordID = Me.QUAVOVEXKeywordID
            .KeywordName = Me.KeywordName
            .KeywordValue = Me.KeywordValue
            .KeywordType = Me.KeywordType
            .SortOrder = Me.SortOrder
            .SelectionMode = Me.SelectionMode
            .IsEditableByDefault = Me.IsEditableByDefault
            .GuidanceID = Me.GuidanceID
            .Constraint = Me.Constraint
            .HasSVals = Me.HasSVals
            .IsComponent = Me.IsComponent
            .IsIdentifier = Me.IsIdentifier
            .AuthEnvID = Me.AuthEnvID
            .SourceKeywordID = Me.SourceKeywordID
            .OfficeMasterID = Me.OfficeMasterID
            .LastModifiedDate = Me.LastModifiedDate
            .LastModifiedUserID = Me.LastModifiedUserID
        End With
        If bAddToSpec Then objCopy.Add(True, editorIds)
        For Each objChild As Keyword In Me.GetChildKeywords(True)
            objChild.Clone(objParentEntityID, objCopy.KeywordID, editorIds, bAddToSpec, bKeepIDs)
        Next
    End Sub

End Class

''' <summary>
''' What the clause output needs to know of a keyword: whether it is written on its own or merged
''' into its parent's output.
''' </summary>
Public Class KeywordData

    Private ReadOnly m_objKeyword As Keyword

    Public Sub New(ByVal objKeyword As Keyword)
        m_objKeyword = objKeyword
    End Sub

    ''' <summary>
    ''' A parked keyword is not written on its own.
    ''' </summary>
    Public Shared Function ShouldMerge(ByVal objData As KeywordData) As Boolean
        Return objData IsNot Nothing AndAlso objData.m_objKeyword IsNot Nothing AndAlso objData.m_objKeyword.IsParked
    End Function

End Class
