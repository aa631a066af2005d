''' <summary>
''' The request code that the customer reads to the customer centre, and the one-hex-digit
''' checksum that ends request and unlock codes.
''' </summary>
Public Class clsLicenceUtils

    ''' <summary>
    ''' The volume serial of the drive that will hold the licence file, as "XXXX-XXXX-C" with C
    ''' its checksum; the unlock code is made for that serial. "" when the serial cannot be read.
    ''' </summary>
    Public Function GenerateLicenceRequestCode(ByVal strLicenceFilePath As String) As String
        Dim strSerial As String = HardDriveSerial(strLicenceFilePath)
        If String.IsNullOrEmpty(strSerial) Then Return ""
        Return Left(strSerial, 4) & "-" & Mid(strSerial, 5, 4) & "-" & Hex(GenerateChecksum(strSerial))
    End Function

    ''' <summary>A checksum from 0 to 15 of the text: its character codes weighted by position.</summary>
    Public Function GenerateChecksum(ByVal strText As String) As Short
        Dim intSum As Integer = 0
        For intPos As Integer = 1 To Len(strText)
            intSum += intPos * AscW(Mid(strText, intPos, 1))
        Next
        Return CShort(intSum Mod 16)
    End Function

End Class
