Imports Microsoft.Win32

''' <summary>
''' Shared Cost Tracking settings: registry values under the user's Cost Tracking key, the list of
''' recently used files, the start-up folder and the types of the source files a spreadsheet is
''' made from.
''' </summary>
Public Module NBSCTShared

    Private Const CONST_REG_ROOT As String = "Software\QUAVABEX Ltd.\QUAVOVEX Tools\Cost Tracking\UserSettings"
    Private Const CONST_REG_PATHS As String = "Paths"
    Private Const CONST_REG_STARTUPPATH As String = "StartUpFilePath"
    Private Const REG_SZ As Long = 1
    Private Const REG_DWORD As Long = 4

    Public Enum CTRunMode
        NOT_SET
        CostTracking
        QUAVOVEXPerspective
    End Enum

    Public Enum QUAVOVEXFileType
        WINCSV
        QUAVOVEXScheduler
        QUAVOVEXBuildingSpecification
        QUAVOVEXBuildingPreliminaries
        QUAVOVEXEngServicesSpecification
        QUAVOVEXEngServicesPreliminaries
        QUAVOVEXLandscapeSpecification
        QUAVOVEXLandscapePreliminaries
    End Enum

    Public Enum QUAVOVEXExternalApps
        QUAVOVEXScheduler
        QUAVOVEXContractAdministrator
        QUAVOVEXPerspective
        QUAVOVEXBuilding
        QUAVOVEXEngServices
        QUAVOVEXLandscape
    End Enum

#Region "Registry"
    Public Sub SetKeyValue(ByVal sKeyName As String, ByVal sValueName As String, ByVal vValueSetting As Object, ByVal lValueType As Long)
        ' Only strings and DWORDs are written; their values equal the RegistryValueKind members.
        ' A number stored as a string is written as its text.
        If lValueType = REG_SZ Then vValueSetting = CStr(vValueSetting)
        If lValueType = REG_SZ Or lValueType = REG_DWORD Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & CONST_REG_ROOT & "\" & sKeyName, sValueName, vValueSetting, CType(lValueType, RegistryValueKind))
        End If
    End Sub

    Public Function GetKeyValue(ByVal sKeyName As String, ByVal sValueName As String, Optional ByVal bLocalMachine As Boolean = False) As Object
        Dim strHive As String = If(bLocalMachine, "HKEY_LOCAL_MACHINE\", "HKEY_CURRENT_USER\")
        ' Nothing when the key or the value is missing.
        Return My.Computer.Registry.GetValue(strHive & CONST_REG_ROOT & "\" & sKeyName, sValueName, Nothing)
    End Function
#End Region

#Region "MRU Collection"
    ''' <summary>
    ''' The recently used files, newest first: values "1" to intMaxNo under strKeyName. Missing
    ''' entries and files that no longer exist are skipped.
    ''' </summary>
    Public Function ReturnMRUCollection(ByVal intMaxNo As Integer, ByVal strKeyName As String) As ArrayList
        Dim alMRU As New ArrayList
        For i As Integer = 1 To intMaxNo
            Dim strFile As String = CStr(GetKeyValue(strKeyName, CStr(i)))
            If Not String.IsNullOrEmpty(strFile) AndAlso My.Computer.FileSystem.FileExists(strFile) Then alMRU.Add(strFile)
        Next
        Return alMRU
    End Function

    ''' <summary>
    ''' Puts strFilePath at the top of the list, dropping its older entry, and keeps at most
    ''' intMaxNo entries.
    ''' </summary>
    Public Sub AddItemToMRU(ByVal strFilePath As String, ByVal intMaxNo As Integer, ByVal strKeyName As String)
        Dim alNewMRU As New ArrayList
        alNewMRU.Add(strFilePath)
        Dim strFullPath As String = New IO.FileInfo(strFilePath).FullName
        For Each strFile As String In ReturnMRUCollection(intMaxNo, strKeyName)
            If alNewMRU.Count >= intMaxNo Then Exit For
            If Not String.Equals(New IO.FileInfo(strFile).FullName, strFullPath, StringComparison.OrdinalIgnoreCase) Then alNewMRU.Add(strFile)
        Next
        For i As Integer = 1 To alNewMRU.Count
            SetKeyValue(strKeyName, CStr(i), alNewMRU(i - 1), REG_SZ)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' The folder that the open, save and new dialogs start in: the last one used, else My Documents.
    ''' </summary>
    Public Property StartUpFilePath() As String
        Get
            Dim strPath As String = CStr(GetKeyValue(CONST_REG_PATHS, CONST_REG_STARTUPPATH))
            If String.IsNullOrEmpty(strPath) OrElse Not IO.Directory.Exists(strPath) Then
                strPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End If
            Return strPath
        End Get
        Set(ByVal value As String)
            SetKeyValue(CONST_REG_PATHS, CONST_REG_STARTUPPATH, value, REG_SZ)
        End Set
    End Property

#Region "File types"
    ''' <summary>
    ''' The extension (with its dot) of each kind of source file, as the products save them.
    ''' </summary>
    Public Function QUAVOVEXFileExtension(ByVal eType As QUAVOVEXFileType) As String
        Select Case eType
            Case QUAVOVEXFileType.WINCSV : Return ".csv"
            Case QUAVOVEXFileType.QUAVOVEXScheduler : Return ".sdl"
            Case QUAVOVEXFileType.QUAVOVEXBuildingSpecification : Return ".spec"
            Case QUAVOVEXFileType.QUAVOVEXBuildingPreliminaries : Return ".prlm"
            Case QUAVOVEXFileType.QUAVOVEXEngServicesSpecification : Return ".esspec"
            Case QUAVOVEXFileType.QUAVOVEXEngServicesPreliminaries : Return ".esprlm"
            Case QUAVOVEXFileType.QUAVOVEXLandscapeSpecification : Return ".lspec"
            Case QUAVOVEXFileType.QUAVOVEXLandscapePreliminaries : Return ".lprlm"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The kind of source file, from its extension; a standard (".std...") copy counts as its
    ''' product's file. Anything else is taken as a schedule.
    ''' </summary>
    Public Function GetFileTypeBasedOnFileName(ByVal strFileName As String) As QUAVOVEXFileType
        Dim strExt As String = IO.Path.GetExtension(strFileName).ToLowerInvariant().Replace("std", "")
        For Each eType As QUAVOVEXFileType In [Enum].GetValues(GetType(QUAVOVEXFileType))
            If QUAVOVEXFileExtension(eType) = strExt Then Return eType
        Next
        Return QUAVOVEXFileType.QUAVOVEXScheduler
    End Function
#End Region

End Module
