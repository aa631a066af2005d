Imports System.Xml

''' <summary>
''' A product's licence as decoded from an unlock code: product, service level, seats, dates and
''' where the licence file was installed. Its State is the XML kept in the licence store.
''' Dates are strings in the dd/mm/yyyy form that myNow gives.
''' </summary>
Public Class clsLicence

    ''' <summary>
    ''' Strings start as "", so a new licence serializes with every attribute present but empty.
    ''' </summary>
    Public Property ProductID As String = ""
    Public Property ServiceLevel As String = ""
    ''' <summary>
    ''' Saved with CStr and read back with Val and CShort, so a missing attribute reads as 0.
    ''' </summary>
    Public Property Seats As Short
    ' Object, as in the frmLicenceWizard date arithmetic that reads it.
    Public Property ExpiryDate As String = ""
    Public Property GracePeriod As Integer
    Public Property ReminderPeriod As Integer
    Public Property InceptionDate As String = ""
    Public Property DateLastUsed As String = ""
    ''' <summary>
    ''' Stored under the attribute name IsStandAlone, with a capital A. The getter and setter agree
    ''' on it, but any other reader of the state must use that spelling.
    ''' </summary>
    Public Property IsStandalone As String = ""
    Public Property PathToLicence As String = ""
    Public Property PathToLicenceBackup As String = ""
    Public Property LicenceFileDrive As String = ""
    Public Property LicenceFileDirectory As String = ""
    Public Property LicenceFileName As String = ""
    Public Property HostComputerID As String = ""
    Public Property RequestCode As String = ""

    ''' <summary>
    ''' The getter writes one attribute per property on a Licence element. The setter reads the same
    ''' attributes back from the document element, whatever that element is named.
    ''' </summary>
    Public Property State() As String
        Get
            Dim xmlDoc As New XmlDocument
            Dim xmlRoot As XmlElement = xmlDoc.CreateElement("Licence")
            xmlDoc.AppendChild(xmlRoot)
            ' Attributes appear in this initializer's order. A repeated key would make the
            ' initializer throw.
            For Each kv As KeyValuePair(Of String, String) In New Dictionary(Of String, String) From {
                    {"ProductID", ProductID}, {"ServiceLevel", ServiceLevel}, {"Seats", CStr(Seats)},
                    {"ExpiryDate", ExpiryDate}, {"GracePeriod", CStr(GracePeriod)}, {"ReminderPeriod", CStr(ReminderPeriod)},
                    {"InceptionDate", InceptionDate}, {"DateLastUsed", DateLastUsed}, {"IsStandAlone", IsStandalone},
                    {"PathToLicence", PathToLicence}, {"PathToLicenceBackup", PathToLicenceBackup},
                    {"LicenceFileDrive", LicenceFileDrive}, {"LicenceFileDirectory", LicenceFileDirectory},
                    {"LicenceFileName", LicenceFileName}, {"HostComputerID", HostComputerID}, {"RequestCode", RequestCode}}
                xmlRoot.SetAttribute(kv.Key, kv.Value)
            Next
            ' No declaration is created, so the text is the bare Licence element.
            Return xmlDoc.OuterXml
        End Get
        Set(ByVal Value As String)
            Dim xmlDoc As New XmlDocument
            ' Malformed text throws here, before any property has changed.
            xmlDoc.LoadXml(Value)
            With xmlDoc.DocumentElement
                ' GetAttribute gives "" for a missing attribute, so older state without a field
                ' leaves it "" rather than Nothing.
                ProductID = .GetAttribute("ProductID")
                ServiceLevel = .GetAttribute("ServiceLevel")
                ' A Seats value outside the Short range throws here, leaving ProductID,
                ' ServiceLevel and the other earlier properties already replaced.
                Seats = CShort(Val(.GetAttribute("Seats")))
                ExpiryDate = .GetAttribute("ExpiryDate")
                ' Val reads the leading number and CInt rounds it, so "12.7" gives 13 and "" gives
                ' 0.
                GracePeriod = CInt(Val(.GetAttribute("GracePeriod")))
                ReminderPeriod = CInt(Val(.GetAttribute("ReminderPeriod")))
                InceptionDate = .GetAttribute("InceptionDate")
                DateLastUsed = .GetAttribute("DateLastUsed")
                IsStandalone = .GetAttribute("IsStandAlone")
                PathToLicence = .GetAttribute("PathToLicence")
                PathToLicenceBackup = .GetAttribute("PathToLicenceBackup")
                LicenceFileDrive = .GetAttribute("LicenceFileDrive")
                LicenceFileDirectory = .GetAttribute("LicenceFileDirectory")
                LicenceFileName = .GetAttribute("LicenceFileName")
                HostComputerID = .GetAttribute("HostComputerID")
                RequestCode = .GetAttribute("RequestCode")
            End With
        End Set
    End Property

End Class
