Imports LicenceManager_dotnet

''' <summary>
''' Cost Tracking's seat: a licence token for the Perspective product from the licence store,
''' held while the program runs and handed back when it closes.
''' </summary>
Public Class clsLicenceMan
    Inherits clsLicenceManager

    Private Const LICENCE_PRODUCT As String = "QUAVOVEXPerspective"

    ''' <summary>
    ''' Raised when polling loses the licence store, so the program must close.
    ''' </summary>
    Public Event LostContactWithLicence()

    Public Sub New()
        MyBase.New(Product.Perspective)
    End Sub

    ''' <summary>
    ''' True when a token was obtained. With no licence store set up, the licence wizard is offered.
    ''' </summary>
    Public Function CheckForLicence() As Boolean
        Return RequestLicenceToken(LICENCE_PRODUCT) IsNot Nothing
    End Function

    Public Sub ReleaseToken()
        ReturnLicenceToken()
    End Sub

    Private Sub clsLicenceMan_LostContactWithLicenceStore() Handles Me.LostContactWithLicenceStore
        RaiseEvent LostContactWithLicence()
    End Sub

End Class
