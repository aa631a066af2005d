Imports System.Data.Objects
Imports System.Xml.Linq
Imports QUAVOVEXLogging.Logging
Imports LorviVan.Domain

Namespace Repositories
    ''' <summary>
    ''' Repository class to support CRUD operations against the DrawingAndDocument
    ''' entity.
    ''' </summary>
    Public MustInherit Class DrawingAndDocumentRepository

        ''' <summary>
        ''' Adds a DrawingAndDocument to the database.
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection string to the database</param>
        ''' <param name="objDrawingAndDocument">DrawingAndDocument object - the object to be added</param>
        Public Shared Sub Add(ByVal strConnectionUrl As String, ByVal objDrawingAndDocument As DrawingAndDocument)
            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objContext.AddToDrawingAndDocuments(objDrawingAndDocument)

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error adding DrawingAndDocument", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Remove a DrawingAndDocument from the database.
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection string to the database</param>
        ''' <param name="objDrawingAndDocument">DrawingAndDocument object - the object to be removed</param>
        Public Shared Sub Remove(ByVal strConnectionUrl As String, ByVal objDrawingAndDocument As DrawingAndDocument, ByRef objKeywordsUpdated As List(Of Guid))
            Try
                Dim objDocumentToDelete As DrawingAndDocument

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' First throws when no row has this DocumentID; the catch below wraps that in
                    ' an LorviVanException. Only the DocumentID of the passed object is used, and
                    ' the row is reloaded into this context.
                    objDocumentToDelete = objContext.DrawingAndDocuments.Where("it.DocumentID = @id",
                                             New ObjectParameter("id", objDrawingAndDocument.DocumentID)).First()

                    ' The keywords must be loaded here, or the markup rewrite below walks an empty
                    ' collection and no keyword text is changed.
                    If Not objDocumentToDelete.Keywords.IsLoaded Then objDocumentToDelete.Keywords.Load()

                    'need to fix keyword links here...
                    RemoveDocumentKeywordLinks(objContext, objDocumentToDelete, objKeywordsUpdated)

                    ' Clearing the links removes the document-keyword association rows before the
                    ' document itself is deleted.
                    objDocumentToDelete.Keywords.Clear()

                    objContext.DeleteObject(objDocumentToDelete)
                    ' The write lock is taken only around SaveChanges, after all reads and edits
                    ' are done.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error removing DrawingAndDocument", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Updates a DrawingAndDocument in the database.
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection string to the database</param>
        ''' <param name="objDrawingAndDocument">DrawingAndDocument object - the object to be updated</param>
        Public Shared Sub Update(ByVal strConnectionUrl As String, ByVal objDrawingAndDocument As DrawingAndDocument)
            Try
                Dim objDocumentFromDB As DrawingAndDocument
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Loading the row attaches an entity with this key to the context, which
                    ' ApplyCurrentValues needs in order to find its target.
                    objDocumentFromDB = objContext.DrawingAndDocuments.Where("it.DocumentID = @id",
                                               New ObjectParameter("id", objDrawingAndDocument.DocumentID)).First()

                    ' Only scalar values are copied onto the loaded entity. Keyword links on the
                    ' passed object are not applied.
                    objContext.ApplyCurrentValues("DrawingAndDocuments", objDrawingAndDocument)
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error updating DrawingAndDocument", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns a DrawingAndDocument object from the database that matches the
        ''' given ID.
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection string to the database</param>
        ''' <param name="objID">Guid - the primary key of the DrawingAndDocument to find</param>
        ''' <returns>DrawingAndDocument - the object located</returns>
        Public Shared Function GetByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As DrawingAndDocument
            Try
                Dim objLocatedDoc As DrawingAndDocument

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Navigation collections are not loaded before the context is disposed, so
                    ' callers get only scalar values.
                    objLocatedDoc = objContext.DrawingAndDocuments.Where("it.DocumentID = @id",
                                               New ObjectParameter("id", objID)).First()
                End Using
                Return objLocatedDoc
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting DrawingAndDocument by id", ex)
            End Try
        End Function
