Option Explicit On
Option Strict On

Imports System.Xml.Xsl
Imports MelreRix


Public Module modPublicMethods

#Region "Constants"
    Public Const STR_NBSLIB_PREFIX As String = "QUAVOVEX"
    Public Const STR_NBSLANDSCAPELIB_FIXED_TITLE As String = "QUAVOVEX LANDSCAPE WORK SECTIONS"

    'used for data reading
    Private Const XML_GROUP_KEY_ATTRIBUTE_NAME As String = "Key"
    Private Const XML_GROUP_TITLE_ATTRIBUTE_NAME As String = "Title"
    Private Const XML_GROUP_NODE_NAME As String = "Group"
    Private Const XML_GROUP_IS_SCHEDULE_ATTRIBUTE_NAME As String = "IsSchedule"

    Private Const XML_SECTION_GROUPKEY_ATTRIBUTE_NAME As String = "GroupKey"
    Private Const XML_SECTION_SECTIONKEY_ATTRIBUTE_NAME As String = "SectionKey"
    Private Const XML_SECTION_SECTIONTITLE_ATTRIBUTE_NAME As String = "SectionTitle"
    Private Const XML_SECTION_NODE_NAME As String = "Section"

    Private Const XML_CLAUSE_CLAUSENUMBER_ATTRIBUTE_NAME As String = "Number"
    Private Const XML_CLAUSE_CLAUSETITLE_ATTRIBUTE_NAME As String = "Title"
    Private Const XML_CLAUSE_CLAUSEREVISION_ATTRIBUTE_NAME As String = "Suffix"
    Private Const XML_CLAUSE_CLAUSEPOINTER_ATTRIBUTE_NAME As String = "Pointer"
    Private Const XML_CLAUSE_CLAUSEISHIDDEN_ATTRIBUTE_NAME As String = "IsHidden"
    Private Const XML_CLAUSE_CLAUSEHIDDEN_ATTRIBUTE_NAME As String = "Hidden"

    Private Const XML_CLAUSES_NODE_NAME As String = "Section/Clauses"
    Private Const XML_STYLESHEET_NODE_NAME As String = "Section/StyleSheet"
    Private Const XML_CLAUSE_NODE_NAME As String = "Clause"
    Private Const XML_CLAUSE_BODY_NODE_NAME As String = "ClauseBody"
    Private Const XML_HEADING_ORDER_NAME As String = "HeadingOrder"

    Public Const STR_TEST_SECTIONS_XML As String = ""

    Public Const FIELD_OLD_PAGE_NUMBER As String = "&[PageNo]"
    Public Const FIELD_OLD_WS_CODE As String = "&[WSCode]"
    Public Const FIELD_OLD_WS_TITLE As String = "&[WSTitle]"
    Public Const FIELD_OLD_WS_STATUS As String = "&[WSStatus]"
    Public Const FIELD_OLD_PROJECT As String = "&[Project]"
    Public Const FIELD_OLD_DATE As String = "&[Date]"
    Public Const FIELD_OLD_TIME As String = "&[Time]"

    Public Const FIELD_PAGE_NUMBER As String = "[!PageNo]"
    Public Const FIELD_WS_CODE As String = "[!SectionCode]"
    Public Const FIELD_WS_TITLE As String = "[!SectionTitle]"
    Public Const FIELD_WS_STATUS As String = "[!SectionStatus]"
    Public Const FIELD_PROJECT As String = "[!Project]"
    Public Const FIELD_DATE As String = "[!Date]"
    Public Const FIELD_TIME As String = "[!Time]"
    Public Const FIELD_PAGE_TOTAL As String = "[!PageTotal]"
    Public Const FIELD_PAGE_X_OF_Y As String = "[!PageXofY]"
    Public Const FIELD_LOGO As String = "[!Logo]"
    Public Const FIELD_REPORT_TYPE As String = "[!ReportType]"
    Public Const FIELD_DOCUMENT_SUBTITLE As String = "[!DocumentSubtitle]"
    Public Const FIELD_SECTION_REVISION_DATE As String = "[!SectRevDate]"
    Public Const FIELD_SECTION_REVISION_NUMBER As String = "[!SectRevNumber]"
    Public Const FIELD_SECTION_REVISION_PURPOSE As String = "[!SectRevPurpose]"


    Public Const AR_PAGE_NUMBER As String = "PageNo"
    Public Const AR_WS_CODE As String = "SectionCode"
    Public Const AR_WS_TITLE As String = "SectionTitle"
    Public Const AR_WS_STATUS As String = "SectionStatus"
    Public Const AR_PROJECT As String = "Project"
    Public Const AR_DATE As String = "Date"
    Public Const AR_TIME As String = "Time"
    Public Const AR_PAGE_TOTAL As String = "PageTotal"
    Public Const AR_PAGE_X_OF_Y As String = "PageXofY"
    Public Const AR_LOGO As String = "Logo"
    Public Const AR_REPORT_TYPE As String = "ReportType"
    Public Const AR_DOCUMENT_SUBTITLE As String = "DocumentSubtitle"
    Public Const AR_SECTION_REVISION_DATE As String = "SectRevDate"
    Public Const AR_SECTION_REVISION_NUMBER As String = "SectRevNumber"
    Public Const AR_SECTION_REVISION_PURPOSE As String = "SectRevPurpose"

    Public Const TWIPS_TOINCHES As Integer = 1440
    Public Const TWIPS_TOCM As Integer = 567
    Public Const INCHES_TOCM As Single = 2.54

    Public Const STR_OFFICE_PRINTSETTINGS_FILENAME As String = "OfficePrintSettings"

    Public Const STR_SUPPORTED_IMAGE_TYPES As String = "All Pictures (*.bmp;*.jpg;*.gif;*.png;*.tiff) |*.bmp;*.jpg;*.gif;*.png;*.tiff|Windows Bitmap (*.bmp)|*.bmp|JPEG File Interchange Format (*.jpg)|*.jpg|Graphics Interchange Format (*.gif)|*.gif|Portable Network Graphics (*.png)|*.png|Tag Image File Format (*.tiff)|*.tiff"

