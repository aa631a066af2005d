Imports System.Data.Objects
Imports LorviVan.Domain
Imports LorviVan.LorviVanException
Imports QUAVOVEXLogging.Logging

Namespace Repositories
''' <summary>
''' This is the class for persisting reports 
''' </summary>
''' <remarks>This class is thread safe</remarks>
Public MustInherit Class ReportRepository


#Region " Basic CRUD functionality "

    ''' <summary>
    ''' Adds a report to the specification model
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objReport">The report to add</param>
    Public Shared Sub AddReport(ByVal strConnectionUrl As String, _
                                ByVal objReport As LorviVan.Domain.Report)

        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                context.AddToReports(objReport)

                ' The write lock is taken only after the context holds its pending changes and
                ' just before SaveChanges, so it covers the database write and nothing else.
                context.SaveChanges(strConnectionUrl, True)
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error adding report", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Used to add a range of reports to the specification model
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objReports">The reports to add</param>
    Public Shared Sub AddRangeOfReports(ByVal strConnectionUrl As String, _
                                        ByVal objReports() As LorviVan.Domain.Report)

        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                ' All reports go into one context and are saved by one SaveChanges call, so they
                ' are written together or not at all. An empty array still reaches SaveChanges,
                ' which then has nothing to write.
                For Each objReport In objReports
                    context.AddToReports(objReport)
                Next

                context.SaveChanges(strConnectionUrl, True)

            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error adding range of reports", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes a report based on the report ID
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objReport">The report to remove</param>
    Public Shared Sub RemoveReport(ByVal strConnectionUrl As String, _
                                     ByVal objReport As LorviVan.Domain.Report)

        Try

            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' Query - parameters need to be of type ObjectParameter

                Dim objReportDAL As LorviVan.Domain.Report = _
                    context.Reports.Where("it.ReportID = @id", _
                         New ObjectParameter("id", objReport.ReportID)).First()

                ' Here we are clearing out the references to allow easy deletion
                If Not (objReportDAL.Entities.IsLoaded) Then objReportDAL.Entities.Load()
                ' The Entities collection is loaded before Clear so that every existing link to an
                ' entity is marked for removal, not only the ones already tracked. DeleteObject
                ' and the link removals are then saved in the same SaveChanges call. First above
                ' throws when no report has this ID, and the caller gets an LorviVanException.
                objReportDAL.Entities.Clear()


                context.DeleteObject(objReportDAL)
                context.SaveChanges(strConnectionUrl, True)
            End Using


        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error removing report", ex)
        End Try

    End Sub


    ''' <summary>
    ''' Updates a report to the specification model
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objReport">The report to update</param>
    Public Shared Sub UpdateReport(ByVal strConnectionUrl As String, _
                                   ByVal objReport As LorviVan.Domain.Report)

        Try

            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' Query - parameters need to be of type ObjectParameter

                Dim objReportDAL As LorviVan.Domain.Report = _
                    context.Reports.Where("it.ReportID = @id", _
                         New ObjectParameter("id", objReport.ReportID)).First()

                ' The query above brings the stored report into the context. ApplyCurrentValues
                ' then copies the scalar values of the passed-in report onto that tracked
                ' instance, matched by key. Links to entities on the passed-in report are not
                ' copied. An unknown ReportID makes First throw before anything is applied.
                context.ApplyCurrentValues("Reports", objReport)

                context.SaveChanges(strConnectionUrl, True)

            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error updating space", ex)
        End Try

        ' we don't return the object, since the ID should never change after creation
    End Sub

    ''' <summary>
    ''' Gets a report based on its id
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objID">The report id</param>
    Public Shared Function GetReportByID(ByVal strConnectionUrl As String, _
                                            ByVal objID As Guid) As LorviVan.Domain.Report
        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' First throws when no report has this ID, so a missing report ends as an
                ' LorviVanException and never as Nothing. Entities is not included, so it is not
                ' loaded when the report leaves the disposed context.
                Return context.Reports.Where("it.ReportID = @id", _
                       New ObjectParameter("id", objID)).First()
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting report by id", ex)
        End Try
    End Function

    ''' <summary>
    ''' Gets all the reports 
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <returns>A list of reports</returns>
    Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of LorviVan.Domain.Report)
        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                ' This loads every report in one query, without their linked entities. An empty
                ' table gives an empty list.
                Return context.Reports.ToList()
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting Report by id", ex)
        End Try
    End Function

#End Region

