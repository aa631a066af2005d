Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.ObjectStore type, mapped to the ObjectStore table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="ObjectStore")> _
<DataContract(IsReference:=True)> _
Partial Public Class ObjectStore
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new ObjectStore object.
    ''' </summary>
    ''' <param name="objectID">Initial value of the ObjectID property.</param>
    Public Shared Function CreateObjectStore(ByVal objectID As Global.System.Guid) As ObjectStore
        ' Only ObjectID is set. Reference, Title, OriginalFilename and Content start as Nothing,
        ' which their nullable mappings allow.
        Dim newObjectStore As New ObjectStore
        newObjectStore.ObjectID = objectID
        Return newObjectStore
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' ObjectID is the entity key. Its setter reports a change only when the Guid actually differs.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ObjectID() As Global.System.Guid
        Get
            Return Me._ObjectID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' Skipping equal values avoids reporting a key change, which a context can reject for
            ' an entity it already tracks.
            If (Me._ObjectID <> value) Then
                Me.ReportPropertyChanging("ObjectID")
                Me._ObjectID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ObjectID")
            End If
        End Set
    End Property
    Private _ObjectID As Global.System.Guid

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Reference() As Global.System.String
        Get
            Return Me._Reference
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Reference")
            Me._Reference = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Reference")
        End Set
    End Property
    Private _Reference As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Title() As Global.System.String
        Get
            Return Me._Title
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("Title")
            Me._Title = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Title")
        End Set
    End Property
    Private _Title As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property OriginalFilename() As Global.System.String
        Get
            Return Me._OriginalFilename
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("OriginalFilename")
            Me._OriginalFilename = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("OriginalFilename")
        End Set
    End Property
    Private _OriginalFilename As Global.System.String

    ''' <summary>
    ''' Content is a nullable binary column. Nothing means no content and is different from an empty
    ''' array of length 0.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property Content() As Byte()
        Get
            ' The getter passes the field through StructuralObject.GetValidValue instead of
            ' returning it directly as the string getters do. Editing bytes in place never calls
            ' ReportPropertyChanging, so to change the content, assign a whole new array through
            ' the setter.
            Return StructuralObject.GetValidValue(Me._Content)
        End Get
        Set(ByVal value As Byte())
            ' Every assignment is reported, even of identical bytes. Re-saving the same file can
            ' therefore still mark Content modified and rewrite a large value.
            Me.ReportPropertyChanging("Content")
            ' True permits Nothing, so assigning Nothing is a valid way to clear the content.
            Me._Content = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("Content")
        End Set
    End Property
    Private _Content As Byte()

#End Region

#Region " Navigation Properties "

#End Region

End Class
End Namespace
