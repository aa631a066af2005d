Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports MineVel

Namespace My
Partial Class MyApplication


    ''' <summary>
    ''' All work happens here before any form shows. Each handled path points MainForm at frmDummy
    ''' so the application exits straight after writing its result.
    ''' </summary>
    Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup

        Try
            ' Check the command line to see if a command xml file has been passed

            Dim strNBSCommandFileLocation As String = ""

            ' Without an argument the results path is still unset, so only a message is shown and
            ' no result file is written.
            If e.CommandLine.Count <> 0 Then

                ' An NBS command file has been passed as an argument
                strNBSCommandFileLocation = e.CommandLine.Item(0)
            Else
                ' No command file has been passed so show do nothing with NBS
                NBSAWPI.ShowErrorMessage("This version of the software cannot run as a standalone application")
                Me.MainForm = frmDummy
                Exit Sub
            End If

            Dim fi As New FileInfo(strNBSCommandFileLocation)
            Dim strResultFileLocation As String = ""
            If Not fi Is Nothing Then
                strResultFileLocation = fi.DirectoryName
                ' Results go beside the command file, e.g. C:\Jobs\cmd.xml gives
                ' C:\Jobs\NBSResult.xml. From here on clsXMLResult has a path to write to.
                NBSAWPI.g_strResultsFileLocation = strResultFileLocation & "\" & "NBSResult.xml"

            Else
                NBSAWPI.ShowErrorMessage("An invalid command file location has been passed")
                Me.MainForm = frmDummy
                Exit Sub
            End If


            ' We have the complete file path now so load the xml 
            If Not File.Exists(strNBSCommandFileLocation) Then
                ' A missing command file is reported with the badXML code.
                Dim objResults As New NBSAWPI.clsXMLResult
                objResults.WriteCloseResult(NBSAWPI.NBSErrorCodes.badXML, "Command file does not exist")
                Me.MainForm = frmDummy
                Exit Sub
            End If

            ' Validate the file
            Dim strResult As String = NBSAWPI.ValidateXML(strNBSCommandFileLocation, AnnotationManager.XSD_NBSCommands)

            ' ValidateXML returns an empty string when the file is valid. Its error text follows
            ' the message directly, with no separator.
            If strResult <> "" Then
                Dim objResults As New NBSAWPI.clsXMLResult
                objResults.WriteCloseResult(NBSAWPI.NBSErrorCodes.badXML, "Failed to validate against schema" & strResult)
                Me.MainForm = frmDummy
                Exit Sub
            End If

            ' At this point all the command file checks out, so set global vars
            NBSAWPI.SetGlobalVariables(strNBSCommandFileLocation)

            ' The command must be appropriate for running this WPI, so carry out the action

            Select Case g_nbsCommandType


                Case NBSCommandType.SelectSpecification

                    ' Generate a new class instance (automatically InitializesLibrary and run UserInit procedure)
                    Dim objNBS As New AnnotationManager()

                    ' Launch NBS 
                    Dim strSpecificationPath As String = ""
                    strSpecificationPath = objNBS.SelectSpecification()

                    ' An empty path from SelectSpecification is treated as the user cancelling.
                    If strSpecificationPath <> "" Then
                        Dim objResults As New NBSAWPI.clsXMLResult
                        objResults.WriteSpecificationResult(strSpecificationPath)
                        Me.MainForm = frmDummy
                        Exit Sub

                    Else
                        Dim objResults As New NBSAWPI.clsXMLResult
                        objResults.WriteCloseResult(NBSAWPI.NBSErrorCodes.userCancelled, "The user did not select a specification")
                        Me.MainForm = frmDummy
                        Exit Sub

                    End If

                ' The document is checked before AnnotationManager is created, so a missing file
                ' gives specificationNotFound without starting it. The noError result is written
                ' once LaunchSpecification returns.
                Case NBSCommandType.DisplayClause
                    ' Ensure the specification exists
                    If Not File.Exists(NBSAWPI.g_strNBSLocation) Then
                        Dim objResults As New NBSAWPI.clsXMLResult
                        objResults.WriteCloseResult(NBSAWPI.NBSErrorCodes.specificationNotFound, "The document '" & NBSAWPI.g_strNBSLocation & "' does not exist")
                        Me.MainForm = frmDummy
                        Exit Sub

                    End If

                    ' Generate a new class instance (automatically InitializesLibrary and run UserInit procedure)
                    Dim objNBS As New AnnotationManager()

                    ' Lanchtahe specification at the desired section
                    objNBS.LaunchSpecification(g_strNBSLocation, g_objAnnotation)

                    Dim objResults2 As New NBSAWPI.clsXMLResult
                    objResults2.WriteCloseResult(NBSAWPI.NBSErrorCodes.noError)
                    Me.MainForm = frmDummy
                    Exit Sub


                Case NBSCommandType.RetrieveClause
                    ' Ensure the specification exists
                    If Not File.Exists(NBSAWPI.g_strNBSLocation) Then
                        Dim objResults As New NBSAWPI.clsXMLResult
                        objResults.WriteCloseResult(NBSAWPI.NBSErrorCodes.specificationNotFound, "The document '" & NBSAWPI.g_strNBSLocation & "' does not exist")
                        Me.MainForm = frmDummy
                        Exit Sub

                    End If

                    ' Generate a new class instance (automatically InitializesLibrary and run UserInit procedure)
                    Dim objNBS As New AnnotationManager()

                    ' The same collection passed here is the one written out as the result.
                    objNBS.UpdateAnnotations(NBSAWPI.g_strNBSLocation, NBSAWPI.g_objAnnotations)

                    Dim objResults2 As New NBSAWPI.clsXMLResult
                    objResults2.WriteAnnotationsResult(NBSAWPI.g_objAnnotations)
                    Me.MainForm = frmDummy
                    Exit Sub
                Case NBSCommandType.DisplayReport
                    ' ShowDialog blocks until the report closes, and no result file is written on
                    ' this path.
                    frmReport.ShowDialog()
                    Me.MainForm = frmDummy
                    Exit Sub

                Case Else


                    ' Only the document's existence is checked. When it exists nothing is written
                    ' and MainForm is left unchanged.
                    If Not File.Exists(NBSAWPI.g_strNBSLocation) Then
                        Dim objResults As New NBSAWPI.clsXMLResult
                        objResults.WriteCloseResult(NBSAWPI.NBSErrorCodes.specificationNotFound, "The document '" & NBSAWPI.g_strNBSLocation & "' does not exist")
                        Me.MainForm = frmDummy
                        Exit Sub

                    End If
            End Select


        Catch ex As Exception
            ' A new instance starts an empty document, so this close result replaces anything an
            ' earlier instance saved, including one that failed the schema check. WriteCloseResult
            ' shows its own errors rather than throwing.
            Dim objResults As New NBSAWPI.clsXMLResult
            objResults.WriteCloseResult(NBSAWPI.NBSErrorCodes.undefined, ex.Message)
            Me.MainForm = frmDummy
        End Try



    End Sub

    
End Class
End Namespace
