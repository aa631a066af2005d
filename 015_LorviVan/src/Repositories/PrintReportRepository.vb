' Adds, deletes, updates and reads PrintReport rows identified by ReportID, each call opening its
' own Entity Framework context from ConnectionFactory.GetObjectContext and disposing it before
' returning. Delete and update reload the stored report into that context using the ID taken from
' the caller's object, so the caller's instance need not be attached anywhere. A missing ID makes
' First throw. Reads return one report by ID, or every report ordered by Title. Failures are
' logged and rethrown as LorviVanException, with the cause kept as the inner exception.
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
    ''' Repository class for all data access to the Print Reports
    ''' </summary>
    Public MustInherit Class PrintReportRepository

#Region "Write Methods"

        ''' <summary>
        ''' The passed report is inserted as a new row. Any failure, including one on save, comes
        ''' back as an LorviVanException.
        ''' </summary>
        Public Shared Sub Add(ByVal strConnectionUrl As String, ByVal objPrintReport As PrintReport)

            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objContext.AddToPrintReports(objPrintReport)

                    ' The lock is taken only after the change is staged, so it covers just
                    ' SaveChanges.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding print report", ex)
            End Try
        End Sub

        Public Shared Sub Remove(ByVal strConnectionUrl As String, ByVal objPrintReport As PrintReport)

            Try


                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    Dim objNewPrintReport As PrintReport
                    ' Only ReportID is read from the argument. The report that gets deleted is the
                    ' instance loaded here, which DeleteObject needs because it must belong to
                    ' this context.
                    objNewPrintReport = objContext.PrintReports.Where("it.ReportID = @id", New ObjectParameter("id", objPrintReport.ReportID)).First

                    objContext.DeleteObject(objNewPrintReport)

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing print report", ex)
            End Try
        End Sub

        Public Shared Sub Update(ByVal strConnectionUrl As String, ByVal objPrintReport As PrintReport)

            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Loading the stored report attaches it to this context, which
                    ' ApplyCurrentValues on the next line requires. Without this query there would
                    ' be no tracked entity to receive the values.
                    Dim objOldPrintReport As PrintReport = objContext.PrintReports.Where("it.ReportID = @id", New ObjectParameter("id", objPrintReport.ReportID)).First

                    ' Copies the scalar values of the passed report onto the tracked entity with
                    ' the same key in the PrintReports set. Properties whose values differ are
                    ' marked modified before SaveChanges.
                    objContext.ApplyCurrentValues("PrintReports", objPrintReport)

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating print report", ex)
            End Try
        End Sub

#End Region

#Region "Read Methods"

        Public Shared Function GetByID(ByVal strConnectionUrl As String, ByVal objID As Guid) As PrintReport

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' An unknown ID makes First throw, which reaches the caller as an
                    ' LorviVanException instead of Nothing.
                    Return objContext.PrintReports.Where("it.ReportID = @id", New ObjectParameter("id", objID)).First
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting print report by id", ex)
            End Try
        End Function

        Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of PrintReport)
            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' Sorted by Title. ToList executes the query while the context is still open.
                    Return (From Items In objContext.PrintReports
                           Order By Items.Title).ToList()
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting print reports", ex)
            End Try
        End Function

#End Region
    End Class
End Namespace
