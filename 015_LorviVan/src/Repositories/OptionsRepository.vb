' Adds, deletes, updates and reads Option rows keyed by their OptionKey string, each call using a
' fresh Entity Framework context from ConnectionFactory.GetObjectContext. Lookups pass the key to
' Entity SQL as a parameter. Removal and update need the key to exist because they use First,
' whereas GetOptionsByKey returns Nothing for an unknown key. Errors are logged and rethrown
' wrapped in LorviVanException.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.Data.Objects
Imports LorviVan.Domain
Imports QUAVOVEXLogging

Namespace Repositories

    ''' <summary>
    ''' Repository class for all data access to the options
    ''' </summary>
    Public MustInherit Class OptionsRepository

#Region "Write Methods"

        Public Shared Sub AddOptions(ByVal strConnectionUrl As String, ByVal objOptions As [Option])

            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    objContext.AddToOptions(objOptions)

                    ' The lock is taken only after the option is staged, so it covers just
                    ' SaveChanges.
                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error adding Options", ex)
            End Try
        End Sub

        Public Shared Sub RemoveOptions(ByVal strConnectionUrl As String, ByVal strOptionsKey As String)

            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' The lookup is by key alone. An unknown key makes First throw, which surfaces
                    ' to the caller as an LorviVanException.
                    Dim objOptions As [Option] = objContext.Options.Where("it.OptionKey = @key", New ObjectParameter("key", strOptionsKey)).First

                    objContext.DeleteObject(objOptions)

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error removing Options", ex)
            End Try
        End Sub


        Public Shared Sub UpdateOptions(ByVal strConnectionUrl As String, ByVal objOptions As [Option])

            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' Querying the stored option attaches it to this context. ApplyCurrentValues
                    ' can only copy values onto an entity already tracked there, so this lookup
                    ' must come first, and an unknown key fails here.
                    Dim objOldOption As [Option] = objContext.Options.Where("it.OptionKey = @key", New ObjectParameter("key", objOptions.OptionKey)).First

                    ' Copies the scalar property values of the passed option onto the tracked one
                    ' in the Options entity set. Relationships of the passed object are not
                    ' copied.
                    objContext.ApplyCurrentValues("Options", objOptions)

                    objContext.SaveChanges(strConnectionUrl, True)
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error updating Options", ex)
            End Try
        End Sub


#End Region

#Region "Read Methods"


        Public Shared Function GetOptionsByKey(ByVal strConnectionUrl As String, ByVal strOptionsKey As String) As [Option]

            Try
                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' FirstOrDefault makes a missing key return Nothing rather than raise, so
                    ' callers must check the result for Nothing.
                    Return objContext.Options.Where("it.OptionKey = @key", New ObjectParameter("key", strOptionsKey)).FirstOrDefault()
                End Using
            Catch ex As Exception

                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting Options by id", ex)
            End Try
        End Function


        Public Shared Function GetAll(ByVal strConnectionUrl As String) As List(Of [Option])
            Try

                Using objContext As emSpecification = ConnectionFactory.GetObjectContext(strConnectionUrl)
                    ' NoTracking keeps the results out of the context's state manager. The list is
                    ' unordered and is fully built before the context is disposed.
                    Return objContext.Options.Execute(MergeOption.NoTracking).ToList()
                End Using
            Catch ex As Exception
                Logging.WriteLogEntry(Logging.enumItemSeverity.ErrorItem, "Error receiving notification " & ex.Message)
                Throw New LorviVanException("Error getting Options", ex)
            End Try
        End Function

#End Region

    End Class
End Namespace
