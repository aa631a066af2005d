' Defines the XML messages for a package service: a login carries credentials, other requests
' carry a session token, and responses pair a ResponseCode with their result. XmlSerializer turns
' each public read/write property into a child element, and the Serializable attribute persists
' the private fields behind them. PackOverviewRequest and PackOverviewResponse both carry a Packs
' value. Its Sent and Received arrays hold SOSProject items, which lead through Contract and
' JobTeam to Contact and PostalAddress. No class validates its values or needs its properties set
' in any order.
Namespace WebCourier
#Region " Web Reference Comments "

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="welronor.services.nbspostoffice")> _
    Public Class LoginRequest

        ''' <summary>
        ''' The request and response types use the "welronor.services.nbspostoffice" XML namespace.
        ''' The project and contact types use "CICSchedules". Elements are matched by namespace as
        ''' well as by name, so a changed namespace makes the fields unreadable on the other side.
        ''' </summary>
        Private usernameField As String

        ''' <summary>
        ''' Sits in the same message as Username and is written exactly as set. Unlike every other
        ''' request here, LoginRequest carries no session token.
        ''' </summary>
        Private passwordField As String

        '''<remarks/>
        Public Property Username() As String
            Get
                Return Me.usernameField
            End Get
            Set(ByVal value As String)
                ' No trimming or checks happen here. If Nothing is assigned, XmlSerializer leaves
                ' the Username element out rather than writing an empty one.
                Me.usernameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set(ByVal value As String)
                Me.passwordField = value
            End Set
        End Property
    End Class


    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="welronor.services.nbspostoffice")> _
    Public Class RegisterUploadedResponse

        ''' <summary>
        ''' Every response class here has a ResponseCode property, so code that checks outcomes can
        ''' treat them alike. Like every class in this file, this one carries DebuggerStepThrough,
        ''' so the debugger steps over these accessors instead of into them.
        ''' </summary>
        Private responseCodeField As EnuResponseCode

        ''' <summary>
        ''' A plain string. Pairing it with the PackageID sent in RegisterUploadedRequest is a
        ''' string comparison left to the caller.
        ''' </summary>
        Private packageIDField As String

        '''<remarks/>
        Public Property ResponseCode() As EnuResponseCode
            Get
                Return Me.responseCodeField
            End Get
            Set(ByVal value As EnuResponseCode)
                Me.responseCodeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property PackageID() As String
            Get
                Return Me.packageIDField
            End Get
            Set(ByVal value As String)
                Me.packageIDField = value
            End Set
        End Property
    End Class


    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="welronor.services.nbspostoffice")> _
    Public Class RegisterUploadedRequest

        ''' <summary>
        ''' Never parsed or checked here. RegisterUploadedRequest, PollRequest and
        ''' PackOverviewRequest each hold their own copy, so it must be set on every request object
        ''' before it is sent.
        ''' </summary>
        Private userSessionTokenField As String

        ''' <summary>
        ''' Names the package to register. The response carries a PackageID of its own, which lets a
        ''' reply be matched back to this request.
        ''' </summary>
        Private packageIDField As String

        '''<remarks/>
        Public Property UserSessionToken() As String
            Get
                Return Me.userSessionTokenField
            End Get
            Set(ByVal value As String)
                Me.userSessionTokenField = value
            End Set
        End Property

        '''<remarks/>
        Public Property PackageID() As String
            Get
                Return Me.packageIDField
            End Get
            Set(ByVal value As String)
                Me.packageIDField = value
            End Set
        End Property
    End Class


    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="welronor.services.nbspostoffice")> _
    Public Class PollResponse

        ''' <summary>
        ''' An Integer count. XmlSerializer always writes value-type properties, so a zero is still
        ''' emitted. A reply that lacks the element reads back as 0, the same as an explicit zero.
        ''' </summary>
        Private availableToDownloadField As Integer

        Private responseCodeField As EnuResponseCode

        '''<remarks/>
        Public Property AvailableToDownload() As Integer
            Get
                Return Me.availableToDownloadField
            End Get
            Set(ByVal value As Integer)
                Me.availableToDownloadField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ResponseCode() As EnuResponseCode
            Get
                Return Me.responseCodeField
            End Get
            Set(ByVal value As EnuResponseCode)
                Me.responseCodeField = value
            End Set
        End Property
    End Class


    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="welronor.services.nbspostoffice")> _
    Public Class PollRequest

        ''' <summary>
        ''' This token is the only content of a poll, so two polls with the same token produce
        ''' identical XML.
        ''' </summary>
        Private userSessionTokenField As String

        '''<remarks/>
        Public Property UserSessionToken() As String
            Get
                Return Me.userSessionTokenField
            End Get
            Set(ByVal value As String)
                Me.userSessionTokenField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="welronor.services.nbspostoffice")> _
    Public Class PackOverviewResponse

        ''' <summary>
        ''' Uses the same Packs type that PackOverviewRequest sends in UserPacks, so one object
        ''' graph can go out and come back with no mapping between types.
        ''' </summary>
        Private packOverviewField As Packs

        Private responseCodeField As EnuResponseCode

        '''<remarks/>
        Public Property PackOverview() As Packs
            Get
                Return Me.packOverviewField
            End Get
            Set(ByVal value As Packs)
                Me.packOverviewField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ResponseCode() As EnuResponseCode
            Get
                Return Me.responseCodeField
            End Get
            Set(ByVal value As EnuResponseCode)
                Me.responseCodeField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
      System.Xml.Serialization.XmlTypeAttribute([Namespace]:="welronor.services.nbspostoffice")> _
    Public Class Packs

        ''' <summary>
        ''' Neither array has an XmlElement attribute. Each is written as a wrapper element, Sent or
        ''' Received, with one SOSProject element per item. A Nothing array is left out completely,
        ''' while an empty array yields an empty wrapper.
        ''' </summary>
        Private sentField() As SOSProject

        ''' <summary>
        ''' On reading, a missing Received element leaves this Nothing, but an empty wrapper gives a
        ''' zero-length array. Code that loops over it must handle both cases.
        ''' </summary>
        Private receivedField() As SOSProject

        '''<remarks/>
        Public Property Sent() As SOSProject()
            Get
                Return Me.sentField
            End Get
            Set(ByVal value As SOSProject())
                ' Stores the caller's array reference, not a copy, so later edits to that array
                ' change what is serialized.
                Me.sentField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Received() As SOSProject()
            Get
                Return Me.receivedField
            End Get
            Set(ByVal value As SOSProject())
                Me.receivedField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="CICSchedules")> _
    Public Class SOSProject

        ''' <summary>
        ''' Element names come from property names here, so renaming any property without an
        ''' XmlElement attribute changes the XML the other side expects. ProjectID, SubscriptionID
        ''' and PackageID are unrelated strings as far as this class is concerned.
        ''' </summary>
        Private projectNameField As String

        Private projectIDField As String

        Private subscriptionIDField As String

        ''' <summary>
        ''' The entry point to the contact tree. Contract holds a JobTeam and a Works contact, and
        ''' Contact can hold further Contact items, so one SOSProject can carry a graph of any
        ''' depth.
        ''' </summary>
        Private contractField As Contract

        Private packageIDField As String

        Private packageNameField As String

        ''' <summary>
        ''' Written as an xs:dateTime. The Kind of the Date that is set decides whether a time-zone
        ''' offset appears, so a Local value and an Unspecified value with the same clock time
        ''' produce different text.
        ''' </summary>
        Private dateCreatedField As Date

        ''' <summary>
        ''' XmlSerializer writes a Decimal in invariant form with a dot separator. For example,
        ''' 1234.5 is written as 1234.5 whatever the machine's regional settings.
        ''' </summary>
        Private packageSizeField As Decimal

        '''<remarks/>
        Public Property ProjectName() As String
            Get
                Return Me.projectNameField
            End Get
            Set(ByVal value As String)
                Me.projectNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ProjectID() As String
            Get
                Return Me.projectIDField
            End Get
            Set(ByVal value As String)
                Me.projectIDField = value
            End Set
        End Property

        '''<remarks/>
        Public Property SubscriptionID() As String
            Get
                Return Me.subscriptionIDField
            End Get
            Set(ByVal value As String)
                Me.subscriptionIDField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Contract() As Contract
            Get
                Return Me.contractField
            End Get
            Set(ByVal value As Contract)
                ' If no Contract element arrives, this property stays Nothing after
                ' deserialization, so readers should test it before going down to JobTeam or
                ' Works.
                Me.contractField = value
            End Set
        End Property

        '''<remarks/>
        Public Property PackageID() As String
            Get
                Return Me.packageIDField
            End Get
            Set(ByVal value As String)
                Me.packageIDField = value
            End Set
        End Property

        '''<remarks/>
        Public Property PackageName() As String
            Get
                Return Me.packageNameField
            End Get
            Set(ByVal value As String)
                Me.packageNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property DateCreated() As Date
            Get
                Return Me.dateCreatedField
            End Get
            Set(ByVal value As Date)
                Me.dateCreatedField = value
            End Set
        End Property

        '''<remarks/>
        Public Property PackageSize() As Decimal
            Get
                Return Me.packageSizeField
            End Get
            Set(ByVal value As Decimal)
                Me.packageSizeField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="CICSchedules")> _
    Public Class Contract

        ''' <summary>
        ''' The property shares its name with its type, and the element is named after the property,
        ''' so the XML shows JobTeam whatever the type is called.
        ''' </summary>
        Private jobTeamField As JobTeam

        ''' <summary>
        ''' A single Contact, unlike JobTeam, which holds many. The Works element therefore carries
        ''' one contact and whatever that contact nests.
        ''' </summary>
        Private worksField As Contact

        '''<remarks/>
        Public Property JobTeam() As JobTeam
            Get
                Return Me.jobTeamField
            End Get
            Set(ByVal value As JobTeam)
                Me.jobTeamField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Works() As Contact
            Get
                Return Me.worksField
            End Get
            Set(ByVal value As Contact)
                Me.worksField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="CICSchedules")> _
    Public Class JobTeam

        ''' <summary>
        ''' XmlElement("TeamMember") flattens the array. Each Contact is written as a TeamMember
        ''' element directly inside JobTeam, with no wrapper. Because of that, zero members and a
        ''' Nothing array produce the same XML.
        ''' </summary>
        Private teamMemberField() As Contact

        ''' <summary>
        ''' A Boolean is always written, as true or false. An absent element reads back as False.
        ''' </summary>
        Private isRecipientsEmailInBCCfieldField As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("TeamMember")> _
        Public Property TeamMember() As Contact()
            Get
                Return Me.teamMemberField
            End Get
            Set(ByVal value As Contact())
                Me.teamMemberField = value
            End Set
        End Property

        '''<remarks/>
        Public Property IsRecipientsEmailInBCCfield() As Boolean
            Get
                Return Me.isRecipientsEmailInBCCfieldField
            End Get
            Set(ByVal value As Boolean)
                Me.isRecipientsEmailInBCCfieldField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="CICSchedules")> _
    Public Class Contact

        ''' <summary>
        ''' Contact is used for team members, for the Works party and for its own nested items, and
        ''' it requires none of its fields. Because the class is Serializable, a binary formatter
        ''' persists these private fields rather than the properties. Renaming a field therefore
        ''' breaks stored binary data but not the XML, and renaming a property does the reverse.
        ''' </summary>
        Private companyRoleField As String

        ''' <summary>
        ''' A Guid is a value type, so it is always written in its hyphenated text form. A contact
        ''' read without the element keeps the field's default.
        ''' </summary>
        Private globalIDField As System.Guid

        Private companyNameField As String

        ''' <summary>
        ''' A structured address with its own AddressLine elements. FormAddress below holds a
        ''' separate list of lines, and nothing keeps the two in step.
        ''' </summary>
        Private postalAddressField As PostalAddress

        ''' <summary>
        ''' XmlArrayItem gives a FormAddress wrapper holding AddressLine items. IsNullable:=False
        ''' means a Nothing entry is skipped rather than written as a nil element. So {"A", Nothing,
        ''' "B"} is read back as {"A", "B"}, two items instead of three.
        ''' </summary>
        Private formAddressField() As String

        Private notesField As String

        ''' <summary>
        ''' XmlElement("Contact") maps this array to repeated Contact elements directly inside the
        ''' parent Contact, so the name Contact1 never appears in the XML. The type refers to
        ''' itself, and the serializer follows it to any depth. A contact placed inside its own list
        ''' makes serialization throw a circular reference error.
        ''' </summary>
        Private contact1Field() As Contact

        Private contactNameField As String

        Private contactPositionField As String

        Private contactTitleField As String

        Private contactSalutationField As String

        ''' <summary>
        ''' A plain string. No address format is checked here.
        ''' </summary>
        Private contactEmailAddressField As String

        ''' <summary>
        ''' This array has no XmlElement attribute, so it is written as a DownloadDates wrapper with
        ''' one dateTime child per entry. It follows the same Nothing-versus-empty rule as
        ''' Packs.Sent.
        ''' </summary>
        Private downloadDatesField() As Date

        '''<remarks/>
        Public Property CompanyRole() As String
            Get
                Return Me.companyRoleField
            End Get
            Set(ByVal value As String)
                Me.companyRoleField = value
            End Set
        End Property

        '''<remarks/>
        Public Property GlobalID() As System.Guid
            Get
                Return Me.globalIDField
            End Get
            Set(ByVal value As System.Guid)
                Me.globalIDField = value
            End Set
        End Property

        '''<remarks/>
        Public Property CompanyName() As String
            Get
                Return Me.companyNameField
            End Get
            Set(ByVal value As String)
                Me.companyNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property PostalAddress() As PostalAddress
            Get
                Return Me.postalAddressField
            End Get
            Set(ByVal value As PostalAddress)
                Me.postalAddressField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("AddressLine", IsNullable:=False)> _
        Public Property FormAddress() As String()
            Get
                Return Me.formAddressField
            End Get
            Set(ByVal value As String())
                Me.formAddressField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Notes() As String
            Get
                Return Me.notesField
            End Get
            Set(ByVal value As String)
                Me.notesField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Contact")> _
        Public Property Contact1() As Contact()
            Get
                Return Me.contact1Field
            End Get
            Set(ByVal value As Contact())
                Me.contact1Field = value
            End Set
        End Property

        '''<remarks/>
        Public Property ContactName() As String
            Get
                Return Me.contactNameField
            End Get
            Set(ByVal value As String)
                Me.contactNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ContactPosition() As String
            Get
                Return Me.contactPositionField
            End Get
            Set(ByVal value As String)
                Me.contactPositionField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ContactTitle() As String
            Get
                Return Me.contactTitleField
            End Get
            Set(ByVal value As String)
                Me.contactTitleField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ContactSalutation() As String
            Get
                Return Me.contactSalutationField
            End Get
            Set(ByVal value As String)
                Me.contactSalutationField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ContactEmailAddress() As String
            Get
                Return Me.contactEmailAddressField
            End Get
            Set(ByVal value As String)
                Me.contactEmailAddressField = value
            End Set
        End Property

        '''<remarks/>
        Public Property DownloadDates() As Date()
            Get
                Return Me.downloadDatesField
            End Get
            Set(ByVal value As Date())
                Me.downloadDatesField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="CICSchedules")> _
    Public Class PostalAddress

        ''' <summary>
        ''' Phone and fax are free text, so spacing, dashes or a leading plus pass through
        ''' unchanged.
        ''' </summary>
        Private telephoneNumberField As String

        Private faxNumberField As String

        ''' <summary>
        ''' XmlElement("AddressLine") repeats one AddressLine element per line directly inside
        ''' PostalAddress. Contact.FormAddress instead wraps its AddressLine items in a FormAddress
        ''' element. Both use the same item name, so a reader must look at the parent element to
        ''' tell which list a line belongs to.
        ''' </summary>
        Private addressLineField() As String

        '''<remarks/>
        Public Property TelephoneNumber() As String
            Get
                Return Me.telephoneNumberField
            End Get
            Set(ByVal value As String)
                Me.telephoneNumberField = value
            End Set
        End Property

        '''<remarks/>
        Public Property FaxNumber() As String
            Get
                Return Me.faxNumberField
            End Get
            Set(ByVal value As String)
                Me.faxNumberField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("AddressLine")> _
        Public Property AddressLine() As String()
            Get
                Return Me.addressLineField
            End Get
            Set(ByVal value As String())
                Me.addressLineField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="welronor.services.nbspostoffice")> _
    Public Class PackOverviewRequest

        ''' <summary>
        ''' Sent together with UserPacks. A well-filled Packs makes this request as large as the
        ''' overview that comes back.
        ''' </summary>
        Private userSessionTokenField As String

        ''' <summary>
        ''' A filled Packs writes every SOSProject together with its contract and contact tree.
        ''' Nothing leaves the UserPacks element out.
        ''' </summary>
        Private userPacksField As Packs

        '''<remarks/>
        Public Property UserSessionToken() As String
            Get
                Return Me.userSessionTokenField
            End Get
            Set(ByVal value As String)
                Me.userSessionTokenField = value
            End Set
        End Property

        '''<remarks/>
        Public Property UserPacks() As Packs
            Get
                Return Me.userPacksField
            End Get
            Set(ByVal value As Packs)
                Me.userPacksField = value
            End Set
        End Property
    End Class


    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="welronor.services.nbspostoffice")> _
    Public Class ServiceStatus

        ''' <summary>
        ''' Unlike the response classes, ServiceStatus has no ResponseCode. Both limits are Long, so
        ''' values above 2,147,483,647, the Integer maximum, fit without overflow. This class only
        ''' carries the limits and enforces neither.
        ''' </summary>
        Private unitUploadLimitField As Long

        Private dailyUploadLimitField As Long

        ''' <summary>
        ''' Always written, so a zero sent by the service cannot be told apart from a reply that
        ''' omitted the element.
        ''' </summary>
        Private daysToExpireField As Integer

        ''' <summary>
        ''' Written as true or false. A missing element reads back as False, the same as a disabled
        ''' service.
        ''' </summary>
        Private enabledField As Boolean

        ''' <summary>
        ''' Free text. Assigning Nothing leaves the element out, so readers should allow for Nothing
        ''' here.
        ''' </summary>
        Private messageField As String

        '''<remarks/>
        Public Property UnitUploadLimit() As Long
            Get
                Return Me.unitUploadLimitField
            End Get
            Set(ByVal value As Long)
                Me.unitUploadLimitField = value
            End Set
        End Property

        '''<remarks/>
        Public Property DailyUploadLimit() As Long
            Get
                Return Me.dailyUploadLimitField
            End Get
            Set(ByVal value As Long)
                Me.dailyUploadLimitField = value
            End Set
        End Property

        '''<remarks/>
        Public Property DaysToExpire() As Integer
            Get
                Return Me.daysToExpireField
            End Get
            Set(ByVal value As Integer)
                Me.daysToExpireField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Enabled() As Boolean
            Get
                Return Me.enabledField
            End Get
            Set(ByVal value As Boolean)
                Me.enabledField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set(ByVal value As String)
                Me.messageField = value
            End Set
        End Property
    End Class

#End Region


End Namespace
