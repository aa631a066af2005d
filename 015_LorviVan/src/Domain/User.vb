Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.User type, mapped to the User table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="User")> _
<DataContract(IsReference:=True)> _
Partial Public Class User
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new User object.
    ''' </summary>
    ''' <param name="userID">Initial value of the UserID property.</param>
    Public Shared Function CreateUser(ByVal userID As Global.System.Guid) As User
        Dim newUser As New User
        newUser.UserID = userID
        Return newUser
    End Function

#End Region

#Region " Primitive Properties "

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property UserID() As Global.System.Guid
        Get
            Return Me._UserID
        End Get
        Set(ByVal value As Global.System.Guid)
            If (Me._UserID <> value) Then
                Me.ReportPropertyChanging("UserID")
                Me._UserID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("UserID")
            End If
        End Set
    End Property
    Private _UserID As Global.System.Guid

#End Region

#Region " Navigation Properties "

#End Region

End Class
End Namespace
