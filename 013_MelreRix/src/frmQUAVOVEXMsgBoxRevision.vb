''' <summary>
''' Shows a message box built from a designer layout: the constructor hands every option to
''' InitializeCustom, which fills the heading and message, picks the buttons and icon, adds an
''' optional extra message, up to five links and a don't-show-again box, then removes the space of
''' the unused parts. Layout works by moving each control's Top. The message setters push everything
''' below them down by the growth of their text, and CalculateFormHeight later pulls parts up, using
''' control Tags set earlier to know which sections are in use. Each of the three button clicks
''' closes the dialog with DialogResult.OK and keeps the real answer in QUAVOVEXDialogResult.
''' </summary>
Public Class frmQUAVOVEXMsgBoxRevision

    ''' <summary>
    ''' The answer reported through QUAVOVEXDialogResult; set to Cancel at the end of
    ''' InitializeCustom, then overwritten only by the three button click handlers.
    ''' </summary>
    Private m_DialogResult As DialogResult
    Private m_strHelpLink As String                 'It will be remember when help button is clicked.
    Private m_strCustomYesText As String = ""
    Private m_strCustomNoText As String = ""
    ''' <summary>
    ''' Button part of the style, chosen by SetActionButtonsStyle; SetIconStyle subtracts it from
    ''' the full style to leave only the icon bits.
    ''' </summary>
    Private m_objButtonType As MsgBoxStyle

#Region "Initialize Form"

    ''' <summary>
    ''' InitializeComponent must run first because InitializeCustom reads and moves the designer's
    ''' controls. bShowHelp is passed on by reference, so the caller's variable comes back False.
    ''' </summary>
    Sub New(ByVal strStandardMessage As String, _
            Optional ByVal nMsgBoxStyle As MsgBoxStyle = MsgBoxStyle.OkOnly, _
            Optional ByVal strTitle As String = "", _
            Optional ByVal strExtraMessage As String = "", _
            Optional ByVal arrLinkInfo() As modPublicValues.sttLinkInfo = Nothing, _
            Optional ByVal bDontShowMe As Boolean = False, _
            Optional ByRef bShowHelp As Boolean = False, _
            Optional ByVal strHelpLink As String = "", _
            Optional ByVal strCustomYesText As String = "", _
            Optional ByVal strCustomNoText As String = "", _
            Optional ByVal bCenterInScreen As Boolean = False, _
            Optional ByVal bIsQuavovexPerspective As Boolean = False)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitializeCustom(strStandardMessage, _
                         nMsgBoxStyle, strTitle, _
                         strExtraMessage, arrLinkInfo, _
                         bDontShowMe, bShowHelp, _
                         strHelpLink, strCustomYesText, _
                         strCustomNoText, bCenterInScreen, _
                         bIsQuavovexPerspective)

    End Sub

    ''' <summary>
    ''' The order of steps matters: custom button texts are stored before SetActionButtonsStyle
    ''' reads them, SetActionButtonsStyle sets m_objButtonType before SetIconStyle uses it, and
    ''' CalculateFormHeight runs after all setters because it relies on the Tags and positions they
    ''' leave.
    ''' </summary>
    Private Sub InitializeCustom(ByVal strStandardMessage As String, _
                                 Optional ByVal nMsgBoxStyle As MsgBoxStyle = MsgBoxStyle.OkOnly, _
                                 Optional ByVal strTitle As String = "", _
                                 Optional ByVal strExtraMessage As String = "", _
                                 Optional ByVal arrLinkInfo() As modPublicValues.sttLinkInfo = Nothing, _
                                 Optional ByVal bDontShowMe As Boolean = False, _
                                 Optional ByRef bShowHelp As Boolean = False, _
                                 Optional ByVal strHelpLink As String = "", _
                                 Optional ByVal strCustomYesText As String = "", _
                                 Optional ByVal strCustomNoText As String = "", _
                                 Optional ByVal bCenterInScreen As Boolean = False, _
                                 Optional ByVal bIsQuavovexPerspective As Boolean = False)

        Me.Icon = GetFormIcon()
        ' Tags mark which sections are in use: False or Nothing means unused, and
        ' CalculateFormHeight collapses those. They are reset here so that only the setters below
        ' can mark a section as shown.
        txtExtraMessage.Tag = False
        LinkLabel1.Tag = Nothing
        LinkLabel2.Tag = Nothing
        LinkLabel3.Tag = Nothing
        LinkLabel4.Tag = Nothing
        LinkLabel5.Tag = Nothing
        chkDontShowAgain.Tag = False

        m_strHelpLink = strHelpLink
        m_strCustomYesText = strCustomYesText
        m_strCustomNoText = strCustomNoText

        Dim blnStandardMessageBold As Boolean = False
        ' With an extra message the main text is shown bold; SetStandardMessage applies the bold
        ' font before measuring, so the measured height fits the bold text.
        If strExtraMessage <> "" Then blnStandardMessageBold = True

        'Title
        Me.Text = strTitle

        'Standard Message
        SetStandardMessage(strStandardMessage, blnStandardMessageBold)

        'Action Buttons Style
        SetActionButtonsStyle(nMsgBoxStyle)

        'Icon Style
        SetIconStyle(nMsgBoxStyle)

        'Extra Message
        SetExtraMessage(strExtraMessage)

        'Links
        SetLinksInfo(arrLinkInfo)

        'Don't show me again
        SetDontShowMeAgainVisibility(bDontShowMe)

        'Help Button, It will be hidden
        'because we don't have enough help available
        bShowHelp = False
        ' The help button sits in the button row, so hiding it frees no vertical space and
        ' CalculateFormHeight does not account for it.
        SetHelpButtonVisibility(bShowHelp)

        'Calculate Form Height
        CalculateFormHeight()

        ' This branch centers at once with CenterToScreen, which uses the size already set by
        ' CalculateFormHeight, and switches StartPosition to Manual so that showing the form keeps
        ' that location. When neither flag is set, the designer's StartPosition applies.
        If bIsQuavovexPerspective = True Then
            'Set the form location
            Me.StartPosition = FormStartPosition.Manual
            'Set the form Top-Most
            Me.BringToFront()
            'All QUAVOVEX' form should be shown in the middle of the screen
            Me.CenterToScreen()
        ElseIf bCenterInScreen = True Then
            Me.StartPosition = FormStartPosition.CenterScreen
        End If

        ' Default answer: closing the form any way other than through its buttons leaves Cancel
        ' here.
        m_DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Read this after the form closes. The form's own DialogResult is OK after any button click,
    ''' so only this property tells OK, Yes, No and Cancel apart.
    ''' </summary>
    Public Property QUAVOVEXDialogResult() As DialogResult
        Get
            Return m_DialogResult
        End Get
        Set(ByVal Value As DialogResult)
            m_DialogResult = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the check box directly; the user can only change it when the box was shown with
    ''' bDontShowMe True.
    ''' </summary>
    Public ReadOnly Property DontShowMeAgain() As Boolean
        Get
            Return chkDontShowAgain.Checked
        End Get
    End Property

#End Region

#Region "Initialized form functions"

    ''' <summary>
    ''' Shrinks the form by removing each unused section, top to bottom: the extra message, each
    ''' empty link slot, then the don't-show-again box. For each removed section it moves every
    ''' control below it up by that section's height and adds the same amount to
    ''' FormHeaderTotalHeight, which is taken off the form height at the end. Gaps are measured from
    ''' the current positions, which keep the designer's spacing because the earlier setters moved
    ''' these controls by equal amounts.
    ''' </summary>
    Private Sub CalculateFormHeight()
        Dim ExtraMessageTotalHeight As Integer
        Dim ExtraMessageDontShowMeAgainHeight As Integer
        Dim DontShowMeAgainGap As Integer
        Dim ExtraMessageMoreInfo As Integer
        Dim ExtraMessageLinksGap As Integer        'however, it will be changed in future to adapt to some changes
        Dim FirstLinkGapExtraMessage As Integer
        Dim ExtraMessageFirstLinkHeight As Integer
        ExtraMessageTotalHeight = txtExtraMessage.Height + lblMoreInfo.Height
        ExtraMessageFirstLinkHeight = LinkLabel1.Height
        ExtraMessageDontShowMeAgainHeight = chkDontShowAgain.Height

        'The gap between standard message and extra message
        ExtraMessageMoreInfo = lblMoreInfo.Top - txtMessage.Bottom
        'The gap between the button and last link
        FirstLinkGapExtraMessage = btnYesOK.Top - LinkLabel5.Bottom
        'The gap between dontshow me label and last button
        DontShowMeAgainGap = chkDontShowAgain.Top - btnYesOK.Bottom
        'The gap between links
        ExtraMessageLinksGap = pbLink2.Top - pbLink1.Bottom

        'Total height that will be removed from the form
        Dim FormHeaderTotalHeight As Integer = 0

        ' Each removable block includes its gap: the extra message block is text box plus label
        ' plus the gap below the main message; a link slot is link height plus the spacing between
        ' the first two link icons; the check box is its height plus the gap below the buttons.
        ' For example, a 13 pixel link with a 6 pixel gap gives 19 pixels per empty slot.
        ExtraMessageTotalHeight = ExtraMessageTotalHeight + ExtraMessageMoreInfo
        ExtraMessageDontShowMeAgainHeight = ExtraMessageDontShowMeAgainHeight + DontShowMeAgainGap
        ExtraMessageFirstLinkHeight = ExtraMessageFirstLinkHeight + ExtraMessageLinksGap

        'Checking extra message visibility,.
        If txtExtraMessage.Tag = False Then
            FormHeaderTotalHeight = FormHeaderTotalHeight + ExtraMessageTotalHeight
            LinkLabel1.Top = LinkLabel1.Top - ExtraMessageTotalHeight
            LinkLabel2.Top = LinkLabel2.Top - ExtraMessageTotalHeight
            LinkLabel3.Top = LinkLabel3.Top - ExtraMessageTotalHeight
            LinkLabel4.Top = LinkLabel4.Top - ExtraMessageTotalHeight
            LinkLabel5.Top = LinkLabel5.Top - ExtraMessageTotalHeight
            pbLink1.Top = pbLink1.Top - ExtraMessageTotalHeight
            pbLink2.Top = pbLink2.Top - ExtraMessageTotalHeight
            pbLink3.Top = pbLink3.Top - ExtraMessageTotalHeight
            pbLink4.Top = pbLink4.Top - ExtraMessageTotalHeight
            pbLink5.Top = pbLink5.Top - ExtraMessageTotalHeight
            btnYesOK.Top = btnYesOK.Top - ExtraMessageTotalHeight
            btnNoCancel.Top = btnNoCancel.Top - ExtraMessageTotalHeight
            btnCancel.Top = btnCancel.Top - ExtraMessageTotalHeight
            btnHelp.Top = btnHelp.Top - ExtraMessageTotalHeight
            chkDontShowAgain.Top = chkDontShowAgain.Top - ExtraMessageTotalHeight
        End If

        'Checking first link visibility,.
        If LinkLabel1.Tag Is Nothing Then
            FormHeaderTotalHeight = FormHeaderTotalHeight + ExtraMessageFirstLinkHeight

            LinkLabel2.Top = LinkLabel2.Top - ExtraMessageFirstLinkHeight
            LinkLabel3.Top = LinkLabel3.Top - ExtraMessageFirstLinkHeight
            LinkLabel4.Top = LinkLabel4.Top - ExtraMessageFirstLinkHeight
            LinkLabel5.Top = LinkLabel5.Top - ExtraMessageFirstLinkHeight

            pbLink2.Top = pbLink2.Top - ExtraMessageFirstLinkHeight
            pbLink3.Top = pbLink3.Top - ExtraMessageFirstLinkHeight
            pbLink4.Top = pbLink4.Top - ExtraMessageFirstLinkHeight
            pbLink5.Top = pbLink5.Top - ExtraMessageFirstLinkHeight

            btnYesOK.Top = btnYesOK.Top - ExtraMessageFirstLinkHeight
            btnNoCancel.Top = btnNoCancel.Top - ExtraMessageFirstLinkHeight
            btnCancel.Top = btnCancel.Top - ExtraMessageFirstLinkHeight
            btnHelp.Top = btnHelp.Top - ExtraMessageFirstLinkHeight
            chkDontShowAgain.Top = chkDontShowAgain.Top - ExtraMessageFirstLinkHeight
        End If

        'Checking second link visibility,.
        If LinkLabel2.Tag Is Nothing Then
            FormHeaderTotalHeight = FormHeaderTotalHeight + ExtraMessageFirstLinkHeight

            LinkLabel3.Top = LinkLabel3.Top - ExtraMessageFirstLinkHeight
            LinkLabel4.Top = LinkLabel4.Top - ExtraMessageFirstLinkHeight
            LinkLabel5.Top = LinkLabel5.Top - ExtraMessageFirstLinkHeight

            pbLink3.Top = pbLink3.Top - ExtraMessageFirstLinkHeight
            pbLink4.Top = pbLink4.Top - ExtraMessageFirstLinkHeight
            pbLink5.Top = pbLink5.Top - ExtraMessageFirstLinkHeight

            btnYesOK.Top = btnYesOK.Top - ExtraMessageFirstLinkHeight
            btnNoCancel.Top = btnNoCancel.Top - ExtraMessageFirstLinkHeight
            btnCancel.Top = btnCancel.Top - ExtraMessageFirstLinkHeight
            btnHelp.Top = btnHelp.Top - ExtraMessageFirstLinkHeight
            chkDontShowAgain.Top = chkDontShowAgain.Top - ExtraMessageFirstLinkHeight
        End If

        'Checking third link visibility,.
        If LinkLabel3.Tag Is Nothing Then
            FormHeaderTotalHeight = FormHeaderTotalHeight + ExtraMessageFirstLinkHeight

            LinkLabel4.Top = LinkLabel4.Top - ExtraMessageFirstLinkHeight
            LinkLabel5.Top = LinkLabel5.Top - ExtraMessageFirstLinkHeight

            pbLink4.Top = pbLink4.Top - ExtraMessageFirstLinkHeight
            pbLink5.Top = pbLink5.Top - ExtraMessageFirstLinkHeight

            btnYesOK.Top = btnYesOK.Top - ExtraMessageFirstLinkHeight
            btnNoCancel.Top = btnNoCancel.Top - ExtraMessageFirstLinkHeight
            btnCancel.Top = btnCancel.Top - ExtraMessageFirstLinkHeight
            btnHelp.Top = btnHelp.Top - ExtraMessageFirstLinkHeight
            chkDontShowAgain.Top = chkDontShowAgain.Top - ExtraMessageFirstLinkHeight
        End If

        'Checking fourth link visibility,.
        If LinkLabel4.Tag Is Nothing Then
            FormHeaderTotalHeight = FormHeaderTotalHeight + ExtraMessageFirstLinkHeight

            LinkLabel5.Top = LinkLabel5.Top - ExtraMessageFirstLinkHeight

            pbLink5.Top = pbLink5.Top - ExtraMessageFirstLinkHeight

            btnYesOK.Top = btnYesOK.Top - ExtraMessageFirstLinkHeight
            btnNoCancel.Top = btnNoCancel.Top - ExtraMessageFirstLinkHeight
            btnCancel.Top = btnCancel.Top - ExtraMessageFirstLinkHeight
            btnHelp.Top = btnHelp.Top - ExtraMessageFirstLinkHeight
            chkDontShowAgain.Top = chkDontShowAgain.Top - ExtraMessageFirstLinkHeight
        End If

        'Checking fifth link visibility,.
        If LinkLabel5.Tag Is Nothing Then
            ' When slots 1 and 5 are both empty, the gap between the last link and the buttons is
            ' removed as well. With no links at all and 19 pixel slots, the buttons move up 95
            ' pixels plus that gap.
            If LinkLabel1.Tag Is Nothing Then
                ExtraMessageFirstLinkHeight = ExtraMessageFirstLinkHeight + FirstLinkGapExtraMessage
            End If
            FormHeaderTotalHeight = FormHeaderTotalHeight + ExtraMessageFirstLinkHeight

            btnYesOK.Top = btnYesOK.Top - ExtraMessageFirstLinkHeight
            btnNoCancel.Top = btnNoCancel.Top - ExtraMessageFirstLinkHeight
            btnCancel.Top = btnCancel.Top - ExtraMessageFirstLinkHeight
            btnHelp.Top = btnHelp.Top - ExtraMessageFirstLinkHeight
            chkDontShowAgain.Top = chkDontShowAgain.Top - ExtraMessageFirstLinkHeight
        End If

        'Checking chkDontShowMeAgain visibility
        If chkDontShowAgain.Tag = False Then
            FormHeaderTotalHeight = FormHeaderTotalHeight + ExtraMessageDontShowMeAgainHeight
        End If

        'Adjusting form height
        Me.Height = Me.Height - FormHeaderTotalHeight
    End Sub

    ''' <summary>
    ''' Measures the wrapped height of strText in the control's font at the control's width; a
    ''' layout height of 0 leaves the height unbounded, so the result is the full text height.
    ''' Heights over 200 pixels are capped at 200 and txtMessage gets a vertical scroll bar, e.g.
    ''' text needing 260 pixels returns 200. The Single height is rounded when stored as Integer.
    ''' </summary>
    Private Function GetStandardMessageHeight(ByVal objLabel As TextBox, ByVal strText As String, Optional ByVal valAdjust As Integer = 0) As Integer

        Dim recalculatedHeight As Integer
        Dim charInsideLabel As Integer
        Dim charWasCrossed As Integer
        Dim g As Graphics = objLabel.CreateGraphics()
        Dim labelFont As Font = objLabel.Font
        Dim measureFormat As StringFormat = New StringFormat()
        measureFormat.FormatFlags = StringFormatFlags.LineLimit
        Dim layoutSize As New SizeF(objLabel.Width, 0)
        Dim LabelTotalHeight As New SizeF
        LabelTotalHeight = g.MeasureString(strText, labelFont, layoutSize, measureFormat, charInsideLabel, charWasCrossed)

        recalculatedHeight = LabelTotalHeight.Height
        measureFormat.Dispose()
        g.Dispose()

        If recalculatedHeight > 200 Then
            txtMessage.ScrollBars = ScrollBars.Vertical
            Return 200
        Else
            Return recalculatedHeight
        End If
    End Function

    ''' <summary>
    ''' Label variant of the same measurement, with no 200 pixel cap and no scroll bar change.
    ''' </summary>
    Private Function GetStandardMessageHeight(ByVal objLabel As Label, ByVal strText As String, Optional ByVal valAdjust As Integer = 0) As Integer
        Dim recalculatedHeight As Integer
        Dim charInsideLabel As Integer
        Dim charWasCrossed As Integer
        Dim g As Graphics = objLabel.CreateGraphics()
        Dim labelFont As Font = objLabel.Font
        Dim measureFormat As StringFormat = New StringFormat()
        measureFormat.FormatFlags = StringFormatFlags.LineLimit
        Dim layoutSize As New SizeF(objLabel.Width, 0)
        Dim LabelTotalHeight As New SizeF
        LabelTotalHeight = g.MeasureString(strText, labelFont, layoutSize, measureFormat, charInsideLabel, charWasCrossed)

        recalculatedHeight = LabelTotalHeight.Height
        measureFormat.Dispose()
        g.Dispose()

        Return recalculatedHeight
    End Function

    ''' <summary>
    ''' Splits the message into a heading and a body. Split with the characters of vbNewLine breaks
    ''' at each CR and each LF, and RemoveEmptyEntries drops empty pieces, so blank lines vanish.
    ''' The first piece goes to lblHeading and the rest are rejoined with vbNewLine into txtMessage.
    ''' Example: "Saved" &amp; vbNewLine &amp; vbNewLine &amp; "Restart now?" gives heading "Saved"
    ''' and body "Restart now?" plus a trailing newline. The message needs at least one non-blank
    ''' line because lstArray(0) is read unconditionally.
    ''' </summary>
    Private Sub SetStandardMessage(ByVal strStandardMessage As String, ByVal bBold As Boolean)
        Dim currentHeight As Integer
        Dim incrementWithStandardMessage As Integer        'however, it will be changed in future to adapt to some changes
        Dim i As Integer
        Dim lstArray() As String

        'getting txtMessage height
        currentHeight = txtMessage.Height

        'if some text must be bold, then, that text is shown.
        If bBold = True Then
            Dim fontBold As Font = New Font(txtMessage.Font, FontStyle.Bold)
            txtMessage.Font = fontBold
            fontBold = Nothing
        End If

        lstArray = strStandardMessage.Split(vbNewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
        lblHeading.Text = lstArray(0).ToString
        strStandardMessage = ""
        For i = 1 To lstArray.Length - 1
            strStandardMessage = strStandardMessage + lstArray(i) + vbNewLine
        Next

        'setting txtMessage label text
        txtMessage.Text = strStandardMessage

        'change form height + txtMessage height
        txtMessage.Height = GetStandardMessageHeight(txtMessage, strStandardMessage)
        ' The growth is negative when the measured text is shorter than the designer height;
        ' everything below then moves up and the form shrinks by the same amount.
        incrementWithStandardMessage = txtMessage.Height - currentHeight

        'moving other non-visible objects down.
        'extra message and more label
        lblMoreInfo.Top = lblMoreInfo.Top + incrementWithStandardMessage
        txtExtraMessage.Top = txtExtraMessage.Top + incrementWithStandardMessage

        'links
        LinkLabel1.Top = LinkLabel1.Top + incrementWithStandardMessage
        LinkLabel2.Top = LinkLabel2.Top + incrementWithStandardMessage
        LinkLabel3.Top = LinkLabel3.Top + incrementWithStandardMessage
        LinkLabel4.Top = LinkLabel4.Top + incrementWithStandardMessage
        LinkLabel5.Top = LinkLabel5.Top + incrementWithStandardMessage

        'links pictures
        pbLink1.Top = pbLink1.Top + incrementWithStandardMessage
        pbLink2.Top = pbLink2.Top + incrementWithStandardMessage
        pbLink3.Top = pbLink3.Top + incrementWithStandardMessage
        pbLink4.Top = pbLink4.Top + incrementWithStandardMessage
        pbLink5.Top = pbLink5.Top + incrementWithStandardMessage

        'cmdButtons
        btnYesOK.Top = btnYesOK.Top + incrementWithStandardMessage
        btnNoCancel.Top = btnNoCancel.Top + incrementWithStandardMessage
        btnCancel.Top = btnCancel.Top + incrementWithStandardMessage
        btnHelp.Top = btnHelp.Top + incrementWithStandardMessage

        'Don't show me again check box
        chkDontShowAgain.Top = chkDontShowAgain.Top + incrementWithStandardMessage

        'Increment form height
        Me.Height = Me.Height + incrementWithStandardMessage
    End Sub

    ''' <summary>
    ''' Style bits are tested one after another, so later matches override earlier ones. YesNoCancel
    ''' (3) contains the OkCancel bit (1), so the first test makes btnNoCancel visible and the
    ''' second then adds btnCancel and relabels all three. YesNo (4) shares no bit with 1 or 3 and
    ''' only matches its own test. OkOnly (0) matches none and leaves OK alone.
    ''' </summary>
    Private Sub SetActionButtonsStyle(ByVal nMsgBoxStyle As MsgBoxStyle)
        Dim widthButtons As Integer

        Dim bTwoButtonsEnabled As Boolean = False     'Two button combination
        Dim bThreeButtonsEnabled As Boolean = False   'Three button combination

        btnYesOK.Visible = True
        btnYesOK.Text = "OK"
        Me.AcceptButton = btnYesOK
        m_objButtonType = MsgBoxStyle.OkOnly

        'Ok - Cancel
        If (nMsgBoxStyle And MsgBoxStyle.OkCancel) = MsgBoxStyle.OkCancel Then
            btnNoCancel.Visible = True
            btnNoCancel.Text = "Cancel"
            bTwoButtonsEnabled = True
            m_objButtonType = MsgBoxStyle.OkCancel
        End If

        'Yes - No - Cancel
        If (nMsgBoxStyle And MsgBoxStyle.YesNoCancel) = MsgBoxStyle.YesNoCancel Then
            btnCancel.Visible = True
            btnYesOK.Text = "Yes"
            btnNoCancel.Text = "No"
            btnCancel.Text = "Cancel"
            bTwoButtonsEnabled = False
            bThreeButtonsEnabled = True
            m_objButtonType = MsgBoxStyle.YesNoCancel
        End If

        'Yes - No
        If (nMsgBoxStyle And MsgBoxStyle.YesNo) = MsgBoxStyle.YesNo Then
            btnNoCancel.Visible = True
            btnYesOK.Text = "Yes"
            btnNoCancel.Text = "No"
            bTwoButtonsEnabled = True
            m_objButtonType = MsgBoxStyle.YesNo
        End If

        'Override Yes button title
        If m_strCustomYesText <> "" Then
            btnYesOK.Text = m_strCustomYesText
        End If

        'Override No button title
        If m_strCustomNoText <> "" Then
            btnNoCancel.Text = m_strCustomNoText
        End If

        ' The buttons sit in slots one Cancel width plus 8 pixels apart; with two buttons both
        ' shift right one slot, and with one button OK shifts two. Example: a 75 pixel Cancel
        ' gives 83, so a lone OK moves 166 pixels.
        widthButtons = btnCancel.Width + 8

        If bThreeButtonsEnabled Then

        ElseIf bTwoButtonsEnabled Then
            'Move to the right
            btnNoCancel.Left = btnNoCancel.Left + widthButtons
            btnYesOK.Left = btnYesOK.Left + widthButtons
        Else
            'Move to the right
            widthButtons = widthButtons * 2
            btnYesOK.Left = btnYesOK.Left + widthButtons
        End If

    End Sub

    ''' <summary>
    ''' Subtracting the button value leaves only the icon bits, e.g. YesNo plus Question is 4 + 32 =
    ''' 36, minus 4 gives 32. Exclamation (48) contains the Question (32) and Critical (16) bits, so
    ''' it must be tested before them. Information is shown when no icon bit matches.
    ''' </summary>
    Private Sub SetIconStyle(ByVal nMsgBoxStyle As MsgBoxStyle)
        Dim nOnlyIconStyle As MsgBoxStyle
        nOnlyIconStyle = nMsgBoxStyle - m_objButtonType

        picIcon.Image = SystemIcons.Information.ToBitmap

        If (nOnlyIconStyle And MsgBoxStyle.Information) = MsgBoxStyle.Information Then
            picIcon.Image = SystemIcons.Information.ToBitmap
        ElseIf (nOnlyIconStyle And MsgBoxStyle.Exclamation) = MsgBoxStyle.Exclamation Then
            picIcon.Image = SystemIcons.Exclamation.ToBitmap
        ElseIf (nOnlyIconStyle And MsgBoxStyle.Question) = MsgBoxStyle.Question Then
            picIcon.Image = SystemIcons.Question.ToBitmap
        ElseIf (nOnlyIconStyle And MsgBoxStyle.Critical) = MsgBoxStyle.Critical Then
            picIcon.Image = SystemIcons.Error.ToBitmap
        End If
    End Sub

    ''' <summary>
    ''' With no extra message the controls stay hidden and Tag stays False, so CalculateFormHeight
    ''' removes their space. Otherwise Tag becomes True and the controls below move by the measured
    ''' growth, as SetStandardMessage does for the main text; the height is capped at 200 pixels by
    ''' the same measuring function.
    ''' </summary>
    Private Sub SetExtraMessage(ByVal strExtraMessage As String)
        Dim currentHeight As Integer
        Dim incrementWithExtraMessage As Integer        'however, it will be changed in future to adapt to some changes

        'getting txtMessage height
        currentHeight = txtExtraMessage.Height


        If strExtraMessage = "" Then
            txtExtraMessage.Visible = False
            lblMoreInfo.Visible = False
        Else
            txtExtraMessage.Visible = True
            lblMoreInfo.Visible = True

            txtExtraMessage.Tag = True

            'setting txtMessageextra label text
            txtExtraMessage.Text = strExtraMessage

            'change txtExtraMessage height
            txtExtraMessage.Height = GetStandardMessageHeight(txtExtraMessage, strExtraMessage)
            incrementWithExtraMessage = txtExtraMessage.Height - currentHeight

            'moving other non-visible objects down.
            'links
            LinkLabel1.Top = LinkLabel1.Top + incrementWithExtraMessage
            LinkLabel2.Top = LinkLabel2.Top + incrementWithExtraMessage
            LinkLabel3.Top = LinkLabel3.Top + incrementWithExtraMessage
            LinkLabel4.Top = LinkLabel4.Top + incrementWithExtraMessage
            LinkLabel5.Top = LinkLabel5.Top + incrementWithExtraMessage

            'links pictures
            pbLink1.Top = pbLink1.Top + incrementWithExtraMessage
            pbLink2.Top = pbLink2.Top + incrementWithExtraMessage
            pbLink3.Top = pbLink3.Top + incrementWithExtraMessage
            pbLink4.Top = pbLink4.Top + incrementWithExtraMessage
            pbLink5.Top = pbLink5.Top + incrementWithExtraMessage

            'cmdButtons
            btnYesOK.Top = btnYesOK.Top + incrementWithExtraMessage
            btnNoCancel.Top = btnNoCancel.Top + incrementWithExtraMessage
            btnCancel.Top = btnCancel.Top + incrementWithExtraMessage
            btnHelp.Top = btnHelp.Top + incrementWithExtraMessage

            'Don't show me again check box
            chkDontShowAgain.Top = chkDontShowAgain.Top + incrementWithExtraMessage

            'Increment form height
            Me.Height = Me.Height + incrementWithExtraMessage
        End If
    End Sub

    ''' <summary>
    ''' Fills link slots 1 to 5 from the array in order; entries past the fifth are ignored. An
    ''' entry with empty LinkText leaves its slot hidden with Tag Nothing, and the next entry still
    ''' goes to the next slot, so CalculateFormHeight later closes that gap. Each filled slot keeps
    ''' its whole entry in Tag for the click handler.
    ''' </summary>
    Private Sub SetLinksInfo(ByVal arrLinkInfo() As modPublicValues.sttLinkInfo)

        If arrLinkInfo IsNot Nothing Then
            Dim i As Integer = 1
            ' Any exception stops filling the remaining slots and is not passed on; slots already
            ' filled stay shown.
            Try
                Dim sttLink As modPublicValues.sttLinkInfo
                For Each sttLink In arrLinkInfo
                    Select Case i
                        Case 1
                            ' All the GoTo labels land on the counter increment, so skipping a
                            ' slot still advances i.
                            If sttLink.LinkText = "" Then GoTo Link2
                            LinkLabel1.Visible = True
                            pbLink1.Visible = True
                            LinkLabel1.Tag = sttLink
                            LinkLabel1.Text = sttLink.LinkText
                            LinkLabel1.Links.Item(0).LinkData = sttLink.LinkText
                            LinkLabel1.Links.Add(0, sttLink.LinkText.Length, sttLink.LinkURL)
                        Case 2
                            If sttLink.LinkText = "" Then GoTo Link3
                            LinkLabel2.Visible = True
                            pbLink2.Visible = True
                            LinkLabel2.Tag = sttLink
                            LinkLabel2.Text = sttLink.LinkText
                            LinkLabel2.Links.Item(0).LinkData = sttLink.LinkText
                            LinkLabel2.Links.Add(0, sttLink.LinkText.Length, sttLink.LinkURL)
                        Case 3
                            If sttLink.LinkText = "" Then GoTo Link4
                            LinkLabel3.Visible = True
                            pbLink3.Visible = True
                            LinkLabel3.Tag = sttLink
                            LinkLabel3.Text = sttLink.LinkText
                            LinkLabel3.Links.Item(0).LinkData = sttLink.LinkText
                            LinkLabel3.Links.Add(0, sttLink.LinkText.Length, sttLink.LinkURL)
                        Case 4
                            If sttLink.LinkText = "" Then GoTo Link5
                            LinkLabel4.Visible = True
                            pbLink4.Visible = True
                            LinkLabel4.Tag = sttLink
                            LinkLabel4.Text = sttLink.LinkText
                            LinkLabel4.Links.Item(0).LinkData = sttLink.LinkText
                            LinkLabel4.Links.Add(0, sttLink.LinkText.Length, sttLink.LinkURL)
                        Case 5
                            If sttLink.LinkText <> "" Then
                                LinkLabel5.Visible = True
                                pbLink5.Visible = True
                                LinkLabel5.Tag = sttLink
                                LinkLabel5.Text = sttLink.LinkText
                                LinkLabel5.Links.Item(0).LinkData = sttLink.LinkText
                                LinkLabel5.Links.Add(0, sttLink.LinkText.Length, sttLink.LinkURL)
                            End If
                    End Select
Link2:
Link3:
Link4:
Link5:
                    i += 1
                Next
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Tag records the choice so CalculateFormHeight can drop the box's space when it is hidden.
    ''' </summary>
    Private Sub SetDontShowMeAgainVisibility(ByVal bDontShowMe As Boolean)
        chkDontShowAgain.Visible = bDontShowMe
        chkDontShowAgain.Tag = bDontShowMe
    End Sub

    Private Sub SetHelpButtonVisibility(ByVal bShowHelp As Boolean)
        btnHelp.Visible = bShowHelp
    End Sub

    ''' <summary>
    ''' All five links share this handler. The Tag set by SetLinksInfo decides the action: HelpLink
    ''' opens a help topic, Url goes to LaunchExternalApp with a busy cursor meanwhile,
    ''' WindowsInformationMessageBox shows the link data in an information box, and any other type
    ''' does nothing. A link without Tag falls back to help.
    ''' </summary>
    Private Sub LinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel5.LinkClicked, LinkLabel4.LinkClicked, LinkLabel3.LinkClicked, LinkLabel2.LinkClicked, LinkLabel1.LinkClicked
        Dim objLink As LinkLabel = sender
        Dim objLinkInfo As modPublicValues.sttLinkInfo
        If objLink.GetType Is GetType(LinkLabel) Then
            objLink = sender
            If objLink.Tag IsNot Nothing Then
                objLinkInfo = objLink.Tag
            End If
        End If

        ' Checking Tag here also guards objLinkInfo, which is only assigned when Tag is set.
        If objLink Is Nothing OrElse objLink.Tag Is Nothing Then
            ShowHelp(e.Link.LinkData.ToString)
            Exit Sub
        Else
            Select Case objLinkInfo.LinkType
                Case modPublicValues.LinkTypes.HelpLink
                    ShowHelp(e.Link.LinkData.ToString)
                Case modPublicValues.LinkTypes.Url
                    Me.Cursor = Windows.Forms.Cursors.AppStarting
                    Dim launchError As Exception = Nothing
                    modPublicValues.LaunchExternalApp(e.Link.LinkData.ToString, True, launchError)
                    Me.Cursor = Windows.Forms.Cursors.Default
                Case modPublicValues.LinkTypes.WindowsInformationMessageBox
                    MsgBox(e.Link.LinkData.ToString, MsgBoxStyle.Information, GetProductName(modPublicValues.ProductType.NotDefined))
                Case Else
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Shows the stored help link as text in a plain message box instead of opening help.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        MsgBox("go to : " & m_strHelpLink, MsgBoxStyle.OkOnly)
    End Sub

    ''' <summary>
    ''' Opens the topic strHelpLink in the help file at HelpFileLocation; a failure is shown to the
    ''' user with the exception message instead of being thrown.
    ''' </summary>
    Private Sub ShowHelp(ByVal strHelpLink As String)
        Try
            Help.ShowHelp(Me, HelpFileLocation, strHelpLink)
        Catch ex As Exception
            MsgBox("It was not possible to launch the help." + vbNewLine + vbNewLine + ex.Message, MsgBoxStyle.Information, modPublicValues.GetProductName(modPublicValues.ProductType.NotDefined))
        End Try
    End Sub

    ''' <summary>
    ''' Setting the form's DialogResult closes a modal form; the answer, OK or Yes depending on the
    ''' caption, goes to m_DialogResult.
    ''' </summary>
    Private Sub btnYesOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYesOK.Click
        If btnYesOK.Text = "OK" Then
            m_DialogResult = Windows.Forms.DialogResult.OK
        Else
            m_DialogResult = Windows.Forms.DialogResult.Yes
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Cancel only when the caption is exactly "Cancel"; any other caption, including a custom one,
    ''' yields No.
    ''' </summary>
    Private Sub btnNoCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoCancel.Click
        If btnNoCancel.Text = "Cancel" Then
            m_DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            m_DialogResult = Windows.Forms.DialogResult.No
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Reports Cancel regardless of this button's caption.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_DialogResult = Windows.Forms.DialogResult.Cancel
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

#End Region

End Class
