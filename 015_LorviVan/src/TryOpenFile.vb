Imports System.IO
Imports System.Threading

''' <summary>
''' Opens a file for exclusive writing, retrying while another writer holds it.
''' </summary>
Public NotInheritable Class TryOpenFile

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns the open stream, or Nothing when the file is still held by another writer after
    ''' tsWait.
    ''' </summary>
    Public Shared Function WaitAndOpenFileForWriting(ByVal strPath As String, ByVal tsWait As TimeSpan) As FileStream
        Dim dtGiveUp As Date = Date.Now.Add(tsWait)
        Do
            Try
                Return New FileStream(strPath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
            Catch ex As IOException
                If Date.Now >= dtGiveUp Then Return Nothing
                Thread.Sleep(100)
            End Try
        Loop
    End Function

End Class
