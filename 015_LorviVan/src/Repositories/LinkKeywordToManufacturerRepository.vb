' Manages the link rows between keywords and manufacturers through an object context. Each public
' method opens its own context from the connection string, works inside a Using block and disposes
' it before returning. Add, remove and update load the rows they touch in that context and then
' call the two-argument SaveChanges. The read methods return objects loaded by a context that has
' already been disposed. Every method catches any exception, logs its message and throws a
' LorviVanException that carries the original exception.
Option Strict On
Option Explicit On 
Option Infer Off
Imports System.Linq
Imports System.Data
Imports System.Data.Objects
Imports LorviVan.Domain
Imports QUAVOVEXLogging

Namespace Repositories

    ''' <summary>
    ''' Declared MustInherit and holding only Shared members, so it is used through the class name
    ''' and never instantiated.
    ''' </summary>
    Public MustInherit Class LinkKeywordToManufacturerRepository

        ''' <summary>
        ''' Attaches a caller-built link to an existing keyword and manufacturer. The link's own key
        ''' fields are not read; its parents come from the two ID arguments.
        ''' </summary>
        Public Shared Sub AddLinkKeywordToManufacturer(ByVal strConnectionUrl As String, ByVal objKeywordID As Guid, ByVal objManufacturerID As Guid, _
                                                       ByVal objLinkKeywordToManufacturer As LinkKeywordToManufacturer)
            Try
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Both parent lookups run before the link is touched, so if either ID has no
                    ' row, First throws and the link is never added to the context.
                    Dim objKeyword As Domain.Keyword = objContext.Keywords.Where("it.KeywordID = @id", New ObjectParameter("id", objKeywordID)).First()
                    Dim objManufacturer As Domain.Manufacturer = objContext.Manufacturers.Where("it.ManufacturerID = @id", New ObjectParameter("id", objManufacturerID)).First()

                    ' The manufacturer is set on the link and the link is put into the keyword's
                    ' collection, so the context tracks the new row with both parents attached
                    ' before the save.
                    objLinkKeywordToManufacturer.Manufacturer = objManufacturer
                    objKeyword.LinkKeywordToManufacturers.Add(objLinkKeywordToManufacturer)

                    'Use the WriteLock string to get a lock and a WriteLock is needed to edit.
                    ' SaveChanges holds the write lock while the edit is made.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                ' Every failure is logged and rethrown as LorviVanException with the original
                ' exception inside, including a missing row.
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding LinkKeywordToManufacturer", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Deletes the one link identified by the keyword and manufacturer pair.
        ''' </summary>
        Public Shared Sub RemoveLinkKeywordToManufacturer(ByVal strConnectionUrl As String, ByVal objKeywordID As Guid, _
                                                          ByVal objManufacturerID As Guid)
            Try
                Dim objLinkKeywordToManufacturer As LinkKeywordToManufacturer
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' DeleteObject works only on an entity that this context tracks, so the row is
                    ' first loaded here by its composite key. If no row matches, First throws and
                    ' nothing is deleted.
                    objLinkKeywordToManufacturer = objContext.LinkKeywordToManufacturers.Where( _
                        "it.KeywordID = @keywordID AND it.ManufacturerID = @manufacturerID", _
                        New ObjectParameter("keywordID", objKeywordID), _
                        New ObjectParameter("manufacturerID", objManufacturerID)).First()
                    objContext.DeleteObject(objLinkKeywordToManufacturer)

                    'Use the WriteLock string to get a lock and a WriteLock is needed to edit.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing LinkKeywordToManufacturer", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Overwrites a stored link with the values of a caller-supplied object, matched by its
        ''' KeywordID and ManufacturerID.
        ''' </summary>
        Public Shared Sub UpdateLinkKeywordToManufacturer(ByVal strConnectionUrl As String, ByVal objLinkKeywordToManufacturer As LinkKeywordToManufacturer)
            Try
                Dim objLinkKeywordToManufacturerFromDB As LinkKeywordToManufacturer
                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The loaded row is not used directly. Loading it makes the context track an
                    ' entity with that key, which ApplyCurrentValues needs. Without a tracked
                    ' match the call would throw.
                    objLinkKeywordToManufacturerFromDB = objContext.LinkKeywordToManufacturers.Where( _
                        "it.KeywordID = @keywordID AND it.ManufacturerID = @manufacturerID", _
                        New ObjectParameter("keywordID", objLinkKeywordToManufacturer.KeywordID), _
                        New ObjectParameter("manufacturerID", objLinkKeywordToManufacturer.ManufacturerID)).First()
                    ' Copies the scalar values of the passed object onto the tracked row under the
                    ' entity set name given as a string, which must match the set's name in the
                    ' model. Navigation properties are not copied.
                    objContext.ApplyCurrentValues("LinkKeywordToManufacturers", objLinkKeywordToManufacturer)

                    'Use the WriteLock string to get a lock and a WriteLock is needed to edit.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating LinkKeywordToManufacturer", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the single link for the pair. A missing pair ends in a LorviVanException, not
        ''' Nothing.
        ''' </summary>
        Public Shared Function GetLinkKeywordToManufacturerByID(ByVal strConnectionUrl As String, ByVal objKeywordID As Guid, _
                                                                ByVal objManufacturerID As Guid) As LinkKeywordToManufacturer
            Try
                Dim objLinkKeywordToManufacturer As LinkKeywordToManufacturer

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objLinkKeywordToManufacturer = objContext.LinkKeywordToManufacturers.Where( _
                        "it.KeywordID = @keywordID AND it.ManufacturerID = @manufacturerID", _
                        New ObjectParameter("keywordID", objKeywordID), _
                        New ObjectParameter("manufacturerID", objManufacturerID)).First()
                End Using
                Return objLinkKeywordToManufacturer
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkKeywordToManufacturer by id", ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns every link for one manufacturer. The list is empty, not Nothing, when the
        ''' manufacturer has no links.
        ''' </summary>
        Public Shared Function GetLinkKeywordToManufacturerByManufacturerID(ByVal strConnectionUrl As String, _
                                                                            ByVal objManufacturerID As Guid) As List(Of LinkKeywordToManufacturer)
            Try
                Dim objLinkKeywordToManufacturerList As List(Of LinkKeywordToManufacturer)

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objLinkKeywordToManufacturerList = objContext.LinkKeywordToManufacturers.Where( _
                        "it.manufacturerID = @id", _
                        New ObjectParameter("id", objManufacturerID)).ToList()
                End Using
                Return objLinkKeywordToManufacturerList
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkKeywordToManufacturer by manufacturer id", ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns every link for one keyword. The list is empty when none exist.
        ''' </summary>
        Public Shared Function GetLinkKeywordToManufacturerByKeywordID(ByVal strConnectionUrl As String, _
                                                                       ByVal objKeywordID As Guid) As List(Of LinkKeywordToManufacturer)
            Try
                Dim objLinkKeywordToManufacturerList As List(Of LinkKeywordToManufacturer)

                Using objContext As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objLinkKeywordToManufacturerList = objContext.LinkKeywordToManufacturers.Where( _
                        "it.keywordID = @id", _
                        New ObjectParameter("id", objKeywordID)).ToList()
                End Using
                Return objLinkKeywordToManufacturerList
            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.ERR, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting LinkKeywordToManufacturer by entity id", ex)
            End Try
        End Function

    End Class

End Namespace
