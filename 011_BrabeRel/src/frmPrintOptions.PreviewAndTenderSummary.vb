' Builds the style preview and the tender summary editor of the print options form. Each style
' becomes an inline CSS string, which is written onto the matching "divStyle" element in the
' wbStyles browser once m_bWBStylesIsLoaded is set; a CashColumn style is also copied to four cash
' column divs. The tender summary is read from the specification's style sheet XML into lvTSItems.
' QUAVOVEX rows take their sections out of the UcDocumentView2 list while they are in the summary
' and put them back when removed. Each row's Tag holds its clsTenderItem, which the editing
' handlers change and GenerateTenderSummaryXML writes back out in list order.
Option Strict Off
Option Explicit On

Imports SpecData2
Imports MelreRix

Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds one preview style's settings; Type picks the "divStyle" element by its enum name, and
    ''' Color is an integer code that GetColorCodeToRGB turns into red, green and blue parts.
    ''' </summary>
    Private Class clsStyle
        Public Type As m_StyleElements
        Public Font As String
        Public FontSize As Integer
        Public Bold As Boolean
        Public Italic As Boolean
        Public Color As Integer
        Public Underline As Boolean
        Public Strikeout As Boolean
    End Class

    ''' <summary>
    ''' The values 0 to 8 count eighths of the pie, from empty to full.
    ''' </summary>
    Private Enum PieImage
        EmptyPieSmall = 0
        OneEighthPieSmall = 1
        TwoEighthPieSmall = 2
        ThreeEighthPieSmall = 3
        FourEighthPieSmall = 4
        FiveEighthPieSmall = 5
        SixEighgthPieSmall = 6
        SevenEighthPieSmall = 7
        FullPieSmall = 8
    End Enum

    Private Enum FontAction
        FontFace = 0
        Colour = 1
        FontSize = 2
        Bold = 3
        Underline = 4
        Italic = 5
        Strikeout = 6
    End Enum

    ''' <summary>
    ''' Maps onto the FontStyle flags; BoldItalic is the bitwise Or of the two, so it equals Bold
    ''' plus Italic (1 Or 2 = 3).
    ''' </summary>
    Private Enum m_FontStyles
        Regular = FontStyle.Regular
        Bold = FontStyle.Bold
        Italic = FontStyle.Italic
        BoldItalic = FontStyle.Bold Or FontStyle.Italic
    End Enum

#Region "Print or Export Request"
    ''' <summary>
    ''' Handlers receive the operation type chosen for the print or export request.
    ''' </summary>
    Public Delegate Sub PrintOrExportRequestEventHandler(ByVal operationType As modPublicMethods.enuOperationType)
