Imports System.IO

Module modLicenceManagerGlobal

    Public Enum LicenceDialogIcon As Integer
        Information = 0
        Question = 1
        Exclamation = 2
        None = 3
    End Enum

    Public Const STR_COMPONENT_NAME As String = "QUAVOVEX Licence Manager"
    Public Const STR_DEFAULT_LICSTORE_NAME As String = "LicStore"
    Public STR_LICSTORE_EXTENSION As String = ".gzd"
    Public Const INT_POLL_INTERVAL_MS As Integer = 60 * 1000   'Poll every minute
    Public Const INT_ALLOWED_DISCREPANCY_TIME_MINUTES As Integer = 20
    Public Const INT_VIEWER_REFRESH_RATE_MS As Integer = 3 * 1000  '3 seconds
    Public Const INT_GRACE_WARNING_MINUTES As Integer = 20    'Show warning when in grace period

    Public STR_SOFTWARE_SUPPORT_MESSAGE As String = "Please ring QUAVOVEX Customer Centre between 9am and 5pm Monday to Friday" & vbCrLf & _
    "on 01632 960000 or e-mail support@support.example for assistance.  Alternatively, software support is also provided 24 hours a day, 7 days a week in the new QUAVOVEX software support area at www.support.example/support/"

    Public Const STR_SOFTWARE_SUPPORT_TELEPHONE As String = "01632 960000"
    Public Const STR_BRIROVIO_BOOKSHOPS_SOFTWARE_SUPPORT_TELEPHONE As String = "01632 960001"

    Public Const STR_LICTOKENSTORAGE_NAME As String = "LicenceTokenStorage"
    Public Const INT_REMINDER_PERIOD_DAYS As Short = 30 'Show expiry opening 30 days before expiry
    Public Const INT_GRACE_PERIOD_DAYS As Short = -30 'Table representation is negative, but needs to be shown
    Public Const STR_COMPONENT_ID As String = "NBSOLMan"

    'Error message numbers
    Public Const lmFirstError As Short = 2000

    Public Const lmGeneralError As Short = lmFirstError + 1
    Public Const lmObjectBeingEdited As Short = lmFirstError + 100
    Public Const lmObjectNotValid As Short = lmFirstError + 101
    Public Const lmLicenceStoreExists As Short = lmFirstError + 102
    Public Const lmErrorCreatingLicenceStore As Short = lmFirstError + 103
    Public Const lmLicenceExists As Short = lmFirstError + 104
    Public Const lmAddLicenceFailed As Short = lmFirstError + 105
    Public Const lmCannotGetLicence As Short = lmFirstError + 106
    Public Const lmFailedUserID As Short = lmFirstError + 107
    Public Const lmLicenceGraceExpired As Short = lmFirstError + 108
    Public Const lmLicenceDetailsNotFound As Short = lmFirstError + 109

    Public Const lmAuthenticateFailDateLastUsed As Short = lmFirstError + 110
    Public Const lmAuthenticateFailLicenceFileDirectory As Short = lmFirstError + 111
    Public Const lmAuthenticateFailHostComputerID As Short = lmFirstError + 112
    Public Const lmLicenceCodeChecksumWrong As Short = lmFirstError + 113
    Public Const lmRetrieveRegistrySettingsError As Short = lmFirstError + 114
    Public Const lmSaveRegistrySettingsError As Short = lmFirstError + 115
    Public Const lmCancel As Short = lmFirstError + 116
    Public Const lmOpenLicenceStoreError As Short = lmFirstError + 117
    Public Const lmInitializeError As Short = lmFirstError + 118
    Public Const lmPollError As Short = lmFirstError + 119

    Public Const lmAuthenticateFailLicenceFileName As Short = lmFirstError + 120
    Public Const lmBackupFailed As Short = lmFirstError + 121
    Public Const lmRemovableDrive As Short = lmFirstError + 122
    Public Const lmAuthenticateFailStandalone As Short = lmFirstError + 123

    Public Const lmUnhandledError As Short = lmFirstError + 998
    Public STR_VALID_LICENCE_LOCALE As String = "en-GB"

    Public Enum LicenceStatus As Integer
        LicenceInDate = 0
        LicenceInGracePeriod = 1
        LicenceExpired = 2
        None = 3
    End Enum

    Public Enum LicenceViewerTask As Integer
        FirstNewLicence = 0
        NewLicence = 1
        ModifyLicence = 2
        RenewLicence = 3
        NoTask = 4
    End Enum

    ''' <summary>
    ''' Constant to be used when switching on a string argument, for example an XML tag
    ''' </summary>
    ''' <remarks>
    ''' Switching on strings has a comparatively high performance cost, as it uses hashes
    ''' (which are relatively expensive to generate).
    ''' </remarks>
    Public STR_TRUE As String = "true"

    ''' <summary>
    ''' Constant to be used when switching on a string argument, for example an XML tag
    ''' </summary>
    ''' <remarks>
    ''' Switching on strings has a comparatively high performance cost, as it uses hashes
    ''' (which are relatively expensive to generate).
    ''' </remarks>
    Public STR_FALSE As String = "false"

    ''' <summary>
    ''' Constant to be used when switching on a string argument, for example an XML tag
    ''' </summary>
    ''' <remarks>
    ''' Switching on strings has a comparatively high performance cost, as it uses hashes
    ''' (which are relatively expensive to generate).
    ''' </remarks>
    Public STR_STANDALONE As String = "standalone"

    ''' <summary>
    ''' Constant to be used when switching on a string argument, for example an XML tag
    ''' </summary>
    ''' <remarks>
    ''' Switching on strings has a comparatively high performance cost, as it uses hashes
    ''' (which are relatively expensive to generate).
    ''' </remarks>
    Public STR_NETWORK As String = "network"

    Public STR_TEMP_FILENAME As String = "~QUAVOVEXLicMan.tmp"

    Public Function GetNextClassDebugID() As Integer
        Static lngNextInstanceId As Integer
        lngNextInstanceId = lngNextInstanceId + 1
        GetNextClassDebugID = lngNextInstanceId
    End Function

    Public Sub RaiseError(ByRef ErrNo As Short, ByRef SrcClass As String, ByRef SrcMethod As String, Optional ByRef Description As String = "")
        'Use the Establish Error function to decide whether Err Object needs updating:
        If IsNewError() Then
            'We need to update the Error object before we raise the error:

            'Fill out the error number and source properties
            Err.Number = ErrNo
            Err.Source = "NBSOLMan." & SrcClass & "." & SrcMethod

            'now add a description if one has been specified
            If Not IsNothing(Description) Then
                Err.Description = Description
            End If
        End If

        'No matter what the original error source was, we have a new source now,
        'so reraise the error with the Err Object updated
        Err.Raise(Err.Number)
    End Sub

    Private Function IsNewError() As Boolean
        If (Left(Err.Source, 4) = "NBSO") Then
            'This error has undergone transition significantly in the call stack already
            IsNewError = False
        Else
            'No transition so far, but we are going to have some
            IsNewError = True
        End If
    End Function

    Public Function UserID() As String
        Try
            UserID = System.Environment.UserName
        Catch ex As Exception
            UserID = ""
        End Try
    End Function

    Public Function HasReadWritePermissions(ByVal strPath As String) As Boolean
        Try
            Dim myFileIOPermission As New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.Write, strPath)
            If myFileIOPermission.IsUnrestricted Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            'We do not have write permissions
            Return False
        End Try
    End Function

    Friend Function CreateTempFile(ByVal strFileName As String) As Boolean
        '   If we can create temp file at given point then
        'set CreateTempFile to TRUE else set it to FALSE

        Dim swTempFile As StreamWriter   'file to be written to

        'If a folder (or UNC without a file name) is supplied, write a temp file to get security
        'rights to create a file in that folder
        If (strFileName = "\\~QUAVOVEXLicMan.tmp") Then strFileName = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\~QUAVOVEXLicMan.tmp"

        Try
            If Not File.Exists(strFileName) Then
                'make sure path is not read-only
                swTempFile = New StreamWriter(strFileName)
                swTempFile.Write("test")
                swTempFile.Close()
            End If
            CreateTempFile = True
            Exit Function
        Catch ex As Exception
            CreateTempFile = False
            Exit Function
        End Try
    End Function

    Friend Sub DeleteTempFile(ByVal strFilePath As String)
        '   Delete temp file

        Try
            Dim strDirPath As String
            strDirPath = Directory.GetParent(strFilePath).ToString()
            If File.Exists(strDirPath & "\" & STR_TEMP_FILENAME) Then
                File.Delete(strDirPath & "\" & STR_TEMP_FILENAME)
            End If
        Catch ex As Exception
            'Do nothing - we don't care if it can't be deleted
        End Try
    End Sub

    Friend Function ConvertToUNC(ByVal strFullPath As String) As String
        'Converts a path on a mapped network drive to its UNC path
        'If string is a standard UNC path, simply returns the string
        Dim strDrive As String
        Dim dvInfo As DriveInfo
        Dim strShareName As String = Nothing

        Try
            If strFullPath.Substring(0, 2) = "\\" Then
                ConvertToUNC = strFullPath
            Else
                'Must have mapped drive letter
                Dim STR_DRIVE_LEN As String = Mid(strFullPath, 1, 2)
                '-----------------------------------------------------------------------
                ' get a Drive object for the drive in question
                dvInfo = DriveOfPath(STR_DRIVE_LEN)

                ' A mapped network drive keeps its share under HKCU\Network\<letter>\RemotePath.
                If Not dvInfo Is Nothing AndAlso dvInfo.DriveType = DriveType.Network Then
                    strDrive = dvInfo.Name.Substring(0, 1)
                    Using objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Network\" & strDrive)
                        If Not objKey Is Nothing Then strShareName = CStr(objKey.GetValue("RemotePath"))
                    End Using
                End If

                If Not (strShareName Is Nothing) Then
                    ConvertToUNC = strShareName & strFullPath.Substring(2, strFullPath.Length - 2)
                Else
                    'No network drive defined, return original string
                    ConvertToUNC = strFullPath
                End If
            End If
        Catch e As Exception
            'An error getting the network drive - in this case, just throw a real error back up
            Throw e
        End Try

    End Function


    Friend Function IsRemovableDrive(ByVal strDrive As String) As Boolean
        Dim [type] As Integer
        [type] = GetDriveType(strDrive)
        'CD-ROM, RAM disk, unknown or removable drive
        If ([type] = 5) Or ([type] = 6) Or ([type] = 0) Or ([type] = 2) Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Function EnsureTempFileExistsForMachineIDQuery(ByVal strTempFileName As String) As Boolean
        If (strTempFileName = "\~QUAVOVEXLicMan.tmp") Then Return True 'File exists in the executing folder

        If Not File.Exists(strTempFileName) Then
            If Not CreateTempFile(strTempFileName) Then
                Return False
            End If
        End If

        Return True
    End Function

    Friend Function GetFirstFixedDrive()
        For Each strDrive As String In System.IO.Directory.GetLogicalDrives
            If Not IsRemovableDrive(strDrive) Then Return strDrive
        Next
        Return Nothing
    End Function

    Friend Function GetTempFileName(ByVal strSiblingFileName As String) As String
        If System.IO.Path.HasExtension(strSiblingFileName) Then
            Dim strDirectory As String = System.IO.Path.GetDirectoryName(strSiblingFileName) & "\"
            Return strDirectory & STR_TEMP_FILENAME
        Else
            Return strSiblingFileName & "\" & STR_TEMP_FILENAME
        End If
    End Function

    Public Function HardDriveSerial(ByVal strFilePath As String) As String
        'Get the volume serial number of the hard disk containing the file specified
        'by the fully-qualified path strFilePath
        Dim bhFileInfo As modLicenceManagerWINAPI.BH_FILE_INFO
        Dim hFileHandle As Integer
        Dim hSearchHandle As Integer
        Dim pathTemp As String
        Dim bReturn As Boolean
        Dim strResult As String

        Try
            pathTemp = GetTempFileName(strFilePath)
            If Not EnsureTempFileExistsForMachineIDQuery(pathTemp) Then
                MessageBox.Show("Please ensure you have read/write permissions on the location of: '" & strFilePath & "'." & vbCrLf & vbCrLf & STR_SOFTWARE_SUPPORT_MESSAGE, STR_COMPONENT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return ""
            End If

            'FILE_FLAG_BACKUP_SEMANTICS is required for directories, but not files


            'File handle, with read access and read sharing
            hFileHandle = CreateFile(pathTemp, GENERIC_READ, 1, 0, OPEN_EXISTING, 32, 0)

            'Get file information (we want the serial)
            bReturn = GetFileInformationByHandle(hFileHandle, bhFileInfo)

            If bReturn Then
                'Function worked.  Pull serial # from information object.

                'Format the serial so it looks like the VolID
                'you might see when you type "DIR C:".
                strResult = Right("00000000" & Hex(bhFileInfo.dwVolumeSerialNumber), 8)

                'Clean up.
                FindClose(hFileHandle)
                FindClose(hSearchHandle)

                'return the Volume ID for the drive (a unique string identifying the logical disk drive to windows)
                Return strResult
            End If
            Return Nothing
        Catch
            Return Nothing
        End Try
    End Function

    Public Function GetUserMachineID(ByVal strLicenceFilePath As String) As String
        'The unique string identifying the user/machine combination to the licence file
        Return UserID() + HardDriveSerial(IO.Path.GetDirectoryName(Application.ExecutablePath))
    End Function

    Public Function StripNulls(ByRef OriginalStr As String) As String
        ' This removes the extra Nulls so String comparisons will work properly
        If (InStr(OriginalStr, vbNullChar) > 0) Then
            OriginalStr = Left(OriginalStr, InStr(OriginalStr, vbNullChar) - 1)
        End If
        StripNulls = OriginalStr
    End Function

    Public Function FormatAsMyNow(ByVal dteDate As DateTime) As String
        Dim dteDate2 As DateTime
        dteDate2 = New DateTime(dteDate.Year, dteDate.Month, dteDate.Day, dteDate.Hour, dteDate.Minute, dteDate.Second)
        FormatAsMyNow = dteDate2.Day & "/" & dteDate2.Month & "/" & dteDate2.Year & " " & dteDate2.Hour & ":" & dteDate2.Minute & ":" & dteDate2.Second
    End Function

    Public Function myNow() As String
        'Returns the current local date and time as dd/mm/yyyy hh:mm:ss
        Dim dteNow As DateTime = Now
        Dim objDateProvided As New DateTime(dteNow.Year, dteNow.Month, dteNow.Day, dteNow.Hour, dteNow.Minute, dteNow.Second)

        Return ParseDateElement(objDateProvided.Day) & "/" & ParseDateElement(objDateProvided.Month) & "/" & ParseDateElement(objDateProvided.Year) & " " & ParseDateElement(objDateProvided.Hour) & ":" & ParseDateElement(objDateProvided.Minute) & ":" & ParseDateElement(objDateProvided.Second)
    End Function

    Private Function ParseDateElement(ByVal intElement As Integer) As String
        Dim strElement As String
        strElement = intElement
        If intElement < 10 Then
            strElement = "0" & intElement
        End If

        Return strElement
    End Function

    Public Function myMonthDiff(ByRef strDate1 As String, ByRef strDate2 As String) As Short
        Try
            'strDate1 must be the original date, while strDate2 is the date modifyed
            'assumes date format is FORMAT_DATE_SHORTDATE = "dd/mm/yyyy"
            Dim int1MonthFirst As Short
            Dim int1YearFirst As Short
            Dim int2MonthFirst As Short
            Dim int2YearFirst As Short

            int1MonthFirst = CShort(Mid(strDate1, 4, 2))
            int1YearFirst = CShort(Mid(strDate1, 7, 4))
            int2MonthFirst = CShort(Mid(strDate2, 4, 2))
            int2YearFirst = CShort(Mid(strDate2, 7, 4))

            myMonthDiff = int2MonthFirst - int1MonthFirst + ((int2YearFirst - int1YearFirst) * 12)

        Catch ex As Exception

        End Try

    End Function

End Module