#Region " Keyword AND Document Functions"

        ''' <summary>
        ''' Gets all of the DrawingAndDocuments from the database.
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection string to the database</param>
        ''' <returns>List(Of DrawingAndDocument) - list of DrawingAndDocument objects</returns>
        Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of DrawingAndDocument)
            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' ToList runs the query inside the Using block, before the context is
                    ' disposed.
                    Return objContext.DrawingAndDocuments.ToList()
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting DrawingAndDocument by id", ex)
            End Try
        End Function
        ''' <summary>
        ''' Handles removing selected documents from the keyword links...
        ''' </summary>
        Friend Shared Sub RemoveDocumentKeywordLinks(ByVal objContext As emSpecification, ByVal objFromDB As DrawingAndDocument, ByRef objKeywordsUpdated As List(Of Guid))
            Dim sNewDocumentKeywords As String

            Try
                For Each oneKeyword As Keyword In objFromDB.Keywords
                    Try
                        ' Whitespace is kept so that the serialized link markup matches the text
                        ' held in KeywordValue.
                        Dim objParsedKeyword As XElement = XElement.Parse(oneKeyword.KeywordValue, LoadOptions.PreserveWhitespace)
                        ' Doc elements are matched by comparing their type attribute with the
                        ' document ID in Guid string form.
                        Dim objAllDocLinks As XElement() = (From DL As XElement In objParsedKeyword...<Doc> Where DL.@type = objFromDB.DocumentID.ToString()).ToArray()

                        Dim newDocLink As String = ""
                        sNewDocumentKeywords = ""
                        For Each onedoclink As XElement In objAllDocLinks
                            newDocLink = onedoclink.Value
                            newDocLink = newDocLink.TrimEnd()
                            sNewDocumentKeywords = objParsedKeyword.ToString(System.Xml.Linq.SaveOptions.DisableFormatting)
                            ' Replace swaps every occurrence of the first matching link's
                            ' unformatted markup for the trimmed link text, turning the link into
                            ' plain text. For example, <Doc type="id">Plan A </Doc> becomes Plan
                            ' A.
                            sNewDocumentKeywords = sNewDocumentKeywords.Replace(objAllDocLinks.First().ToString(System.Xml.Linq.SaveOptions.DisableFormatting), newDocLink)
                        Next
                        oneKeyword.KeywordValue = sNewDocumentKeywords
                        objKeywordsUpdated.Add(oneKeyword.KeywordID)
                    Catch ex As Exception
                        WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + ex.Message)
                    End Try

                Next
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Called by the keyword repository when a keyword is updated
        ''' to set any documents that are linked to it...
        ''' </summary>
        Friend Shared Sub UpdatedDocumentKeywordLinks(ByVal objContext As emSpecification, ByVal objKeywordId As Guid)
            Try
                ' If no keyword matches, the next line throws and the catch below only logs it.
                Dim objFromDB = objContext.Keywords.Where("it.KeywordId = @id",
                                                          New ObjectParameter("id", objKeywordId)).FirstOrDefault()

                Dim sNewKeywordId As String = objFromDB.KeywordID.ToString()
                If Not objFromDB.DrawingAndDocuments.IsLoaded Then objFromDB.DrawingAndDocuments.Load()
                ' All links are dropped and rebuilt from the Doc elements in the markup, so the
                ' links mirror the keyword text. An empty value leaves the keyword with no
                ' documents. Nothing is saved here; changes are only tracked on objContext.
                objFromDB.DrawingAndDocuments.Clear()

                If Not String.IsNullOrEmpty(objFromDB.KeywordValue) Then
                    Dim xParsedKeyword As XElement = XElement.Parse(objFromDB.KeywordValue)
                    Dim allDocLinks = (From doclink In xParsedKeyword...<Doc>
                                           Select doclink).ToArray()

                    Dim guidNewDocumentID As Guid
                    For Each oneDoc In allDocLinks
                        ' Guid.Parse throws on a malformed type attribute. That ends the rebuild
                        ' at this element, and the catch only logs it.
                        guidNewDocumentID = Guid.Parse(oneDoc.@type)
                        Dim objDocsFromDB = objContext.DrawingAndDocuments.Where("it.DocumentID = @id",
                                                   New ObjectParameter("id", guidNewDocumentID)).FirstOrDefault()

                        ' Doc links whose document no longer exists are skipped.
                        If objDocsFromDB IsNot Nothing Then
                            ' Several Doc elements may point to the same document; this keeps a
                            ' single link.
                            If Not objFromDB.DrawingAndDocuments.Contains(objDocsFromDB) Then
                                objFromDB.DrawingAndDocuments.Add(objDocsFromDB)
                            End If
                        End If
                    Next
                End If

            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Associates a document with a keyword WITHOUT adding a link in the keyword...
        ''' </summary>
        Public Shared Sub AssociateDocumentIDWithKeywordID(ByVal strConnectionURL As String, ByVal objDocumentID As Guid, _
                                                           ByVal objKeywordID As Guid, ByVal bRemoveAssociation As Boolean)
            Try
                Dim objDocument As DrawingAndDocument
                Dim objKeyword As Keyword

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)
                    ' Include loads the existing keyword links, so Remove below can find the
                    ' keyword in the collection.
                    objDocument = objContext.DrawingAndDocuments.Where("it.DocumentID = @id",
                                         New ObjectParameter("id", objDocumentID)).Include("Keywords").First()

                    objKeyword = objContext.Keywords.Where("it.KeywordID = @id",
                                         New ObjectParameter("id", objKeywordID)).First()

                    ' Only the association changes; the keyword markup is left as it is.
                    If bRemoveAssociation = False Then
                        objDocument.Keywords.Add(objKeyword)
                    Else
                        objDocument.Keywords.Remove(objKeyword)
                    End If

                    objContext.SaveChanges(strConnectionURL, True)
                End Using
            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + ex.Message)
                If bRemoveAssociation = False Then
                    Throw New LorviVanException("Error associating document with keyword", ex)
                Else
                    Throw New LorviVanException("Error disassociating document from keyword", ex)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Retrieves the list of DrawingAndDocument objects for the given keyword ID
        ''' from the database.
        ''' </summary>
        ''' <param name="strConnectionUrl">The connection string to the database</param>
        ''' <param name="objKeywordID">Guid - the primary key of the parent object</param>
        ''' <returns>List(Of DrawingAndDocument)</returns>
        Public Shared Function GetDocumentAndDrawingsForKeywordID(ByVal strConnectionUrl As String,
                                                                  ByVal objKeywordID As Guid) As List(Of DrawingAndDocument)
            Try
                Dim objKeywordToGet As Keyword

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Include fetches the documents in the same query, and ToList materialises
                    ' them before the context is disposed.
                    objKeywordToGet = objContext.Keywords.Where("it.KeywordID = @id",
                                       New ObjectParameter("id", objKeywordID)).Include("DrawingAndDocuments").First()

                    Return objKeywordToGet.DrawingAndDocuments.ToList()
                End Using

            Catch ex As Exception
                WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " + ex.Message)
                Throw New LorviVanException("Error getting report by parent entity id", ex)
            End Try

        End Function
#End Region

    End Class
End Namespace
