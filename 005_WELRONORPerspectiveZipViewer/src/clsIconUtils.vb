' Gets shell icons for files as Icon objects by calling SHGetFileInfo in shell32 and wrapping the
' icon handle it writes into an SHFILEINFO structure. GetIconForPath asks about a path as it is,
' in its normal or open form. GetAssociatedIconForFileExtension makes up a file name with the
' given extension and has the shell answer from the name alone. Both read only hIcon from the
' filled structure.
Imports System.Drawing
Imports System.Runtime.InteropServices

Public Class clsIconUtils

    'API Calls and Structures to Get the Icon for the File
    Public Const SHGFI_ICON As Int32 = &H100
    Public Const SHGFI_SMALLICON As Int32 = &H1
    Public Const SHGFI_LARGEICON As Int32 = &H0
    Public Const SHGFI_OPENICON As Int32 = &H2
    Public Const SHGFI_USEFILEATTRIBUTES As Int32 = &H10
    Private Const FILE_ATTRIBUTE_NORMAL As Int32 = &H80

    ''' <summary>
    ''' Sequential layout with fixed 260 and 80 character strings gives the shape the shell fills
    ''' in, and Marshal.SizeOf of it is passed as cbFileInfo.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SHFILEINFO
        Public hIcon As IntPtr ' : icon
        Public iIcon As Int32 ' : icoIndex
        Public dwAttributes As Int32 ' : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    ''' <summary>
    ''' Auto lets the runtime choose the ANSI or Unicode entry point and marshal strings to match;
    ''' psfi is ByRef so the shell writes into the caller's structure.
    ''' </summary>
    Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, _
                                                            ByVal dwFileAttributes As Int32, _
                                                            ByRef psfi As SHFILEINFO, _
                                                            ByVal cbFileInfo As Int32, _
                                                            ByVal uFlags As Int32) As IntPtr

    Public Enum IconTypes
        Normal = 0
        Selected = 1
    End Enum

    ''' <summary>
    ''' The icon is small unless bLargeIcon is set, and Selected adds SHGFI_OPENICON to ask for the
    ''' open form.
    ''' </summary>
    Public Shared Function GetIconForPath(ByVal strPath As String, _
                               Optional ByVal objIcontype As IconTypes = IconTypes.Normal, _
                               Optional ByVal bLargeIcon As Boolean = False) As Icon

        Dim sh As IntPtr
        Dim shfi As New SHFILEINFO
        Select Case objIcontype
            Case IconTypes.Normal
                If Not bLargeIcon Then
                    sh = SHGetFileInfo(strPath, 0, shfi, Marshal.SizeOf(shfi), SHGFI_ICON Or SHGFI_SMALLICON)
                Else
                    sh = SHGetFileInfo(strPath, 0, shfi, Marshal.SizeOf(shfi), SHGFI_ICON)
                End If
            Case IconTypes.Selected
                If Not bLargeIcon Then
                    sh = SHGetFileInfo(strPath, 0, shfi, Marshal.SizeOf(shfi), SHGFI_ICON Or SHGFI_OPENICON Or SHGFI_SMALLICON)
                Else
                    sh = SHGetFileInfo(strPath, 0, shfi, Marshal.SizeOf(shfi), SHGFI_ICON Or SHGFI_OPENICON)
                End If
        End Select
        ' The icon comes from the handle written into shfi; the returned sh is never read.
        Return Icon.FromHandle(shfi.hIcon)
    End Function

    Public Shared Function GetAssociatedIconForFileExtension( _
                                ByVal strExtension As String, _
                                Optional ByVal bLargeIcon As Boolean = False) As Object

        Dim sh As IntPtr
        Dim shfi As New SHFILEINFO
        Dim strPath As String

        Try
            ' Both "txt" and ".txt" become "0.txt"; a Nothing extension throws here and makes the
            ' function return Nothing.
            If strExtension.StartsWith(".") = True Then
                strPath = "0" & strExtension
            Else
                strPath = "0." & strExtension
            End If

            ' SHGFI_USEFILEATTRIBUTES with FILE_ATTRIBUTE_NORMAL makes the shell use the name and
            ' this attribute, so "0.txt" need not exist.
            If Not bLargeIcon Then
                sh = SHGetFileInfo(strPath, FILE_ATTRIBUTE_NORMAL, shfi, Marshal.SizeOf(shfi), SHGFI_ICON Or SHGFI_SMALLICON Or SHGFI_USEFILEATTRIBUTES)
            Else
                sh = SHGetFileInfo(strPath, FILE_ATTRIBUTE_NORMAL, shfi, Marshal.SizeOf(shfi), SHGFI_ICON Or SHGFI_LARGEICON Or SHGFI_USEFILEATTRIBUTES)
            End If

            Return Icon.FromHandle(shfi.hIcon)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

End Class
