''' <summary>
''' Loads an XML admin-settings file and exposes its values as typed properties that read and write
''' child elements in place. The constructor finds the Options and FilePaths sections under the
''' AdminOptions root and creates the Proxy and LoginOptions sections if they are missing. Each
''' property hands an element name, and sometimes a parent section, to a private get/set helper.
''' Tri-state values are stored as "True", "False" or empty text, and integers as digits or empty
''' text. Every setter marks the object dirty, and Save writes the document back only then. If
''' loading fails, IsInited stays False, every helper returns a default or does nothing, and
''' ErrorMessage holds the reason.
''' </summary>
Public Class clsAdminOptions
    ''' <summary>
    ''' Set by every set helper and by AddComment, even when the new text equals the old. Save tests
    ''' it so an untouched document is never rewritten. It is not cleared after a save.
    ''' </summary>
    Private m_bIsDirty As Boolean = False

    ''' <summary>
    ''' Loaded document; the section fields below point at nodes inside it, so edits made through
    ''' them are written by m_xmlDom.Save.
    ''' </summary>
    Private m_xmlDom As System.Xml.XmlDocument
    ''' <summary>
    ''' Default parent for tri-state and integer values. Unlike the Proxy and LoginOptions sections,
    ''' the constructor does not create it when it is missing.
    ''' </summary>
    Private m_elemOptions As System.Xml.XmlElement
    ''' <summary>
    ''' Default parent used by GetStringValue, SetStringValue and AddComment when no parent is
    ''' passed.
    ''' </summary>
    Private m_elemFilePaths As System.Xml.XmlElement
    Private m_elemProxySettings As System.Xml.XmlElement
    Private m_elemSilentLoginSettings As System.Xml.XmlElement

    ''' <summary>
    ''' The same path is used to load and to save, so Save overwrites the file that was read.
    ''' </summary>
    Private m_strFilePath As String

    ''' <summary>
    ''' Section names the constructor joins into XPath such as "AdminOptions/Options". Changing any
    ''' name here means existing files no longer match.
    ''' </summary>
    Private Const elemROOTname As String = "AdminOptions"
    Private Const elemOPTIONSname As String = "Options"
    Private Const elemFILEPATHSname As String = "FilePaths"
    Private Const elemPROXYname As String = "Proxy"
    Private Const elemSILENTLOGINname As String = "LoginOptions"

    ''' <summary>
    ''' Tri-state values stored under the Options section, since their properties pass no parent.
    ''' </summary>
    Private Const elemDISABLETHEBROWSETABname As String = "DisableTheBrowseTab"
    Private Const elemDISABLEREMOVEEDITINGRESTRICTIONSname As String = "DisableRemoveEditingRestrictions"
    Private Const elemCREATEDOCUMENTSWITHOUTACCESSRESTRICTIONSname As String = "CreateDocumentsWithoutAccessRestrictions"
    Private Const elemCREATEOFFICESTANDARDSWITHREADERPERMISSIONSFORALLname As String = "CreateOfficeStandardsWithReaderPermissionsForAll"
    ''' <summary>
    ''' String values stored under the FilePaths section through the default parent of the string
    ''' helpers.
    ''' </summary>
    Private Const elemNBSLIBRARYLOCATIONname As String = "QUAVOVEXLibraryLocation"
    Private Const elemDEFAULTSPECLOCATIONname As String = "DefaultSpecLocation"
    Private Const elemDEFAULTPRELIMSLOCATIONname As String = "DefaultPrelimsLocation"
    Private Const elemOFFICESTANDARDSLOCATIONname As String = "OfficeStandardsLocation"
    Private Const elemCOMPACTIONRECOVERYLOCATIONname As String = "CompactionRecoveryLocation"
    Private Const elemOFFICEPRINTSETTINGSLOCATIONname As String = "OfficePrintSettingsLocation"
    Private Const elemDEFAULTSAVEASLOCATIONname As String = "DefaultSaveAsLocation"
    Private Const elemSECURITYFILELOCATIONname As String = "SecurityFileLocation"
    Private Const elemLICENSELOCATIONname As String = "LicenseLocation"
    Private Const elemLICENSEBACKUPLOCATIONname As String = "LicenseBackupLocation"

    ''' <summary>
    ''' Kept under the Options section: the first and the last three are tri-state, and the clause
    ''' numbering and contact info entries are integers with -1 meaning not set.
    ''' </summary>
    Private Const elemNBSPLUS_ALWAYS_ONLINEname As String = "QUAVOVEXPlusOnlineAlwaysOnline"
    Private Const elemNBSPLUS_CLAUSE_NUMBERINGname As String = "QUAVOVEXPlusOnlineClauseNumbering"
    Private Const elemNBSPLUS_CLAUSE_GUIDANCE_ADD_UGname As String = "QUAVOVEXPlusClauseGuidanceAddUserGuidance"
    Private Const elemNBSPLUS_CLAUSE_GUIDANCE_COPY_QUAVOVEX_GUIDANCEname As String = "QUAVOVEXPlusClauseGuidanceCopyQUAVOVEXGuidance"
    Private Const elemNBSPLUS_CLAUSE_GUIDANCE_CLONE_UGname As String = "QUAVOVEXPlusClauseGuidanceCloneUserGuidance"
    Private Const elemNBSPLUS_CONTACT_INFOname As String = "QUAVOVEXPlusContactInfo"

    ''' <summary>
    ''' Child element names inside the Proxy section.
    ''' </summary>
    Private Const elemPROXYUSESERVERname As String = "UseServer"
    Private Const elemPROXYADDRESSname As String = "Address"
    Private Const elemPROXYPORTname As String = "Port"
    Private Const elemPROXYUSEBASICAUTHname As String = "UseBasicAuth"
    Private Const elemPROXYUSERname As String = "Username"
    Private Const elemPROXYPASSWORDname As String = "Password"

    ''' <summary>
    ''' Child element names inside the LoginOptions section.
    ''' </summary>
    Private Const elemCIS_USERNAMEname As String = "CISUsername"
    Private Const elemCIS_PASSWORDname As String = "CISPassword"
    Private Const elemCIS_PRODUCT_CODEname As String = "CISProdCode"
    Private Const elemCIS_LOCKname As String = "CISLock"
    Private Const elemBUILDING_REGS_USERNAMEname As String = "BRegsUsername"
    Private Const elemBUILDING_REGS_PASSWORDname As String = "BRegsPassword"
    Private Const elemBUILDING_REGS_LOCKname As String = "BRegsLock"

    ''' <summary>
    ''' Message of the last exception caught in the constructor or in SaveAdminOptions. It is never
    ''' cleared.
    ''' </summary>
    Private m_strErrorString As String

    ''' <summary>
    ''' Every helper checks this first, so on a failed load the getters return NotSet, "" or -1 and
    ''' the setters do nothing.
    ''' </summary>
    Private m_boolIsInited As Boolean

    ''' <summary>
    ''' Tri-state result. NotSet covers a missing element, empty text and text CBool cannot convert,
    ''' so it stays distinct from an explicit False.
    ''' </summary>
    Enum ActivatedStatus
        ActivatedNotSet = 0
        ActivatedTrue = 1
        ActivatedFalse = 2
    End Enum

    ''' <summary>
    ''' Any exception during load or section lookup is caught here rather than thrown, so callers
    ''' must check IsInited and ErrorMessage after construction.
    ''' </summary>
    Public Sub New(ByVal xmlFilePath As String)
        Try
            m_strFilePath = xmlFilePath
            m_xmlDom = New Xml.XmlDocument
            ' With no resolver, external DTDs and entities referenced by the file are not fetched
            ' while loading.
            m_xmlDom.XmlResolver = Nothing
            m_xmlDom.Load(m_strFilePath)

            ' Relative XPath from the document node, so the root element must be named
            ' AdminOptions. Only the first matching section is used.
            m_elemOptions = m_xmlDom.SelectSingleNode(elemROOTname & "/" & elemOPTIONSname)
            m_elemFilePaths = m_xmlDom.SelectSingleNode(elemROOTname & "/" & elemFILEPATHSname)
            m_elemProxySettings = m_xmlDom.SelectSingleNode(elemROOTname & "/" & elemPROXYname)
            ' The new Proxy section is appended at the end of the root so proxy properties always
            ' have a parent. Creating it does not set the dirty flag, so it reaches the file only
            ' if a setter later runs before Save.
            If m_elemProxySettings Is Nothing Then
                m_elemProxySettings = m_xmlDom.CreateElement(elemPROXYname)
                ' If the root is missing, SelectSingleNode returns Nothing and this call throws
                ' into the Catch, leaving the object uninitialised.
                m_xmlDom.SelectSingleNode(elemROOTname).AppendChild(m_elemProxySettings)
            End If

            m_elemSilentLoginSettings = m_xmlDom.SelectSingleNode(elemROOTname & "/" & elemSILENTLOGINname)
            If m_elemSilentLoginSettings Is Nothing Then
                m_elemSilentLoginSettings = m_xmlDom.CreateElement(elemSILENTLOGINname)
                m_xmlDom.SelectSingleNode(elemROOTname).AppendChild(m_elemSilentLoginSettings)
            End If
            ' Assigned last, so a failure at any earlier step leaves IsInited False.
            m_boolIsInited = True

        Catch ex As Exception
            m_strErrorString = ex.Message
        End Try

    End Sub

    ReadOnly Property IsInited() As Boolean
        Get
            Return m_boolIsInited
        End Get
    End Property


    ReadOnly Property ErrorMessage() As String
        Get
            Return m_strErrorString
        End Get
    End Property

    ''' <summary>
    ''' Tri-state property backed by an element in the Options section. Setting NotSet keeps the
    ''' element but empties its text.
    ''' </summary>
    Property DisableTheBrowseTab() As ActivatedStatus
        Get
            Return GetBooleanOptionValue(elemDISABLETHEBROWSETABname)
        End Get
        Set(ByVal value As ActivatedStatus)
            SetBooleanOptionValue(elemDISABLETHEBROWSETABname, value)
        End Set
    End Property

    Property DisableRemoveEditingRestrictions() As ActivatedStatus
        Get
            Return GetBooleanOptionValue(elemDISABLEREMOVEEDITINGRESTRICTIONSname)
        End Get
        Set(ByVal value As ActivatedStatus)
            SetBooleanOptionValue(elemDISABLEREMOVEEDITINGRESTRICTIONSname, value)
        End Set
    End Property

    Property CreateDocumentsWithoutAccessRestrictions() As ActivatedStatus
        Get
            Return GetBooleanOptionValue(elemCREATEDOCUMENTSWITHOUTACCESSRESTRICTIONSname)
        End Get
        Set(ByVal value As ActivatedStatus)
            SetBooleanOptionValue(elemCREATEDOCUMENTSWITHOUTACCESSRESTRICTIONSname, value)
        End Set
    End Property

    Property CreateOfficeStandardsWithReaderPermissionsForAll() As ActivatedStatus
        Get
            Return GetBooleanOptionValue(elemCREATEOFFICESTANDARDSWITHREADERPERMISSIONSFORALLname)
        End Get
        Set(ByVal value As ActivatedStatus)
            SetBooleanOptionValue(elemCREATEOFFICESTANDARDSWITHREADERPERMISSIONSFORALLname, value)
        End Set
    End Property

    ''' <summary>
    ''' Path string backed by an element in FilePaths. A missing element and an empty one both read
    ''' as "".
    ''' </summary>
    Property QUAVOVEXLibraryLocation() As String
        Get
            Return GetStringValue(elemNBSLIBRARYLOCATIONname)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemNBSLIBRARYLOCATIONname, value)
        End Set
    End Property

    Property DefaultSpecLocation() As String
        Get
            Return GetStringValue(elemDEFAULTSPECLOCATIONname)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemDEFAULTSPECLOCATIONname, value)
        End Set
    End Property

    Property DefaultPrelimsLocation() As String
        Get
            Return GetStringValue(elemDEFAULTPRELIMSLOCATIONname)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemDEFAULTPRELIMSLOCATIONname, value)
        End Set
    End Property

    Property OfficeStandardsLocation() As String
        Get
            Return GetStringValue(elemOFFICESTANDARDSLOCATIONname)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemOFFICESTANDARDSLOCATIONname, value)
        End Set
    End Property

    Property CompactionRecoveryLocation() As String
        Get
            Return GetStringValue(elemCOMPACTIONRECOVERYLOCATIONname)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemCOMPACTIONRECOVERYLOCATIONname, value)
        End Set
    End Property

    Property OfficePrintSettingsLocation() As String
        Get
            Return GetStringValue(elemOFFICEPRINTSETTINGSLOCATIONname)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemOFFICEPRINTSETTINGSLOCATIONname, value)
        End Set
    End Property

    Property DefaultSaveAsLocation() As String
        Get
            Return GetStringValue(elemDEFAULTSAVEASLOCATIONname)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemDEFAULTSAVEASLOCATIONname, value)
        End Set
    End Property

    Property SecurityFileLocation() As String
        Get
            Return GetStringValue(elemSECURITYFILELOCATIONname)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemSECURITYFILELOCATIONname, value)
        End Set
    End Property

    Property LicenseLocation() As String
        Get
            Return GetStringValue(elemLICENSELOCATIONname)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemLICENSELOCATIONname, value)
        End Set
    End Property

    Property LicenseBackupLocation() As String
        Get
            Return GetStringValue(elemLICENSEBACKUPLOCATIONname)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemLICENSEBACKUPLOCATIONname, value)
        End Set
    End Property

    Property QUAVOVEXPlusAlwaysGoOnline() As ActivatedStatus
        Get
            Return GetBooleanOptionValue(elemNBSPLUS_ALWAYS_ONLINEname)
        End Get
        Set(ByVal value As ActivatedStatus)
            SetBooleanOptionValue(elemNBSPLUS_ALWAYS_ONLINEname, value)
        End Set
    End Property

    ''' <summary>
    ''' Integer stored as text in Options, with -1 meaning not set. Setting 3 writes "3" and reads
    ''' back 3. Setting -1 writes empty text rather than "-1", and empty text reads back as -1, so
    ''' the round trip holds.
    ''' </summary>
    Property QUAVOVEXPlusClauseNumberingRegiem() As Integer
        Get
            Return GetIntValue(m_elemOptions, elemNBSPLUS_CLAUSE_NUMBERINGname)
        End Get
        Set(ByVal value As Integer)
            If value <> -1 Then
                SetIntValue(m_elemOptions, elemNBSPLUS_CLAUSE_NUMBERINGname, value)
            Else
                ' Passes m_elemOptions explicitly because SetStringValue would otherwise write
                ' into FilePaths.
                SetStringValue(elemNBSPLUS_CLAUSE_NUMBERINGname, "", m_elemOptions)
            End If
        End Set
    End Property

    Property QUAVOVEXPlusAddUserGuidance() As ActivatedStatus
        Get
            Return GetBooleanOptionValue(elemNBSPLUS_CLAUSE_GUIDANCE_ADD_UGname)
        End Get
        Set(ByVal value As ActivatedStatus)
            SetBooleanOptionValue(elemNBSPLUS_CLAUSE_GUIDANCE_ADD_UGname, value)
        End Set
    End Property
    Property QUAVOVEXPlusCloneUserGuidance() As ActivatedStatus
        Get
            Return GetBooleanOptionValue(elemNBSPLUS_CLAUSE_GUIDANCE_CLONE_UGname)
        End Get
        Set(ByVal value As ActivatedStatus)
            SetBooleanOptionValue(elemNBSPLUS_CLAUSE_GUIDANCE_CLONE_UGname, value)
        End Set
    End Property
    Property QUAVOVEXPlusCopyQUAVOVEXGuidance() As ActivatedStatus
        Get
            Return GetBooleanOptionValue(elemNBSPLUS_CLAUSE_GUIDANCE_COPY_QUAVOVEX_GUIDANCEname)
        End Get
        Set(ByVal value As ActivatedStatus)
            SetBooleanOptionValue(elemNBSPLUS_CLAUSE_GUIDANCE_COPY_QUAVOVEX_GUIDANCEname, value)
        End Set
    End Property

    ''' <summary>
    ''' Uses the same -1 convention as QUAVOVEXPlusClauseNumberingRegiem.
    ''' </summary>
    Property QUAVOVEXPlusContactInfo() As Integer
        Get
            Return GetIntValue(m_elemOptions, elemNBSPLUS_CONTACT_INFOname)
        End Get
        Set(ByVal value As Integer)
            If value <> -1 Then
                SetIntValue(m_elemOptions, elemNBSPLUS_CONTACT_INFOname, value)
            Else
                SetStringValue(elemNBSPLUS_CONTACT_INFOname, "", m_elemOptions)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Proxy properties all pass m_elemProxySettings, which the constructor guarantees exists after
    ''' a successful load.
    ''' </summary>
    Property ProxyUseServer() As ActivatedStatus
        Get
            Return GetBooleanOptionValue(elemPROXYUSESERVERname, m_elemProxySettings)
        End Get
        Set(ByVal value As ActivatedStatus)
            SetBooleanOptionValue(elemPROXYUSESERVERname, value, m_elemProxySettings)
        End Set
    End Property

    Property ProxyAddress() As String
        Get
            Return GetStringValue(elemPROXYADDRESSname, m_elemProxySettings)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemPROXYADDRESSname, value, m_elemProxySettings)
        End Set
    End Property

    ''' <summary>
    ''' Port is kept as text with no numeric check, so any string is stored and returned unchanged.
    ''' </summary>
    Property ProxyPort() As String
        Get
            Return GetStringValue(elemPROXYPORTname, m_elemProxySettings)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemPROXYPORTname, value, m_elemProxySettings)
        End Set
    End Property

    Property ProxyUseBasicAuth() As ActivatedStatus
        Get
            Return GetBooleanOptionValue(elemPROXYUSEBASICAUTHname, m_elemProxySettings)
        End Get
        Set(ByVal value As ActivatedStatus)
            SetBooleanOptionValue(elemPROXYUSEBASICAUTHname, value, m_elemProxySettings)
        End Set
    End Property

    Property ProxyUsername() As String
        Get
            Return GetStringValue(elemPROXYUSERname, m_elemProxySettings)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemPROXYUSERname, value, m_elemProxySettings)
        End Set
    End Property

    Property ProxyPassword() As String
        Get
            ' The file holds the encrypted form. Empty or missing text is returned as "" without
            ' calling Decrypt.
            Dim strProxyPassword As String = GetStringValue(elemPROXYPASSWORDname, m_elemProxySettings)
            If Not String.IsNullOrEmpty(strProxyPassword) Then
                strProxyPassword = clsQUAVOVEXEncrypt.Decrypt(strProxyPassword)
            End If
            Return strProxyPassword
        End Get
        Set(ByVal value As String)
            ' Written into the XML file beside the value, for anyone editing the file by hand.
            Dim strComment As String = "Passwords must be entered through the office settings interface within the software as they are encrypted"
            ' Encrypt is called for every value, including an empty one. The getter, by contrast,
            ' skips Decrypt for empty text.
            Dim strProxyPassword As String = clsQUAVOVEXEncrypt.Encrypt(value)
            SetStringValue(elemPROXYPASSWORDname, strProxyPassword, m_elemProxySettings)
            ' Called after SetStringValue, which creates the element if needed and, by assigning
            ' InnerText, replaces the old children. As a result each set leaves one comment,
            ' placed before the encrypted text.
            AddComment(strComment, elemPROXYPASSWORDname, m_elemProxySettings)
        End Set
    End Property

    ''' <summary>
    ''' Login properties all read and write inside the LoginOptions section, which the constructor
    ''' creates if it is absent.
    ''' </summary>
    Property CIS_Username() As String
        Get
            Return GetStringValue(elemCIS_USERNAMEname, m_elemSilentLoginSettings)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemCIS_USERNAMEname, value, m_elemSilentLoginSettings)
        End Set
    End Property

    ''' <summary>
    ''' Same encrypt-on-set, decrypt-on-get pattern and file comment as ProxyPassword.
    ''' </summary>
    Property CIS_Password() As String
        Get
            Dim strCISpassword As String = GetStringValue(elemCIS_PASSWORDname, m_elemSilentLoginSettings)
            If Not String.IsNullOrEmpty(strCISpassword) Then
                strCISpassword = clsQUAVOVEXEncrypt.Decrypt(strCISpassword)
            End If
            Return strCISpassword
        End Get
        Set(ByVal value As String)
            Dim strComment As String = "Passwords must be entered through the office settings interface within the software as they are encrypted"
            Dim strCISpassword As String = clsQUAVOVEXEncrypt.Encrypt(value)
            SetStringValue(elemCIS_PASSWORDname, strCISpassword, m_elemSilentLoginSettings)
            AddComment(strComment, elemCIS_PASSWORDname, m_elemSilentLoginSettings)
        End Set
    End Property

    Property CIS_Product() As String
        Get
            Return GetStringValue(elemCIS_PRODUCT_CODEname, m_elemSilentLoginSettings)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemCIS_PRODUCT_CODEname, value, m_elemSilentLoginSettings)
        End Set
    End Property

    Property CIS_Lock() As String
        Get
            Return GetStringValue(elemCIS_LOCKname, m_elemSilentLoginSettings)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemCIS_LOCKname, value, m_elemSilentLoginSettings)
        End Set
    End Property

    Property Building_Regs_Lock() As String
        Get
            Return GetStringValue(elemBUILDING_REGS_LOCKname, m_elemSilentLoginSettings)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemBUILDING_REGS_LOCKname, value, m_elemSilentLoginSettings)
        End Set
    End Property

    Property Building_Regs_Username() As String
        Get
            Return GetStringValue(elemBUILDING_REGS_USERNAMEname, m_elemSilentLoginSettings)
        End Get
        Set(ByVal value As String)
            SetStringValue(elemBUILDING_REGS_USERNAMEname, value, m_elemSilentLoginSettings)
        End Set
    End Property

    ''' <summary>
    ''' Same encrypt-on-set, decrypt-on-get pattern and file comment as ProxyPassword.
    ''' </summary>
    Property Building_Regs_Password() As String
        Get
            Dim strBRPassword As String = GetStringValue(elemBUILDING_REGS_PASSWORDname, m_elemSilentLoginSettings)
            If Not String.IsNullOrEmpty(strBRPassword) Then
                strBRPassword = clsQUAVOVEXEncrypt.Decrypt(strBRPassword)
            End If
            Return strBRPassword
        End Get
        Set(ByVal value As String)
            Dim strComment As String = "Passwords must be entered through the office settings interface within the software as they are encrypted"
            Dim strBRPassword As String = clsQUAVOVEXEncrypt.Encrypt(value)
            SetStringValue(elemBUILDING_REGS_PASSWORDname, strBRPassword, m_elemSilentLoginSettings)
            AddComment(strComment, elemBUILDING_REGS_PASSWORDname, m_elemSilentLoginSettings)
        End Set
    End Property

    ''' <summary>
    ''' Converts the element text with CBool. For example, "true" gives ActivatedTrue, "0" gives
    ''' ActivatedFalse and "1" gives ActivatedTrue. Text such as "yes" makes CBool throw, and the
    ''' Catch turns that into NotSet. With no parent, the lookup is in Options.
    ''' </summary>
    Private Function GetBooleanOptionValue(ByVal elemName As String, Optional ByVal objParentElement As System.Xml.XmlElement = Nothing) As ActivatedStatus
        If Not m_boolIsInited Then Return ActivatedStatus.ActivatedNotSet
        Dim strValue As String = ""
        Dim asReturn As ActivatedStatus = ActivatedStatus.ActivatedNotSet
        Dim elem As System.Xml.XmlElement

        If objParentElement Is Nothing Then
            ' SelectSingleNode returns the first child of that name, so duplicate elements after
            ' it are ignored.
            elem = m_elemOptions.SelectSingleNode(elemName)
        Else
            elem = objParentElement.SelectSingleNode(elemName)
        End If


        If Not elem Is Nothing Then
            strValue = elem.InnerText
        Else
            strValue = ""
        End If

        Try
            If Not String.IsNullOrEmpty(strValue) Then
                Dim blValue As Boolean = CBool(strValue)
                If blValue = True Then
                    asReturn = ActivatedStatus.ActivatedTrue
                Else
                    asReturn = ActivatedStatus.ActivatedFalse
                End If
            Else
                asReturn = ActivatedStatus.ActivatedNotSet
            End If
        Catch ex As Exception
            asReturn = ActivatedStatus.ActivatedNotSet
        End Try
        Return asReturn
    End Function


    ''' <summary>
    ''' Creates the element under the given parent, or under Options when none is passed, before
    ''' writing "True", "False" or empty text.
    ''' </summary>
    Private Sub SetBooleanOptionValue(ByVal elemName As String, ByVal asValue As ActivatedStatus, Optional ByVal objParentElement As System.Xml.XmlElement = Nothing)
        If Not m_boolIsInited Then Return
        Dim elem As System.Xml.XmlElement

        If objParentElement Is Nothing Then
            ' Reassigns the parameter so the AppendChild below targets Options in the default
            ' case.
            objParentElement = m_elemOptions
            elem = m_elemOptions.SelectSingleNode(elemName)
        Else
            elem = objParentElement.SelectSingleNode(elemName)
        End If

        If elem Is Nothing Then
            elem = m_xmlDom.CreateElement(elemName)
            objParentElement.AppendChild(elem)
        End If

        If Not elem Is Nothing Then
            Select Case asValue
                Case ActivatedStatus.ActivatedTrue
                    elem.InnerText = "True"
                Case ActivatedStatus.ActivatedFalse
                    elem.InnerText = "False"
                Case ActivatedStatus.ActivatedNotSet
                    elem.InnerText = ""
            End Select
            ' Marked dirty whether or not the text actually changed.
            m_bIsDirty = True
        End If

    End Sub


    ''' <summary>
    ''' Looks in FilePaths unless a parent is given. Uninitialised state, a missing element and
    ''' empty text all return "".
    ''' </summary>
    Private Function GetStringValue(ByVal elemName As String, Optional ByVal objParentElement As System.Xml.XmlElement = Nothing) As String
        If Not m_boolIsInited Then Return ""
        Dim elem As System.Xml.XmlElement
        Dim strValue As String = ""

        If objParentElement Is Nothing Then
            elem = m_elemFilePaths.SelectSingleNode(elemName)
        Else
            elem = objParentElement.SelectSingleNode(elemName)
        End If

        If Not elem Is Nothing Then
            strValue = elem.InnerText
        Else
            strValue = ""
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' Overwrites the text of an existing element, or creates one at the end of the parent
    ''' (FilePaths by default). The document is marked dirty before either branch.
    ''' </summary>
    Private Sub SetStringValue(ByVal elemName As String, ByVal value As String, Optional ByVal objParentElement As System.Xml.XmlElement = Nothing)
        If Not m_boolIsInited Then Return
        Dim elem As System.Xml.XmlElement

        If objParentElement Is Nothing Then
            elem = m_elemFilePaths.SelectSingleNode(elemName)
        Else
            elem = objParentElement.SelectSingleNode(elemName)
        End If
        m_bIsDirty = True

        If Not elem Is Nothing Then
            elem.InnerText = value
        Else
            elem = m_xmlDom.CreateElement(elemName)
            elem.InnerText = value
            If objParentElement IsNot Nothing Then
                objParentElement.AppendChild(elem)
            Else
                m_elemFilePaths.AppendChild(elem)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Takes the parent first, unlike the string helpers. Empty text gives -1. Convert.ToInt32
    ''' accepts a sign and surrounding whitespace, so " 12" gives 12, while "1.5" or a value beyond
    ''' Int32 range throws and gives -1.
    ''' </summary>
    Private Function GetIntValue(ByVal objParentElement As System.Xml.XmlElement, _
                                 ByVal elemName As String) As Integer
        Dim strReturn As String = ""
        Dim intReturn As Integer = -1
        Try
            strReturn = GetStringValue(elemName, objParentElement)
            If Not String.IsNullOrEmpty(strReturn) Then
                intReturn = Convert.ToInt32(strReturn)
            End If
        Catch ex As Exception
            intReturn = -1
        End Try

        Return intReturn
    End Function

    Private Sub SetIntValue(ByVal objParentElement As System.Xml.XmlElement, _
                                     ByVal elemName As String, _
                                     ByVal intValue As Integer)
        ' Stored in the same element form as strings, so the value can be read back by
        ' GetStringValue or by GetIntValue.
        SetStringValue(elemName, intValue.ToString, objParentElement)
    End Sub

    ''' <summary>
    ''' Inserts an XML comment node into the named element of the given section, or of FilePaths by
    ''' default.
    ''' </summary>
    Private Sub AddComment(ByVal strComment As String, _
                           ByVal elemName As String, _
                           Optional ByVal objParentElement As System.Xml.XmlElement = Nothing)
        If Not m_boolIsInited Then Return
        Dim elem As Xml.XmlElement
        If objParentElement Is Nothing Then
            ' The comment goes in as the first child of the element being annotated. If that
            ' element is not found, nothing is added but the document is still marked dirty.
            elem = m_elemFilePaths.SelectSingleNode(elemName)
        Else
            elem = objParentElement.SelectSingleNode(elemName)
        End If
        m_bIsDirty = True

        If Not elem Is Nothing Then
            Dim elemComment As Xml.XmlComment
            elemComment = m_xmlDom.CreateComment(strComment)
            ' PrependChild places the comment before any existing text child of the element.
            elem.PrependChild(elemComment)
        End If
    End Sub

    ''' <summary>
    ''' Writes nothing unless a setter or AddComment has run since loading, so a freshly loaded file
    ''' is not rewritten.
    ''' </summary>
    Public Sub Save()
        If m_bIsDirty Then
            SaveAdminOptions()
        End If
    End Sub


    Private Sub SaveAdminOptions()
        Try
            ' Write errors are recorded in ErrorMessage and passed on to the caller of Save.
            If Not m_boolIsInited Then Return
            ' Writes the whole in-memory document, including sections the constructor created,
            ' back to the path it was loaded from.
            m_xmlDom.Save(m_strFilePath)
        Catch ex As Exception
            m_strErrorString = ex.Message
            ' Rethrowing with Throw keeps the original exception and stack trace for the caller.
            Throw
        End Try
    End Sub

End Class
