' Persists ProvisionalSum rows and the many-to-many links between provisional sums and keywords,
' using a fresh Entity Framework context from ConnectionFactory.GetObjectContext for every call.
' The write methods stage their changes and then call the SaveChanges overload that takes the
' connection string. Update and delete first reload the stored sum by ProvisionalSumID so the
' context tracks it. The association methods load one side with Include, so its related collection
' is populated before it is changed or read. Any failure is logged at error severity and rethrown
' as an LorviVanException.
Imports System.Data.Entity
Imports System.Data.Objects
Imports QUAVOVEXLogging
Imports LorviVan.Domain

Namespace Repositories
    ''' <summary>
    ''' MustInherit and holding only Shared members, so the class is used through its type name and
    ''' never instantiated.
    ''' </summary>
    Public MustInherit Class ProvisionalSumRepository

#Region "Write Methods"

        ''' <summary>
        ''' Creates a new ProvisionalSum object
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection string</param>
        ''' <param name="objProvisionalSum">New ProvisionalSum object</param>
        Public Shared Sub Add(ByVal strConnectionUrl As String, ByVal objProvisionalSum As ProvisionalSum)

            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Stages the new entity in the context's ProvisionalSums set. Nothing reaches
                    ' the database until the SaveChanges call below.
                    objContext.AddToProvisionalSums(objProvisionalSum)

                    ' The lock is taken after the sum is staged, so it covers only SaveChanges.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding ProvisionalSum", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Removes a provisional sum object
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection string</param>
        ''' <param name="objProvisionalSum">ProvisionalSum object to remove</param>
        Public Shared Sub Remove(ByVal strConnectionUrl As String, ByVal objProvisionalSum As ProvisionalSum)

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objNewProvisionalSum As ProvisionalSum
                    ' Only ProvisionalSumID is taken from the argument. The sum deleted is the one
                    ' loaded into this context, and an unknown ID makes First throw.
                    objNewProvisionalSum = objContext.ProvisionalSums.Where("it.ProvisionalSumID = @id", New ObjectParameter("id", objProvisionalSum.ProvisionalSumID)).First

                    ' The Keywords collection is loaded only when it is not loaded yet. It must
                    ' hold every linked keyword before Clear can remove those links.
                    If Not objNewProvisionalSum.Keywords.IsLoaded Then
                        objNewProvisionalSum.Keywords.Load()
                    End If

                    ' Clearing unlinks the sum from each keyword, so the link rows are removed in
                    ' the same SaveChanges as the sum itself. The keywords themselves are not
                    ' deleted.
                    objNewProvisionalSum.Keywords.Clear()
                    objContext.DeleteObject(objNewProvisionalSum)

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing ProvisionalSum", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Updates a provisional sum object
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection string</param>
        ''' <param name="objProvisionalSum">ProvisionalSum object to update</param>
        Public Shared Sub Update(ByVal strConnectionUrl As String, ByVal objProvisionalSum As ProvisionalSum)

            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Loading the stored sum makes it tracked, which ApplyCurrentValues requires.
                    ' An unknown ID fails here, before anything is copied.
                    Dim objOldProvisionalSum As ProvisionalSum = objContext.ProvisionalSums.Where("it.ProvisionalSumID = @id", New ObjectParameter("id", objProvisionalSum.ProvisionalSumID)).First

                    ' Only scalar values are copied from the passed object, so changes to its
                    ' Keywords collection are not saved here. Keyword links are changed through
                    ' AssociateProvisionalSumIDWithKeywordID instead.
                    objContext.ApplyCurrentValues("ProvisionalSums", objProvisionalSum)

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating ProvisionalSum", ex)
            End Try
        End Sub

#End Region

#Region "Read Methods"


        ''' <summary>
        ''' Gets a provisional sum object
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection string</param>
        ''' <param name="objID">ID to get</param>
        ''' <returns>ProvisionalSum object</returns>
        Public Shared Function GetByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As ProvisionalSum

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First raises when no sum has this ID, so the caller gets an
                    ' LorviVanException rather than Nothing.
                    Return objContext.ProvisionalSums.Where("it.ProvisionalSumID = @id", New ObjectParameter("id", objID)).First
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting ProvisionalSum by id", ex)
            End Try
        End Function

        ''' <summary>
        '''  Gets all provisional sum object
        ''' </summary>
        ''' <param name="strConnectionUrl">Connection string</param>
        ''' <returns>ProvisionalSum object</returns>
        Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of ProvisionalSum)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Returns every sum in no particular order. An empty table yields an empty
                    ' list, and ToList runs before the context is disposed.
                    Return (From Items In objContext.ProvisionalSums).ToList()
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting ProvisionalSum by id", ex)
            End Try
        End Function

