Imports System.IO

''' <summary>
''' Opens specification (job) files: checks the database version of the file against the version
''' this software needs and hands back the Specification. Also holds the signed-in user.
''' </summary>
Public Class QUAVOVEXSpecMan

    ''' <summary>
    ''' The database version this software reads and writes (the Document row of Schema/Specification.sql).
    ''' </summary>
    Public Shared ReadOnly RequiredDatabaseVersion As New Version(1, 5)

    Public Shared Property LoggedInUser As User

    ''' <summary>
    ''' Opens the job file strFileName. A file of another database version is refused: the listener
    ''' is told (UpgradeRequired for an older file, SoftwareUpgradeRequired for a newer one) and a
    ''' DorvaBexException is thrown whose inner exception reads "Database is the wrong version for
    ''' this software ... Require: x; Actual: y". objUser, when given, becomes the signed-in user.
    ''' </summary>
    Public Function OpenSpecification(ByVal strFileName As String, ByVal objListener As IUpgradeSpecProgress, Optional ByVal objUser As User = Nothing) As Specification
        If objUser IsNot Nothing Then LoggedInUser = objUser
        CheckSpecFileExists.ForFilePath(strFileName)
        If Not File.Exists(strFileName) Then Throw New CannotAccessSpecLocationException(strFileName)

        If objListener IsNot Nothing Then objListener.Started("Opening " & Path.GetFileName(strFileName))
        Try
            Dim objSpec As New Specification(1, strFileName)
            Dim strVersion As String
            Using conn As IDbConnection = Factories.ConnectionFactory.GetIDBConnection(strFileName)
                conn.Open()
                Using objRepository As New SpecificationRepository(objSpec, conn)
                    strVersion = objRepository.GetDocumentVersionByID(objSpec.ID)
                End Using
                conn.Close()
            End Using

            Dim objActual As Version = Nothing
            Version.TryParse(strVersion, objActual)
            If objListener IsNot Nothing Then
                objListener.RequiredVersion = RequiredDatabaseVersion
                objListener.CurrentVersion = objActual
            End If
            If objActual Is Nothing OrElse objActual <> RequiredDatabaseVersion Then
                objSpec.Close()
                If objListener IsNot Nothing Then
                    If objActual IsNot Nothing AndAlso objActual > RequiredDatabaseVersion Then
                        objListener.SoftwareUpgradeRequired(strFileName, objActual)
                    Else
                        objListener.UpgradeRequired(strFileName, RequiredDatabaseVersion)
                    End If
                End If
                Throw New DorvaBexException(String.Format("Database is the wrong version for this software. Require: {0}; Actual: {1}", RequiredDatabaseVersion, strVersion))
            End If

            If objListener IsNot Nothing Then
                If objListener.DoAdditionalWork IsNot Nothing Then objListener.DoAdditionalWork.Invoke(strFileName, objListener)
                objListener.Finished()
            End If
            Return objSpec
        Catch ex As Exception
            If objListener IsNot Nothing Then objListener.ErrorOccurred(ex)
            Throw New DorvaBexException("The specification " & strFileName & " could not be opened", ex)
        End Try
    End Function

End Class
