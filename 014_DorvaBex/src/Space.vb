' Models a space in a specification, identified by SpaceID, with a title, sort order, IFC GUID and
' XML body. CreateSpace gives a new space a fresh Guid and a sort order. Add and Update forward to
' the specification's SpacesViewModel after the base call. Remove tears down dependants first: it
' removes the space's entity links, then strips the space's ID from location keywords loaded from
' the database, and only then removes the space itself. Entity links are found by filtering cached
' SpaceEntityLinkInfo objects on SpaceID and exclusion state.
#Region "MODULES"
Imports System.Collections.Generic
Imports System.Linq
Imports DorvaBex.Channels
Imports DorvaBex.Factories

#End Region 'Imports
''' <summary>Class object for Spaces within the specification</summary>
Partial Public Class Space : Inherits QUAVOVEXSpecObject
#Region "FIELDS"
    Private m_objSpaceID As Guid
    Private m_EditorID As Guid
    Private m_intSortOrder As Nullable(Of Integer)
    Private m_strTitle As String
    Private m_strIfcGUID As String
    Private m_strBodyXML As String
#End Region 'FIELDS

#Region "CONSTRUCTORS"
    Public Shared Function CreateSpace(objParentSpec As Specification) As Space

        Dim objSpace As New Space
        With objSpace
            ' ParentSpec and SpaceID are set before GetSpaceSortOrder is called on the new object,
            ' so that call runs with both already in place.
            .ParentSpec = objParentSpec
            .SpaceID = Guid.NewGuid()
            .SortOrder = .GetSpaceSortOrder()
        End With
        Return objSpace

    End Function

#End Region 'CONSTRUCTORS

#Region "PROPERTIES"

    Public Property SpaceID As Guid
        Get
            Return m_objSpaceID
        End Get
        Set(value As Guid)
            If (value <> m_objSpaceID) Then
                Dim objOldValue As Guid = m_objSpaceID
                m_objSpaceID = value
                OnPropertyChanged("SpaceID", objOldValue)
            End If
        End Set
    End Property

    Public Property EditorID As Guid
        Get
            Return m_EditorID
        End Get
        Set(value As Guid)
            ' Unlike the other setters, changing EditorID raises no property-change event.
            If (value <> m_EditorID) Then
                m_EditorID = value
            End If
        End Set
    End Property

    Public Property SortOrder As Nullable(Of Integer)
        Get
            Return m_intSortOrder
        End Get
        Set(value As Nullable(Of Integer))
            ' Uses Equals rather than <>, since a nullable comparison with Nothing on either side
            ' yields Nothing; here Nothing to Nothing counts as no change.
            If Not m_intSortOrder.Equals(value) Then
                Dim objOldValue As Nullable(Of Integer) = m_intSortOrder
                m_intSortOrder = value
                OnPropertyChanged("SortOrder", objOldValue)
            End If
        End Set
    End Property


    Public Property Title As String
        Get
            Return m_strTitle
        End Get
        Set(value As String)
            ' VB treats Nothing and the empty string as equal here, so moving between them raises
            ' no notification; IfcGUID and BodyXML behave the same.
            If (value <> m_strTitle) Then
                Dim objOldValue As String = m_strTitle
                m_strTitle = value
                OnPropertyChanged("Title", objOldValue)
            End If
        End Set
    End Property

    Public Property IfcGUID As String
        Get
            Return m_strIfcGUID
        End Get
        Set(value As String)
            If (value <> m_strIfcGUID) Then
                Dim objOldValue As String = m_strIfcGUID
                m_strIfcGUID = value
                OnPropertyChanged("IfcGUID", objOldValue)
            End If
        End Set
    End Property

    Public Property BodyXML As String
        Get
            Return m_strBodyXML
        End Get
        Set(value As String)
            If (value <> m_strBodyXML) Then
                Dim objOldValue As String = m_strBodyXML
                m_strBodyXML = value
                OnPropertyChanged("BodyXML", objOldValue)
            End If
        End Set
    End Property

#End Region 'PROPERTIES
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' A subclass instance, or any other type, falls back to the base Equals instead of the
        ' SpaceID test.
        If obj.GetType IsNot Me.GetType() Then Return MyBase.Equals(obj)
        Dim other As Space = DirectCast(obj, Space)
        Return Object.Equals(Me.SpaceID, other.SpaceID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.SpaceID.GetHashCode
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            Return (Me.GetType().Name & "|" & Me.SpaceID.ToString).GetHashCode()
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Returns Title, which is Nothing for a space that was never given one.
        Return Me.Title
    End Function

    Public Overrides Sub Update(Optional objEditorIDs As List(Of Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        MyBase.Update(objEditorIDs, saveQueueItemType)
        ' The base update runs first, then the same editor list and save type are passed to the
        ' SpacesViewModel.
        Me.ParentSpec.SpacesViewModel().Update(objEditorIDs, saveQueueItemType)
    End Sub

    Public Overrides Sub Add(Optional suppressNotification As Boolean = False, Optional objEditorIDs As List(Of Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        MyBase.Add(suppressNotification, objEditorIDs, saveQueueItemType)
        Me.ParentSpec.SpacesViewModel().Add(suppressNotification, objEditorIDs, saveQueueItemType)
    End Sub

    Public Overrides Sub Remove(objEditorIDs As List(Of Guid), isStructural As Boolean, Optional hardRemove As Boolean = False, Optional removeFromCache As Boolean = False)
        ' GetEntityLinks() with no argument returns only non-excluded links, and passing True
        ' returns only excluded ones, never both; that is why a hard removal adds the second list.
        Dim lstLinks As List(Of SpaceEntityLinkInfo) = GetEntityLinks()
        ' Excluded links only go when the space row itself is deleted.
        If hardRemove Then lstLinks.AddRange(GetEntityLinks(True))

        For Each link In lstLinks
            ' Each link is removed with the same flags as the space, before the space itself.
            link.Remove(objEditorIDs, isStructural, hardRemove, removeFromCache)
        Next
        RemoveSpaceLinkFromKeywords(isStructural)
        ' The base removal comes last, after the links and keywords have been dealt with.
        MyBase.Remove(objEditorIDs, isStructural, hardRemove, removeFromCache)
    End Sub

    Public Function GetEntityLinks(Optional includeExcluded As Boolean = False) As List(Of SpaceEntityLinkInfo)
        'This gets threw the information stored with in the Entities available 
        Dim irSpaceLinks As IEnumerable(Of SpaceEntityLinkInfo) = ParentSpec.CacheAccessor.Read(Of SpaceEntityLinkInfo).
                                        Where(Function(spaceLinks) spaceLinks.SpaceID = Me.SpaceID AndAlso spaceLinks.IsExcluded = includeExcluded)
        ' ToList turns the filter into a new list, so the caller gets a snapshot that later cache
        ' changes do not alter.
        Return irSpaceLinks.ToList
    End Function

    ''' <summary>
    ''' Uses the default GetEntityLinks, so entities linked only through excluded links are left
    ''' out, and an entity with several links appears once per link.
    ''' </summary>
    Public Function GetParentEntityIds() As List(Of Guid)
        'Pull out a list of entity Id's my product/systems/etc 
        Return Me.GetEntityLinks().Select(Function(sel) sel.EntityID).ToList()
    End Function

    Private Function RemoveSpaceLinkFromKeywords(isStructural As Boolean) As Boolean

        Dim lstKeywords As List(Of Keyword)

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(Me.ParentSpec.URL)
            conn.Open()

            Using rep As New KeywordRepository(ParentSpec, conn)
                ' Keywords are read from the database, not the cache, each time a space is
                ' removed.
                lstKeywords = rep.GetLocationKeywords()
            End Using

            conn.Close()
        End Using

        ' The match is a case-sensitive substring test on the lowercase hyphenated text that
        ' Guid.ToString() produces. Keywords with no value are skipped before Contains is called.
        Dim lstKeywordToUpdate = lstKeywords.Where(Function(keywords) Not keywords.KeywordValue Is Nothing AndAlso keywords.KeywordValue.Contains(Me.SpaceID.ToString())).Select(Function(keywords) keywords).ToList()

        'No need to check for count > 0 as for -each- condition below will just not iterate if empty
        For Each keyword In lstKeywordToUpdate
            ' KeywordXmlHelper takes the space out of the keyword's value, and the result is
            ' stored back as a string.
            keyword.KeywordValue = CStr(KeywordXmlHelper.RemoveSpaceFromKeywordValue(keyword.KeywordValue, Me.SpaceID))
            ' Saved with the specification's SpaceEditorId as the only editor, as a Structural
            ' save when the space removal is structural and an Editor save otherwise.
            keyword.Update(True, False, False, {ParentSpec.SpaceEditorId}.ToList(), If(isStructural, SaveListItemType.Structural, SaveListItemType.Editor))
        Next
    End Function

    Public Function GetEntitiesUsingThisSpace() As List(Of Guid)

        ' The keyword cache is primed for this space before the entity IDs are gathered from the
        ' cached links.
        ParentSpec.CacheAccessor.PrimeCacheForKeywordsBySpaceID(Me.SpaceID)

        Dim entitiesWithSpace As List(Of Guid) = GetParentEntityIds()

        Return entitiesWithSpace
    End Function
End Class
