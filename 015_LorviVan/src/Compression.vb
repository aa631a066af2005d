Option Strict On

Imports System.IO
Imports System.IO.Compression
Imports System.Text

''' <summary>
''' Compresses text for storage in a text column: UTF-8, GZip, then Base64.
''' </summary>
Public NotInheritable Class Compression

    Private Sub New()
    End Sub

    Public Shared Function Compress(ByVal strText As String) As String
        Dim arrBytes() As Byte = Encoding.UTF8.GetBytes(strText)
        Using objOut As New MemoryStream
            Using objZip As New GZipStream(objOut, CompressionMode.Compress)
                objZip.Write(arrBytes, 0, arrBytes.Length)
            End Using
            Return Convert.ToBase64String(objOut.ToArray())
        End Using
    End Function

End Class
