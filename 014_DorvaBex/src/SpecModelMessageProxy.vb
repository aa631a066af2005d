''' <summary>
''' Holds an empty class marked obsolete as an error, plus UserUtility, which reads the current user
''' from QUAVOVEXSpecMan.LoggedInUser on every call. LoggedInUserID returns the user's email,
''' LoggedInUserAlias returns its UserID, and LoggedInServiceLevel returns its service level. With
''' no user logged in they return an empty string, an empty string and zero.
''' </summary>
<Obsolete("This needs refactoring for 1.5 - calls deprecated functionality", True)> _
Public Class SpecModelMessageProxy
End Class
#Region "TheNewStuff"
Public MustInherit Class UserUtility
    Public Shared ReadOnly Property LoggedInUserID() As String
        Get
            Dim UserID = String.Empty
            Dim CurrentUser = QUAVOVEXSpecMan.LoggedInUser
            If CurrentUser IsNot Nothing Then UserID = CurrentUser.UserEmail
            Return UserID
        End Get
    End Property

    Public Shared ReadOnly Property LoggedInUserAlias() As String
        Get
            Dim AliasID = String.Empty
            Dim CurrentUser = QUAVOVEXSpecMan.LoggedInUser
            If CurrentUser IsNot Nothing Then AliasID = CurrentUser.UserID
            Return AliasID
        End Get
    End Property

    Public Shared ReadOnly Property LoggedInServiceLevel() As Integer
        Get
            Dim ServiceLevel = 0
            Dim CurrentUser = QUAVOVEXSpecMan.LoggedInUser
            If CurrentUser IsNot Nothing Then ServiceLevel = CurrentUser.ServiceLevel
            Return ServiceLevel
        End Get
    End Property
End Class
#End Region
