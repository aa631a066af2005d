Imports System.IO
Imports System.Collections.Generic
Imports Microsoft.Win32

''' <summary>
''' The kernel32 and advapi32 calls that the licence manager makes, done with the framework instead
''' of Windows DLLs: registry keys through Microsoft.Win32.Registry, drives through DriveInfo. A
''' handle is a number that stands for an open RegistryKey or file.
''' </summary>
Module modLicenceManagerWINAPI

    ''' <summary>
    ''' Kept for callers to pass in; CreateFile below ignores its access and disposition arguments.
    ''' </summary>
    Public Const GENERIC_READ As Integer = &H80000000
    Public Const OPEN_EXISTING As Integer = 3
    ''' <summary>
    ''' Win32-style codes the registry functions return in place of throwing. Callers test for
    ''' ERROR_SUCCESS.
    ''' </summary>
    Private Const ERROR_SUCCESS As Integer = 0
    Private Const ERROR_FILE_NOT_FOUND As Integer = 2
    Private Const ERROR_INVALID_HANDLE As Integer = 6
    Private Const INVALID_HANDLE_VALUE As Integer = -1

    ''' <summary>
    ''' Only these four fields are filled, by GetFileInformationByHandle.
    ''' </summary>
    Public Structure BH_FILE_INFO
        Public dwFileAttributes As Integer
        Public dwVolumeSerialNumber As Integer
        Public nFileSizeHigh As Integer
        Public nFileSizeLow As Integer
    End Structure

    ''' <summary>
    ''' Maps handle numbers to the RegistryKey or FileInfo they stand for. Each access is under
    ''' SyncLock, so numbering and lookups stay consistent across threads.
    ''' </summary>
    Private m_objHandles As New Dictionary(Of Integer, Object)
    ''' <summary>
    ''' The first handle given out is 1001. Handles stay positive, so they never equal -1 or the
    ''' predefined root values, which are negative as Integer.
    ''' </summary>
    Private m_intNextHandle As Integer = 1000

    Private Function NewHandle(ByVal obj As Object) As Integer
        SyncLock m_objHandles
            m_intNextHandle += 1
            m_objHandles(m_intNextHandle) = obj
            Return m_intNextHandle
        End SyncLock
    End Function

    ''' <summary>
    ''' An unknown or released handle gives Nothing. Each caller turns that into
    ''' ERROR_INVALID_HANDLE, False or a failed lookup.
    ''' </summary>
    Private Function HandleObject(ByVal hHandle As Integer) As Object
        SyncLock m_objHandles
            If m_objHandles.ContainsKey(hHandle) Then Return m_objHandles(hHandle)
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' The object is fetched before its entry is removed so that a RegistryKey can still be closed.
    ''' Predefined roots are never in the table, so closing one of them removes nothing and leaves
    ''' Registry.CurrentUser and the others open.
    ''' </summary>
    Private Sub ReleaseHandle(ByVal hHandle As Integer)
        Dim obj As Object = HandleObject(hHandle)
        SyncLock m_objHandles
            m_objHandles.Remove(hHandle)
        End SyncLock
        If TypeOf obj Is RegistryKey Then DirectCast(obj, RegistryKey).Close()
    End Sub

