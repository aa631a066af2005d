' Stores, changes, deletes and looks up UserGuidance notes attached to a classification item, an
' entity or a keyword. Every method opens its own emSpecification context from the given
' connection URL, does one unit of work, and disposes the context before returning, so calls share
' no state and need no particular order. Writes first load the target rows by ID with an Entity
' SQL filter, change them through the tracked objects, then call SaveChanges. Reads use NoTracking
' and Include so the caller gets detached objects whose related rows are already loaded. Any
' failure is logged and rethrown as a LorviVanException that wraps the original exception.
Imports LorviVan.Domain
Imports QUAVOVEXLogging.Logging
Imports System.Data.Objects

Namespace Repositories
''' <summary>
''' MustInherit with only Shared members, so callers use the methods through the class name and
''' never create an instance.
''' </summary>
Public MustInherit Class UserGuidanceRepository
    ''' <summary>
    ''' Attaches a new note to an existing classification item. If no item has that ID, First
    ''' throws, nothing is saved and the caller gets an LorviVanException.
    ''' </summary>
    Public Shared Sub AddUserGuidanceToClassificationItem(ByVal strConnectionUrl As String, _
                                                          ByVal objClassificationItemID As Guid, _
                                                          ByVal objUserGuidance As UserGuidance)
        ' Every exception in the block ends up in the Catch below, including the one First raises
        ' when no row matches.
        Try
            ' The context lives only for this call, and End Using disposes it on both the normal
            ' and the exception path.
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' "it" is the Entity SQL alias for each row, and @id is bound through the
                ' ObjectParameter rather than pasted into the query text.
                Dim objClassificationItemNew As ClassificationItem = objContext.ClassificationItems. _
                                                                     Where("it.ClassificationItemID = @id", _
                                                                           New ObjectParameter("id", objClassificationItemID)). _
                                                                     First()
                ' Adding the detached note to the tracked item's collection brings it into the
                ' context as a new object, so SaveChanges inserts it with its link to the item
                ' already set.
                objClassificationItemNew.UserGuidances.Add(objUserGuidance)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            ' Every method in the file logs this same text, so only the wrapping LorviVanException
            ' message and its inner exception tell the failing operation apart.
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error adding user guidance", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as the classification item method but targets an Entity. A missing
    ''' EntityID makes First throw, so nothing is saved.
    ''' </summary>
    Public Shared Sub AddUserGuidanceToEntity(ByVal strConnectionUrl As String, _
                                              ByVal objEntityID As Guid, _
                                              ByVal objUserGuidance As UserGuidance)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Dim objEntityNew As Entity = objContext.Entities. _
                                             Where("it.EntityID = @id", _
                                                   New ObjectParameter("id", objEntityID)). _
                                             First()
                ' The note joins the context through the tracked entity's collection and is
                ' inserted on the next SaveChanges.
                objEntityNew.UserGuidances.Add(objUserGuidance)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error adding user guidance", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Links one note to both an entity and a keyword. Both lookups must match. If the entity
    ''' lookup fails, the keyword is never queried and nothing is saved.
    ''' </summary>
    Public Shared Sub AddUserGuidanceToKeyword(ByVal strConnectionUrl As String, _
                                               ByVal objEntityID As Guid, _
                                               ByVal objKeywordID As Guid, _
                                               ByVal objUserGuidance As UserGuidance)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Dim objEntity As Entity = objContext.Entities. _
                                          Where("it.EntityID = @id", _
                                                New ObjectParameter("id", objEntityID)). _
                                          First()
                ' This separate query reuses the parameter name "id", which is harmless because
                ' each ObjectParameter belongs only to its own query.
                Dim objKeywordNew As Keyword = objContext.Keywords. _
                                               Where("it.KeywordID = @id", _
                                                     New ObjectParameter("id", objKeywordID)). _
                                               First()
                ' The entity is set before the note is added to the keyword. Both relationships
                ' are then saved together by the single SaveChanges below.
                objUserGuidance.Entity = objEntity
                objKeywordNew.UserGuidances.Add(objUserGuidance)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error adding user guidance", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only UserGuidanceID is read from the argument. Its other values play no part in choosing the
    ''' row to delete.
    ''' </summary>
    Public Shared Sub RemoveUserGuidance(ByVal strConnectionUrl As String, _
                                         ByVal objUserGuidance As UserGuidance)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' DeleteObject needs an object that this context tracks, so the stored copy is
                ' loaded here. Passing the detached argument instead would throw.
                Dim objUserGuidanceNew As UserGuidance = objContext.UserGuidances. _
                                                         Where("it.UserGuidanceID = @id", _
                                                               New ObjectParameter("id", objUserGuidance.UserGuidanceID)). _
                                                         First()
                objContext.DeleteObject(objUserGuidanceNew)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error removing user guidance", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the stored note that has the same UserGuidanceID with the values carried by the
    ''' argument.
    ''' </summary>
    Public Shared Sub UpdateUserGuidance(ByVal strConnectionUrl As String, _
                                         ByVal objUserGuidance As UserGuidance)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' The result is not read afterwards. Loading it puts the stored row into the
                ' context so that ApplyCurrentValues can find a tracked object with the same key.
                ' Without this query, ApplyCurrentValues throws.
                Dim objUserGuidanceNew As UserGuidance = objContext.UserGuidances. _
                                                         Where("it.UserGuidanceID = @id", _
                                                               New ObjectParameter("id", objUserGuidance.UserGuidanceID)). _
                                                         First()
                ' ApplyCurrentValues copies only scalar values from the argument onto the tracked
                ' copy. Changes to the argument's Entity, ClassificationItem or Keyword links are
                ' not saved this way.
                objContext.ApplyCurrentValues("UserGuidances", objUserGuidance)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error updating user guidance", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the list queries, a missing ID makes First throw, so the caller gets an
    ''' LorviVanException rather than Nothing.
    ''' </summary>
    Public Shared Function GetUserGuidanceByID(ByVal strConnectionUrl As String, _
                                               ByVal objID As Guid) As UserGuidance
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' First runs the query before End Using disposes the context. The three Include
                ' calls load the related objects now, because the detached result cannot load them
                ' once the context is gone.
                Return objContext.UserGuidances. _
                                  Where("it.UserGuidanceID = @id", _
                                        New ObjectParameter("id", objID)). _
                                  Include("Entity"). _
                                  Include("ClassificationItem"). _
                                  Include("Keyword"). _
                                  Execute(MergeOption.NoTracking). _
                                  First()
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting user guidance by id", ex)
        End Try
    End Function

    ''' <summary>
    ''' There is no filter or OrderBy, so rows come back in whatever order the store returns them.
    ''' An empty table gives an empty list rather than an exception.
    ''' </summary>
    Public Shared Function GetAllUserGuidance(ByVal strConnectionUrl As String) As List(Of UserGuidance)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Return objContext.UserGuidances. _
                                  Include("Entity"). _
                                  Include("ClassificationItem"). _
                                  Include("Keyword"). _
                                  Execute(MergeOption.NoTracking). _
                                  ToList()
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting user guidance", ex)
        End Try
    End Function

    ''' <summary>
    ''' Matching goes through the ClassificationItem navigation property, and no match gives an
    ''' empty list. Results are sorted by DateAdded, oldest first, and only ClassificationItem is
    ''' loaded with them.
    ''' </summary>
    Public Shared Function GetUserGuidanceByClassificationItemID(ByVal strConnectionUrl As String, _
                                                                 ByVal objClassificationItemID As Guid) As List(Of UserGuidance)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Return objContext.UserGuidances. _
                                  Where("it.ClassificationItem.ClassificationItemID = @id", _
                                        New ObjectParameter("id", objClassificationItemID)). _
                                  OrderBy("it.DateAdded"). _
                                  Include("ClassificationItem"). _
                                  Execute(MergeOption.NoTracking). _
                                  ToList()
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting user guidance for classification item", ex)
        End Try
    End Function

    ''' <summary>
    ''' Same shape as the classification item query but filtered on the Entity link. Only Entity is
    ''' loaded alongside each note.
    ''' </summary>
    Public Shared Function GetUserGuidanceByEntityID(ByVal strConnectionUrl As String, _
                                                     ByVal objEntityID As Guid) As List(Of UserGuidance)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Return objContext.UserGuidances. _
                                  Where("it.Entity.EntityID = @id", _
                                        New ObjectParameter("id", objEntityID)). _
                                  OrderBy("it.DateAdded"). _
                                  Include("Entity"). _
                                  Execute(MergeOption.NoTracking). _
                                  ToList()
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting user guidance for entity", ex)
        End Try
    End Function

    ''' <summary>
    ''' Matches on the entity's string GuidanceID rather than its Guid key. The path
    ''' "Entity.PrimaryClassificationItem" loads the entity and its primary classification item in
    ''' one Include.
    ''' </summary>
    Public Shared Function GetUserGuidanceByEntityGuidanceID(ByVal strConnectionUrl As String, _
                                                             ByVal strGuidanceID As String) As List(Of UserGuidance)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Return objContext.UserGuidances. _
                                  Where("it.Entity.GuidanceID = @id", _
                                        New ObjectParameter("id", strGuidanceID)). _
                                  OrderBy("it.DateAdded"). _
                                  Include("Entity.PrimaryClassificationItem"). _
                                  Include("Keyword"). _
                                  Execute(MergeOption.NoTracking). _
                                  ToList()
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting user guidance for entity guidance id", ex)
        End Try
    End Function

    ''' <summary>
    ''' Filters on the Keyword link and sorts by DateAdded. It loads the keyword plus the entity
    ''' with its primary classification item, so callers can show all three from the detached
    ''' results.
    ''' </summary>
    Public Shared Function GetUserGuidanceByKeywordID(ByVal strConnectionUrl As String, _
                                                      ByVal objKeywordID As Guid) As List(Of UserGuidance)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Return objContext.UserGuidances. _
                                  Where("it.Keyword.KeywordID = @id", _
                                        New ObjectParameter("id", objKeywordID)). _
                                  OrderBy("it.DateAdded"). _
                                  Include("Keyword"). _
                                  Include("Entity.PrimaryClassificationItem"). _
                                  Execute(MergeOption.NoTracking). _
                                  ToList()
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting user guidance for keyword", ex)
        End Try
    End Function

    ''' <summary>
    ''' Like the keyword query, but it matches on the keyword's string GuidanceID and loads only
    ''' Entity, without its classification item.
    ''' </summary>
    Public Shared Function GetUserGuidanceByKeywordGuidanceID(ByVal strConnectionUrl As String, _
                                                              ByVal strGuidanceID As String) As List(Of UserGuidance)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                Return objContext.UserGuidances. _
                                  Where("it.Keyword.GuidanceID = @id", _
                                        New ObjectParameter("id", strGuidanceID)). _
                                  OrderBy("it.DateAdded"). _
                                  Include("Keyword"). _
                                  Include("Entity"). _
                                  Execute(MergeOption.NoTracking). _
                                  ToList()
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting user guidance for entity guidance id", ex)
        End Try
    End Function
End Class
End Namespace
