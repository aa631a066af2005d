Imports System.Text
Imports System.Web
Imports System.Linq

''' <summary>
''' This class represents a row in the MANUFACTURER table. This table holds miscellaneous product manufacturer information.
''' </summary>
Public Class Manufacturer
    Inherits QUAVOVEXSpecObject

#Region " Class Members "

    ' This member variable initializes the Manufacturer ID to the default Guid.
    ' The Guid is assigned to this variable conceptually when a Manufacturer is 
    ' first created.
    Private m_objManufacturerID As Guid

    ' This member variable initializes the NPS Plus ID to a blank string.
    ' The string is assigned to this variable conceptually when a Manufacturer is 
    ' first created.
    Private m_strQUAVOVEXPlusID As String

    ' This member variable initializes the RPS Id to empty string
    ' The integer is assigned to this variable conceptually when a Manufacturer is first imported
    ' from RPS.
    Private m_intRPSID As Integer?

    ' This member variable initializes the manufacturer name to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strManufacturerName As String

    ' This member variable initializes the address line 01 string to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strAddressLine01 As String

    ' This member variable initializes the address line 02 to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strAddressLine02 As String

    ' This member variable initializes the address line 03 to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strAddressLine03 As String

    ' This member variable initializes the address line 04 to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strAddressLine04 As String

    ' This member variable initializes the address line 05 to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strAddressLine05 As String

    ' This member variable initializes the address line 06 to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strAddressLine06 As String

    ' This member variable initializes the postcode to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strPostCode As String

    ' This member variable initializes the telephone number to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strTelephone As String

    ' This member variable initializes the Fax to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strFax As String

    ' This member variable initializes the Url to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strUrl As String

    ' This member variable initializes the email to a blank string.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_strEmail As String

    ' This member variable initializes the manufacturer type to the normal type enumeration from ManufacturerTypes enum.
    ' OnPropertyChanged member procedure. Also note that 'Me.QUAVOVEXProduct.IsModified'
    ' is set to TRUE when the property is assigned a new value.
    Private m_intManufacturerType As Int32

#End Region

#Region " Constructors and Initialization "
    ''' <summary>
    ''' Required by the db4o object database!
    ''' </summary>
    ''' <remarks>d4o object database will need to instantiate this class and closely follows the principles of a singleton pattern</remarks>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or sets the globally unqiue identifier (Guid) assigned to the product
    ''' manufacturer.
    ''' </summary>
    ''' <value>Valid values for the ManufacturerID property include any Guid.</value>
    ''' <returns>Returns a Guid.</returns>
    ''' <remarks>The Guid is created using the NewGuid method of the Guid class; Guid.NewGuid. If the
    ''' Guid is not initialised with a unique Guid, a given manufacturer cannot be uniquely
    ''' identified by other QUAVOVEX Plus products.</remarks>
    Public Property ManufacturerID As Guid
        Get
            Return m_objManufacturerID
        End Get
        Set(value As Guid)
            ' Assigning the current value returns early, so OnPropertyChanged is only raised
            ' for a real change.
            If value = m_objManufacturerID Then
                Exit Property
            End If

            Dim objOldValue As Guid = m_objManufacturerID
            m_objManufacturerID = value
            OnPropertyChanged("ManufacturerID", objOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the QUAVOVEX PLUS ID, which is a string identifier for the manufacturer.
    ''' </summary>
    ''' <value>Valid values include any string. The NPS Plus ID is combination of the manufacturers
    ''' company stock code and the name of the company to avoid key collision.</value>
    ''' <returns>Returns a string.</returns>
    ''' <remarks>If QUAVOVEX Plus or RPS are not initialised the product cannot be tied back to a particular manufacturer.</remarks>
    Public Property QUAVOVEXPlusID As String
        Get
            Return m_strQUAVOVEXPlusID
        End Get
        Set(value As String)
            If value = m_strQUAVOVEXPlusID Then
                Exit Property
            End If

            Dim strOldValue As String = m_strQUAVOVEXPlusID
            m_strQUAVOVEXPlusID = value
            OnPropertyChanged("QUAVOVEXPlusID", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the RPS ID which is integer link to products over at RPS via QUAVOVEX Plus.
    ''' </summary>
    ''' <value>Valid values anything from 0 to Int32.MaxValue</value>
    ''' <returns>Returns a nullable integer.</returns>
    ''' <remarks>If RPS ID is intialised to NULL this allows us to establish which products have been added by specifiers over at RPS. If not set we cannot update,
    ''' manufacturers when a license is exchanged.</remarks>
    Public Property RPSID As Integer?
        Get
            Return m_intRPSID
        End Get
        Set(value As Integer?)
            ' Nullable Equals is used because = on an Integer? gives Nothing when either side
            ' is Nothing, and If treats that as False. With Equals, assigning Nothing over
            ' Nothing exits here, and a change between Nothing and a number still gets
            ' through.
            If m_intRPSID.Equals(value) Then
                Exit Property
            End If

            Dim oldValue As Integer? = m_intRPSID
            m_intRPSID = value
            OnPropertyChanged("RPSID", oldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturer name.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property ManufacturerName As String
        Get
            ' Decoding on read hands callers the text as originally assigned. Code inside this
            ' class that uses the field directly sees the encoded form.
            Return HttpUtility.HtmlDecode(m_strManufacturerName)
        End Get
        Set(value As String)
            ' The incoming plain text is compared with the stored HTML-encoded text. VB's =
            ' treats Nothing and "" as equal, so assigning "" while the field is still Nothing
            ' exits here and leaves the field Nothing.
            If value = m_strManufacturerName Then
                Exit Property
            End If

            Dim strOldValue As String = m_strManufacturerName

            ' The value is stored encoded, so 'A & B' is held as 'A &amp; B'. The old value
            ' passed to OnPropertyChanged is also the encoded form, not what the getter
            ' returned.
            m_strManufacturerName = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("ManufacturerName", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers address line 01.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property AddressLine01 As String
        Get
            Return HttpUtility.HtmlDecode(m_strAddressLine01)
        End Get
        Set(value As String)
            If value = m_strAddressLine01 Then
                Exit Property
            End If

            Dim strOldValue As String = m_strAddressLine01

            m_strAddressLine01 = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("AddressLine01", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers address line 02.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property AddressLine02 As String
        Get
            Return HttpUtility.HtmlDecode(m_strAddressLine02)
        End Get
        Set(value As String)
            If value = m_strAddressLine02 Then
                Exit Property
            End If

            Dim strOldValue As String = m_strAddressLine02

            m_strAddressLine02 = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("AddressLine02", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers address line 03.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property AddressLine03 As String
        Get
            Return HttpUtility.HtmlDecode(m_strAddressLine03)
        End Get
        Set(value As String)
            If value = m_strAddressLine03 Then
                Exit Property
            End If

            Dim strOldValue As String = m_strAddressLine03

            m_strAddressLine03 = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("AddressLine03", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers address line 04.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property AddressLine04 As String
        Get
            Return HttpUtility.HtmlDecode(m_strAddressLine04)
        End Get

        Set(value As String)
            If value = m_strAddressLine04 Then
                Exit Property
            End If

            Dim strOldValue As String = m_strAddressLine04

            m_strAddressLine04 = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("AddressLine04", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers address line 05.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property AddressLine05 As String
        Get
            Return HttpUtility.HtmlDecode(m_strAddressLine05)
        End Get
        Set(value As String)
            If value = m_strAddressLine05 Then
                Exit Property
            End If

            Dim strOldValue As String = m_strAddressLine05

            m_strAddressLine05 = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("AddressLine05", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers address line 06.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property AddressLine06 As String
        Get
            Return HttpUtility.HtmlDecode(m_strAddressLine06)
        End Get
        Set(value As String)
            If value = m_strAddressLine06 Then
                Exit Property
            End If

            Dim strOldValue As String = m_strAddressLine06

            m_strAddressLine06 = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("AddressLine06", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers postcode.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property PostCode As String
        Get
            Return HttpUtility.HtmlDecode(m_strPostCode)
        End Get
        Set(value As String)
            If value = m_strPostCode Then
                Exit Property
            End If

            Dim strOldValue As String = m_strPostCode

            m_strPostCode = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("PostCode", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers telephone number.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property Telephone As String
        Get
            Return HttpUtility.HtmlDecode(m_strTelephone)
        End Get
        Set(value As String)
            If value = m_strTelephone Then
                Exit Property
            End If

            Dim strOldValue As String = m_strTelephone

            m_strTelephone = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("Telephone", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers Fax.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property Fax As String
        Get
            Return HttpUtility.HtmlDecode(m_strFax)
        End Get
        Set(value As String)
            If value = m_strFax Then
                Exit Property
            End If

            Dim strOldValue As String = m_strFax

            m_strFax = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("Fax", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers URL.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property Url As String
        Get
            Return HttpUtility.HtmlDecode(m_strUrl)
        End Get
        Set(value As String)
            If value = m_strUrl Then
                Exit Property
            End If

            Dim strOldValue As String = m_strUrl

            m_strUrl = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("Url", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the manufacturers email address.
    ''' </summary>
    ''' <value>Valid values include any string with a maximum length of 
    ''' 60 characters.</value>
    ''' <returns>Returns a string.</returns>
    Public Property Email As String
        Get
            Return HttpUtility.HtmlDecode(m_strEmail)
        End Get
        Set(value As String)
            If value = m_strEmail Then
                Exit Property
            End If

            Dim strOldValue As String = m_strEmail

            m_strEmail = HttpUtility.HtmlEncode(value)
            OnPropertyChanged("Email", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Converts an integer to an enumeration value.
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Returns a enumeration value.</returns>
    Public Property ManufacturerType As ManufacturerTypes
        Get
            ' The stored Int32 is turned into text and parsed back into the enum. Enum.Parse
            ' accepts a numeric string even when no named member matches, so a stored 5 comes
            ' back as 5 rather than raising an error. CInt then yields an Integer, which is
            ' converted implicitly to ManufacturerTypes on return.
            Return CInt([Enum].Parse(GetType(ManufacturerTypes), CStr(m_intManufacturerType)))
        End Get
        Set(value As ManufacturerTypes)
            ' The enum is compared with the stored Int32 through its underlying value, so
            ' reassigning the same type raises no change notification.
            If value = m_intManufacturerType Then
                Exit Property
            End If

            Dim oldValue As Integer = m_intManufacturerType
            m_intManufacturerType = CInt(value)
            ' The old value is passed as an Integer, not as a ManufacturerTypes value.
            OnPropertyChanged("ManufacturerType", oldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets the encoding of the manufacturer name.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string</returns>
    Public ReadOnly Property ManufacturerNameEncoded As String
        Get
            ' The value comes from the raw encoded field, not from the ManufacturerName
            ' property. The result therefore stays HTML-encoded apart from quotes, which
            ' differs from what ManufacturerName returns.
            Return RemoveQuotes(m_strManufacturerName)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the manufacturer address line 01.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property AddressLine01Encoded As String
        Get
            Return RemoveQuotes(m_strAddressLine01)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the manufacturer address line 02.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property AddressLine02Encoded As String
        Get
            Return RemoveQuotes(m_strAddressLine02)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the manufacturer address line 03.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property AddressLine03Encoded As String
        Get
            Return RemoveQuotes(m_strAddressLine03)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the manufacturer address line 04.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property AddressLine04Encoded As String
        Get
            Return RemoveQuotes(m_strAddressLine04)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the manufacturer address line 05.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property AddressLine05Encoded As String
        Get
            Return RemoveQuotes(m_strAddressLine05)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the manufacturer address line 06.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property AddressLine06Encoded As String
        Get
            Return RemoveQuotes(m_strAddressLine06)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the manufacturer post code.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property PostCodeEncoded As String
        Get
            Return RemoveQuotes(m_strPostCode)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the manufacturer telephone number.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property TelephoneEncoded As String
        Get
            Return RemoveQuotes(m_strTelephone)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the Fax number.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property FaxEncoded As String
        Get
            Return RemoveQuotes(m_strFax)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the URL.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property UrlEncoded As String
        Get
            Return RemoveQuotes(m_strUrl)
        End Get
    End Property

    ''' <summary>
    ''' Gets the encoding of the email address.
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string.</returns>
    Public ReadOnly Property EmailEncoded As String
        Get
            Return RemoveQuotes(m_strEmail)
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Removes quotes from strings.
    ''' </summary>
    ''' <param name="strProperty"></param>
    ''' <returns>String</returns>
    ''' <remarks>Used internally by the class. Not accessible outside the class. </remarks>
    Private Function RemoveQuotes(ByVal strProperty As String) As String
        ' Reverses only the two quote entities that HtmlEncode produces, so an Encoded
        ' property keeps &amp;, &lt; and &gt; but shows quotes as plain characters. For
        ' example, a name set as Smith & Sons' Ltd is stored as Smith &amp; Sons&#39; Ltd and
        ' comes back here as Smith &amp; Sons' Ltd. A field that was never assigned is
        ' Nothing, and is returned as Nothing.
        If strProperty Is Nothing Then Return Nothing
        Return strProperty.Replace("&quot;", Chr(34)).Replace("&#39;", Chr(39))
    End Function

    ''' <summary>
    ''' Creates a new product Manufacturer object. The object is returned to the 
    ''' calling routine but is not added to the AllEntities or MarkedForDelete
    ''' collections.
    ''' </summary>
    ''' <param name="objParentSpec">This is a reference to the Specification
    ''' object that will own this Manufacturer.</param>
    ''' <param name="ManufacturerID">This is a globally unique identifier (Guid)
    ''' provided by the caller. The Manufacturer is assigned this Guid.</param>
    ''' <param name="quavovexPlusID">Tis is a string id for the manufacturer</param>
    ''' <returns>The function returns a reference to the newly created Manufacturer
    ''' object. The calling routine is responsible for adding the object 
    ''' reference to the Entities collection.</returns>
    Public Overloads Shared Function CreateManufacturer(ByVal objParentSpec As Specification, ByVal manufacturerID As Guid,
        ByVal quavovexPlusID As String) As Manufacturer

        Dim objManufacturer As New Manufacturer
        With objManufacturer
            .ManufacturerID = manufacturerID
            .QUAVOVEXPlusID = quavovexPlusID

            ' Set the ParentSpec property. This line should be placed between
            ' the With statement and the assignment of default values for this
            ' product. If you want to assign default values for this product
            ' in your custom code, the assignment of default values must be placed
            ' just before the End With statement.
            .ParentSpec = objParentSpec
        End With

        Return objManufacturer
    End Function

    ''' <summary>
    ''' Gets the link info items that connect this manufacturer with a product and keyword.
    ''' </summary>
    ''' <returns></returns>
    Public Overridable Function Keywords() As ManufacturerLinkInfo()
        ' Every cached ManufacturerLinkInfo is scanned on each call. The result is a new
        ' array, which is empty when no link carries this manufacturer's ID. ParentSpec must
        ' be set before calling.
        Return ParentSpec.CacheAccessor.Read(Of ManufacturerLinkInfo).Where(Function(l) l.ManufacturerID = ManufacturerID).ToArray()
    End Function

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' Specifies the available manufacturers types.
    ''' </summary>
    Public Enum ManufacturerTypes
        ''' <summary>
        ''' Represents a normal manufacturer.
        ''' </summary>
        Normal = 0

        ''' <summary>
        ''' Represents a manufacturer that was manually entered by the user in RPS
        ''' rather than when filter a service answer.
        ''' </summary>
        UserEntered = 1
    End Enum

#End Region

#Region "Equals, GetHash"

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' An object of any other type, including a subclass, falls back to the base equality
        ' instead of being compared by ID.
        If Not (obj.GetType Is Me.GetType) Then Return MyBase.Equals(obj)

        Dim objManufacturer As Manufacturer = CType(obj, Manufacturer)
        Return Equals(ManufacturerID, objManufacturer.ManufacturerID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' The hash uses the same field as Equals. Changing ManufacturerID while the object
        ' sits in a hashed collection leaves it under its old hash, and later lookups miss it.
        Return ManufacturerID.GetHashCode
    End Function

    ''' <summary>
    ''' Provides a hash code of this object which is created by calculating a
    ''' hash code of the ID for this entity.
    ''' </summary>
    ''' <value>Hash code value.</value>
    ''' <remarks>Typically, should combine the type of the object with the primary key (ProductID) for identity uniqueness.</remarks>
    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' The key is rebuilt on every read from the type name and the Guid, for example
            ' Manufacturer|<guid>, and then hashed. A different ManufacturerID gives a
            ' different key. Because it is a 32-bit string hash, two distinct keys can still
            ' collide.
            Dim strKey = Me.GetType.Name & "|" & ManufacturerID.ToString
            Return strKey.GetHashCode
        End Get
    End Property

    ''' <summary>
    ''' This returns the decoded name, so the displayed text matches what was assigned rather
    ''' than the stored encoded form.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ManufacturerName
    End Function

#End Region

End Class

''' <summary>
''' This is a link between one Keyword and one Manufacturer, identified by the pair of Guids.
''' Its text fields are stored exactly as assigned, with no HTML encoding.
''' </summary>
Public Class ManufacturerLinkInfo
    Inherits QUAVOVEXSpecObject

#Region " Class Members "

    ' This member variable initializes the Manufacturer ID to the default Guid.
    ' The Guid is assigned to this variable conceptually when a configuration group is 
    ' first created.
    Private m_objManufacturerID As Guid

    'Defined the keyword id to identify which keyword the manufacturer link represents
    Private m_objKeywordID As Guid

    'Defined a string which represents the product reference from QUAVOVEXPlus/RPS
    Private m_strProductReference As String

    'Defined an about of registration info from QUAVOVEXPlus 
    Private m_strRegistration As String

    'defined a string property which represents the QUAVOVEXPlus product asxml
    Private m_strQUAVOVEXPlusProductXml As String

#End Region

#Region " Constructors and Initialization "
    ''' <summary>
    ''' Required by the db4o object database!
    ''' </summary>
    ''' <remarks>db4o object database will need to instantiate this class and closely follows the principles of a singleton pattern</remarks>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or sets the globally unqiue identifier (Guid) assigned to the keyword
    ''' </summary>
    ''' <value>Valid values for the KeywordID property include any Guid.</value>
    ''' <returns>Returns a Guid.</returns>
    ''' <remarks>The Guid is created using the NewGuid method of the Guid class; Guid.NewGuid. If the
    ''' Guid is not initialised with a unique Guid, a given manufacturer cannot be uniquely
    ''' identified.</remarks>
    Public Property KeywordID As Guid
        Get
            Return m_objKeywordID
        End Get
        Set(value As Guid)
            If value = m_objKeywordID Then
                Exit Property
            End If

            Dim oldValue As Guid = m_objKeywordID
            m_objKeywordID = value
            OnPropertyChanged("KeywordID", oldValue)
        End Set
    End Property

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)>
    Public ReadOnly Property KeywordLink As Keyword
        Get
            ' The keyword is read from the cache by integer key. The result therefore depends
            ' on GetEntityKey producing the same key the Keyword was cached under. ParentSpec
            ' must be set before this property is read.
            Dim entityKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of Keyword)(m_objKeywordID)
            Return ParentSpec.CacheAccessor.Read(Of Keyword)(entityKey)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the globally unqiue identifier (Guid) assigned to the product
    ''' manufacturer.
    ''' </summary>
    ''' <value>Valid values for the ManufacturerID property include any Guid.</value>
    ''' <returns>Returns a Guid.</returns>
    ''' <remarks>The Guid is created using the NewGuid method of the Guid class; Guid.NewGuid. If the
    ''' Guid is not initialised with a unique Guid, a given manufacturer cannot be uniquely
    ''' identified by other CLIP products.</remarks>
    Public Property ManufacturerID As Guid
        Get
            Return m_objManufacturerID
        End Get
        Set(value As Guid)
            If value = m_objManufacturerID Then
                Exit Property
            End If

            Dim objOldValue As Guid = m_objManufacturerID
            m_objManufacturerID = value
            OnPropertyChanged("ManufacturerID", objOldValue)
        End Set
    End Property

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)>
    Public ReadOnly Property ManufacturerLink As Manufacturer
        Get
            ' The manufacturer is looked up the same way from ManufacturerID. Changing that ID
            ' redirects the link to whichever Manufacturer the cache holds under the new key.
            Dim entityKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of Manufacturer)(m_objManufacturerID)
            Return ParentSpec.CacheAccessor.Read(Of Manufacturer)(entityKey)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the product reference.
    ''' </summary>
    ''' <value>Valid values include string with max length of 150 characters.</value>
    ''' <returns>Returns a string</returns>
    Public Property ProductReference As String
        Get
            Return m_strProductReference
        End Get

        Set(value As String)
            ' Unlike Manufacturer's text properties, this value is neither encoded nor
            ' decoded. It is stored and returned unchanged.
            If value = m_strProductReference Then
                Exit Property
            End If

            Dim oldValue As String = m_strProductReference
            m_strProductReference = value
            OnPropertyChanged("ProductReference", oldValue)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the registration info.
    ''' </summary>
    ''' <value>Valid values include string with max length of 150 characters.</value>
    ''' <returns>Returns a string</returns>
    Public Property Registration As String
        Get
            Return m_strRegistration
        End Get

        Set(value As String)
            If value = m_strRegistration Then
                Exit Property
            End If

            Dim oldValue As String = m_strRegistration
            m_strRegistration = value
            OnPropertyChanged("Registration", oldValue)
        End Set
    End Property

    ''' <summary>
    '''gets or sets the QUAVOVEX Plus product as xml if its a product created through the nbsplus prodcut creator
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns a string</returns>
    Public Property QUAVOVEXPlusProductXml As String
        Get
            Return m_strQUAVOVEXPlusProductXml
        End Get

        Set(value As String)
            If value = m_strQUAVOVEXPlusProductXml Then
                Exit Property
            End If

            Dim oldValue As String = m_strQUAVOVEXPlusProductXml
            m_strQUAVOVEXPlusProductXml = value
            OnPropertyChanged("QUAVOVEXPlusProductXml", oldValue)
        End Set
    End Property

#End Region

#Region " Methods "


    ''' <summary>
    ''' Creates a new manufacturer link info. The link info is returned to the 
    ''' calling routine but is not added to the AllEntities or MarkedForDelete
    ''' collections.
    ''' </summary>
    ''' <returns>The function returns a reference to the newly created link info
    ''' object. The calling routine is responsible for adding the object 
    ''' reference to the Entities collection.</returns>
    ''' <remarks>
    ''' The method is overloads the base class method Overloads Function CreateEntity(Optional blnSetNew As Boolean = True) As QUAVOVEXSpecObject which should be avoided
    ''' </remarks>
    Public Overloads Shared Function CreateManufacturerLinkInfo(ByVal objKeyword As Keyword,
       ByVal objManufacturer As Manufacturer) As ManufacturerLinkInfo


        Dim objLinkInfo As New ManufacturerLinkInfo
        With objLinkInfo
            ' The link takes its parent specification from the manufacturer, not from the
            ' keyword. Both arguments must be non-Nothing, since their members are read here.
            .ParentSpec = objManufacturer.ParentSpec
            .KeywordID = objKeyword.KeywordID
            .ManufacturerID = objManufacturer.ManufacturerID
        End With

        Return objLinkInfo
    End Function

#End Region

#Region "Equals, GetHash"

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' As in Manufacturer, objects of another exact type fall back to the base equality.
        If Not (obj.GetType Is Me.GetType) Then Return MyBase.Equals(obj)

        Dim objPLinkInfo As ManufacturerLinkInfo = CType(obj, ManufacturerLinkInfo)
        ' Two links are equal only when both the keyword and the manufacturer match.
        ' ProductReference, Registration and the XML play no part, so duplicate links for one
        ' pair compare equal.
        Return Equals(KeywordID, objPLinkInfo.KeywordID) And Equals(ManufacturerID, objPLinkInfo.ManufacturerID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' XOR is symmetric, so a link with the Guids swapped between KeywordID and
        ' ManufacturerID hashes the same. Equals still tells such links apart. Both inputs are
        ' the same fields Equals compares, so equal links always hash equal.
        Return KeywordID.GetHashCode Xor ManufacturerID.GetHashCode
    End Function

    ''' <summary>
    ''' Provides a hash code of this object which is created by calculating a
    ''' hash code of the ID for this entity.
    ''' </summary>
    ''' <value>Hash code value.</value>
    ''' <remarks>Typically, should combine the type of the object with the primary key (ProductID) for identity uniqueness.</remarks>
    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' Here the key combines the type name with both Guids, in
            ' keyword-then-manufacturer order. Swapping the order would produce a different
            ' key.
            Dim strKey = Me.GetType.Name & "|" & KeywordID.ToString & "|" & ManufacturerID.ToString
            Return strKey.GetHashCode
        End Get
    End Property

#End Region


End Class

''' <summary>
''' This entity type reports ManufacturerProduct as its Type. Instances made through
''' CreateNewEntity carry a fresh Guid.
''' </summary>
Public Class ManufacturerProductEntity
    Inherits Entity

    ''' <summary>
    ''' The parent is passed straight to the base constructor. The ID and creation date are set
    ''' only here, not by the constructors.
    ''' </summary>
    Public Shared Function CreateNewEntity(ByVal objParent As QUAVOVEXSpecObject) As ManufacturerProductEntity
        Dim newProduct As New ManufacturerProductEntity(objParent)
        With newProduct
            ' Each call gets a new Guid, so two entities created for the same parent never
            ' share an EntityID.
            .EntityID = Guid.NewGuid
            ' DateTime.Now records the creation time in local time, not UTC.
            .CreatedDate = DateTime.Now
        End With

        Return newProduct
    End Function

    Public Overrides ReadOnly Property Type As Entity.enumEntityType
        Get
            Return enumEntityType.ManufacturerProduct
        End Get
    End Property

    Public Sub New(ByVal objParent As QUAVOVEXSpecObject)
        MyBase.New(objParent)
    End Sub

    ''' <summary>
    ''' Required by the db4o object database!
    ''' </summary>
    ''' <remarks>d4o object database will need to instantiate this class and closely follows the principles of a singleton pattern</remarks>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
