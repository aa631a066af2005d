Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace WebCourier

    ''' <summary>
    ''' The outcome a PostOffice response reports in its ResponseCode element.
    ''' </summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="welronor.services.nbspostoffice")> _
    Public Enum EnuResponseCode
        Success
        Failure
    End Enum

    ''' <summary>
    ''' SOAP client of the PostOffice web service. clsWebCourierService.PostOfficeConnection
    ''' sets its Url and Proxy.
    ''' </summary>
    <System.ComponentModel.DesignerCategoryAttribute("code"), _
    WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="welronor.services.nbspostoffice")> _
    Public Class Service
        Inherits SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = My.Settings.QUAVOVEXPerspectiveCommon_WebCourier_Service
        End Sub

    End Class

End Namespace
