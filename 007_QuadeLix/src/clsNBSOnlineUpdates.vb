''' <summary>
''' The names some programs use for the update check and the licence checks.
''' </summary>
Public Class clsNBSOnlineUpdates
    Inherits clsQUAVOVEXOnlineUpdates

    Public Sub New(ByVal bAsynchronous As Boolean, ByVal strProductName As String, _
                   Optional ByVal strPrefix As String = "")
        MyBase.New(bAsynchronous, strProductName, strPrefix)
    End Sub
End Class

Public Class NBSLicensingWrapper
    Inherits QUAVOVEXLicensingWrapper
End Class

Partial Public Class clsQUAVOVEXOnlineUpdates
    ''' <summary>
    ''' The values SoftwareUpdateAvailable returns.
    ''' </summary>
    Public Enum enUpdate
        Unknown = -1
        None = 0
        Available = 1
    End Enum
End Class