#Region "Files and drives"

    ' The path with this system's separators, made absolute.
    Private Function FullPath(ByVal strPath As String) As String
        ' Backslash paths from Windows-style callers still resolve where the separator is "/".
        If Path.DirectorySeparatorChar <> "\"c Then strPath = strPath.Replace("\"c, Path.DirectorySeparatorChar)
        Return Path.GetFullPath(strPath)
    End Function

    ''' <summary>The drive (volume) that holds the path: the one with the longest matching root.</summary>
    Friend Function DriveOfPath(ByVal strPath As String) As DriveInfo
        Dim strFull As String = FullPath(strPath)
        Dim objBest As DriveInfo = Nothing
        ' Several roots can prefix the same path, such as a drive root and a mount point below it.
        ' Only the longest one wins. For a file under "C:\Mnt\Data\", that root (12 characters)
        ' beats "C:\" (3 characters). The result is Nothing when no root matches.
        For Each objDrive As DriveInfo In DriveInfo.GetDrives()
            Dim strRoot As String = objDrive.RootDirectory.FullName
            If strFull.StartsWith(strRoot, StringComparison.OrdinalIgnoreCase) AndAlso _
               (objBest Is Nothing OrElse strRoot.Length > objBest.RootDirectory.FullName.Length) Then
                objBest = objDrive
            End If
        Next
        Return objBest
    End Function

    ' Opens an existing file for reading its information; -1 when it does not exist.
    Public Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
        Try
            Dim objFile As New FileInfo(FullPath(lpFileName))
            ' Only existence is checked; nothing is opened on disk. The handle must be passed to
            ' FindClose, or its FileInfo stays in the handle table.
            If Not objFile.Exists Then Return INVALID_HANDLE_VALUE
            Return NewHandle(objFile)
        Catch ex As Exception
            Return INVALID_HANDLE_VALUE
        End Try
    End Function

    ' The volume serial number is a fixed hash of the volume's root, file system and size,
    ' so it changes when the file is on another volume.
    Public Function GetFileInformationByHandle(ByVal hFile As Integer, ByRef lpFileInformation As BH_FILE_INFO) As Boolean
        Try
            Dim objFile As FileInfo = TryCast(HandleObject(hFile), FileInfo)
            If objFile Is Nothing Then Return False
            Dim objDrive As DriveInfo = DriveOfPath(objFile.FullName)
            If objDrive Is Nothing Then Return False
            Dim lngSize As Long = 0
            Try
                ' TotalSize can throw, for instance on a drive that is not ready. The size then
                ' stays 0, and the serial depends only on the root and the format.
                lngSize = objDrive.TotalSize
            Catch ex As Exception
            End Try
            ' The hash works over "ROOT|FORMAT|SIZE", one character at a time: XOR in the
            ' character code, multiply, and keep the low 32 bits. Upper-casing the root makes
            ' "c:\" and "C:\" give the same serial.
            Dim intHash As UInteger = 2166136261UI
            For Each ch As Char In objDrive.RootDirectory.FullName.ToUpperInvariant & "|" & objDrive.DriveFormat & "|" & lngSize
                intHash = CUInt((CULng(intHash Xor AscW(ch)) * 16777619UL) And &HFFFFFFFFUL)
            Next
            lpFileInformation.dwFileAttributes = CInt(objFile.Attributes)
            ' The unsigned bits are reinterpreted as a signed Integer through the byte array. CInt
            ' would overflow for any hash above 2147483647.
            lpFileInformation.dwVolumeSerialNumber = BitConverter.ToInt32(BitConverter.GetBytes(intHash), 0)
            ' For example, a 5 GiB file (5368709120 bytes) gives a high part of 1.
            lpFileInformation.nFileSizeHigh = CInt(objFile.Length >> 32)
            lpFileInformation.nFileSizeLow = CInt(objFile.Length And &H7FFFFFFFL)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function FindClose(ByVal hFindFile As Integer) As Boolean
        ' This also releases handles from CreateFile, which are FileInfo objects. Only RegistryKey
        ' entries get closed; other entries are just dropped.
        ReleaseHandle(hFindFile)
        Return True
    End Function

    ' Win32 drive type numbers; DriveType uses the same ones (0 unknown, 1 no root, 2 removable,
    ' 3 fixed, 4 network, 5 CD-ROM, 6 RAM disk).
    Public Function GetDriveType(ByVal nDrive As String) As Integer
        Try
            Dim objDrive As DriveInfo = DriveOfPath(nDrive)
            If objDrive Is Nothing Then Return 1
            Return CInt(objDrive.DriveType)
        Catch ex As Exception
            Return 1
        End Try
    End Function

#End Region

#Region "Registry"

    Private Function RootKey(ByVal hKey As Integer) As RegistryKey
        Select Case hKey
            ' These literals are Integer in VB, so they match the negative values callers pass for
            ' the predefined keys. Any other value is looked up as a handle, so a key opened
            ' earlier can be the parent of a nested path.
            Case &H80000000 : Return Registry.ClassesRoot
            Case &H80000001 : Return Registry.CurrentUser
            Case &H80000002 : Return Registry.LocalMachine
            Case &H80000003 : Return Registry.Users
            Case Else : Return TryCast(HandleObject(hKey), RegistryKey)
        End Select
    End Function

    Public Function RegCreateKeyEx(ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
        Try
            Dim objRoot As RegistryKey = RootKey(hKey)
            If objRoot Is Nothing Then Return ERROR_INVALID_HANDLE
            ' CreateSubKey opens the key, or creates it when missing, for writing. Every
            ' successful call adds a handle, which RegCloseKey must release.
            phkResult = NewHandle(objRoot.CreateSubKey(lpSubKey))
            Return ERROR_SUCCESS
        Catch ex As Exception
            ' Any exception, such as a denied access, is reported as not found.
            Return ERROR_FILE_NOT_FOUND
        End Try
    End Function

    Public Function RegOpenKeyEx(ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
        Try
            Dim objRoot As RegistryKey = RootKey(hKey)
            If objRoot Is Nothing Then Return ERROR_INVALID_HANDLE
            ' KEY_SET_VALUE (2) and KEY_CREATE_SUB_KEY (4) ask for write access.
            Dim objKey As RegistryKey = objRoot.OpenSubKey(lpSubKey, (samDesired And 6) <> 0)
            ' OpenSubKey returns Nothing for a missing key, and no handle is created.
            If objKey Is Nothing Then Return ERROR_FILE_NOT_FOUND
            phkResult = NewHandle(objKey)
            Return ERROR_SUCCESS
        Catch ex As Exception
            Return ERROR_FILE_NOT_FOUND
        End Try
    End Function

    Public Function RegCloseKey(ByVal hKey As Integer) As Integer
        ReleaseHandle(hKey)
        Return ERROR_SUCCESS
    End Function

    Public Function RegSetValueExString(ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpValue As String, ByVal cbData As Integer) As Integer
        ' Trailing nulls left by a fixed-length buffer are stripped so they are not stored. dwType
        ' and cbData are ignored, and the kind is always String.
        Return SetValue(hKey, lpValueName, lpValue.TrimEnd(ChrW(0)), RegistryValueKind.String)
    End Function

    Public Function RegSetValueExLong(ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpValue As Integer, ByVal cbData As Integer) As Integer
        ' lpValue is written as a DWORD whatever dwType says.
        Return SetValue(hKey, lpValueName, lpValue, RegistryValueKind.DWord)
    End Function

    Private Function SetValue(ByVal hKey As Integer, ByVal strName As String, ByVal objValue As Object, ByVal enKind As RegistryValueKind) As Integer
        Try
            Dim objKey As RegistryKey = TryCast(HandleObject(hKey), RegistryKey)
            If objKey Is Nothing Then Return ERROR_INVALID_HANDLE
            ' This fails when the key was opened read-only. The exception comes back as
            ' ERROR_INVALID_HANDLE.
            objKey.SetValue(strName, objValue, enKind)
            Return ERROR_SUCCESS
        Catch ex As Exception
            Return ERROR_INVALID_HANDLE
        End Try
    End Function

    ' Reads a value's type (1 string, 4 DWORD) and size; a string's size counts its closing null.
    Public Function RegQueryValueExNULL(ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer
        Dim objValue As Object = Nothing
        Dim intRet As Integer = QueryValue(hKey, lpValueName, objValue, lpType)
        ' lpData is ignored; only the type and size are returned. A string "ABC" gives 4. A DWORD
        ' always gives 4.
        If intRet = ERROR_SUCCESS Then lpcbData = If(lpType = 1, CStr(objValue).Length + 1, 4)
        Return intRet
    End Function

    Public Function RegQueryValueExString(ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As String, ByRef lpcbData As Integer) As Integer
        Dim objValue As Object = Nothing
        Dim intRet As Integer = QueryValue(hKey, lpValueName, objValue, lpType)
        If intRet = ERROR_SUCCESS Then
            ' The null is appended so that lpcbData matches the size the NULL query reported:
            ' "ABC" becomes 4 characters.
            lpData = CStr(objValue) & ChrW(0)
            lpcbData = lpData.Length
        End If
        Return intRet
    End Function

    Public Function RegQueryValueExLong(ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer
        Dim objValue As Object = Nothing
        Dim intRet As Integer = QueryValue(hKey, lpValueName, objValue, lpType)
        If intRet = ERROR_SUCCESS Then
            ' This assumes the stored value converts to Integer, as a DWORD value does.
            lpData = CInt(objValue)
            lpcbData = 4
        End If
        Return intRet
    End Function

    Private Function QueryValue(ByVal hKey As Integer, ByVal strName As String, ByRef objValue As Object, ByRef intType As Integer) As Integer
        Try
            Dim objKey As RegistryKey = TryCast(HandleObject(hKey), RegistryKey)
            If objKey Is Nothing Then Return ERROR_INVALID_HANDLE
            objValue = objKey.GetValue(strName)
            ' A missing value comes back as Nothing from GetValue and is reported as not found.
            If objValue Is Nothing Then Return ERROR_FILE_NOT_FOUND
            ' Every kind except DWORD is reported as type 1 (string).
            intType = If(objKey.GetValueKind(strName) = RegistryValueKind.DWord, 4, 1)
            Return ERROR_SUCCESS
        Catch ex As Exception
            Return ERROR_FILE_NOT_FOUND
        End Try
    End Function

    ''' <summary>A string value under a predefined key, or "" when the key or value is missing.</summary>
    Public Function RegGetString(ByVal hInKey As Integer, ByVal strSubKey As String, ByVal strValueName As String) As String
        ' The Using block closes the opened subkey. A missing value falls back to the "" default.
        Using objKey As RegistryKey = RootKey(hInKey).OpenSubKey(strSubKey)
            If objKey Is Nothing Then Return ""
            Return CStr(objKey.GetValue(strValueName, ""))
        End Using
    End Function

#End Region

End Module
