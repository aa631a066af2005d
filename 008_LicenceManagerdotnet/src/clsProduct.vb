''' <summary>
''' The registry names under which a product keeps its install path and licence file settings.
''' </summary>
Public Class clsProduct
    Public Property RegProductName As String = ""
    Public Property RegCallingApplication As String = ""
    Public Property RegParentFolderName As String = ""
    Public Property RegInstallFolderName As String = ""
    Public Property RegInstallPath As String = ""
    Public Property RegLicenceDrive As String = ""
    Public Property RegLicenceDirectory As String = ""
    Public Property RegLicenceFilename As String = ""
    Public Property RegBackupPath As String = ""
    Public Property RegCreationInfo As String = ""
    Public Property RegKey As String = ""
End Class
