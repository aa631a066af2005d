Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Domain
''' <summary>
''' Entity for the Domain.Option type, mapped to the Options table of the job file.
''' </summary>
<Serializable()> _
<EdmEntityTypeAttribute(NamespaceName:="Domain", Name:="Option")> _
<DataContract(IsReference:=True)> _
Partial Public Class [Option]
    Inherits EntityObject

#Region " Factory Method "

    ''' <summary>
    ''' Create a new Option object.
    ''' </summary>
    ''' <param name="optionKey">Initial value of the OptionKey property.</param>
    Public Shared Function CreateOption(ByVal optionKey As Global.System.String) As [Option]
        ' The key setter compares before it writes, so CreateOption(Nothing) never reaches
        ' SetValidValue. String.CompareOrdinal(Nothing, Nothing) returns 0, and the key simply
        ' stays Nothing with no exception.
        Dim newOption As New [Option]
        newOption.OptionKey = optionKey
        Return newOption
    End Function

#End Region

#Region " Primitive Properties "

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)> _
    Public Property OptionKey() As Global.System.String
        Get
            Return Me._OptionKey
        End Get
        Set(ByVal value As Global.System.String)
            ' The ordinal comparison is case-sensitive. Changing "A" to "a" counts as a change and
            ' is reported, while reassigning "A" is not.
            If (String.CompareOrdinal(Me._OptionKey, value) <> 0) Then
                Me.ReportPropertyChanging("OptionKey")
                ' False makes SetValidValue throw on Nothing. Changing a key "A" to Nothing passes
                ' the comparison and raises PropertyChanging, then throws here, leaving "A" in the
                ' field.
                Me._OptionKey = StructuralObject.SetValidValue(value, False)
                Me.ReportPropertyChanged("OptionKey")
            End If
        End Set
    End Property
    Private _OptionKey As Global.System.String

    <DataMember()> _
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)> _
    Public Property OptionValue() As Global.System.String
        Get
            Return Me._OptionValue
        End Get
        Set(ByVal value As Global.System.String)
            Me.ReportPropertyChanging("OptionValue")
            Me._OptionValue = StructuralObject.SetValidValue(value, True)
            Me.ReportPropertyChanged("OptionValue")
        End Set
    End Property
    Private _OptionValue As Global.System.String

#End Region

#Region " Navigation Properties "

#End Region

End Class
End Namespace
