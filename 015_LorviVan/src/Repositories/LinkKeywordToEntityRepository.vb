' Shared routines for LinkKeywordToEntity rows, which join a parent keyword to a child entity and
' are keyed by that pair of IDs. Each call opens its own context from the connection URL and
' disposes it before returning. Deletes and updates save through that same context. The list reads
' load non-tracked objects with related records eagerly included, so the objects stay usable after
' disposal. Single removal also hands back, through a ByRef array, the keys that
' EntityRepository.SpiderEntity collects for the child entity. Failures are logged and rethrown as
' LorviVanException.
Imports Microsoft.VisualBasic
Imports System.Data.Objects
Imports System.Data.Entity
Imports System.Linq.Expressions
Imports QUAVOVEXLogging

Imports LorviVan.Domain

Namespace Repositories
Public MustInherit Class LinkKeywordToEntityRepository

#Region " Public repository functions "

    ''' <summary>
    ''' Removes an existing link between keyword and entity.
    ''' </summary>
    Public Shared Sub RemoveLinkKeywordToEntity(ByVal strConnectionUrl As String, ByVal objParentKeywordID As Guid, ByVal objChildEntityID As Guid, ByRef objChildEntities() As Guid)
        Try

            Using objContext = GetObjectContext(strConnectionUrl)
                ' FirstOrDefault makes a missing link a no-op rather than an error, unlike the
                ' other lookups here, which use First.
                Dim link As LinkKeywordToEntity = objContext.LinkKeywordToEntities.Where("it.ParentKeywordID = @keywordID AND it.ChildEntityID = @entityID", New ObjectParameter("keywordID", objParentKeywordID),
                                   New ObjectParameter("entityID", objChildEntityID)).FirstOrDefault()

                Dim entsDetail As New Dictionary(Of Guid, Entity)
                Dim entsPreFetched As New Dictionary(Of Guid, Entity)
                Dim entsIgnored As New SortedList(Of String, Entity)(New StringComparer)
                ' Runs before the deletion and whether or not a link exists, so objChildEntities
                ' is always filled. Only the keys of the detail dictionary are handed back, and
                ' the other two collections are discarded.
                EntityRepository.SpiderEntity(objContext, objChildEntityID, entsIgnored, entsDetail, entsPreFetched, 0, "", 0, True)
                objChildEntities = entsDetail.Keys.ToArray()

                If link IsNot Nothing Then


                    objContext.DeleteObject(link)
                    objContext.SaveChanges(strConnectionUrl, True)
                End If
            End Using
        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error removing LinkKeywordToEntity", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes existing links between keywords and entities.
    ''' </summary>
    Public Shared Sub RemoveRangeOfLinkKeywordToEntity(ByVal strConnectionUrl As String, ByRef objLinks As KeyValuePair(Of Guid, Guid)())
        Try
            Using objContext = GetObjectContext(strConnectionUrl)
                ' Key is the parent keyword ID and Value is the child entity ID. Deletes are only
                ' queued inside the loop, and one SaveChanges afterwards commits them together. If
                ' any pair is missing, First throws before that save, so none are removed. An
                ' empty array skips the loop.
                For Each link As KeyValuePair(Of Guid, Guid) In objLinks
                    Dim objLink As LinkKeywordToEntity = objContext.LinkKeywordToEntities.Where("it.ParentKeywordID = @keywordID AND it.ChildEntityID = @entityID", New ObjectParameter("keywordID", link.Key),
                                       New ObjectParameter("entityID", link.Value)).First()

                    objContext.DeleteObject(objLink)
                Next

                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error removing LinkKeywordToEntity", ex)
        End Try
    End Sub

    Public Shared Sub UpdateLinkKeywordToEntity(ByVal strConnectionUrl As String, ByVal objLinkKeywordToEntity As LinkKeywordToEntity)
        Try
            Using objContext = GetObjectContext(strConnectionUrl)
                ' As in the other update routine, this lookup loads the tracked row that
                ' ApplyCurrentValues must match by key. The variable is otherwise unused.
                Dim link As LinkKeywordToEntity = objContext.LinkKeywordToEntities.Where("it.ParentKeywordID = @keywordID AND it.ChildEntityID = @entityID", New ObjectParameter("keywordID", objLinkKeywordToEntity.ParentKeywordID),
                                   New ObjectParameter("entityID", objLinkKeywordToEntity.ChildEntityID)).First()

                objContext.ApplyCurrentValues("LinkKeywordToEntities", objLinkKeywordToEntity)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error updating LinkKeywordToEntity", ex)
        End Try
    End Sub

    Public Shared Function GetLinkKeywordToEntityByID(ByVal strConnectionUrl As String, ByVal objParentKeywordID As Guid, ByVal objChildEntityID As Guid) As LinkKeywordToEntity
        Try
            Dim link As LinkKeywordToEntity
            Using objContext = GetObjectContext(strConnectionUrl)
                link = objContext.LinkKeywordToEntities.Where("it.ParentKeywordID = @keywordID AND it.ChildEntityID = @entityID", New ObjectParameter("keywordID", objParentKeywordID),
                                   New ObjectParameter("entityID", objChildEntityID)).First()
            End Using
            Return link

        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting LinkKeywordToEntity by id", ex)
        End Try
    End Function

    ''' <summary>
    ''' Filters on ParentKeywordID. Results are ordered by SortOrder.
    ''' </summary>
    Public Shared Function GetKeywordLinksForKeywordID(ByVal strConnectionUrl As String, ByVal objParentKeywordID As Guid) As List(Of LinkKeywordToEntity)
        Try
            Dim keywordLinks As List(Of LinkKeywordToEntity)
            Dim keywordID = objParentKeywordID
            Using objContext = GetObjectContext(strConnectionUrl)

                ' With NoTracking, the returned links are not attached to the context that is
                ' disposed below.
                objContext.LinkKeywordToEntities.MergeOption = MergeOption.NoTracking
                objContext.ClassificationItems.MergeOption = MergeOption.NoTracking
                objContext.Classifications.MergeOption = MergeOption.NoTracking

                ' Include eagerly fills the keyword, the entity and the entity's primary
                ' classification item now, because the context is gone by the time callers read
                ' those navigations.
                Dim query As ObjectQuery(Of LinkKeywordToEntity) = objContext.LinkKeywordToEntities.Include("Keyword").Include("Entity").Include("Entity.PrimaryClassificationItem")
                ' Where and OrderBy are composed onto the ObjectQuery and run in the database when
                ' ToList executes.
                keywordLinks = query.Where(Function(sel As LinkKeywordToEntity) sel.ParentKeywordID = keywordID).OrderBy(Function(sel) sel.SortOrder).ToList

            End Using
            Return keywordLinks

        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting LinkKeywordToEntity for child sub entity id", ex)
        End Try
    End Function


    Public Shared Function GetKeywordLinksForEntityID(ByVal strConnectionUrl As String, ByVal objEntityID As Guid) As List(Of LinkKeywordToEntity)
        Try
            Dim keywordLinks As List(Of LinkKeywordToEntity)
            Using objContext = GetObjectContext(strConnectionUrl)
                ' Filters on the child entity rather than the keyword and includes only Keyword
                ' and Entity. It applies no ordering, so rows come back in whatever order the
                ' database returns them. Execute with NoTracking yields detached objects.
                keywordLinks = objContext.LinkKeywordToEntities.Where("it.ChildEntityID = @id", New ObjectParameter("id", objEntityID)).Include("Keyword").Include("Entity").Execute(MergeOption.NoTracking).ToList
            End Using
            Return keywordLinks

        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting LinkKeywordToEntity for parent entity id", ex)
        End Try
    End Function

    Public Shared Function CountKeywordLinksForEntityID(ByVal strConnectionUrl As String, ByVal objEntityID As Guid) As Integer
        Try
            Dim KeywordLinksCount As Integer
            Using objContext = GetObjectContext(strConnectionUrl)
                ' Counts only links whose Excluded flag is false. An entity with no such links
                ' gives 0, not an error, because Count needs no matching row.
                KeywordLinksCount = objContext.LinkKeywordToEntities.Where("it.ChildEntityID = @id and it.Excluded = @bExcluded", New ObjectParameter("id", objEntityID), New ObjectParameter("bExcluded", False)).Count
            End Using
            Return KeywordLinksCount

        Catch ex As Exception
            Call Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error counting LinkKeywordToEntity for parent entity id", ex)
        End Try
    End Function
#End Region
End Class
End Namespace
