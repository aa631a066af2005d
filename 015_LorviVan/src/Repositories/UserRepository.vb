' Adds, deletes, updates and reads User rows. Each call opens its own emSpecification context from
' the connection URL and disposes it before returning. Delete and update first load the stored
' user by UserID so that the context tracks it, then save. Any error is logged and rethrown as a
' LorviVanException that wraps the original exception.
Imports LorviVan.Domain
Imports QUAVOVEXLogging.Logging
Imports System.Data.Objects

Namespace Repositories
Public MustInherit Class UserRepository
    ''' <summary>
    ''' AddToUsers marks the user as new without checking whether it already exists. A duplicate key
    ''' therefore fails at SaveChanges and reaches the caller wrapped in a LorviVanException.
    ''' </summary>
    Public Shared Sub AddUser(ByVal strConnectionUrl As String, _
                              ByVal objUser As User)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                objContext.AddToUsers(objUser)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error adding user", ex)
        End Try
    End Sub

    Public Shared Sub RemoveUser(ByVal strConnectionUrl As String, _
                                 ByVal objUser As User)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' Only UserID is read from the argument. The tracked copy loaded here is what
                ' DeleteObject requires, because the detached argument would be rejected.
                Dim objUserNew As User = objContext.Users. _
                                         Where("it.UserID = @id", _
                                               New ObjectParameter("id", objUser.UserID)). _
                                         First()
                objContext.DeleteObject(objUserNew)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error removing user", ex)
        End Try
    End Sub

    Public Shared Sub UpdateUser(ByVal strConnectionUrl As String, _
                                 ByVal objUser As User)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' Loading the stored user lets ApplyCurrentValues find a tracked object with the
                ' same key. It then copies the argument's scalar values onto that object, and
                ' relationship changes are not applied.
                Dim objUserNew As User = objContext.Users. _
                                         Where("it.UserID = @id", _
                                               New ObjectParameter("id", objUser.UserID)). _
                                         First()
                objContext.ApplyCurrentValues("Users", objUser)
                objContext.SaveChanges(strConnectionUrl, True)
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error updating user", ex)
        End Try
    End Sub

    Public Shared Function GetUserByID(ByVal strConnectionUrl As String, _
                                       ByVal objID As Guid) As User
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' This uses the default merge option and no Include. The returned user comes from
                ' a context that is already disposed, and this query loads none of its related
                ' rows. A missing ID makes First throw.
                Return objContext.Users. _
                                  Where("it.UserID = @id", _
                                        New ObjectParameter("id", objID)). _
                                  First()
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting user by id", ex)
        End Try
    End Function

    Public Shared Function GetUsers(ByVal strConnectionUrl As String) As List(Of User)
        Try
            Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' ToList runs the query inside the Using block, before disposal. No OrderBy is
                ' applied, so the list follows the store's order, and an empty table gives an
                ' empty list.
                Return objContext.Users. _
                                  ToList()
            End Using
        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting users", ex)
        End Try
    End Function
End Class
End Namespace
