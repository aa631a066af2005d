' Persists manufacturers using one object context per call, with add, delete and update by
' ManufacturerID and three reads. Delete and update reload the stored row by ManufacturerID so the
' context tracks the instance it changes. The reads differ on misses: the lookup by ID throws, the
' lookup by QUAVOVEXPlusID returns Nothing, and GetAll returns an untracked list that may be
' empty. Errors are logged by message and rethrown wrapped in a LorviVanException.
Imports System.Data.Objects
Imports QUAVOVEXLogging
Imports System.Collections.Generic

Namespace Repositories
    Public MustInherit Class ManufacturerRepository

        ''' <summary>
        ''' AddToManufacturers marks the caller's own object as a new row to insert on save, and no
        ''' lookup precedes it.
        ''' </summary>
        Public Shared Sub AddManufacturer(strConnectionUrl As String, objManufacturer As Domain.Manufacturer)
            Try
                Using context = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    context.AddToManufacturers(objManufacturer)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                ' Callers see an LorviVanException wrapping the original error. Only the message
                ' text goes to the log.
                Throw New LorviVanException("Error adding manufacturer", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Deletes by ID alone. First throws on an unknown ID, so removing a missing manufacturer
        ''' raises a LorviVanException instead of doing nothing.
        ''' </summary>
        Public Shared Sub RemoveManufacturer(strConnectionUrl As String, objManufacturerID As Guid)
            Dim objItem As Domain.Manufacturer

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objItem = context.Manufacturers.Where("it.ManufacturerID = @id", New ObjectParameter("id", objManufacturerID)).First()
                    context.DeleteObject(objItem)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing manufacturer", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Only ManufacturerID is used to find the row. The load is needed so ApplyCurrentValues
        ''' has a tracked entity with that key to copy the passed scalar values onto, and without it
        ''' that call throws.
        ''' </summary>
        Public Shared Sub UpdateManufacturer(strConnectionUrl As String, objManufacturer As Domain.Manufacturer)
            Dim objItem As Domain.Manufacturer

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objItem = context.Manufacturers.Where("it.ManufacturerID = @id", New ObjectParameter("id", objManufacturer.ManufacturerID)).First()
                    context.ApplyCurrentValues("Manufacturers", objManufacturer)
                    context.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating manufacturer", ex)
            End Try
        End Sub

        Public Shared Function GetManufacturerByID(strConnectionUrl As String, objID As Guid) As Domain.Manufacturer
            Dim objReturn As Domain.Manufacturer

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    ' First throws when the ID is absent, unlike the lookup by QUAVOVEXPlus ID,
                    ' which returns Nothing.
                    objReturn = context.Manufacturers.Where("it.ManufacturerID = @id", New ObjectParameter("id", objID)).First()

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting manufacturer by id", ex)
            End Try

            Return objReturn
        End Function

        ''' <summary>
        ''' With FirstOrDefault, an unknown QUAVOVEXPlusID gives Nothing. If several rows share one
        ''' ID, the row the store returns first is used.
        ''' </summary>
        Public Shared Function GetManufacturerByQUAVOVEXPlusID(strConnectionUrl As String, strQUAVOVEXPlusID As String) As Domain.Manufacturer
            Dim objReturn As Domain.Manufacturer

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    objReturn = context.Manufacturers.Where("it.QUAVOVEXPlusID = @quavovexPlusID", New ObjectParameter("quavovexPlusID", strQUAVOVEXPlusID)).FirstOrDefault()

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting manufacturer by nbsplus id", ex)
            End Try

            Return objReturn
        End Function

        ''' <summary>
        ''' With NoTracking, rows are materialised without being attached to the context, so the
        ''' returned objects belong to no context once the Using block ends. An empty table gives an
        ''' empty list.
        ''' </summary>
        Public Shared Function GetAll(strConnectionUrl As String) As List(Of Domain.Manufacturer)
            Dim objReturn As List(Of Domain.Manufacturer)

            Try
                Using context As Domain.emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)

                    objReturn = context.Manufacturers.Execute(Objects.MergeOption.NoTracking).ToList()

                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.Error, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting manufacturer by nbsplus id", ex)
            End Try

            Return objReturn
        End Function

    End Class
End Namespace
