Imports System.Xml

''' <summary>
''' A seat held by one user and machine for one product. Its State is the XML kept in the token's
''' stream of the licence store.
''' </summary>
Public Class clsLicenceToken

    Public Property SoftwareProduct As String = ""
    Public Property UserID As String = ""
    Public Property UsageCount As Integer
    Public Property TimeCheckedOut As String = ""
    Public Property TimeLastPolled As String = ""

    ''' <summary>Sets the product and the user/machine ID that the token is held for.</summary>
    Public Sub Init(ByVal strSoftwareProduct As String, ByVal strUserID As String)
        SoftwareProduct = strSoftwareProduct
        UserID = strUserID
        TimeCheckedOut = myNow()
        TimeLastPolled = TimeCheckedOut
    End Sub

    Public Property State() As String
        Get
            Dim xmlDoc As New XmlDocument
            Dim xmlRoot As XmlElement = xmlDoc.CreateElement("root")
            xmlDoc.AppendChild(xmlRoot)
            xmlRoot.SetAttribute("ProductID", SoftwareProduct)
            xmlRoot.SetAttribute("TimeCheckedOut", TimeCheckedOut)
            xmlRoot.SetAttribute("TimeLastPolled", TimeLastPolled)
            xmlRoot.SetAttribute("UsageCount", CStr(UsageCount))
            xmlRoot.SetAttribute("UserID", UserID)
            Return xmlDoc.OuterXml
        End Get
        Set(ByVal Value As String)
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(Value)
            With xmlDoc.DocumentElement
                SoftwareProduct = .GetAttribute("ProductID")
                TimeCheckedOut = .GetAttribute("TimeCheckedOut")
                TimeLastPolled = .GetAttribute("TimeLastPolled")
                UsageCount = CInt(Val(.GetAttribute("UsageCount")))
                UserID = .GetAttribute("UserID")
            End With
        End Set
    End Property

End Class
