''' <summary>
''' Holds a user's email, ID, licence ID and service level. All four are set through the constructor
''' and stay writable afterwards.
''' </summary>
Public Class User

    Public Property UserEmail As String
    Public Property UserID As String
    Public Property LicenceID As String

    Public Property ServiceLevel As Integer

    Public Sub New(strUserEmail As String, strUserID As String, strLicenseID As String, intServiceLevel As Integer)
        Me.UserEmail = strUserEmail
        Me.UserID = strUserID
        Me.LicenceID = strLicenseID
        Me.ServiceLevel = intServiceLevel
    End Sub

End Class