#End Region

    ''' <summary>
    ''' Handlers receive a help page name as a string, the same shape as the page names raised
    ''' through ToolsShowHelp below.
    ''' </summary>
    Public Delegate Sub ToolsShowHelpEventHandler(ByVal strHelpfile As String)

    ''' <summary>
    ''' Applies only m_currentStyle to its preview div, so a single change avoids restyling every
    ''' element; it does nothing until the browser document has loaded or when no style is current.
    ''' </summary>
    Private Sub UpdateSingleStyle()
        If m_bWBStylesIsLoaded = False Then Exit Sub
        Dim element As HtmlElement
        Dim styleName As String
        Dim styleRedColor As Integer
        Dim styleGreenColor As Integer
        Dim styleBlueColor As Integer
        If m_currentStyle IsNot Nothing Then
            Dim styleCSSinTHML As String = ""
            ' The element id is "divStyle" plus the enum member's name, so a Type of CashColumn
            ' targets "divStyleCashColumn".
            styleName = System.Enum.GetName(m_currentStyle.Type.GetType(), m_currentStyle.Type)
            element = wbStyles.Document.GetElementById("divStyle" & styleName)
            If (element IsNot Nothing) AndAlso (element.DomElement IsNot Nothing) Then
                ' Example: Arial at 10 with Bold gives "font-family:Arial; font-size:10pt;
                ' font-weight:bold; " before the colour is added.
                styleCSSinTHML = "font-family:" & m_currentStyle.Font & "; "
                styleCSSinTHML = styleCSSinTHML & "font-size:" & m_currentStyle.FontSize & "pt; "
                If m_currentStyle.Bold Then styleCSSinTHML = styleCSSinTHML & "font-weight:bold; "
                If m_currentStyle.Italic Then styleCSSinTHML = styleCSSinTHML & "font-style:italic; "
                If m_currentStyle.Underline Then styleCSSinTHML = styleCSSinTHML & "text-decoration: underline; "
                ' When both underline and strikeout are set, a second text-decoration rule is
                ' appended; the later rule wins in CSS, so both lines are drawn.
                If m_currentStyle.Strikeout Then styleCSSinTHML = styleCSSinTHML & IIf(m_currentStyle.Underline, "text-decoration: underline line-through; ", "text-decoration: line-through; ")
                Dim colorCSSinTHML As String
                ' On success the three colour variables hold the parts, e.g. 255, 0, 0 gives
                ' "color: rgb(255,0,0);"; on failure the text falls back to black.
                If GetColorCodeToRGB(m_currentStyle.Color, styleRedColor, styleGreenColor, styleBlueColor) Then
                    colorCSSinTHML = "color: rgb(#R,#G,#B);"
                    colorCSSinTHML = colorCSSinTHML.Replace("#R", styleRedColor)
                    colorCSSinTHML = colorCSSinTHML.Replace("#G", styleGreenColor)
                    colorCSSinTHML = colorCSSinTHML.Replace("#B", styleBlueColor)
                Else
                    colorCSSinTHML = "color: black;"
                End If
                styleCSSinTHML = styleCSSinTHML & colorCSSinTHML
                element.Style = styleCSSinTHML
                ' Cash column styling is also copied to divCC1 through divCC4 so all four sample
                ' columns match the edited style.
                If m_currentStyle.Type = m_StyleElements.CashColumn Then
                    element = wbStyles.Document.GetElementById("divCC1")
                    element.Style = styleCSSinTHML
                    element = wbStyles.Document.GetElementById("divCC2")
                    element.Style = styleCSSinTHML
                    element = wbStyles.Document.GetElementById("divCC3")
                    element.Style = styleCSSinTHML
                    element = wbStyles.Document.GetElementById("divCC4")
                    element.Style = styleCSSinTHML
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every preview div from m_colStyles using the same CSS rules as UpdateSingleStyle,
    ''' after UpdateCashColumns has run; styles whose div is not in the document are skipped.
    ''' </summary>
    Private Sub UpdateAllPreviewStyles()
        If m_bWBStylesIsLoaded = False Then Exit Sub
        Dim element As HtmlElement
        Dim styleName As String
        Dim styleRedColor As Integer
        Dim styleGreenColor As Integer
        Dim styleBlueColor As Integer
        Dim styleCSSinTHML As String = ""

        Call UpdateCashColumns()

        For Each style As clsStyle In m_colStyles
            styleName = System.Enum.GetName(style.Type.GetType(), style.Type)
            element = wbStyles.Document.GetElementById("divStyle" & styleName)
            If (element IsNot Nothing) AndAlso (element.DomElement IsNot Nothing) Then
                styleCSSinTHML = "font-family:" & style.Font & "; "
                styleCSSinTHML = styleCSSinTHML & "font-size:" & style.FontSize & "pt; "
                If style.Bold Then styleCSSinTHML = styleCSSinTHML & "font-weight:bold; "
                If style.Italic Then styleCSSinTHML = styleCSSinTHML & "font-style:italic; "
                If style.Underline Then styleCSSinTHML = styleCSSinTHML & "text-decoration: underline; "
                If style.Strikeout Then styleCSSinTHML = styleCSSinTHML & IIf(style.Underline, "text-decoration: underline line-through; ", "text-decoration: line-through; ")
                Dim colorCSSinTHML As String
                If GetColorCodeToRGB(style.Color, styleRedColor, styleGreenColor, styleBlueColor) Then
                    colorCSSinTHML = "color: rgb(#R,#G,#B);"
                    colorCSSinTHML = colorCSSinTHML.Replace("#R", styleRedColor)
                    colorCSSinTHML = colorCSSinTHML.Replace("#G", styleGreenColor)
                    colorCSSinTHML = colorCSSinTHML.Replace("#B", styleBlueColor)
                Else
                    colorCSSinTHML = "color: black;"
                End If
                styleCSSinTHML = styleCSSinTHML & colorCSSinTHML
                element.Style = styleCSSinTHML
                If style.Type = m_StyleElements.CashColumn Then
                    element = wbStyles.Document.GetElementById("divCC1")
                    element.Style = styleCSSinTHML
                    element = wbStyles.Document.GetElementById("divCC2")
                    element.Style = styleCSSinTHML
                    element = wbStyles.Document.GetElementById("divCC3")
                    element.Style = styleCSSinTHML
                    element = wbStyles.Document.GetElementById("divCC4")
                    element.Style = styleCSSinTHML
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets up the section picker and fills the tender summary controls from the specification's
    ''' TenderSummaryXML. With no style sheet or empty XML the document has no root, so the summary
    ''' and notes are switched off.
    ''' </summary>
    Private Sub PopulateTenderSummary()
        ' The section list becomes a plain picker: no checkboxes or icons, sorted by text, which
        ' cmdTSRemove_Click relies on when it re-sorts returned sections.
        UcDocumentView2.lvSections.CheckBoxes = False
        UcDocumentView2.lvSections.SmallImageList = Nothing
        UcDocumentView2.lvSections.HideSelection = True
        UcDocumentView2.lvSections.Sorting = SortOrder.Ascending


        UcDocumentView2.PopulateDocumentView(m_objSpecification)

        Dim objTSItem As clsTenderItem
        Dim xmlTS As New Xml.XmlDocument

        If m_objSpecification.StyleSheet Is Nothing = False Then
            If m_objSpecification.StyleSheet.TenderSummaryXML <> "" Then
                xmlTS.LoadXml(m_objSpecification.StyleSheet.TenderSummaryXML)
            End If
        End If

        Dim xeTenderSummary As Xml.XmlElement = xmlTS.DocumentElement


        If xeTenderSummary IsNot Nothing Then

            Dim strCS As String

            ' VB passes the Checked property through a temporary and writes it back after the
            ' call, so the parsed value lands in the checkbox; TryParse leaves False when the text
            ' does not parse.
            If Boolean.TryParse(xeTenderSummary.GetAttribute("Enabled"), chkTSEnabled.Checked) = False Then chkTSEnabled.Checked = False

            ' An absent or empty CurrencySymbol selects "£", so a summary saved with no symbol
            ' reloads with the default.
            If xeTenderSummary.HasAttribute("CurrencySymbol") Then
                strCS = xeTenderSummary.GetAttribute("CurrencySymbol")
                If strCS <> "" Then
                    cboTSSymbol.SelectedItem = strCS
                Else
                    cboTSSymbol.SelectedItem = "£"
                End If
            Else
                cboTSSymbol.SelectedItem = "£"
            End If
            If xeTenderSummary.HasAttribute("HasTitleOverride") Then
                If Boolean.TryParse(xeTenderSummary.GetAttribute("HasTitleOverride"), chkTSTitleOverride.Checked) = False Then chkTSTitleOverride.Checked = False
                ' TitleOverride text is loaded only when the override flag is True; otherwise the
                ' text box keeps whatever it held.
                If chkTSTitleOverride.Checked Then
                    If xeTenderSummary.HasAttribute("TitleOverride") Then
                        tbTSTitleOverride.Text = xeTenderSummary.GetAttribute("TitleOverride")
                    End If
                End If
            End If
            If xeTenderSummary.HasAttribute("SuppressRevisions") Then
                If Boolean.TryParse(xeTenderSummary.GetAttribute("SuppressRevisions"), chkTSHideRevision.Checked) = False Then chkTSHideRevision.Checked = False
            End If
            ' Child order is kept, so rows appear in the order they were saved; elements other
            ' than TSItem and Notes are ignored.
            For Each xeChild As Xml.XmlElement In xeTenderSummary.ChildNodes
                If xeChild.Name = "TSItem" Then
                    objTSItem = New clsTenderItem(xeChild)
                    If objTSItem.Type = clsTenderItem.enTenderItemType.QUAVOVEX Then
                        Dim bFound As Boolean = False
                        ' Matches by the end of the list text, e.g. Code "X1" and Title "Roof"
                        ' match any section whose text ends with "X1 Roof". The first match is
                        ' stored on the item and removed from the picker so it cannot be added
                        ' twice.
                        For Each li As ListViewItem In UcDocumentView2.lvSections.Items
                            If li.Text.EndsWith(objTSItem.Code & " " & objTSItem.Title) Then
                                objTSItem.QUAVOVEXListViewItem = li
                                UcDocumentView2.lvSections.Items.Remove(li)
                                bFound = True
                                Exit For
                            End If
                        Next
                        ' A saved QUAVOVEX item with no matching section sets the broken flag;
                        ' CreateListViewItem then shows it in red.
                        If bFound = False Then m_bTenderSummaryContainsBrokenQUAVOVEXItems = True
                    End If
                    lvTSItems.Items.Add(CreateListViewItem(objTSItem))
                ElseIf xeChild.Name = "Notes" Then
                    If Boolean.TryParse(xeChild.GetAttribute("Enabled"), chkTSNotes.Checked) = False Then chkTSNotes.Checked = False
                    rtbTSNotes.Text = xeChild.InnerText
                End If
            Next
        Else
            chkTSEnabled.Checked = False
            chkTSNotes.Checked = False
        End If

        ' The checkbox is enabled only after loading, so the control states set by its
        ' CheckedChanged handler follow the loaded value.
        chkTSEnabled.Enabled = True
    End Sub

    ''' <summary>
    ''' Turns a loaded tender item into a summary row through CreateTSItem and stores the item in
    ''' Tag. A type with no matching case leaves a blank row that still carries the item.
    ''' </summary>
    Private Function CreateListViewItem(ByVal objTendSummaryItem As clsTenderItem) As ListViewItem
        Dim liTSItem As ListViewItem = New ListViewItem

        Select Case objTendSummaryItem.Type
            Case clsTenderItem.enTenderItemType.QUAVOVEX
                If objTendSummaryItem.QUAVOVEXListViewItem IsNot Nothing Then
                    ' For a matched section the revision is refreshed from that worksection's
                    ' LastRevisionCode, and an empty code shows as "-". An unmatched item keeps
                    ' the revision it was saved with.
                    Dim strRev As String = m_objSpecification.Groups(objTendSummaryItem.QUAVOVEXListViewItem.Tag.GroupKey).Worksections(objTendSummaryItem.QUAVOVEXListViewItem.Tag.SectionKey).LastRevisionCode
                    If strRev = "" Then strRev = "-"
                    objTendSummaryItem.Revision = strRev
                End If
                liTSItem = CreateTSItem(objTendSummaryItem.Code & " " & objTendSummaryItem.Title, "quavovex", objTendSummaryItem.Revision, objTendSummaryItem.Cost)
                If objTendSummaryItem.QUAVOVEXListViewItem Is Nothing Then liTSItem.ForeColor = Color.Red
            Case clsTenderItem.enTenderItemType.Space
                liTSItem = CreateTSItem("[space]", "", "-")
            Case clsTenderItem.enTenderItemType.User
                liTSItem = CreateTSItem(objTendSummaryItem.Code & " " & objTendSummaryItem.Title, "user", objTendSummaryItem.Revision, objTendSummaryItem.Cost)
        End Select
        liTSItem.Tag = objTendSummaryItem
        Return liTSItem
    End Function

    ''' <summary>
    ''' Enables or disables every tender summary control together. The notes box also needs
    ''' chkTSNotes to be checked, and the picker shows its selection only while the summary is
    ''' enabled.
    ''' </summary>
    Private Sub chkTSEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTSEnabled.CheckedChanged
        If chkTSEnabled.Checked Then
            UcDocumentView2.Enabled = True
            UcDocumentView2.lvSections.HideSelection = False
            lvTSItems.Enabled = True
            cmdTSAdd.Enabled = True
            cmdTSAddCustom.Enabled = True
            cmdTSDown.Enabled = True
            cmdTSUp.Enabled = True
            cmdTSInsertSpace.Enabled = True
            cmdTSEditItem.Enabled = True
            cmdTSDeleteItem.Enabled = True
            cmdTSRemove.Enabled = True
            txtTSCustomItem.Enabled = True
            chkTSNotes.Enabled = True
            rtbTSNotes.Enabled = chkTSNotes.Checked
            chkTSTitleOverride.Enabled = True
            chkTSHideRevision.Enabled = True
            cboTSSymbol.Enabled = True
        Else
            UcDocumentView2.Enabled = False
            UcDocumentView2.lvSections.HideSelection = True
            lvTSItems.Enabled = False
            cmdTSAdd.Enabled = False
            cmdTSAddCustom.Enabled = False
            cmdTSDown.Enabled = False
            cmdTSUp.Enabled = False
            cmdTSInsertSpace.Enabled = False
            cmdTSEditItem.Enabled = False
            cmdTSDeleteItem.Enabled = False
            cmdTSRemove.Enabled = False
            txtTSCustomItem.Enabled = False
            chkTSNotes.Enabled = False
            rtbTSNotes.Enabled = False
            chkTSTitleOverride.Enabled = False
            chkTSHideRevision.Enabled = False
            cboTSSymbol.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Writes the root attributes that PopulateTenderSummary reads back, then one child per row in
    ''' list order, then a Notes element last.
    ''' </summary>
    Private Function GenerateTenderSummaryXML() As Xml.XmlDocument
        Dim xmlTendSumm As New Xml.XmlDocument
        Dim xeItems As Xml.XmlElement
        xmlTendSumm.LoadXml("<TenderSummary/>")
        Dim xeRoot As Xml.XmlElement = xmlTendSumm.DocumentElement
        xeRoot.SetAttribute("Enabled", chkTSEnabled.Checked.ToString)
        ' CStr of a missing selection gives an empty string, which PopulateTenderSummary reloads
        ' as "£".
        xeRoot.SetAttribute("CurrencySymbol", CStr(cboTSSymbol.SelectedItem))
        xeRoot.SetAttribute("HasTitleOverride", chkTSTitleOverride.Checked.ToString)
        xeRoot.SetAttribute("TitleOverride", tbTSTitleOverride.Text)
        xeRoot.SetAttribute("SuppressRevisions", chkTSHideRevision.Checked.ToString)
        Dim bIsThereRevision As Boolean = False
        For Each li As ListViewItem In Me.lvTSItems.Items
            ' Each row's clsTenderItem makes its own element. ImportNode copies it into this
            ' document, because appending a node that belongs to a different XmlDocument throws.
            xeItems = li.Tag.GenerateXML
            xeItems = xmlTendSumm.ImportNode(xeItems, True)
            xeRoot.AppendChild(xeItems)
            ' HasRevisions is True when at least one row has a revision other than "" or "-". For
            ' example, rows with "-", "" and "B" give True, while rows with only "-" give False.
            If li.Tag.Revision <> "" AndAlso li.Tag.Revision <> "-" Then bIsThereRevision = True
        Next
        xeRoot.SetAttribute("HasRevisions", bIsThereRevision.ToString)

        xeItems = xmlTendSumm.CreateElement("Notes")
        xeItems.SetAttribute("Enabled", chkTSNotes.Checked.ToString)
        xeItems.InnerText = rtbTSNotes.Text
        xeRoot.AppendChild(xeItems)

        Return xmlTendSumm
    End Function

    Private Sub chkTSNotes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTSNotes.CheckedChanged
        rtbTSNotes.Enabled = chkTSNotes.Checked
    End Sub

    ''' <summary>
    ''' Entering the box clears the grey placeholder so the user types into an empty black field.
    ''' </summary>
    Private Sub txtTSCustomItem_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTSCustomItem.GotFocus
        txtTSCustomItem.Text = ""
        txtTSCustomItem.ForeColor = Color.Black
    End Sub

    Private Sub txtTSCustomItem_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTSCustomItem.LostFocus
        ' The placeholder is restored unless focus has moved to the add button, so that button's
        ' click can still read the typed text.
        If cmdTSAddCustom.Focused = False Then
            txtTSCustomItem.Text = "Enter a custom item"
            txtTSCustomItem.ForeColor = Color.Silver
        End If
    End Sub

    ''' <summary>
    ''' Adds a user row made from the typed text alone. The placeholder and empty text are rejected,
    ''' so neither can become an item.
    ''' </summary>
    Private Sub cmdTSAddCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTSAddCustom.Click
        If txtTSCustomItem.Text <> "Enter a custom item" AndAlso txtTSCustomItem.Text <> "" Then
            Dim liTSItem As ListViewItem
            liTSItem = CreateTSItem(txtTSCustomItem.Text, "user")
            liTSItem.Tag = New clsTenderItem(txtTSCustomItem.Text)
            ' With a selection the new row goes before the first selected row; otherwise it is
            ' appended at the end.
            If lvTSItems.SelectedItems.Count = 0 Then
                lvTSItems.Items.Add(liTSItem)
            Else
                lvTSItems.Items.Insert(lvTSItems.SelectedItems(0).Index, liTSItem)
            End If

            txtTSCustomItem.Text = "Enter a custom item"
            txtTSCustomItem.ForeColor = Color.Silver

        End If
    End Sub

    ''' <summary>
    ''' Builds a row whose sub-items are, in order, revision "tsRev", source "tsSrc" and cost
    ''' "tsCost"; the edit handler looks these up by name. A "[space]" row returns early with no
    ''' sub-items.
    ''' </summary>
    Private Function CreateTSItem(ByVal strItem As String, ByVal strSrc As String, Optional ByVal strRev As String = "-", Optional ByVal dblCost As Double = 0) As ListViewItem
        Dim liItem As New ListViewItem
        Dim lsCost As ListViewItem.ListViewSubItem
        liItem.Text = strItem
        liItem.Name = "tsItem"
        ' Turned off so each sub-item keeps its own colour, such as the green source text on
        ' QUAVOVEX rows.
        liItem.UseItemStyleForSubItems = False
        If strItem = "[space]" Then 'format space item
            liItem.Font = New Font(liItem.Font, FontStyle.Italic)
            liItem.ForeColor = Color.Silver
            Return liItem
        End If
        Dim lsRev As New ListViewItem.ListViewSubItem
        lsRev.Text = strRev
        lsRev.Name = "tsRev"
        liItem.SubItems.Add(lsRev)

        Dim lsSrc As New ListViewItem.ListViewSubItem
        lsSrc.Text = strSrc
        lsSrc.Name = "tsSrc"
        If strSrc = "quavovex" Then lsSrc.ForeColor = Color.Green
        liItem.SubItems.Add(lsSrc)

        lsCost = New ListViewItem.ListViewSubItem
        Dim strCost As String
        ' A cost of zero shows as blank, so a row with no cost and a row costing 0 look the same.
        If dblCost = 0 Then
            strCost = ""
        Else
            ' Uses the local currency format with the symbol left out, e.g. 1234.5 under en-GB
            ' gives "1,234.50". The printed symbol comes separately from cboTSSymbol.
            strCost = FormatCostWithoutSymbol(dblCost)
        End If
        lsCost.Text = strCost
        lsCost.Name = "tsCost"
        liItem.SubItems.Add(lsCost)

        Return liItem
    End Function

    ''' <summary>
    ''' Double-clicking the section picker adds the selected sections, just as the Add button does.
    ''' </summary>
    Private Sub UcDocumentView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcDocumentView2.DoubleClick
        cmdTSAdd.PerformClick()
    End Sub

    ''' <summary>
    ''' Moves each selected section into the summary as a QUAVOVEX row, inserted before a single
    ''' selected summary row or else appended. The section then leaves the picker.
    ''' </summary>
    Private Sub cmdTSAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTSAdd.Click
        If UcDocumentView2.lvSections.SelectedItems.Count > 0 Then
            Dim liItem As ListViewItem
            Dim strRev As String
            For Each li As ListViewItem In UcDocumentView2.lvSections.SelectedItems
                ' The raw LastRevisionCode, which may be empty, goes to the clsTenderItem; only
                ' the displayed revision is replaced by "-".
                strRev = m_objSpecification.Groups(li.Tag.GroupKey).Worksections(li.Tag.SectionKey).LastRevisionCode
                Dim tendItem As New clsTenderItem(li, strRev)
                If strRev = "" Then strRev = "-"
                liItem = New ListViewItem
                liItem = CreateTSItem(tendItem.Code & " " & tendItem.Title, "quavovex", strRev)
                liItem.Tag = tendItem

                If lvTSItems.SelectedItems.Count = 1 Then
                    lvTSItems.Items.Insert(lvTSItems.SelectedItems(0).Index, liItem)
                Else
                    lvTSItems.Items.Add(liItem)
                End If

                UcDocumentView2.lvSections.Items.Remove(li)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shared by the Remove and Delete buttons and the context menu. Matched QUAVOVEX rows put
    ''' their section back in the picker, which is then re-sorted.
    ''' </summary>
    Private Sub cmdTSRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTSRemove.Click, tsmiTSRemoveItem.Click, cmdTSDeleteItem.Click
        If lvTSItems.SelectedItems.Count > 0 Then
            For Each li As ListViewItem In lvTSItems.SelectedItems
                If li.Tag Is Nothing = False Then
                    Dim objTSItem As clsTenderItem = li.Tag
                    If objTSItem.Type = clsTenderItem.enTenderItemType.QUAVOVEX Then
                        If objTSItem.QUAVOVEXListViewItem IsNot Nothing Then
                            UcDocumentView2.lvSections.Items.Add(objTSItem.QUAVOVEXListViewItem)
                            UcDocumentView2.lvSections.Sort()
                        Else
                            ' For a row with no matching section, the broken flag is recomputed
                            ' from the other rows. If two unmatched rows exist, removing one
                            ' leaves the flag True; removing the last one sets it False.
                            Dim bFound As Boolean = False
                            For Each l As ListViewItem In lvTSItems.Items
                                If l.Tag.Type = clsTenderItem.enTenderItemType.QUAVOVEX Then
                                    If l.Tag.QUAVOVEXListViewItem Is Nothing Then
                                        If l Is li = False Then
                                            bFound = True
                                        End If
                                    End If
                                End If
                            Next
                            m_bTenderSummaryContainsBrokenQUAVOVEXItems = bFound
                        End If
                    End If
                End If
                lvTSItems.Items.Remove(li)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works only on a single selection: the row is taken out and put back one place higher. For
    ''' example, a row at index 3 moves to 2, and a row at index 0 stays put.
    ''' </summary>
    Private Sub cmdTSUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTSUp.Click, tsmiTSMoveUp.Click
        If lvTSItems.SelectedItems.Count = 1 Then
            Dim liItem As ListViewItem = lvTSItems.SelectedItems(0)
            Dim iIndex As Integer = liItem.Index
            If iIndex > 0 Then
                liItem.Remove()
                lvTSItems.Items.Insert(iIndex - 1, liItem)
            End If
        End If
    End Sub

    Private Sub cmdTSDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTSDown.Click, tsmiTSMoveDown.Click
        If lvTSItems.SelectedItems.Count = 1 Then
            Dim liItem As ListViewItem = lvTSItems.SelectedItems(0)
            Dim iIndex As Integer = liItem.Index
            ' The last row cannot move lower, so the move is skipped when the index equals Count -
            ' 1.
            If iIndex <> lvTSItems.Items.Count - 1 Then
                liItem.Remove()
                lvTSItems.Items.Insert(iIndex + 1, liItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets menu items to the selection: with none, only Insert Space is enabled. With one row,
    ''' move, remove and insert are enabled, and edit too unless the row is a space. With several
    ''' rows, only remove is enabled.
    ''' </summary>
    Private Sub cbmnuTenderSummary_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cbmnuTenderSummary.Opening
        tsmiTSMoveUp.Enabled = False
        tsmiTSMoveDown.Enabled = False
        tsmiTSInsertSpace.Enabled = True
        tsmiTSRemoveItem.Enabled = False
        tsmiTSEditItem.Enabled = False
        If lvTSItems.SelectedItems.Count = 1 Then
            tsmiTSMoveUp.Enabled = True
            tsmiTSMoveDown.Enabled = True
            tsmiTSInsertSpace.Enabled = True
            tsmiTSRemoveItem.Enabled = True
            If lvTSItems.SelectedItems.Item(0).Tag.Type <> clsTenderItem.enTenderItemType.Space Then
                tsmiTSEditItem.Enabled = True
            Else
                tsmiTSEditItem.Enabled = False
            End If
        ElseIf lvTSItems.SelectedItems.Count > 1 Then
            tsmiTSInsertSpace.Enabled = False
            tsmiTSRemoveItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Inserts a "[space]" row before the first selected row, or appends it when nothing is
    ''' selected; its Tag is a clsTenderItem made with no arguments.
    ''' </summary>
    Private Sub tsmiTSInsertSpace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiTSInsertSpace.Click, cmdTSInsertSpace.Click
        Dim liTSItem As New ListViewItem
        liTSItem = CreateTSItem("[space]", "")
        liTSItem.Tag = New clsTenderItem
        If lvTSItems.SelectedItems.Count = 0 Then
            lvTSItems.Items.Add(liTSItem)
        Else
            lvTSItems.Items.Insert(lvTSItems.SelectedItems(0).Index, liTSItem)
        End If
    End Sub

    ''' <summary>
    ''' Opens the edit dialog for one non-space row. On OK the row's Tag is replaced by the dialog's
    ''' item, so later XML output uses the edited copy.
    ''' </summary>
    Private Sub tsmiTSEditItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiTSEditItem.Click, cmdTSEditItem.Click
        If (lvTSItems.SelectedItems.Count = 1) Then
            Dim tendsummItem As clsTenderItem = lvTSItems.SelectedItems(0).Tag
            If tendsummItem.Type <> clsTenderItem.enTenderItemType.Space Then
                Dim frmEditTendItem As New frmEditTenderSummaryItem(tendsummItem)
                If frmEditTendItem.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim tenderitem As clsTenderItem = frmEditTendItem.TenderItem
                    lvTSItems.SelectedItems(0).Tag = tenderitem
                    ' Only user rows get their text and revision refreshed; text is "Code Title",
                    ' or just Title when Code is empty. The cost cell is refreshed for every
                    ' edited row.
                    If tenderitem.Type = clsTenderItem.enTenderItemType.User Then
                        If tenderitem.Code <> "" Then
                            lvTSItems.SelectedItems(0).SubItems("tsItem").Text = (tenderitem.Code & " " & tenderitem.Title)
                        Else
                            lvTSItems.SelectedItems(0).SubItems("tsItem").Text = tenderitem.Title
                        End If
                        lvTSItems.SelectedItems(0).SubItems("tsRev").Text = tenderitem.Revision
                    End If
                    Dim strCost As String
                    If tenderitem.Cost = 0 Then
                        strCost = ""
                    Else
                        strCost = FormatCostWithoutSymbol(tenderitem.Cost)
                    End If
                    lvTSItems.SelectedItems(0).SubItems("tsCost").Text = strCost
                End If
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here whatever the result.
                frmEditTendItem.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a summary row edits it through the same handler as the menu item.
    ''' </summary>
    Private Sub lvTSItems_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvTSItems.DoubleClick
        tsmiTSEditItem.PerformClick()
    End Sub

    Private Sub txtTSCustomItem_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtTSCustomItem.PreviewKeyDown
        ' Enter adds the typed text as a custom item. The box is then left empty and black, since
        ' focus stays there for the next entry.
        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Enter Then
            cmdTSAddCustom.PerformClick()
            txtTSCustomItem.Text = ""
            txtTSCustomItem.ForeColor = Color.Black
        End If
    End Sub

    Private Sub llFinancialSummary_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llFinancialSummary.LinkClicked
        ' Outside the Quavovex perspective, help opens from the local help file. Otherwise the
        ' page name is raised to the host through ToolsShowHelp.
        If m_bIsQuavovexPerspective = False Then
            Help.ShowHelp(Me, HelpFileLocation, GetHelpPage(HelpPage.SpecificationPrintingFinancialSummary))
        Else
            RaiseEvent ToolsShowHelp("SpecPrinting_FinancialSummary.htm")
        End If
    End Sub

    ''' <summary>
    ''' Uses the same perspective split as the link above, but opens the document publisher page
    ''' locally or raises the information page name.
    ''' </summary>
    Private Sub llFinancialSummaryMessage_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llFinancialSummaryMessage.LinkClicked
        If m_bIsQuavovexPerspective = False Then
            Help.ShowHelp(Me, HelpFileLocation, GetHelpPage(HelpPage.DocumentPublisherFinancialSummary))
        Else
            RaiseEvent ToolsShowHelp("FinancialSummaryInformation.htm")
        End If
    End Sub

	''' <summary>
	''' Once the notes content grows past a height of 70, a warning is shown, but only while the
	''' user is typing in the box. m_boolTSNotesDSA stays True afterwards, so the warning appears at
	''' most once.
	''' </summary>
	Private Sub rtbTSNotes_ContentsResized(ByVal sender As Object, ByVal e As System.Windows.Forms.ContentsResizedEventArgs) Handles rtbTSNotes.ContentsResized
		If e.NewRectangle.Height > 70 Then
			If rtbTSNotes.Focused AndAlso m_boolTSNotesDSA = False Then
                Dim strMsg As String = "If the supplementary notes are more than 5 lines long the financial summary may not print as expected"
                MessageBox.Show(Me, strMsg, GetProductName(ProductType.Building), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				m_boolTSNotesDSA = True
			End If
		End If
	End Sub

    ''' <summary>
    ''' The override text box can be edited only while the override is ticked, which matches
    ''' PopulateTenderSummary reading TitleOverride only when the flag is True.
    ''' </summary>
    Private Sub chkTSTitleOverride_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTSTitleOverride.CheckedChanged
        If chkTSTitleOverride.Checked Then
            tbTSTitleOverride.Enabled = True
        Else
            tbTSTitleOverride.Enabled = False
        End If
    End Sub
End Class