#Region " Real M:N between reports and entities "

    ''' <summary>
    ''' Associates a report to an entity
    ''' </summary>
    ''' <param name="strConnectionURL">The Connection URL</param>
    ''' <param name="objParentReportID">The id of the report</param>
    ''' <param name="objChildEntityID">The ID of the entity</param>
    ''' <param name="bRemoveAssociation">A flag indicating if this is a removal or an addition</param>
    Public Shared Sub AssociateReportIDWithEntityID(ByVal strConnectionURL As String, _
                                                     ByVal objParentReportID As Guid, _
                                                     ByVal objChildEntityID As Guid, _
                                                     ByVal bRemoveAssociation As Boolean)
        Try

            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)

                ' Include("Entities") loads the report's current links in the same query, so Add
                ' and Remove below act on the full collection. A missing report or entity ID makes
                ' First throw, and nothing is saved.
                Dim objReport As LorviVan.Domain.Report = _
                  context.Reports.Where("it.ReportID = @id", _
                                       New ObjectParameter("id", objParentReportID)).Include("Entities").First()

                Dim objEntity As LorviVan.Domain.Entity = _
                  context.Entities.Where("it.EntityID = @id", _
                                        New ObjectParameter("id", objChildEntityID)).First()


                ' Use the collection to add/remove the child entity to parent Report
                If bRemoveAssociation = False Then

                    objReport.Entities.Add(objEntity)
                Else
                    ' Removing an entity that is not linked to the report leaves the collection
                    ' unchanged, and SaveChanges then has nothing to write for it.
                    objReport.Entities.Remove(objEntity)
                End If

                context.SaveChanges(strConnectionURL, True)
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)

            If bRemoveAssociation = False Then
                Throw New LorviVanException("Error associating entity with report", ex)
            Else
                Throw New LorviVanException("Error disassociating entity from report", ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Associates a range of reports with their corresponding entities
    ''' </summary>
    ''' <param name="strConnectionURL">The connection URL</param>
    ''' <param name="objMappings">The mappings between parent report ID and child entity ID</param>
    ''' <param name="bRemoveAssociation">A flag indicating if this is a removal or an addition</param>
    Public Shared Sub AssociateRangeOfReportIDsWithEntityIDs(ByVal strConnectionURL As String, _
                                                              ByVal objMappings() As KeyValuePair(Of Guid, Guid), _
                                                               ByVal bRemoveAssociation As Boolean)
        Try

            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionURL)

                ' Every mapping is applied to the same context and saved once, so one unknown
                ' report or entity ID makes First throw and none of the mappings are saved. A
                ' report that appears in several mappings is tracked once, and each of its
                ' entities is added to or removed from the same collection.
                For Each objMap As KeyValuePair(Of Guid, Guid) In objMappings

                    Dim objReport As LorviVan.Domain.Report = _
                      context.Reports.Where("it.ReportID = @id", _
                                           New ObjectParameter("id", objMap.Key)).Include("Entities").First()

                    Dim objEntity As LorviVan.Domain.Entity = _
                      context.Entities.Where("it.EntityID = @id", _
                                            New ObjectParameter("id", objMap.Value)).First()


                    ' Use the collection to add/remove the child entity to parent Report
                    If bRemoveAssociation = False Then

                        objReport.Entities.Add(objEntity)
                    Else
                        objReport.Entities.Remove(objEntity)
                    End If
                Next


                context.SaveChanges(strConnectionURL, True)
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            If bRemoveAssociation = False Then
                Throw New LorviVanException("Error associating range of reports with entities", ex)
            Else
                Throw New LorviVanException("Error disassociating range of reports with entities", ex)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Gets the child reports for a specific entity ID
    ''' </summary>
    ''' <param name="strConnectionUrl">The connection URL</param>
    ''' <param name="objEntityID">The parent entity ID</param>
    Public Shared Function GetChildReportsForEntityID(ByVal strConnectionUrl As String, _
                                                       ByVal objEntityID As Guid) As List(Of LorviVan.Domain.Report)
        Try
            Using context As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                Dim objEntity As LorviVan.Domain.Entity = _
                  context.Entities.Where("it.EntityID = @id", _
                                        New ObjectParameter("id", objEntityID)).Include("Reports").First()


                ' The linked reports are loaded by the Include above and copied into a list before
                ' the context is disposed. An entity with no reports gives an empty list, and an
                ' unknown entity ID throws.
                Return objEntity.Reports.ToList()
            End Using

        Catch ex As Exception
            WriteLogEntry(enumItemSeverity.Error, "Error receiving notification " & ex.Message)
            Throw New LorviVanException("Error getting report by parent entity id", ex)
        End Try
    End Function

#End Region

End Class
End Namespace