#End Region

#Region "Associations"

        ''' <summary>
        '''  Associates a provisional sum with a keyword
        ''' </summary>
        ''' <param name="strConnectionUrl">connection string</param>
        ''' <param name="objProvisionalSumID">Provisional sum to associate</param>
        ''' <param name="objKeywordID">Keyword to associate with</param>
        ''' <param name="bRemoveAssociation">To disassociate the ItemDocumentID</param>
        Public Shared Sub AssociateProvisionalSumIDWithKeywordID(ByVal strConnectionURL As String, _
                                                                 ByVal objProvisionalSumID As Guid, _
                                                               ByVal objKeywordID As Guid, _
                                                               ByVal bRemoveAssociation As Boolean)

            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)
                    ' Include loads the sum's existing keywords along with it, so Add and Remove
                    ' below work on a populated collection. Both lookups use First, so an unknown
                    ' sum or keyword ID fails before anything changes.
                    Dim objProvisionalSum As ProvisionalSum = objContext.ProvisionalSums.Where("it.ProvisionalSumID = @id", New ObjectParameter("id", objProvisionalSumID)).Include("Keywords").First
                    Dim objKeyword As Keyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordID)).First

                    ' bRemoveAssociation picks the direction: False links the keyword to the sum,
                    ' and True unlinks it. Removing a keyword that is not linked leaves the
                    ' collection unchanged, so SaveChanges then has no link to delete.
                    If Not bRemoveAssociation Then
                        objProvisionalSum.Keywords.Add(objKeyword)
                    Else
                        objProvisionalSum.Keywords.Remove(objKeyword)
                    End If

                    objContext.SaveChanges(strConnectionURL, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                ' The wrapped message follows the requested direction, so callers can tell a
                ' failed link from a failed unlink.
                If bRemoveAssociation = False Then
                    Throw New LorviVanException("Error associating document with keyword", ex)
                Else
                    Throw New LorviVanException("Error disassociating document from keyword", ex)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Gets a collection of provisional sums for keyword
        ''' </summary>
        ''' <param name="strConnectionUrl">connection string</param>
        ''' <param name="objKeywordID">Parent keyword id</param>
        ''' <returns>list of provisional sums</returns>
        Public Shared Function GetProvisionalSumForKeywordID(ByVal strConnectionUrl As String, ByVal objKeywordID As Guid) As List(Of ProvisionalSum)
            Dim objProvisionalSum As List(Of ProvisionalSum)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Include fetches the keyword's provisional sums in the same query. An unknown
                    ' keyword ID makes First throw, while a keyword with no sums gives an empty
                    ' list.
                    Dim objKeyword As Keyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordID)).Include("ProvisionalSums").First

                    ' The list is built inside the Using block, while the context is still open.
                    objProvisionalSum = objKeyword.ProvisionalSums.ToList()
                End Using

            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting report by parent entity id", ex)
            End Try
            ' This line is reached only when the Try completed, since the Catch always rethrows,
            ' so the list is always assigned here.
            Return objProvisionalSum
        End Function
#End Region

    End Class
End Namespace
