' Renders a clause document as a report, with one detail record for each clause. The constructor
' loads the layout and indexes the revised clauses by clause number. It then prepares the clause
' XML, styles, margins and control widths. While the report runs, FetchData takes clauses one at a
' time through MoveToNextClause and fills the ClauseBody field with text from TransformClauseXml.
' That function passes the current clause, a pending heading title and any revision text to the
' XSL transform as attributes on the shared XML root. A heading without body text is held back and
' printed with the clause after it, and Detail_Format adds bookmarks in preview mode.
Imports System.Linq
Imports System.Xml.Xsl

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' The report is driven by code through FetchData rather than by a bound data source; all state
''' between fetches lives in the fields below.
''' </summary>
Public Class arContent
    Inherits DataDynamics.ActiveReports.ActiveReport

    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    ''' <summary>
    ''' This is taken from the loaded layout as the first Detail control, and its width is
    ''' recalculated in SetControlsSize.
    ''' </summary>
    Private txtClauseBody As DataDynamics.ActiveReports.RichTextBox

    'Collection for clauses in document
    Private m_colClauses As Collection
    'Current clause being printed
    Private m_objCurrentClauseItem As clsItemDetails
    'Current clause index
    Private m_nCurrentClauseIndex As Integer
    'XSL DOM for transforming clause data
    Private m_XSLDom As XslCompiledTransform
    'Clause XML DOM
    Private m_objXMLDom As New Xml.XmlDocument
    ''' <summary>
    ''' This holds the title of a heading that has no body text and is waiting to be printed with
    ''' the next clause; an empty value means no heading is pending.
    ''' </summary>
    Private m_strPreviousClauseTitle As String = ""
    Private m_objPrintOptions As clsPrintOptions
    'Collection of revised CSI clauses
    Private m_colRevisedClauses As Collection
    'Change text for revision changes
    Private m_strRevisedText As String
    ''' <summary>
    ''' These two keys are set only around a TransformClauseXml call and are cleared afterwards, so
    ''' revision text never carries over to another clause.
    ''' </summary>
    Private m_strHeadingRevisedKey As String
    Private m_strClauseRevisedKey As String

    ''' <summary>
    ''' The order of steps matters: the layout must be loaded before InitializeCustom sizes
    ''' txtClauseBody, and the revised collection must be filled first because InitializeCustom uses
    ''' it to decide which clauses to keep.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub New(ByVal objPrintOptions As clsPrintOptions, ByRef strPrintXML As String, ByVal objClauseNumberStyle As SpecData2.CharFormat, ByVal objXSLDom As XslCompiledTransform, Optional ByVal objRevisedCollection As Collection = Nothing, Optional ByVal strRevisedText As String = "")
        MyBase.New()

        InitializeReport()
        m_strRevisedText = strRevisedText
        m_colRevisedClauses = New Collection
        If Not objRevisedCollection Is Nothing Then
            ' One counter is shared by all clause numbers, so repeats get suffixes in overall
            ' order. For example, a second "3.1" gets key "3.11", and a later repeat of "4.2" gets
            ' "4.22". A suffixed key that is already taken moves on to the next count.
            Dim nCurrentRevisedClauseIndex As Integer = 0
            ' A Nothing collection leaves m_colRevisedClauses empty, so later lookups find no
            ' revision text.
            For Each objClauseItem As clsItemDetails In objRevisedCollection
                Dim strRevisedKey As String = String.Format("{0}", objClauseItem.UnformattedClauseNumber)
                Do While m_colRevisedClauses.Contains(strRevisedKey)
                    nCurrentRevisedClauseIndex += 1
                    strRevisedKey = String.Format("{0}{1:##}", objClauseItem.UnformattedClauseNumber, nCurrentRevisedClauseIndex)
                Loop
                m_colRevisedClauses.Add(objClauseItem, strRevisedKey)
            Next
        End If
        InitializeCustom(objPrintOptions, strPrintXML, objClauseNumberStyle, objXSLDom)
    End Sub
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, "BrabeRel.arContent.rpx")
        Me.PageHeader = Sections("PageHeader")
        Me.GroupHeader1 = Sections("GroupHeader1")
        Me.Detail = Sections("Detail")
        Me.GroupFooter1 = Sections("GroupFooter1")
        Me.PageFooter = Sections("PageFooter")
        Me.txtClauseBody = Detail.Controls(0)
    End Sub

    Private Sub InitializeCustom(ByVal objPrintOptions As clsPrintOptions, ByRef strPrintXML As String, ByVal objClauseNumberStyle As SpecData2.CharFormat, ByVal objXSLDom As XslCompiledTransform)
        If objPrintOptions.ShowClauseRevisionHighlights Then
            'Display xml with only delete, modify and insert
            Dim objDeleteXML As New Xml.XmlDocument
            objDeleteXML.LoadXml(strPrintXML)

            Dim objClausesNode As Xml.XmlElement = objDeleteXML.SelectSingleNode("//Clauses")
            Dim objNodeClause As Xml.XmlElement
            Dim strClauseRevisedKey As String = ""
            ' The matches are copied to a list before the loop, so removing nodes does not disturb
            ' the enumeration. Only clauses whose Status attribute is 30 are touched.
            For Each objNodeClause In objDeleteXML.SelectNodes("//Clause[@Status='30']").Cast(Of Xml.XmlElement)().ToList()
                ' Number and Suffix are joined without a separator, so they match the keys built
                ' in the constructor; for example, Number "3.1" with Suffix "1" gives "3.11".
                strClauseRevisedKey = String.Format("{0}{1}", objNodeClause.GetAttribute("Number"), objNodeClause.GetAttribute("Suffix"))
                If Not m_colRevisedClauses.Contains(strClauseRevisedKey) Then
                    objClausesNode.RemoveChild(objNodeClause)
                Else
                    'blank out the text to not display it - this is to show the delete heading (only)
                    objNodeClause.InnerXml = ""
                End If
            Next
            ' The edited document is loaded into the shared DOM through its text, so m_objXMLDom
            ' holds the pruned version and not the caller's XML.
            m_objXMLDom.LoadXml(objDeleteXML.OuterXml)

        Else
            m_objXMLDom.LoadXml(strPrintXML)
        End If

        ' The product name is stored on the root element so the stylesheet can read it together
        ' with the per-clause attributes.
        If MelreRix.modPublicValues.ApplicationType = MelreRix.modPublicValues.ProductType.DMSPerspectiveWeb Then       ' DMS Perspective Web
            m_objXMLDom.DocumentElement.SetAttribute("ProductName", MelreRix.modPublicValues.GetProductName(objPrintOptions.PerspectiveEmulateProduct))
        Else
            ' QUAVOVEX
            m_objXMLDom.DocumentElement.SetAttribute("ProductName", MelreRix.modPublicValues.GetProductName())
        End If
        ' Clause indexes are 1-based, as in a VB Collection, so starting at 0 makes the first
        ' MoveToNextClause call select item 1.
        m_nCurrentClauseIndex = 0

        ' The print options must be assigned before SetStyles, SetMargins and SetControlsSize,
        ' because all three read m_objPrintOptions.
        m_objPrintOptions = objPrintOptions
        m_XSLDom = objXSLDom

        SetStyles(objClauseNumberStyle)

        SetMargins()

        SetControlsSize()
    End Sub
    
