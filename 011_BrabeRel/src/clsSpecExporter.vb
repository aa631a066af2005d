Imports SpecData2
Imports System.IO
Imports MelreRix

''' <summary>
''' Makes a dated copy of the open specification on disk and trims that copy. The steps are:
''' copy the file, optionally remove permissions, open the copy, delete unselected worksections
''' and optional items, save, repair and compact, then optionally make it read-only. All edits
''' go to the copy. The source file is only read.
''' </summary>
Public Class clsSpecExporter

    Dim m_objWorkspace As Workspace
    Dim m_objSourceSpec As Specification
    Dim m_strDestinationFilename As String
    Dim m_objExportedSpec As Specification
    Dim m_objPrintOptions As clsPrintOptions

    Dim m_objExportOptions As ExportOptions
    Dim m_objSectionsToPrint As ArrayList
    Dim m_bCancelOperation As Boolean

    ''' <summary>
    ''' options that can be set
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ExportOptions As Integer
        ''' <summary>
        ''' Each option is a separate bit, so options are combined with Or and tested with And.
        ''' A new option needs the next free bit, &amp;H10.
        ''' </summary>
        RemoveExcludedClauses = &H1
        RemoveUserGuidance = &H2
        RemoveDocumentPermissions = &H4
        MakeFileReadOnly = &H8
    End Enum

    ''' <summary>
    '''  Creates a new exporter class
    ''' </summary>
    ''' <param name="objWorkspace"></param>
    ''' <param name="objSpecToExport"></param>
    ''' <param name="objSectionsToPrint"></param>
    ''' <param name="objExportOptions"></param>
    ''' <remarks></remarks>
    <CLSCompliant(False)> _
    Public Sub New(ByVal objWorkspace As Workspace, _
            ByVal objSpecToExport As Specification, _
            ByVal objSectionsToPrint As ArrayList, _
            ByVal objExportOptions As ExportOptions)

        'store values
        m_objWorkspace = objWorkspace
        m_objSourceSpec = objSpecToExport
        m_objExportOptions = objExportOptions
        m_objSectionsToPrint = objSectionsToPrint

        'validate the values we have been passed
        If m_objWorkspace Is Nothing Then
            ' Only the workspace and the source spec are checked here. The sections list is
            ' enumerated for every worksection during the export.
            Throw New ArgumentNullException("objWorkspace", "objWorkspace cannot be null")
        End If

        If m_objSourceSpec Is Nothing Then
            Throw New ArgumentNullException("objSpecToExport", "objSpecToExport cannot be null")
        End If

    End Sub

    ''' <summary>
    ''' Exports the specificatin
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ExportSpecification() As Boolean

        Dim bRet As Boolean

        Try
            ' SaveSpecSaveAs shows its own messages and returns False on cancel, bad path or
            ' error. Throwing routes that into the Catch, so False is returned and
            ' ExportFinished still fires. In that case ExportStarted is never raised.
            bRet = SaveSpecSaveAs()

            If Not bRet Then
                Throw New ApplicationException("SaveSpecAs Failed")
            End If

            RaiseEvent ExportStarted()

            If (m_objExportOptions And ExportOptions.RemoveDocumentPermissions) = ExportOptions.RemoveDocumentPermissions Then
                ' Permissions are removed on the copied file before it is opened below.
                bRet = m_objWorkspace.UnrestrictSpecification(m_strDestinationFilename)
            End If

            'open the new spec
            Dim strPassword As String = ""
            ' Opens the copy, not the source, so every deletion below affects only the
            ' destination file.
            m_objExportedSpec = m_objWorkspace.OpenSpecification(m_strDestinationFilename, strPassword, False, False)

            'remove optional items (excluded clauses and user guidance)
            If Not RemoveOptionalStuffFromSpec() Then
                Throw New ApplicationException("RemoveOptionalStuffFromSpec Failed")
            End If

            ' The copy is closed and released before the file-level repair and compact, which
            ' work on the file by name.
            m_objExportedSpec.Close()
            m_objExportedSpec = Nothing

            'compact the database
            m_objWorkspace.RepairDatabase(m_strDestinationFilename)
            ' Compacting writes to a separate file, e.g. "Job.ext" -> "Job.ext.compact". The
            ' copy is replaced only if compacting reports success and that file exists.
            ' Otherwise the uncompacted copy is kept.
            bRet = m_objWorkspace.CompactDatabase(m_strDestinationFilename, m_strDestinationFilename & ".compact")

            If (bRet) AndAlso (File.Exists(m_strDestinationFilename & ".compact")) Then
                File.Delete(m_strDestinationFilename)
                File.Move(m_strDestinationFilename & ".compact", m_strDestinationFilename)
            End If
            ' Either the compacted or the uncompacted copy is a usable export.
            bRet = True

            'set readonly attribute if required
            If (m_objExportOptions And ExportOptions.MakeFileReadOnly) = ExportOptions.MakeFileReadOnly Then
                ' This runs last because every earlier step writes the file. SetAttributes
                ' replaces all attributes with ReadOnly alone.
                File.SetAttributes(m_strDestinationFilename, FileAttributes.ReadOnly)
            End If

        Catch ex As Exception
            ' Exception details are discarded. Any destination file already written stays on
            ' disk, in whatever state it reached.
            bRet = False
            If m_objExportedSpec IsNot Nothing Then
                Try
                    m_objExportedSpec.Close()
                Catch
                End Try
                m_objExportedSpec = Nothing
            End If
        End Try

        ' Raised on both success and failure.
        RaiseEvent ExportFinished()

        Return bRet
    End Function

    ''' <summary>
    ''' Does the 'save as' function for the spec file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveSpecSaveAs() As Boolean

        ' Asks for the destination, rejects the source path and copies the source file there.
        ' It returns False on cancel, an empty name, the source path or any error. On True,
        ' m_strDestinationFilename is set and the copy exists.
        Dim sfdSaveAs As SaveFileDialog = Nothing
        Dim strNewPath As String
        Dim strCurrentFile As String
        Dim strNewTitle As String
        Dim strExt As String

        Try

            'get current filename
            strCurrentFile = m_objSourceSpec.FileName
            ' The suggested name puts the current date in front of the source name, e.g.
            ' "Job.ext" becomes "yyyy_MM_dd_Job.ext" with today's digits.
            strNewTitle = Now.ToString("yyyy_MM_dd") & "_" & IO.Path.GetFileName(strCurrentFile)

            'display save dialog
            sfdSaveAs = New SaveFileDialog

            'setup filename
            With sfdSaveAs
                ' Filter and default extension follow the type of the source file, so the copy
                ' keeps that type. Other types leave the dialog defaults.
                Select Case modPublicValues.GetFileType(strCurrentFile)
                    Case modPublicValues.QUAVOVEXFileType.SpecificationFile
                        .Title = "Save As..."
                        .Filter = "Specification File" & " (*" _
                            & modPublicValues.GetFileExtSpec(modPublicValues.ProductType.QUAVOVEXMasterSpec) _
                            & ")|*" & modPublicValues.GetFileExtSpec(modPublicValues.ProductType.QUAVOVEXMasterSpec)
                        .DefaultExt = modPublicValues.GetFileExtSpec(modPublicValues.ProductType.QUAVOVEXMasterSpec).Replace(".", "")
                    Case modPublicValues.QUAVOVEXFileType.OfficeStandard
                        .Title = "Save As Office Standard..."
                        .Filter = "Specification Office Standard" & " (*" _
                            & modPublicValues.GetFileExtOffStnds(modPublicValues.ProductType.QUAVOVEXMasterSpec) _
                            & ")|*" & modPublicValues.GetFileExtOffStnds(modPublicValues.ProductType.QUAVOVEXMasterSpec)
                        .DefaultExt = modPublicValues.GetFileExtOffStnds(modPublicValues.ProductType.QUAVOVEXMasterSpec).Replace(".", "")
                    Case modPublicValues.QUAVOVEXFileType.PreliminariesFile
                        .Title = "Save As..."
                        .Filter = "Preliminaries File" & " (*" _
                            & modPublicValues.GetFileExtPrelim(modPublicValues.ProductType.QUAVOVEXMasterSpec) _
                            & ")|*" & modPublicValues.GetFileExtPrelim(modPublicValues.ProductType.QUAVOVEXMasterSpec)
                        .DefaultExt = modPublicValues.GetFileExtPrelim(modPublicValues.ProductType.QUAVOVEXMasterSpec).Replace(".", "")
                    Case modPublicValues.QUAVOVEXFileType.PreliminariesOfficeStandard
                        .Title = "Save As Preliminaries Office Standard..."
                        .Filter = "Preliminaries Office Standard" & " (*" _
                            & modPublicValues.GetFileExtPrelimOffStnds(modPublicValues.ProductType.QUAVOVEXMasterSpec) _
                            & ")|*" & modPublicValues.GetFileExtPrelimOffStnds(modPublicValues.ProductType.QUAVOVEXMasterSpec)
                        .DefaultExt = modPublicValues.GetFileExtPrelimOffStnds(modPublicValues.ProductType.QUAVOVEXMasterSpec).Replace(".", "")
                End Select

                .InitialDirectory = Path.GetDirectoryName(strCurrentFile)
                ' The dated name is offered only if it passes IsDocumentTitleValid. Otherwise
                ' the name box starts empty.
                If modPublicValues.IsDocumentTitleValid(strNewTitle) Then
                    .FileName = strNewTitle
                End If
            End With

            If sfdSaveAs.ShowDialog() = Windows.Forms.DialogResult.OK Then
                strNewPath = sfdSaveAs.FileName
                If strNewPath = "" Then
                    Return False
                End If
                ' Case-insensitive, as Windows file names are.
                If String.Compare(strNewPath, m_objSourceSpec.FileName, True) = 0 Then
                    MsgBox("The file location you have chosen is the same as the current open specification location." & vbNewLine & vbNewLine & _
                            "Please try the 'Save As' operation again with a different location.", MsgBoxStyle.Information, modPublicValues.GetProductName(modPublicValues.ProductType.QUAVOVEXMasterSpec))
                    Return False
                End If
                ' The type's extension is appended if the chosen name lacks it. For a type not
                ' listed strExt stays "", EndsWith("") is True, and nothing is appended.
                strExt = ""
                Select Case modPublicValues.GetFileType(strCurrentFile)
                    Case modPublicValues.QUAVOVEXFileType.SpecificationFile
                        strExt = modPublicValues.GetFileExtSpec(modPublicValues.ProductType.QUAVOVEXMasterSpec)
                    Case modPublicValues.QUAVOVEXFileType.OfficeStandard
                        strExt = modPublicValues.GetFileExtOffStnds(modPublicValues.ProductType.QUAVOVEXMasterSpec)
                    Case modPublicValues.QUAVOVEXFileType.PreliminariesFile
                        strExt = modPublicValues.GetFileExtPrelim(modPublicValues.ProductType.QUAVOVEXMasterSpec)
                    Case modPublicValues.QUAVOVEXFileType.PreliminariesOfficeStandard
                        strExt = modPublicValues.GetFileExtPrelimOffStnds(modPublicValues.ProductType.QUAVOVEXMasterSpec)
                End Select
                If Not strNewPath.ToLower.EndsWith(strExt.ToLower) Then
                    strNewPath &= strExt
                End If
            Else
                'cancelled this dialog
                Return False
            End If

            ' An existing file at the destination is deleted before the copy.
            If File.Exists(strNewPath) Then
                If String.Compare(strCurrentFile, strNewPath, True) = 0 Then
                    MessageBox.Show("You cannot overwrite this file as it is currently in use.", modPublicValues.GetProductName(modPublicValues.ProductType.QUAVOVEXMasterSpec), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                Else
                    File.Delete(strNewPath)
                End If
            End If

            m_strDestinationFilename = strNewPath

            ' Overwrite is True, so the copy succeeds even if a file reappeared at the path.
            File.Copy(m_objSourceSpec.FileName, m_strDestinationFilename, True)

        Catch ex As Exception
            ' Any failure in the dialog, deletion or copy ends here, and the caller treats
            ' False as failure.
            MessageBox.Show("Error saving specification. " & ex.Message & ".", modPublicValues.GetProductName(modPublicValues.ProductType.QUAVOVEXMasterSpec), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Finally
            If sfdSaveAs IsNot Nothing Then
                sfdSaveAs.Dispose()
            End If
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Removes optional stuff e.g. Excluded clauses, user guidance
    ''' </summary>
    ''' <remarks></remarks>
    Private Function RemoveOptionalStuffFromSpec() As Boolean

        ' Walks every group and worksection of the opened copy. Worksections not in
        ' m_objSectionsToPrint are deleted. Kept ones are unsigned and checked out for
        ' editing, then restored. Returns False if cancelled, otherwise the result of the final Save.
        Dim bRemoveExcludedClauses As Boolean
        Dim bRemoveUserGuidance As Boolean
        Dim bRet As Boolean
        'check to see if excluded clauses are to be removed
        If (m_objExportOptions And ExportOptions.RemoveExcludedClauses) = ExportOptions.RemoveExcludedClauses Then
            bRemoveExcludedClauses = True
        End If

        'check to see if non quavovex guidance is to be removed
        If (m_objExportOptions And ExportOptions.RemoveUserGuidance) = ExportOptions.RemoveUserGuidance Then
            bRemoveUserGuidance = True
        End If
        Dim intGroup As Integer = 0
        ' The maximum is the group count, while ReportProgress fires once per worksection with
        ' the 1-based group index. The value therefore repeats for every worksection in a
        ' group.
        RaiseEvent InitialiseProgressBar(m_objExportedSpec.Groups.Count)
        'export all stuff
        For Each objGroup As Group In m_objExportedSpec.Groups
            Dim bDeleteGroup As Boolean = True
            intGroup += 1
            For Each objWorksection As Worksection In objGroup.Worksections
                Dim bDeleteWorksection As Boolean = True
                Dim bCheckedOutNotByMe As Boolean = False
                Dim bSignedOffNotByMe As Boolean = False

                RaiseEvent ReportProgress(objGroup.Key, objWorksection.WorksectionKey, intGroup)

                'check to see if this section is to be included
                For Each objWorksectionDetails As clsItemDetails In m_objSectionsToPrint
                    ' A worksection is kept when GroupKey & SectionKey equals its Key,
                    ' ignoring case. E.g. GroupKey "A" with SectionKey "10" matches Key "A10".
                    ' An empty list deletes every worksection.
                    If String.Compare(objWorksectionDetails.GroupKey & objWorksectionDetails.SectionKey, objWorksection.Key, True) = 0 Then
                        bDeleteWorksection = False
                        Exit For
                    End If
                Next

                ' Sign-off is lifted for every worksection before it is deleted or edited. It
                ' is put back below only for kept worksections.
                If objWorksection.IsSignedOff Then
                    bRet = objWorksection.UnSignOff(False)
                    bSignedOffNotByMe = True
                End If

                If bDeleteWorksection Then
                    'delete the worksection if not required
                    bRet = objWorksection.Delete()
                Else 'if this section is to stay then get checkin / checkout status so we can set it back when we close the spec file later on
                    ' The flag records that this routine did the checkout, so only those
                    ' worksections are checked in again below.
                    If (Not objWorksection.IsCheckedOut) Then
                        If objWorksection.CheckOut() Then
                            bCheckedOutNotByMe = True
                        End If
                    End If

                    'go thru clauses
                    For Each objClause As Clause In objWorksection.Clauses
                        'check if we should delete excluded clauses
                        If objClause.Deleted AndAlso bRemoveExcludedClauses Then
                            bRet = objClause.Delete(False)
                        Else ' only do guidance cleanup if we are not deleting the clause
                            'check if we should delete user guidance
                            If bRemoveUserGuidance Then
                                For Each objGuidance As Guidance In objClause.Guidance
                                    'see if the user is not QUAVOVEX and the guidance can be deleted.  If so, delete
                                    If String.Compare(objGuidance.User, "QUAVOVEX", True) <> 0 _
                                            AndAlso objGuidance.CanDelete Then
                                        objGuidance.Delete()
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If

                ' Deleted worksections stay unsigned, since they no longer exist.
                If Not bDeleteWorksection Then
                    If bSignedOffNotByMe Then
                        objWorksection.SignOff()
                        bSignedOffNotByMe = False
                    End If
                End If

                'Set checked out/in status back if applicable
                If bCheckedOutNotByMe AndAlso objWorksection.IsCheckedOut Then
                    'check in
                    objWorksection.CheckIn()
                    bCheckedOutNotByMe = False
                End If

                'stop if the export has been cancelled
                If m_bCancelOperation Then
                    Exit For
                End If

            Next

            If m_bCancelOperation Then
                Exit For
            End If

            'delete empty groups
            If objGroup.Worksections.Count = 0 Then
                objGroup.Delete()
            End If
        Next

        If m_bCancelOperation Then
            Return False
        End If

        'change spec name to keeep things tidy
        m_objExportedSpec.Title = Path.GetFileNameWithoutExtension(m_strDestinationFilename)
        bRet = m_objExportedSpec.Save
        Return bRet

    End Function

    ''' <summary>
    ''' Only read between worksections, so it has no effect on the dialog, copy or compaction.
    ''' It is never reset, so a cancelled exporter stays cancelled.
    ''' </summary>
    Public Sub CancelExport()
        m_bCancelOperation = True
    End Sub

    ''' <summary>
    ''' event fired when an export starts
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ExportStarted()

    ''' <summary>
    ''' event fired when an export finishes
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ExportFinished()

    ''' <summary>
    ''' Event fired when we want to initialise the progress bar
    ''' </summary>
    ''' <param name="intNumItemsToProcess"></param>
    ''' <remarks></remarks>
    Public Event InitialiseProgressBar(ByVal intNumItemsToProcess As Integer)

    ''' <summary>
    ''' Event fired when we want to report on progress during the export
    ''' </summary>
    ''' <param name="strGroupKey"></param>
    ''' <param name="strWorksectionKey"></param>
    ''' <param name="intItemsProcessed"></param>
    ''' <remarks>All three values will be raised together.</remarks>
    Public Event ReportProgress(ByVal strGroupKey As String, ByVal strWorksectionKey As String, ByVal intItemsProcessed As Integer)

End Class
