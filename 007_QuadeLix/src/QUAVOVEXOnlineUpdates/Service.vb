Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace QUAVOVEXOnlineUpdates

    ''' <summary>
    ''' Client of the update web service (SOAP 1.1, document/literal). Its address is the setting
    ''' QuadeLix_QUAVOVEXOnlineUpdates_Service.
    ''' </summary>
    <WebServiceBinding(Name:="ServiceSoap", [Namespace]:=Service.NS), DesignerCategory("code")>
    Partial Public Class Service
        Inherits SoapHttpClientProtocol

        Friend Const NS As String = "http://tempuri.org/"

        ''' <summary>
        ''' The SoapHeader attributes on both operations name this field by string, so whatever
        ''' object it holds when a call is made is sent as that call's header. Renaming it means
        ''' changing those attribute strings too.
        ''' </summary>
        Public clsSoapHeaderAuthValue As clsSoapHeaderAuth

        ''' <summary>
        ''' Created on the first GetSpecificVersionAsync call and reused for every later one.
        ''' </summary>
        Private GetSpecificVersionOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Raised once for each GetSpecificVersionAsync call. It is raised through the
        ''' synchronization context captured when InvokeAsync started, which is the UI thread when
        ''' the call is made from a form.
        ''' </summary>
        Public Event GetSpecificVersionCompleted As GetSpecificVersionCompletedEventHandler

        Public Sub New()
            MyBase.New()
            ' Read once, at construction; a caller can still replace Url before making a call.
            Me.Url = Global.QuadeLix.My.MySettings.Default.QuadeLix_QUAVOVEXOnlineUpdates_Service
        End Sub

        ''' <summary>
        ''' Wrapped literal style puts ProductName inside a GetSpecificVersion element. The reply's
        ''' Product items come back as one array.
        ''' </summary>
        <SoapHeader("clsSoapHeaderAuthValue"),
         SoapDocumentMethod(NS & "GetSpecificVersion", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetSpecificVersion(ByVal ProductName As String) As <XmlArrayItem("Product", IsNullable:=False)> GetSpecificVersionResultProduct()
            ' Blocks until the reply arrives. A SOAP fault is thrown here, and results(0) is the
            ' deserialized return value.
            Dim results() As Object = Me.Invoke("GetSpecificVersion", New Object() {ProductName})
            Return CType(results(0), GetSpecificVersionResultProduct())
        End Function

        Public Sub GetSpecificVersionAsync(ByVal ProductName As String)
            If Me.GetSpecificVersionOperationCompleted Is Nothing Then
                Me.GetSpecificVersionOperationCompleted = AddressOf Me.OnGetSpecificVersionOperationCompleted
            End If
            ' The user state passed is Nothing, so the completed event's UserState is always
            ' Nothing.
            Me.InvokeAsync("GetSpecificVersion", New Object() {ProductName}, Me.GetSpecificVersionOperationCompleted, Nothing)
        End Sub

        Private Sub OnGetSpecificVersionOperationCompleted(ByVal arg As Object)
            Dim invokeArgs As InvokeCompletedEventArgs = CType(arg, InvokeCompletedEventArgs)
            ' The results are handed over unchecked; any error or cancellation is only acted on
            ' when a handler reads Result.
            RaiseEvent GetSpecificVersionCompleted(Me, New GetSpecificVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End Sub

        <SoapHeader("clsSoapHeaderAuthValue"),
         SoapDocumentMethod(NS & "GetVersions", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetVersions() As <XmlArrayItem("Product", IsNullable:=False)> GetVersionsResultProduct()
            ' New Object(-1) {} is an array with no items, so the request element is sent empty.
            Dim results() As Object = Me.Invoke("GetVersions", New Object(-1) {})
            Return CType(results(0), GetVersionsResultProduct())
        End Function
    End Class

    ''' <summary>
    ''' The authentication header: Base64 user name, password and key string, and the product.
    ''' </summary>
    <XmlType([Namespace]:=Service.NS), XmlRoot([Namespace]:=Service.NS, IsNullable:=False)>
    Public Class clsSoapHeaderAuth
        Inherits SoapHeader
        Public Username As String
        Public Password As String
        Public KeyString As String
        Public ProductName As String
    End Class

    ''' <summary>
    ''' One product's versions and links, with its data set where it has one.
    ''' </summary>
    <XmlType([Namespace]:=Service.NS)>
    Public Class ProductType
        ''' <summary>
        ''' Fields serialize as elements of the same name. Both result classes inherit them, so both
        ''' operations read the same product shape.
        ''' </summary>
        Public ID As String
        Public Version As String
        Public RequiredVersion As String
        Public URLDownload As String
        Public URLInfo As String
        Public Data As ProductData
    End Class

    <XmlType([Namespace]:=Service.NS)>
    Public Class ProductData
        ''' <summary>
        ''' XML names are case-sensitive, so this maps to a Requiredversion element, not the
        ''' RequiredVersion element used in ProductType.
        ''' </summary>
        Public Requiredversion As String
        Public DataNumber As String
        Public DateModified As String
        Public IssuedStamp As String
        ''' <summary>
        ''' Each File element sits directly under Data, with no wrapping element around the array.
        ''' </summary>
        <XmlElement("File")> Public File As TheFiles()
    End Class

    ''' <summary>
    ''' One file of a product's data set.
    ''' </summary>
    <XmlType([Namespace]:=Service.NS)>
    Public Class TheFiles
    End Class

    ''' <summary>
    ''' An anonymous type gets no XML type name of its own. The class exists so each operation has
    ''' its own .NET return type.
    ''' </summary>
    <XmlType(AnonymousType:=True, [Namespace]:=Service.NS)>
    Public Class GetSpecificVersionResultProduct
        Inherits ProductType
    End Class

    <XmlType(AnonymousType:=True, [Namespace]:=Service.NS)>
    Public Class GetVersionsResultProduct
        Inherits ProductType
    End Class

    Public Class GetSpecificVersionCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Throws the stored exception if the call failed.
        ''' </summary>
        Public ReadOnly Property Result() As GetSpecificVersionResultProduct()
            Get
                ' Throws a TargetInvocationException wrapping Error when the call failed, or an
                ' InvalidOperationException when it was cancelled.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), GetSpecificVersionResultProduct())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The event data the other operations' delegates name; no call of this program raises them.
    ''' </summary>
    Public Class GetVersionsCompletedEventArgs
        Inherits AsyncCompletedEventArgs
        ''' <summary>
        ''' A private constructor keeps code outside the class from creating an instance; the next
        ''' two classes follow the same pattern.
        ''' </summary>
        Private Sub New()
            MyBase.New(Nothing, False, Nothing)
        End Sub
    End Class

    Public Class GetAllVersionsCompletedEventArgs
        Inherits AsyncCompletedEventArgs
        Private Sub New()
            MyBase.New(Nothing, False, Nothing)
        End Sub
    End Class

    Public Class GetVersions2CompletedEventArgs
        Inherits AsyncCompletedEventArgs
        Private Sub New()
            MyBase.New(Nothing, False, Nothing)
        End Sub
    End Class

End Namespace
