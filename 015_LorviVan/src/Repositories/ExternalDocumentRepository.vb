Option Explicit On
Option Strict On

Imports System.Data.Objects
Imports LorviVan.Domain
Imports QUAVOVEXLogging.Logging

Namespace Repositories

    ''' <summary>
    ''' MustInherit with only Shared members means callers use the methods through the type and
    ''' never create an instance directly.
    ''' </summary>
    Public MustInherit Class ExternalDocumentRepository

        ''' <summary>
        ''' Adds a new object into the database through the ObjectContext
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection to access synchronization database</param>
        ''' <param name="objExternalDocument">Object to be added</param>
        Public Shared Sub Add(ByVal strConnectionUrl As String, ByVal objExternalDocument As ExternalDocument)
            Try
                Using myContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    'Add item
                    myContext.AddToExternalDocuments(objExternalDocument)

                    'Write synchronization changes
                    myContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                ' Only the message is logged; the full exception stays available as the inner
                ' exception of the LorviVanException thrown next.
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding external document", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Adds a list of external documents to the database.
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection to access synchronization database</param>
        Public Shared Sub AddRange(ByVal strConnectionUrl As String, ByVal objExternalDocuments() As ExternalDocument)
            Try
                Using myContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'Add item
                    For Each objExternalDocument As ExternalDocument In objExternalDocuments
                        ' A Nothing array fails here and is reported as an add error.
                        myContext.AddToExternalDocuments(objExternalDocument)
                    Next

                    'Write synchronization changes
                    ' One SaveChanges for the whole array, so the documents are written together
                    ' after the lock is taken once. An empty array still takes and releases the
                    ' lock.
                    myContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding external document", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Removes an object from the database through the ObjectContext
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection to access synchronization database</param>
        ''' <param name="objExternalDocument">Object to be removed</param>
        Public Shared Sub Remove(ByVal strConnectionUrl As String, ByVal objExternalDocument As ExternalDocument)
            Try
                Using myContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'Retrieve item
                    Dim objReturned As ExternalDocument = myContext.ExternalDocuments.Where("it.externalDocumentId = @id", New ObjectParameter("id", objExternalDocument.externalDocumentId)).First

                    'Delete item
                    myContext.DeleteObject(objReturned)

                    'Write synchronization changes
                    myContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing external document", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Updates an object in the database through the ObjectContext
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection to access synchronization database</param>
        ''' <param name="objExternalDocument">Object to be updated</param>
        Public Shared Sub Update(ByVal strConnectionUrl As String, ByVal objExternalDocument As ExternalDocument)
            Try
                Using myContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    'Retrieve item
                    Dim objReturned As ExternalDocument = myContext.ExternalDocuments.Where("it.externalDocumentId = @id", New ObjectParameter("id", objExternalDocument.externalDocumentId)).First

                    'Update item
                    myContext.ApplyCurrentValues(Of ExternalDocument)("ExternalDocuments", objExternalDocument)

                    'Write synchronization changes
                    myContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating external document", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns an externalDocument from the database through the ObjectContext, based on its ID
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection to access synchronization database</param>
        ''' <param name="objID">Object's ID</param>
        ''' <returns>ExternalDocument object whose ID matches the objID parameter</returns>
        Public Shared Function GetByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As ExternalDocument
            Dim objReturned As ExternalDocument

            Try
                'Get item
                Using myContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Returns a document or throws; a missing id never yields Nothing.
                    objReturned = myContext.ExternalDocuments.Where("it.externalDocumentId = @id", New ObjectParameter("id", objID)).First

                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting external document by id", ex)
            End Try

            ' Reached only when the query succeeded, so objReturned is always assigned here.
            Return objReturned
        End Function

        ''' <summary>
        ''' Returns a list of externalDocuments from the database through the ObjectContext, based on its referenceID
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection to access synchronization database</param>
        ''' <param name="strReferenceID">objectionReference's ID</param>
        ''' <returns>List of externalDocuments whose reference ID matches the strReferenceID parameter</returns>
        Public Shared Function GetByReferenceID(ByVal strConnectionUrl As String, ByVal strReferenceID As String) As List(Of ExternalDocument)
            Dim objReturned As List(Of ExternalDocument)

            Try
                'Get item
                Using myContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The reference id goes in as a query parameter, not into the query text. No
                    ' matches give an empty list, not an error.
                    objReturned = myContext.ExternalDocuments.Where("it.referenceId = @id", New ObjectParameter("id", strReferenceID)).ToList()
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting external document by reference id", ex)
            End Try

            Return objReturned
        End Function

        ''' <summary>
        ''' Returns a list of all Document type objects in the database
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection to access synchronization database</param>
        ''' <returns>List of objects</returns>
        Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of ExternalDocument)
            Try
                'Get items
                Dim objReturned As List(Of ExternalDocument)

                Using myContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' ToList runs the query before End Using disposes the context; a deferred
                    ' query would fail once the context is gone.
                    objReturned = myContext.ExternalDocuments.ToList

                End Using

                Return objReturned
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting external documents", ex)
            End Try
        End Function

    End Class

End Namespace
