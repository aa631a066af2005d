Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.PrintReport type, mapped to the PrintReport table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="PrintReport")> _
<DataContract(IsReference:=True)> _
Partial Public Class PrintReport
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new PrintReport object.
    ''' </summary>
    ''' <param name="reportID">Initial value of the ReportID property.</param>
    Public Shared Function CreatePrintReport(ByVal reportID As Global.System.Guid) As PrintReport
        ' Only ReportID is set. Title, XML and the audit fields stay Nothing until a caller fills
        ' them, because nothing in this class stamps users or dates.
        Dim newPrintReport As New PrintReport
        newPrintReport.ReportID = reportID
        Return newPrintReport
    End Function

#End Region

#Region " Primitive Properties "

    ''' <summary>
    ''' ReportID is the key of a print report. A Guid is set once, at creation, through the factory.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property ReportID() As Global.System.Guid
        Get
            Return Me._ReportID
        End Get
        Set(ByVal value As Global.System.Guid)
            ' The equality guard means re-assigning the current Guid raises no key-change
            ' notification.
            If (Me._ReportID <> value) Then
                Me.ReportPropertyChanging("ReportID")
                Me._ReportID = StructuralObject.SetValidValue(value)
                Me.ReportPropertyChanged("ReportID")
            End If
        End Set
    End Property
    Private _ReportID As Global.System.Guid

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

    ''' <summary>
    ''' XML is held as plain text. This class neither parses nor validates it, so malformed markup
    ''' is stored as given and only shows up when something reads it.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property XML() As Global.System.String
        Get
            Return Me._XML
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("XML")
            Me._XML = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("XML")
        End Set
    End Property
    Private _XML As Global.System.String

    ''' <summary>
    ''' CreatedUserID/CreatedDate and LastModifiedUserID/LastModifiedDate are two separate nullable
    ''' pairs. Each property is set independently, so a caller that updates one half of a pair must
    ''' also set the other to keep them consistent.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CreatedUserID() As Global.System.String
        Get
            Return Me._CreatedUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("CreatedUserID")
            Me._CreatedUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("CreatedUserID")
        End Set
    End Property
    Private _CreatedUserID As Global.System.String

    ''' <summary>
    ''' CreatedDate is a Date?. Nothing means no date was recorded, which is distinct from any real
    ''' date, including Date.MinValue.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property CreatedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._CreatedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            ' Every assignment is reported, even when the date is unchanged.
            Me.ReportPropertyChanging("CreatedDate")
            Me._CreatedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("CreatedDate")
        End Set
    End Property
    Private _CreatedDate As Global.System.Nullable(Of Date)

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedUserID() As Global.System.String
        Get
            Return Me._LastModifiedUserID
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("LastModifiedUserID")
            Me._LastModifiedUserID = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("LastModifiedUserID")
        End Set
    End Property
    Private _LastModifiedUserID As Global.System.String

    ''' <summary>
    ''' No time-zone or Kind conversion happens here. The Date the caller supplies is the value the
    ''' entity holds.
    ''' </summary>
    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property LastModifiedDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._LastModifiedDate
        End Get
        Set(ByVal value As Global.System.Nullable(Of Date))
            Me.ReportPropertyChanging("LastModifiedDate")
            Me._LastModifiedDate = StructuralObject.SetValidValue(value)
            Me.ReportPropertyChanged("LastModifiedDate")
        End Set
    End Property
    Private _LastModifiedDate As Global.System.Nullable(Of Date)

#End Region

#Region " Navigation Properties "

#End Region

End Class
End Namespace
