Imports System.IO

''' <summary>
''' Path tests of the Windows shell, done in managed code.
''' </summary>
Public NotInheritable Class WinAPI

    Private Sub New()
    End Sub

    ''' <summary>
    ''' True for a UNC path (\\server\share\... or //server/share/...) and for a path on a drive
    ''' that is a network drive.
    ''' </summary>
    Public Shared Function PathIsNetworkPath(ByVal strPath As String) As Boolean
        If String.IsNullOrEmpty(strPath) Then Return False
        If strPath.StartsWith("\\") OrElse strPath.StartsWith("//") Then Return True
        If strPath.Length >= 2 AndAlso strPath(1) = ":"c Then
            Try
                Return New DriveInfo(strPath.Substring(0, 1)).DriveType = DriveType.Network
            Catch ex As ArgumentException
                Return False
            End Try
        End If
        Return False
    End Function

End Class