#End Region

#Region "Enumerations"

    Public Enum ReportStyles
        SpecificationTitle
        SpecificationDate
        TOCTitle
        TOCTitleBar
        TOCGroup
        TOCWorksection
        GroupId
        GroupTitle
        WorksectionTitle
        WorksectionHeading
        ClauseNumber
        ClauseTitle
        ClauseBody
        ClauseInsert
        CashColumn
        Indent
        ' Names arPreview uses for the same styles.
        GroupCode = GroupId
        CashColumns = CashColumn
    End Enum

    ''' <remarks>Do not edit this enumeration, it is just included for
    '''          backward compatibility when reading the key.txt file in
    '''          previous version of the installation package.</remarks>
    Public Enum KeyNoteFormat
        Text_2010
        MDB_2010
        SPC_2010
    End Enum

    Public Enum enuOperationType
        ShowPrintOptions = 0
        ShowExportOptions = 1
        PrintPreview = 2
        Print = 3
        [Export] = 4
        ExportPreview = 5
    End Enum

    Public Enum enuPrintTab
        TabOne
        TabTwo
        TabThree
        TabFour
        TabFive
    End Enum

    Public Enum ExportType
        PDF
        RTF
        Text
        Excel
        PDFPasswordProtected
    End Enum

#End Region

#Region "Constants - Print Options"

    'Should be the same with print settings in Option Report Page
    Public ReadOnly Property DefaultPrintOptionsXML As String
        Get
            Dim strPrintOptionsXML As String
            strPrintOptionsXML = "<?xml version=""1.0"" encoding=""windows-1252""?>" & _
                                    "<StyleSheet Name=""Unnamed"" PrelimsFormat=""0"">" & _
                                        "<BodyStyle FontName=""Arial"" FontHeight=""200"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<NumberStyle FontName=""Arial"" FontHeight=""200"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<InsertStyle FontName=""Arial"" FontHeight=""200"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<HeadingStyle FontName=""Arial"" FontHeight=""200"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""-1"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<TitleStyle FontName=""Arial"" FontHeight=""240"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""-1"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<PrintOptions TableOfContent=""-1"" Cover=""-1"" ShowHeaderFooterOnSeparatorPage=""0"" ShowHeaderFooterOnTitlePage=""0"" ShowHeaderFooterOnTOC=""0"" StartPageCont=""1"" StartPageWS=""1"" PrintPartial=""-1"" DivideIntoGroups=""0"" ShowIncompleteWarning=""-1"" HasGroupSeperator=""-1"" IsStartWSNewPage=""-1"" ShowCoverCustom=""0"" coverSheetPath="""" ShowDocumentSubtitle=""0"" DocumentSubtitle="" "" ShowRevisionDetails=""0"" ShowRevisionHistory=""0"" ShowClauseAmendments=""0"">" & _
                                            "<TOCtitle FontName=""Arial"" FontHeight=""320"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                            "<TOCtitleBar FontName=""Arial"" FontHeight=""280"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                            "<TOCgroup FontName=""Arial"" FontHeight=""200"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                            "<TOCworksection FontName=""Arial"" FontHeight=""200"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                            "<CashColumn Count=""0"" ColumnWidth=""567"" Title1="""" Title2="""" Title3="""" Title4="""">" & _
                                                "<CashColumnStyle FontName=""Arial"" FontHeight=""200"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                            "</CashColumn>" & _
                                        "</PrintOptions>" & _
                                        "<GroupTitle FontName=""Arial"" FontHeight=""320"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""-1"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<GroupCode FontName=""Arial"" FontHeight=""320"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""-1"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<ProjectTitle FontName=""Arial"" FontHeight=""320"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""-1"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<ProjectDate FontName=""Arial"" FontHeight=""240"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<ClauseTitleStyle FontName=""Arial"" FontHeight=""200"" FontColorRed=""0"" FontColorGreen=""0"" FontColorBlue=""0"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<SectionRevisionStyle FontName=""Arial"" FontHeight=""200"" FontColorRed=""00"" FontColorGreen=""00"" FontColorBlue=""00"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<TenderSummaryStyle FontName=""Arial"" FontHeight=""200"" FontColorRed=""00"" FontColorGreen=""00"" FontColorBlue=""00"" Bold=""0"" Italic=""0"" Strike=""0"" Underline=""0""/>" & _
                                        "<HeaderFooter>" & _
                                            "<HeaderLeft></HeaderLeft>" & _
                                            "<HeaderCentre></HeaderCentre>" & _
                                            "<HeaderRight></HeaderRight>" & _
                                            "<FooterLeft></FooterLeft>" & _
                                            "<FooterCentre></FooterCentre>" & _
                                            "<FooterRight></FooterRight>" & _
                                        "</HeaderFooter>" & _
                                        "<Margins>" & _
                                            "<MarginLeft>1417</MarginLeft>" & _
                                            "<MarginTop>1134</MarginTop>" & _
                                            "<MarginRight>1134</MarginRight>" & _
                                            "<MarginBottom>1134</MarginBottom>" & _
                                        "</Margins>" & _
                                    "</StyleSheet>"

            Return strPrintOptionsXML
        End Get
    End Property

#End Region

#Region "Private Constants"
    Private Const AR_WEB_KEY As String = ""

#End Region

#Region "Methots"

    Public Function GetGroupsCollection(ByVal strXMLGroups As String, ByVal colSectionsToPrint As Collection) As Collection
        If strXMLGroups = "" Then Return Nothing
        Dim blnCloseTransaction As Boolean
        Dim objGroupsCollection As New Collection()
        Dim objGroupDoc As New Xml.XmlDocument()
        Dim objGroupItemDetails As clsItemDetails
        blnCloseTransaction = False

        Try
            objGroupDoc.LoadXml(strXMLGroups)

            'Load groups collection
            Dim objNodeGroup As Xml.XmlElement
            For Each objNodeGroup In objGroupDoc.DocumentElement.ChildNodes
                If GroupContainsSelectedSections(colSectionsToPrint, objNodeGroup.GetAttribute(XML_GROUP_KEY_ATTRIBUTE_NAME)) Then
                    objGroupItemDetails = New clsItemDetails
                    objGroupItemDetails.ItemType = clsItemDetails.ItemTypes.Group
                    objGroupItemDetails.GroupKey = objNodeGroup.GetAttribute(XML_GROUP_KEY_ATTRIBUTE_NAME)
                    objGroupItemDetails.GroupTitle = objNodeGroup.GetAttribute(XML_GROUP_TITLE_ATTRIBUTE_NAME)
                    objGroupItemDetails.IsSchedule = CBool(objNodeGroup.GetAttribute(XML_GROUP_IS_SCHEDULE_ATTRIBUTE_NAME))
                    objGroupsCollection.Add(objGroupItemDetails)
                    objGroupItemDetails = Nothing
                End If
            Next
        Catch objException As Exception
            Return Nothing
        End Try
        objGroupDoc = Nothing

        Return objGroupsCollection

    End Function


    <CLSCompliant(False)> _
    Public Function GetSectionsCollection(ByRef strSectionsXML As String, ByVal colSectionsToPrint As Collection, ByVal objSpecification As SpecData2.Specification) As Collection
        If strSectionsXML = "" Then Return Nothing
        Dim blnCloseTransaction As Boolean
        Dim objSectionsCollection As New Collection()
        Dim objSectionDoc As New Xml.XmlDocument()
        Dim objSectionItemDetails As clsItemDetails
        Dim objSection As SpecData2.Worksection
        Dim objLastRevision As SpecData2.Revision
        blnCloseTransaction = False

        Try
            objSectionDoc.LoadXml(strSectionsXML)

            'Load sections collection
            Dim objNodeSection As Xml.XmlElement
            For Each objNodeSection In objSectionDoc.DocumentElement.ChildNodes
                If ValidPrintableSection(colSectionsToPrint, objNodeSection.GetAttribute(XML_SECTION_GROUPKEY_ATTRIBUTE_NAME), objNodeSection.GetAttribute(XML_SECTION_SECTIONKEY_ATTRIBUTE_NAME)) Then
                    objSectionItemDetails = New clsItemDetails
                    objSectionItemDetails.ItemType = clsItemDetails.ItemTypes.Section
                    objSectionItemDetails.GroupKey = objNodeSection.GetAttribute(XML_SECTION_GROUPKEY_ATTRIBUTE_NAME)
                    objSectionItemDetails.SectionKey = objNodeSection.GetAttribute(XML_SECTION_SECTIONKEY_ATTRIBUTE_NAME)
                    objSectionItemDetails.SectionTitle = objNodeSection.GetAttribute(XML_SECTION_SECTIONTITLE_ATTRIBUTE_NAME)

                    If Not objSpecification Is Nothing Then
                        objSection = GetSectionObject(objSpecification, objSectionItemDetails.GroupKey, objSectionItemDetails.SectionKey)
                        If Not objSection Is Nothing Then
                            objSectionItemDetails.SetSectionStatus(objSection)
                            Try
                                objLastRevision = objSection.Revisions.Item(objSection.Revisions.Count)

                                If objSection.Revisions.Count > 0 Then
                                    objSectionItemDetails.LastRevisionCode = objLastRevision.Code
                                    objSectionItemDetails.LastRevisionDated = Format(objLastRevision.DateTime, "d MMM yyyy")
                                    objSectionItemDetails.SectionRevisionPurpose = objLastRevision.Label
                                End If

                            Catch objError As Exception

                            End Try

                            If Not objSection.IsCheckedOut Then
                                objSection.Unload()
                            End If
                            objSection = Nothing
                        End If
                    End If

                    objSectionsCollection.Add(objSectionItemDetails)
                    objSectionItemDetails = Nothing
                End If
            Next
        Catch objException As Exception
            Return Nothing
        End Try
        objSectionDoc = Nothing

        Return objSectionsCollection
    End Function

    'Returns the list of clauses in the current section
    'on succes colSectionNode is filled with valid data
    Public Function GetClausesCollection(ByRef objXMLDom As Xml.XmlDocument, ByVal objXSL As XslCompiledTransform, Optional ByVal bDeepTitleFill As Boolean = False) As Collection
        If objXMLDom Is Nothing Then Return Nothing

        Dim objClausesCollection As New Collection
        Dim objClauseItemDetails As clsItemDetails
        Dim objSortedClauses As SortedList
        Dim objClausesNode As Xml.XmlNode
        Dim objClauseNode As Xml.XmlElement
        Dim strClauseKey As String

        Try
            'Load clauses collection
            objSortedClauses = New SortedList(New ClauseNumberItemComparer)
            objClausesNode = objXMLDom.SelectSingleNode(XML_CLAUSES_NODE_NAME)
            If Not objClausesNode Is Nothing Then
                strClauseKey = ""

                For Each objClauseNode In objClausesNode.ChildNodes
                    If ValidPrintableClause() Then
                        With objClauseNode
                            objClauseItemDetails = New clsItemDetails
                            objClauseItemDetails.ItemType = clsItemDetails.ItemTypes.Clause
                            objClauseItemDetails.ClauseNumber = .GetAttribute(XML_CLAUSE_CLAUSENUMBER_ATTRIBUTE_NAME)
                            objClauseItemDetails.ClauseRevision = .GetAttribute(XML_CLAUSE_CLAUSEREVISION_ATTRIBUTE_NAME)
                            objClauseItemDetails.ClausePointer = .GetAttribute(XML_CLAUSE_CLAUSEPOINTER_ATTRIBUTE_NAME)
                            If Not bDeepTitleFill Then
                                objClauseItemDetails.ClauseTitle = .GetAttribute(XML_CLAUSE_CLAUSETITLE_ATTRIBUTE_NAME)
                            Else
                                Dim clauseTitleStr As String = .GetAttribute(XML_CLAUSE_CLAUSETITLE_ATTRIBUTE_NAME)
                                Dim property2TextStr As String = ""
                                Try

                                    Dim propertyElm As Xml.XmlElement = Nothing
                                    Dim clauseBodyElm As Xml.XmlElement = CType(objClauseNode.SelectSingleNode(XML_CLAUSE_BODY_NODE_NAME), Xml.XmlElement)

                                    'do it this way because we don't want to go too deep into the body
                                    'find a property node which is the second child of the clause body node
                                    If Not clauseBodyElm Is Nothing AndAlso clauseBodyElm.ChildNodes.Count > 2 Then
                                        propertyElm = CType(clauseBodyElm.ChildNodes(1), Xml.XmlElement)
                                        If propertyElm.Name = "Property" Then
                                            Dim stringValueElm As Xml.XmlElement = CType(propertyElm.SelectSingleNode("Value/Fragment/Text"), Xml.XmlElement)
                                            If Not stringValueElm Is Nothing Then
                                                property2TextStr = stringValueElm.InnerText
                                                If property2TextStr.Contains("___") Then
                                                    property2TextStr = ""
                                                End If
                                            End If
                                        End If
                                    End If

                                    If property2TextStr <> "" Then
                                        clauseTitleStr = clauseTitleStr & " " & property2TextStr
                                    End If

                                Catch ex As Exception
                                End Try
                                objClauseItemDetails.ClauseTitle = clauseTitleStr
                            End If
                            objClauseItemDetails.ClauseHideNumber = Not (IsClauseHideNumber(objClauseNode))

                            objClauseItemDetails.SectionKey = objXMLDom.DocumentElement.GetAttribute(XML_SECTION_SECTIONKEY_ATTRIBUTE_NAME)


                            If .GetAttribute(XML_HEADING_ORDER_NAME) = "2" Then
                                objClauseItemDetails.IsClauseHeading = True
                                If .SelectNodes("ClauseBody/Fragment").Count > 1 Then
                                    objClauseItemDetails.HeadingHasClauseBody = True
                                End If
                            End If

                            'Create sorted list of clauses, in order to keep the proper order
                            strClauseKey = .GetAttribute(XML_CLAUSE_CLAUSENUMBER_ATTRIBUTE_NAME) & .GetAttribute(XML_CLAUSE_CLAUSEREVISION_ATTRIBUTE_NAME)
                            strClauseKey = SuggestUniqueKey(objSortedClauses, strClauseKey)
                            objSortedClauses.Add(strClauseKey, objClauseItemDetails)
                            objClauseItemDetails = Nothing
                        End With
                    End If
                Next
                For Each objClauseItemDetails In objSortedClauses.Values
                    objClausesCollection.Add(objClauseItemDetails)
                Next
            End If
        Catch objException As Exception
            Return Nothing
        End Try

        Return objClausesCollection
    End Function

    Private Function IsClauseHideNumber(ByVal xmlElem As Xml.XmlElement) As Boolean
        Try
            If xmlElem.Attributes.GetNamedItem(XML_CLAUSE_CLAUSEHIDDEN_ATTRIBUTE_NAME) Is Nothing Then
                If xmlElem.Attributes.GetNamedItem(XML_CLAUSE_CLAUSEISHIDDEN_ATTRIBUTE_NAME) Is Nothing Then
                    Return False
                Else
                    Return CBool(xmlElem.GetAttribute(XML_CLAUSE_CLAUSEISHIDDEN_ATTRIBUTE_NAME))
                End If
            Else
                Return CBool(xmlElem.GetAttribute(XML_CLAUSE_CLAUSEHIDDEN_ATTRIBUTE_NAME))
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    'Verifies if the specified group has sections to be printed
    Private Function GroupContainsSelectedSections(ByVal colSectionsToPrint As Collection, ByVal strGroupKey As String) As Boolean
        GroupContainsSelectedSections = False
        If colSectionsToPrint Is Nothing Then Exit Function
        If colSectionsToPrint.Count = 0 Then Exit Function

        Dim objSectionClauseItemDetail As clsItemDetails
        For Each objSectionClauseItemDetail In colSectionsToPrint
            If objSectionClauseItemDetail.GroupKey = strGroupKey Then
                GroupContainsSelectedSections = True
                Exit For
            End If
        Next
    End Function

    Private Function ValidPrintableSection(ByVal colSectionsToPrint As Collection, _
                                           ByVal strGroupKey As String, _
                                           ByVal strSectionKey As String) As Boolean
        ValidPrintableSection = False
        If colSectionsToPrint Is Nothing Then Return True
        If colSectionsToPrint.Count = 0 Then Return True
        If strGroupKey = "" Then Exit Function
        If strSectionKey = "" Then Exit Function

        Dim objSectionClauseItemDetail As clsItemDetails
        For Each objSectionClauseItemDetail In colSectionsToPrint
            If objSectionClauseItemDetail.GroupKey = strGroupKey And _
               objSectionClauseItemDetail.SectionKey = strSectionKey Then
                ValidPrintableSection = True
                Exit For
            End If
        Next
    End Function

    Private Function ValidPrintableClause() As Boolean

        ValidPrintableClause = True

    End Function

    <CLSCompliant(False)> _
    Public Function GetSectionObject(ByVal objSpecification As SpecData2.Specification, ByVal strGroupKey As String, ByVal strSectionKey As String) As SpecData2.Worksection
        GetSectionObject = Nothing

        If objSpecification Is Nothing Then Exit Function
        If strGroupKey = "" Then Exit Function
        If strSectionKey = "" Then Exit Function

        Dim objGroup As SpecData2.Group, objSection As SpecData2.Worksection

        objGroup = objSpecification.Groups.Item(strGroupKey)
        If objGroup Is Nothing Then Exit Function

        objSection = objGroup.Worksections.Item(strSectionKey)
        If objSection Is Nothing Then Exit Function

        GetSectionObject = objSection
    End Function

    <CLSCompliant(False)> _
    Public Function GetGroupObject(ByVal objSpecification As SpecData2.Specification, ByVal strGroupKey As String) As SpecData2.Group
        GetGroupObject = Nothing

        If objSpecification Is Nothing Then Exit Function
        If strGroupKey = "" Then Exit Function

        Dim objGroup As SpecData2.Group

        objGroup = objSpecification.Groups.Item(strGroupKey)
        If objGroup Is Nothing Then Exit Function

        GetGroupObject = objGroup
    End Function

    Private Function ConvertClauseIdToHex(ByVal clauseId As Long) As String
        'Inserting image in clause does not work because of a special charecter in the clause id.
        Dim strId As String = ""
        If Len(Hex(clauseId)) < 8 Then
            Dim intPadLength, i As Integer

            intPadLength = 8 - Len(Hex(clauseId))
            For i = 1 To intPadLength
                strId = strId & "0"
            Next
            Return strId & Hex(clauseId)
        Else
            Return Hex(clauseId)
        End If

    End Function


    Public Function IsSectionSelected(ByVal strGroupKey As String, ByVal strSectionKey As String, ByVal colSectionsToPrint As Collection) As Boolean
        IsSectionSelected = False
        If colSectionsToPrint Is Nothing Then Exit Function

        Dim objClauseItemDetails As clsItemDetails
        For Each objClauseItemDetails In colSectionsToPrint
            If Not objClauseItemDetails Is Nothing Then
                If objClauseItemDetails.GroupKey = strGroupKey And _
                   objClauseItemDetails.SectionKey = strSectionKey Then
                    IsSectionSelected = True
                    Exit For    'because we found the desired section
                End If
            End If
        Next
    End Function

    Public Function GetColorCodeToRGB(ByVal lColorCode As Long, ByRef iRed As Integer, ByRef iGreen As Integer, ByRef iBlue As Integer) As Boolean
        'this function converts the long color to RGB
        Dim lTempColor As Long

        lTempColor = lColorCode
        iRed = CInt(lTempColor Mod 256)
        lTempColor = lTempColor \ 256
        iGreen = CInt(lTempColor Mod 256)
        lTempColor = lTempColor \ 256
        iBlue = CInt(lTempColor Mod 256)

        Return True
    End Function

    ''' <summary>
    ''' The current culture's currency format without its symbol, e.g. 1234.5 under en-GB gives
    ''' "1,234.50". The tender summary prints its symbol separately.
    ''' </summary>
    Friend Function FormatCostWithoutSymbol(ByVal dblCost As Double) As String
        Dim nfi As Globalization.NumberFormatInfo = CType(Globalization.NumberFormatInfo.CurrentInfo.Clone(), Globalization.NumberFormatInfo)
        nfi.CurrencySymbol = ""
        Return dblCost.ToString("c", nfi).Trim()
    End Function

    Public Function GetWorksectionFindID(ByVal WorksectionID As String, ByVal GroupID As String) As String
        GetWorksectionFindID = WorksectionID.Substring(GroupID.Length, WorksectionID.Length - GroupID.Length)
    End Function

    Public Function PrintStyleSheetIsValid(ByVal strFileName As String) As Boolean
        Dim objXmlDocument As Xml.XmlDocument
        Try
            objXmlDocument = New Xml.XmlDocument
            objXmlDocument.Load(strFileName)
            If objXmlDocument.DocumentElement.Name = "StyleSheet" Then
                Return True
            End If

        Catch ex As Exception
            'do nothing
        End Try
        Return False
    End Function

    Friend Function GetArWebKey() As String
        Return System.Text.Encoding.ASCII.GetString(System.Convert.FromBase64String(AR_WEB_KEY))
    End Function


#End Region

End Module
