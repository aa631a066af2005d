''' <summary>
''' Checks only that the path's parent directory exists, not the file itself, and throws
''' CannotAccessSpecLocationException when it does not.
''' </summary>
Public Class CheckSpecFileExists

    Public Shared Sub ForFilePath(ByVal filePath As String)
        Dim parentPath As String = System.IO.Path.GetDirectoryName(filePath)

        If Not System.IO.Directory.Exists(parentPath) Then
            Throw New CannotAccessSpecLocationException(filePath)
        End If

    End Sub

End Class