#Region "Printing Layout"

    'Default clause print settings
    Private Sub SetStyles(ByVal objClauseNumberStyle As SpecData2.CharFormat)
        Dim nColorBlue As Integer
        Dim nColorGreen As Integer
        Dim nColor As Integer
        Dim objCharFormat As SpecData2.CharFormat = Nothing
        Dim strStyle As String = ""

        ' Once a ClauseNumber style is found, strStyle stays set, so the same format is applied
        ' again on later passes; other styles are never changed.
        For nStyleSheetItem As Integer = 0 To StyleSheet.Count - 1
            If StyleSheet(nStyleSheetItem).Name = "ClauseNumber" Then
                strStyle = "ClauseNumber"
                objCharFormat = objClauseNumberStyle
            End If
            If strStyle <> "" Then
                If Not objCharFormat Is Nothing Then
                    With StyleSheet(strStyle)
                        .FontName = objCharFormat.Font
                        ' The stored size is divided by 20, so a value of 240 becomes a 12-point
                        ' font.
                        .FontSize = CSng(objCharFormat.FontSize / 20)
                        .FontBold = objCharFormat.Bold
                        .FontItalic = objCharFormat.Italic
                        .FontStrikeThrough = objCharFormat.Strikeout
                        .FontUnderline = objCharFormat.Underline
                        modPublicMethods.GetColorCodeToRGB(objCharFormat.Color, nColor, nColorGreen, nColorBlue)
                        .ForeColor = Drawing.Color.FromArgb(nColor, nColorGreen, nColorBlue)
                    End With
                End If
            End If
        Next

        ' Any indent above 1400 is reset to 0. This changes the caller's print options object, not
        ' a copy.
        If m_objPrintOptions.Indent > 1400 Then
            m_objPrintOptions.Indent = 0
        End If

    End Sub

    'Set report margins
    Private Sub SetMargins()
        ' Only the left and right margins are overridden; the top and bottom margins keep the
        ' values from the loaded layout.
        With Me.PageSettings.Margins
            .Left = m_objPrintOptions.LeftMargin / TWIPS_TOINCHES
            .Right = m_objPrintOptions.RightMargin / TWIPS_TOINCHES
        End With
    End Sub

    'Set the size 
    Private Sub SetControlsSize()
        With Me.PageSettings
            ' The 0.3 is an extra gap kept free of the margins. For example, paper 8.5 wide with
            ' margins of 1 on each side gives a print width of 6.2.
            Me.PrintWidth = .PaperWidth - .Margins.Right - .Margins.Left - 0.3
            Me.txtClauseBody.Width = Me.PrintWidth - txtClauseBody.Left
        End With

        ' Each cash column takes its width from the body, but only while the body stays positive.
        ' For example, a width of 6.0 with two columns of 1.0 becomes 4.0, then 3.7 after the
        ' final 0.3.
        If m_objPrintOptions.CashColumnCount > 0 Then
            Dim nCount As Integer = m_objPrintOptions.CashColumnCount - 1
            Dim nSpacing As Single = m_objPrintOptions.CashColumnWidth

            For nIndex As Integer = 0 To nCount
                If Me.txtClauseBody.Width - nSpacing > 0 Then
                    Me.txtClauseBody.Width -= nSpacing
                End If
            Next

            Me.txtClauseBody.Width = Me.txtClauseBody.Width - 0.3
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The unbound fields must exist before the first FetchData call writes to them.
    ''' </summary>
    Private Sub arContent_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        Me.Fields.Add("ClauseBody")
        Me.Fields.Add("ClauseNumber")

        Me.Fields("ClauseBody").Value = ""
        Me.Fields("ClauseNumber").Value = ""
    End Sub

#Region "Fetch Clause Data"

    Private Sub arContent_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        ' This also advances the index, so bLastClause is checked against the clause that was just
        ' selected.
        eArgs.EOF = Not Me.MoveToNextClause()
        Dim bLastClause As Boolean = m_nCurrentClauseIndex = m_colClauses.Count

        If Not eArgs.EOF Then
            If Not m_objCurrentClauseItem Is Nothing Then

                With m_objCurrentClauseItem
                    'HS 15155
                    '
                    'Handle the headings that do not have body text
                    'These clauses are grouped together and printed together
                    'with the first one retaining the clause title
                    '
                    If .IsClauseHeading AndAlso Not .HeadingHasClauseBody Then
                        ' Is an attribute heading with no body
                        If m_strPreviousClauseTitle = "" Then
                            ' The first heading in a run of bodyless headings still produces a
                            ' record, but with an empty body. Its number is kept as the heading
                            ' key, so its revision text appears with the next clause.
                            m_strPreviousClauseTitle = .ClauseTitle
                            Fields("ClauseBody").Value = ""
                            m_strHeadingRevisedKey = m_objCurrentClauseItem.UnformattedClauseNumber
                        Else
                            m_strClauseRevisedKey = m_objCurrentClauseItem.UnformattedClauseNumber
                            ' A second bodyless heading is printed with the held title instead of
                            ' being held itself, so headings are paired rather than chained.
                            Fields("ClauseBody").Value = TransformClauseXml(.ClausePointer, m_strPreviousClauseTitle, bLastClause)
                            m_strPreviousClauseTitle = ""
                            m_strClauseRevisedKey = ""
                            m_strHeadingRevisedKey = ""
                        End If

                        'Handle the body text
                    Else
                        ' Is a body item or a heading attribute with body text
                        m_strClauseRevisedKey = m_objCurrentClauseItem.UnformattedClauseNumber
                        Fields("ClauseBody").Value = TransformClauseXml(.ClausePointer, m_strPreviousClauseTitle, bLastClause)
                        m_strPreviousClauseTitle = ""
                        m_strClauseRevisedKey = ""
                        m_strHeadingRevisedKey = ""
                    End If
                End With
            End If

        ElseIf m_strPreviousClauseTitle <> "" Then
            'There is clause heading without body, but required to print because there are no
            'more clauses following it to use it's title

            ' This section is the solution for HS 15155

            eArgs.EOF = False
            ' Setting EOF to False here yields one more record for the held heading, printed as
            ' the last clause. On the next fetch the index is already past the count and the title
            ' is empty, so the report ends.
            m_objCurrentClauseItem = m_colClauses.Item(m_colClauses.Count)
            m_strClauseRevisedKey = m_objCurrentClauseItem.UnformattedClauseNumber
            m_strPreviousClauseTitle = ""
            Fields("ClauseBody").Value = TransformClauseXml(m_objCurrentClauseItem.ClausePointer, "", True)
            m_strClauseRevisedKey = ""
            m_strHeadingRevisedKey = ""
        End If
    End Sub

    ''' <summary>
    ''' The first call builds the clause list from the prepared XML and stylesheet. It returns False
    ''' once the index passes the count, and returns False on the first call if the list is empty.
    ''' </summary>
    Private Function MoveToNextClause() As Boolean
        Dim bGoNext As Boolean = False

        m_nCurrentClauseIndex += 1
        If m_colClauses Is Nothing Then
            m_colClauses = Nothing
            m_colClauses = New Collection
            m_colClauses = GetClausesCollection(m_objXMLDom, m_XSLDom, False)
        End If

        If m_nCurrentClauseIndex > m_colClauses.Count Then
            Return False
        End If
        ' If reading the item throws, the previous current item is kept and True is still
        ' returned.
        Try
            m_objCurrentClauseItem = m_colClauses.Item(m_nCurrentClauseIndex)
        Catch ex As Exception
        End Try
        Return True
    End Function

    Private Function TransformClauseXml(ByVal strClausePointer As String, ByVal strPreviousClauseTitle As String, ByVal bLastClause As Boolean) As String

        Dim objDestString As New IO.StringWriter
        ' The stylesheet receives its parameters as attributes on the shared root. Every attribute
        ' is written on each call, so values left from the previous clause are overwritten.
        m_objXMLDom.DocumentElement.SetAttribute("ThisClauseOnly", strClausePointer)
        m_objXMLDom.DocumentElement.SetAttribute("PreviousClauseTitle", strPreviousClauseTitle)
        m_objXMLDom.DocumentElement.SetAttribute("IsLastClause", bLastClause.ToString)

        Dim strTransformedText As String
        Dim strRevisionText As String
        Dim strRevisionDelete As String
        Dim strRevisedTextNotReplaced As String
        strRevisionDelete = ""
        strRevisedTextNotReplaced = ""
        ' Is there a heading clause change? get revision text and whether deleted
        If m_strHeadingRevisedKey <> "" Then
            If m_colRevisedClauses.Contains(m_strHeadingRevisedKey) Then
                If m_strRevisedText <> "" Then
                    ' The %1 in the template is replaced by the change text; for example,
                    ' "Revision: %1" with the change "Deleted" gives "Revision: Deleted".
                    strRevisedTextNotReplaced = m_strRevisedText.Replace("%1", m_colRevisedClauses.Item(m_strHeadingRevisedKey).ClauseRevisionChange)
                End If
                ' The check looks at the whole filled-in template, so the word "Deleted" anywhere
                ' in it marks the heading as deleted.
                If strRevisedTextNotReplaced.Contains("Deleted") Then
                    strRevisionDelete = "true"
                End If
            End If
        End If
        m_objXMLDom.DocumentElement.SetAttribute("PrevClauseTitleRevisionText", strRevisedTextNotReplaced)
        m_objXMLDom.DocumentElement.SetAttribute("PrevClauseTitleRevisionDelete", strRevisionDelete)

        ' Is there a revision for this item change? add revision text
        strRevisionText = ""
        If m_strClauseRevisedKey <> "" Then
            If m_colRevisedClauses.Contains(m_strClauseRevisedKey) Then
                If m_strRevisedText <> "" Then
                    strRevisionText = m_strRevisedText.Replace("%1", m_colRevisedClauses.Item(m_strClauseRevisedKey).ClauseRevisionChange)
                End If
            End If
        End If
        m_objXMLDom.DocumentElement.SetAttribute("ClauseRevisionText", strRevisionText)
        ' A transform error would propagate out of FetchData, because nothing here catches it.
        m_XSLDom.Transform(m_objXMLDom, Nothing, objDestString)
        strTransformedText = objDestString.ToString
        
        ' Only the title is cleared after the transform; the other attributes are always rewritten
        ' on the next call.
        m_objXMLDom.DocumentElement.SetAttribute("PreviousClauseTitle", "")

        objDestString.Close()

        Return strTransformedText
    End Function

#End Region

    ''' <summary>
    ''' The record's current clause is the one that FetchData just selected, including the extra
    ''' final record for a held heading.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        If m_objPrintOptions.PreviewForPerspective Then
            If Not m_objCurrentClauseItem Is Nothing Then
                Dim strKey As String = ""
                With m_objCurrentClauseItem
                    ' The key has the form section key, backslash, number, space, title; for
                    ' example, "S1\3.1 Scope".
                    strKey = String.Format("{0}\{1} {2}", .SectionKey, .UnformattedClauseNumber, .ClauseTitle)
                End With
                Detail.AddBookmark(strKey)
            End If
        End If
    End Sub

End Class
