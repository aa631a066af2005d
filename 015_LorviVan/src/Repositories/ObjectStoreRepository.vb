' Stores, removes and reads ObjectStore rows, each call opening its own Entity Framework context
' from ConnectionFactory.GetObjectContext with the caller's connection string. Calls share no
' state: the Using block disposes the context before the method returns, so returned entities are
' no longer tracked by any context. Every failure is logged at error severity with the exception
' message. It is then rethrown as an LorviVanException that keeps the original as its inner
' exception.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports System.Data.Objects
Imports LorviVan.Domain
Imports QUAVOVEXLogging


Namespace Repositories

    ''' <summary>
    ''' Repository class for all data access to the Object Stores
    ''' </summary>
    Public MustInherit Class ObjectStoreRepository

#Region "Write Methods"

        ''' <summary>
        ''' Inserts the passed object as a new row. AddToObjectStores stages it, and the SaveChanges
        ''' overload that also receives the connection string writes it.
        ''' </summary>
        Public Shared Sub Add(ByVal strConnectionUrl As String, ByVal objObjectStore As ObjectStore)

            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objContext.AddToObjectStores(objObjectStore)

                    ' The change is staged before the lock is taken, so the lock covers only
                    ' SaveChanges.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding object store item", ex)
            End Try
        End Sub

        Public Shared Sub Remove(ByVal strConnectionUrl As String, ByVal objObjectStore As ObjectStore)

            Try


                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objObjectStoreToRemove As ObjectStore
                    ' First throws when no store has this ID, so removing a missing store raises
                    ' an LorviVanException rather than doing nothing.
                    objObjectStoreToRemove = objContext.ObjectStores.Where("it.ObjectID = @id", New ObjectParameter("id", objObjectStore.ObjectID)).First

                    ' DeleteObject acts on the entity this context just loaded, not on the
                    ' caller's instance, so only the argument's ObjectID matters.
                    objContext.DeleteObject(objObjectStoreToRemove)

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing object store item", ex)
            End Try
        End Sub

#End Region

#Region "Read Methods"

        Public Shared Function GetByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As ObjectStore

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The GUID reaches the Entity SQL predicate as a parameter. First raises when
                    ' no row matches, and the Catch turns that into an LorviVanException, so
                    ' callers never receive Nothing.
                    Return objContext.ObjectStores.Where("it.ObjectID = @id", New ObjectParameter("id", objID)).First
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting object store item by id", ex)
            End Try
        End Function

        Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of ObjectStore)
            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' ToList runs the query inside the Using block, before the context is
                    ' disposed. Rows come back sorted by Title, and an empty table gives an empty
                    ' list.
                    Return (From Items In objContext.ObjectStores
                           Order By Items.Title).ToList()
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting object store item", ex)
            End Try
        End Function

#End Region



    End Class
End Namespace
