Imports System.Security.Cryptography
Imports System.Web

Public Class SecureLoginRequest

    Private mDt As System.DateTime
    Private mAcceptableError As System.TimeSpan
    Private Shared mKey(23) As Byte
    Private Shared mIV(7) As Byte
    Private m_strCIS_URL As String
    Private m_strBRegs_URL As String

    Public Property DateCheck() As System.DateTime
        Get
            Return mDt
        End Get
        Set(ByVal Value As System.DateTime)
            mDt = Value
        End Set
    End Property


    Public Function IsValid() As Boolean
        ' Simple comparison between our local datestamp and remote datestamp
        ' within allowed acceptance errors
        Dim dtTimeDiff As System.TimeSpan
        Dim lGap As Long
        Dim dtThen As System.DateTime = System.DateTime.Now
        lGap = dtThen.Ticks - Me.DateCheck.Ticks
        dtTimeDiff = New System.TimeSpan(System.Math.Abs(lGap))


        If dtTimeDiff.CompareTo(mAcceptableError) > 0 Then
            Return False
        Else
            Return True
        End If

    End Function
    '''/// <summary>
    '''/// Simple Deceleration of how much error in time we allow.
    '''/// for now, probably Day would be OK
    '''/// </summary>

    Public Property AcceptableError() As System.TimeSpan
        Get
            Return mAcceptableError
        End Get
        Set(ByVal Value As System.TimeSpan)
            mAcceptableError = Value
        End Set
    End Property

    Public Function ReturnCISURL(ByVal strDocId As String) As String

    Dim strTempURL As String = String.Empty
    DateCheck = Now()
    Try
        If String.IsNullOrEmpty(clsCISOnlineSettings.GetSharedInstance(False).CIS_Username) Or String.IsNullOrEmpty(clsCISOnlineSettings.GetSharedInstance(False).CIS_Password) Then
            Dim strTempURL2 As String = m_strCIS_URL & "&accId={0}"
            strTempURL = String.Format(strTempURL2, strDocId)
        Else
            Dim strTempURL2 As String = m_strCIS_URL & "&silent={0}&accId={1}"
            strTempURL = String.Format(strTempURL2, HttpUtility.UrlEncode(ToEncryptedString()), strDocId)
        End If
    Catch ex As Exception
    End Try

    Return strTempURL

    End Function

    Public Function ReturnBRegsURL(ByVal strSection As String, ByVal strTopic As String) As String

    Dim strTempURL As String = String.Empty
    DateCheck = Now()
    Try
        If String.IsNullOrEmpty(clsCISOnlineSettings.GetSharedInstance(False).BRegs_Username) Or String.IsNullOrEmpty(clsCISOnlineSettings.GetSharedInstance(False).BRegs_Password) Then
            Dim strTempURL2 As String = m_strBRegs_URL & "&sectionid={0}&topic={1}"
            strTempURL = String.Format(strTempURL2, HttpUtility.UrlEncode(strSection), HttpUtility.UrlEncode(strTopic))
        Else
            Dim strTempURL2 As String = m_strBRegs_URL & "&silent={0}&sectionid={1}&topic={2}"
            strTempURL = String.Format(strTempURL2, HttpUtility.UrlEncode(ToEncryptedBradString()), HttpUtility.UrlEncode(strSection), HttpUtility.UrlEncode(strTopic))
        End If
    Catch ex As Exception
    End Try

    Return strTempURL

    End Function

    Public Function ToCISString() As String

        Return clsCISOnlineSettings.GetSharedInstance(False).CIS_Username & "|" & clsCISOnlineSettings.GetSharedInstance(False).CIS_Password & "|" & mDt.ToString() & "|" & clsCISOnlineSettings.GetSharedInstance(False).CIS_Products(clsCISOnlineSettings.GetSharedInstance(False).CIS_ProductCode)

    End Function

    Public Function ToBradString() As String

        Return clsCISOnlineSettings.GetSharedInstance(False).BRegs_Username & "|" & clsCISOnlineSettings.GetSharedInstance(False).BRegs_Password & "|" & mDt.ToString() & "|brad"

    End Function

    Public Function ToEncryptedString() As String
        Return (Encrypt(ToCISString()))
    End Function

    Public Function ToEncryptedBradString() As String
        Return (Encrypt(ToBradString()))
    End Function

    Private Shared Function Encrypt(ByVal strInput As String) As String

        Dim outputStream As New System.IO.MemoryStream()
        Dim strData As String
        Try
            outputStream.Position = 0
            EncryptTextStream(strInput, outputStream, mKey, mIV)
            strData = Convert.ToBase64String(outputStream.ToArray)
        Finally
            outputStream.Close()
        End Try


        Return strData

    End Function

    Private Shared Function Decrypt(ByVal strEncryptedInput As String) As String
        Dim outputStream As New System.IO.MemoryStream(System.Convert.FromBase64String(strEncryptedInput))
        Dim strData As String
        Try
            outputStream.Position = 0
            strData = DecryptTextFromStream(outputStream, mKey, mIV)
        Finally
            outputStream.Close()
        End Try
        Return strData
    End Function

    Private Shared Sub EncryptTextStream(ByVal data As String, ByVal outputStream As System.IO.Stream, ByVal Key() As Byte, ByVal IV() As Byte)
        Try
            'Create a new Triple DES Cipher Object to encrypt the text
            Dim DES As New TripleDESCryptoServiceProvider
            'Create a CryptoStream by passing in the output stream and Triple DES encryptor
            Dim CryptoStream As CryptoStream = New CryptoStream(outputStream, DES.CreateEncryptor(Key, IV), CryptoStreamMode.Write)
            'Create a StreamWriter to write to the encrypted stream(s) object
            Dim EncryptWriter As System.IO.StreamWriter = New System.IO.StreamWriter(CryptoStream)
            'write the unencrypted string into the encrypted Stream
            EncryptWriter.Write(data)
            EncryptWriter.Flush()
            'Flush the final block to ensure the whole string has been encrypted
            CryptoStream.FlushFinalBlock()
        Catch ex As CryptographicException
            Console.WriteLine("A Cryptographic error occurred: {0}", ex.Message)
        Catch ex As UnauthorizedAccessException
            Console.WriteLine("A file error occurred: {0}", ex.Message)
        End Try
    End Sub
    Private Shared Function DecryptTextFromStream(ByVal inputStream As System.IO.Stream, ByVal Key() As Byte, ByVal IV() As Byte) As String
        Try
            'Create a Triple DES Crypto Service
            Dim DES As New TripleDESCryptoServiceProvider
            'Create a CryptoStream by passing in the stream to be decrypted and Triple DES decryptor
            Dim DStream As New CryptoStream(inputStream, DES.CreateDecryptor(Key, IV), CryptoStreamMode.Read)
            'Create a StreamReader to get the unencrypted text from the decrypted stream object
            Dim DecryptReader As New System.IO.StreamReader(DStream)

            'Read the entire stream into memory via the StreamReader, decrypting it

            Dim strDecryptedString As String = DecryptReader.ReadToEnd()
            Return strDecryptedString

        Catch ex As CryptographicException
            Console.WriteLine("A Cryptographic error occurred: {0}", ex.Message)
            Return Nothing
        End Try

    End Function

End Class
