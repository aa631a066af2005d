' Builds a message dialog from a designer layout that holds every optional row (extra message,
' five link rows, check box) and reshapes it to fit the call. The constructor runs
' InitializeCustom, which fills the text and grows the form by measuring the messages. Along the
' way it records in each optional control's Tag whether that row is used. CalculateFormHeight then
' reads those Tags to close the gaps left by unused rows, so every setter must run before it.
' Clicks record the chosen answer in a private field that callers read after the form closes.
Option Explicit On

#Region "Public Interface"

''' <summary>
''' Message dialog that sizes itself to its content. Callers read the choice from
''' QUAVOVEXDialogResult and the check box from DontShowMeAgain, because every button closes the
''' form with DialogResult.OK.
''' </summary>
Public Class frmQUAVOVEXMsgBox

#Region "Vars"

    ''' <summary>
    ''' Answer reported through QUAVOVEXDialogResult; set to Cancel at construction and overwritten
    ''' only by the three action button handlers.
    ''' </summary>
    Private m_DialogResult As DialogResult

    ''' <summary>
    ''' Shown by the Help button's click handler; nothing else reads it.
    ''' </summary>
    Private m_strHelpLink As String
    ''' <summary>
    ''' Stored before SetActionButtonsStyle runs, which reads these two fields to replace the Yes/OK
    ''' and No/Cancel captions.
    ''' </summary>
    Private m_strCustomYesText As String = ""
    Private m_strCustomNoText As String = ""
    ''' <summary>
    ''' Button group chosen by SetActionButtonsStyle; SetIconStyle subtracts it from the style to
    ''' isolate the icon bits.
    ''' </summary>
    Private m_objButtonType As MsgBoxStyle

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Arguments are passed unchanged to InitializeCustom; bShowHelp is ByRef, so the caller's
    ''' variable is changed by the call.
    ''' </summary>
    Public Sub New(ByVal strStandardMessage As String, _
                   Optional ByVal nMsgBoxStyle As MsgBoxStyle = MsgBoxStyle.OkOnly, _
                   Optional ByVal strTitle As String = "", _
                   Optional ByVal strExtraMessage As String = "", _
                   Optional ByVal arrLinkInfo() As sttLinkInfo = Nothing, _
                   Optional ByVal bDontShowMe As Boolean = False, _
                   Optional ByRef bShowHelp As Boolean = False, _
                   Optional ByVal strHelpLink As String = "", _
                   Optional ByVal strCustomYesText As String = "", _
                   Optional ByVal strCustomNoText As String = "", _
                   Optional ByVal bCenterInScreen As Boolean = False, _
                   Optional ByVal bIsQuavovexPerspective As Boolean = False _
                  )
        MyBase.New()

        ' Designer controls must exist before InitializeCustom moves and resizes them.
        Me.InitializeComponent()

        Me.InitializeCustom(strStandardMessage, _
                            nMsgBoxStyle, _
                            strTitle, _
                            strExtraMessage, _
                            arrLinkInfo, _
                            bDontShowMe, _
                            bShowHelp, _
                            strHelpLink, _
                            strCustomYesText, _
                            strCustomNoText, _
                            bCenterInScreen, _
                            bIsQuavovexPerspective _
                           )

    End Sub

    ''' <summary>
    ''' The order of the setter calls matters: the two message setters shift controls and grow the
    ''' form, the others mark unused rows in Tags, and only then does CalculateFormHeight shrink the
    ''' form.
    ''' </summary>
    Private Sub InitializeCustom(ByVal strStandardMessage As String, _
                                 Optional ByVal nMsgBoxStyle As MsgBoxStyle = MsgBoxStyle.OkOnly, _
                                 Optional ByVal strTitle As String = "", _
                                 Optional ByVal strExtraMessage As String = "", _
                                 Optional ByVal arrLinkInfo() As sttLinkInfo = Nothing, _
                                 Optional ByVal bDontShowMe As Boolean = False, _
                                 Optional ByRef bShowHelp As Boolean = False, _
                                 Optional ByVal strHelpLink As String = "", _
                                 Optional ByVal strCustomYesText As String = "", _
                                 Optional ByVal strCustomNoText As String = "", _
                                 Optional ByVal bCenterInScreen As Boolean = False, _
                                 Optional ByVal bIsQuavovexPerspective As Boolean = False _
                                )
        Dim bExtraMessageIsBold As Boolean

        Me.Icon = GetFormIcon()
        ' Tags start as "unused" markers (False or Nothing); SetExtraMessage, SetLinksInfo and
        ' SetDontShowMeAgainVisibility overwrite them for rows that have content.
        Me.txtExtraMessage.Tag = False
        Me.LinkLabel1.Tag = Nothing
        Me.LinkLabel2.Tag = Nothing
        Me.LinkLabel3.Tag = Nothing
        Me.LinkLabel4.Tag = Nothing
        Me.LinkLabel5.Tag = Nothing
        Me.chkDontShowAgain.Tag = False
        m_strHelpLink = strHelpLink
        m_strCustomYesText = strCustomYesText
        m_strCustomNoText = strCustomNoText

        ' The main message is drawn in bold only when an extra message follows it, setting it
        ' apart from the lighter detail text.
        bExtraMessageIsBold = False
        If strExtraMessage <> "" Then
            bExtraMessageIsBold = True
        End If

        Me.Text = strTitle
        ' Bold is applied before measuring, because a bold font wraps to more lines and changes
        ' the computed height.
        Me.SetStandardMessage(strStandardMessage, bExtraMessageIsBold)
        Me.SetActionButtonsStyle(nMsgBoxStyle)
        ' Must follow SetActionButtonsStyle, which sets m_objButtonType, the value SetIconStyle
        ' subtracts.
        Me.SetIconStyle(nMsgBoxStyle)
        Me.SetExtraMessage(strExtraMessage)
        Me.SetLinksInfo(arrLinkInfo)
        Me.SetDontShowMeAgainVisibility(bDontShowMe)
        ' Because the parameter is ByRef, this sets the caller's variable to False as well, and
        ' the Help button is always hidden.
        bShowHelp = False
        Me.SetHelpButtonVisibility(bShowHelp)

        ' Runs last, after every Tag has been set and both message boxes have been resized, since
        ' it measures the current control positions.
        Call Me.CalculateFormHeight()

        ' This flag overrides bCenterInScreen; when neither is set, the designer's start position
        ' is kept.
        If bIsQuavovexPerspective = True Then
            Me.StartPosition = FormStartPosition.Manual
            Me.BringToFront()
            Me.CenterToScreen()
        Else
            If bCenterInScreen = True Then
                Me.StartPosition = FormStartPosition.CenterScreen
            End If
        End If

        ' Closing the dialog any way other than the three action buttons leaves this Cancel.
        m_DialogResult = DialogResult.Cancel

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Holds the real choice (OK, Yes, No or Cancel), since the form's own DialogResult is always
    ''' OK after a button click.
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
    ''' Read straight from the check box, so it reflects the state at the moment the property is
    ''' read.
    ''' </summary>
    Public ReadOnly Property DontShowMeAgain() As Boolean
        Get
            Return Me.chkDontShowAgain.Checked
        End Get
    End Property

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Shrinks the form by the space of each unused row and moves everything below an unused row up
    ''' by that row's height plus its following gap. For example, with a link label 13 high and a
    ''' 6-pixel gap between link icons, each missing link row removes 19 pixels, so five missing
    ''' rows remove 95 plus the extra gap below.
    ''' </summary>
    Private Sub CalculateFormHeight()
        Dim lngExtraMessageHeight As Integer
        Dim lngDontShowMeAgainHeight As Integer
        Dim lngLinkLabelHeight As Integer
        Dim lngDistanceFromMessageToMoreInfo As Integer
        Dim lngGapBetweenDontShowAndButtonsExtra As Integer
        Dim lngGapBetweenButtonsAndLinkExtra As Integer
        Dim lngGapBetweenLinkAndLink As Integer
        Dim lngTotalHeights As Integer = 0

        ' Extra message block = its text box plus the "more info" label above it, plus the gap
        ' that separates them from the main message.
        lngExtraMessageHeight = Me.txtExtraMessage.Height + Me.lblMoreInfo.Height
        lngDontShowMeAgainHeight = Me.chkDontShowAgain.Height
        lngLinkLabelHeight = Me.LinkLabel1.Height
        ' Gaps are read from the current positions, which already include the shifts made by
        ' SetStandardMessage and SetExtraMessage.
        lngDistanceFromMessageToMoreInfo = (Me.lblMoreInfo.Top - Me.txtMessage.Bottom)
        ' Measured once, before any row is collapsed, so it is the designer's spacing between the
        ' last link row and the buttons.
        lngGapBetweenDontShowAndButtonsExtra = (Me.btnYesOK.Top - Me.LinkLabel5.Bottom)
        ' The check box sits below the buttons, so removing it only shortens the form; no control
        ' needs to move.
        lngGapBetweenButtonsAndLinkExtra = (Me.chkDontShowAgain.Top - Me.btnYesOK.Bottom)
        lngGapBetweenLinkAndLink = (Me.pbLink2.Top - Me.pbLink1.Bottom)

        lngExtraMessageHeight = lngExtraMessageHeight + lngDistanceFromMessageToMoreInfo
        lngDontShowMeAgainHeight = lngDontShowMeAgainHeight + lngGapBetweenButtonsAndLinkExtra
        lngLinkLabelHeight = lngLinkLabelHeight + lngGapBetweenLinkAndLink

        ' Tag is False unless SetExtraMessage received text; the link rows, buttons and check box
        ' then move up by the whole block.
        If Me.txtExtraMessage.Tag = False Then
            lngTotalHeights = lngTotalHeights + lngExtraMessageHeight

            Me.LinkLabel1.Top = Me.LinkLabel1.Top - lngExtraMessageHeight
            Me.LinkLabel2.Top = Me.LinkLabel2.Top - lngExtraMessageHeight
            Me.LinkLabel3.Top = Me.LinkLabel3.Top - lngExtraMessageHeight
            Me.LinkLabel4.Top = Me.LinkLabel4.Top - lngExtraMessageHeight
            Me.LinkLabel5.Top = Me.LinkLabel5.Top - lngExtraMessageHeight
            Me.pbLink1.Top = Me.pbLink1.Top - lngExtraMessageHeight
            Me.pbLink2.Top = Me.pbLink2.Top - lngExtraMessageHeight
            Me.pbLink3.Top = Me.pbLink3.Top - lngExtraMessageHeight
            Me.pbLink4.Top = Me.pbLink4.Top - lngExtraMessageHeight
            Me.pbLink5.Top = Me.pbLink5.Top - lngExtraMessageHeight
            Me.btnYesOK.Top = Me.btnYesOK.Top - lngExtraMessageHeight
            Me.btnNoCancel.Top = Me.btnNoCancel.Top - lngExtraMessageHeight
            Me.btnCancel.Top = Me.btnCancel.Top - lngExtraMessageHeight
            Me.btnHelp.Top = Me.btnHelp.Top - lngExtraMessageHeight
            Me.chkDontShowAgain.Top = Me.chkDontShowAgain.Top - lngExtraMessageHeight
        End If

        ' Each missing link row moves only the rows after it, so a present link 2 slides up into
        ' link 1's empty slot.
        If Me.LinkLabel1.Tag Is Nothing Then
            lngTotalHeights = lngTotalHeights + lngLinkLabelHeight

            Me.LinkLabel2.Top = Me.LinkLabel2.Top - lngLinkLabelHeight
            Me.LinkLabel3.Top = Me.LinkLabel3.Top - lngLinkLabelHeight
            Me.LinkLabel4.Top = Me.LinkLabel4.Top - lngLinkLabelHeight
            Me.LinkLabel5.Top = Me.LinkLabel5.Top - lngLinkLabelHeight
            Me.pbLink2.Top = Me.pbLink2.Top - lngLinkLabelHeight
            Me.pbLink3.Top = Me.pbLink3.Top - lngLinkLabelHeight
            Me.pbLink4.Top = Me.pbLink4.Top - lngLinkLabelHeight
            Me.pbLink5.Top = Me.pbLink5.Top - lngLinkLabelHeight
            Me.btnYesOK.Top = Me.btnYesOK.Top - lngLinkLabelHeight
            Me.btnNoCancel.Top = Me.btnNoCancel.Top - lngLinkLabelHeight
            Me.btnCancel.Top = Me.btnCancel.Top - lngLinkLabelHeight
            Me.btnHelp.Top = Me.btnHelp.Top - lngLinkLabelHeight
            Me.chkDontShowAgain.Top = Me.chkDontShowAgain.Top - lngLinkLabelHeight
        End If

        If Me.LinkLabel2.Tag Is Nothing Then
            lngTotalHeights = lngTotalHeights + lngLinkLabelHeight

            Me.LinkLabel3.Top = Me.LinkLabel3.Top - lngLinkLabelHeight
            Me.LinkLabel4.Top = Me.LinkLabel4.Top - lngLinkLabelHeight
            Me.LinkLabel5.Top = Me.LinkLabel5.Top - lngLinkLabelHeight
            Me.pbLink3.Top = Me.pbLink3.Top - lngLinkLabelHeight
            Me.pbLink4.Top = Me.pbLink4.Top - lngLinkLabelHeight
            Me.pbLink5.Top = Me.pbLink5.Top - lngLinkLabelHeight
            Me.btnYesOK.Top = Me.btnYesOK.Top - lngLinkLabelHeight
            Me.btnNoCancel.Top = Me.btnNoCancel.Top - lngLinkLabelHeight
            Me.btnCancel.Top = Me.btnCancel.Top - lngLinkLabelHeight
            Me.btnHelp.Top = Me.btnHelp.Top - lngLinkLabelHeight
            Me.chkDontShowAgain.Top = Me.chkDontShowAgain.Top - lngLinkLabelHeight
        End If

        If Me.LinkLabel3.Tag Is Nothing Then
            lngTotalHeights = lngTotalHeights + lngLinkLabelHeight

            Me.LinkLabel4.Top = Me.LinkLabel4.Top - lngLinkLabelHeight
            Me.LinkLabel5.Top = Me.LinkLabel5.Top - lngLinkLabelHeight
            Me.pbLink4.Top = Me.pbLink4.Top - lngLinkLabelHeight
            Me.pbLink5.Top = Me.pbLink5.Top - lngLinkLabelHeight
            Me.btnYesOK.Top = Me.btnYesOK.Top - lngLinkLabelHeight
            Me.btnNoCancel.Top = Me.btnNoCancel.Top - lngLinkLabelHeight
            Me.btnCancel.Top = Me.btnCancel.Top - lngLinkLabelHeight
            Me.btnHelp.Top = Me.btnHelp.Top - lngLinkLabelHeight
            Me.chkDontShowAgain.Top = Me.chkDontShowAgain.Top - lngLinkLabelHeight
        End If

        If Me.LinkLabel4.Tag Is Nothing Then
            lngTotalHeights = lngTotalHeights + lngLinkLabelHeight

            Me.LinkLabel5.Top = Me.LinkLabel5.Top - lngLinkLabelHeight
            Me.pbLink5.Top = Me.pbLink5.Top - lngLinkLabelHeight
            Me.btnYesOK.Top = Me.btnYesOK.Top - lngLinkLabelHeight
            Me.btnNoCancel.Top = Me.btnNoCancel.Top - lngLinkLabelHeight
            Me.btnCancel.Top = Me.btnCancel.Top - lngLinkLabelHeight
            Me.btnHelp.Top = Me.btnHelp.Top - lngLinkLabelHeight
            Me.chkDontShowAgain.Top = Me.chkDontShowAgain.Top - lngLinkLabelHeight
        End If

        ' Last link row: only the buttons and check box lie below it.
        If Me.LinkLabel5.Tag Is Nothing Then
            If Me.LinkLabel1.Tag Is Nothing Then
                ' When the first and last link rows are both missing, the spacing between the link
                ' area and the buttons is removed too. For example, if the rows are 19 pixels and
                ' that gap is 10, this row removes 29 pixels instead of 19.
                lngLinkLabelHeight = lngLinkLabelHeight + lngGapBetweenDontShowAndButtonsExtra
            End If
            lngTotalHeights = lngTotalHeights + lngLinkLabelHeight

            Me.btnYesOK.Top = Me.btnYesOK.Top - lngLinkLabelHeight
            Me.btnNoCancel.Top = Me.btnNoCancel.Top - lngLinkLabelHeight
            Me.btnCancel.Top = Me.btnCancel.Top - lngLinkLabelHeight
            Me.btnHelp.Top = Me.btnHelp.Top - lngLinkLabelHeight
            Me.chkDontShowAgain.Top = Me.chkDontShowAgain.Top - lngLinkLabelHeight
        End If

        ' Compares the Tag set from bDontShowMe; when the box is hidden, its height plus its gap
        ' above is cut from the bottom.
        If Me.chkDontShowAgain.Tag = False Then
            lngTotalHeights = lngTotalHeights + lngDontShowMeAgainHeight
        End If

        ' Sum of every removed strip; zero when every optional row is used.
        Me.Height = Me.Height - lngTotalHeights
    End Sub

    ''' <summary>
    ''' Returns the height the text needs when wrapped to the label's current width, using the
    ''' label's font.
    ''' </summary>
    Private Function GetStandardMessageHeight(ByVal objLabel As Label, _
                                              ByVal strText As String, _
                                              Optional ByVal valAdjust As Integer = 0 _
                                             ) As Integer
        Dim objSize As New SizeF
        Dim lngHeight As Integer
        Dim intLinesFilled As Integer
        Dim lngCharsFilled As Integer
        Dim objFont As Font
        Dim objGraphics As Graphics
        Dim objStrFormat As StringFormat

        ' A Graphics object for the label is used so the measurement matches how the label
        ' renders; both it and the StringFormat are disposed before returning.
        objGraphics = objLabel.CreateGraphics()
        objFont = objLabel.Font
        objStrFormat = New StringFormat()
        ' The layout size below has height 0, so only the width constrains wrapping and the height
        ' grows with the number of lines.
        objStrFormat.FormatFlags = StringFormatFlags.LineLimit

        ' Compute for the Height.
        objSize = objGraphics.MeasureString(strText, objFont, New SizeF(CSng(objLabel.Width), CSng(0)), objStrFormat, intLinesFilled, lngCharsFilled)

        'Get the height
        lngHeight = CInt(objSize.Height)

        objStrFormat.Dispose()
        objGraphics.Dispose()

        Return lngHeight
    End Function

    ''' <summary>
    ''' Resizes the main message box to its text and shifts every control below it by the
    ''' difference. For example, if the box was 13 high and the text needs 39, everything moves down
    ''' 26 and the form grows by 26. Shorter text gives a negative difference and shrinks the form.
    ''' </summary>
    Private Sub SetStandardMessage(ByVal strStandardMessage As String, _
                                   ByVal bBold As Boolean _
                                  )
        Dim lngOldHeight As Integer
        Dim lngAdjust As Integer
        Dim lngAdjustedHeight As Integer
        Dim Font As Font

        lngOldHeight = txtMessage.Height

        ' If Bold
        If bBold = True Then
            Font = New Font(txtMessage.Font, FontStyle.Bold)
            txtMessage.Font = Font
            Font = Nothing
        End If

        ' Set Message
        txtMessage.Text = strStandardMessage

        ' Get adjusted Height
        txtMessage.Height = Me.GetStandardMessageHeight(txtMessage, strStandardMessage)
        ' Read back from the control rather than using the measured value directly, so the shift
        ' uses the height the label actually accepted.
        lngAdjustedHeight = txtMessage.Height

        ' Get the variation
        lngAdjust = lngAdjustedHeight - lngOldHeight

        ' Adjust Vertical Top Placements
        Me.lblMoreInfo.Top = Me.lblMoreInfo.Top + lngAdjust
        Me.txtExtraMessage.Top = Me.txtExtraMessage.Top + lngAdjust
        Me.LinkLabel1.Top = Me.LinkLabel1.Top + lngAdjust
        Me.LinkLabel2.Top = Me.LinkLabel2.Top + lngAdjust
        Me.LinkLabel3.Top = Me.LinkLabel3.Top + lngAdjust
        Me.LinkLabel4.Top = Me.LinkLabel4.Top + lngAdjust
        Me.LinkLabel5.Top = Me.LinkLabel5.Top + lngAdjust
        Me.pbLink1.Top = Me.pbLink1.Top + lngAdjust
        Me.pbLink2.Top = Me.pbLink2.Top + lngAdjust
        Me.pbLink3.Top = Me.pbLink3.Top + lngAdjust
        Me.pbLink4.Top = Me.pbLink4.Top + lngAdjust
        Me.pbLink5.Top = Me.pbLink5.Top + lngAdjust
        Me.btnYesOK.Top = Me.btnYesOK.Top + lngAdjust
        Me.btnNoCancel.Top = Me.btnNoCancel.Top + lngAdjust
        Me.btnCancel.Top = Me.btnCancel.Top + lngAdjust
        Me.btnHelp.Top = Me.btnHelp.Top + lngAdjust
        Me.chkDontShowAgain.Top = Me.chkDontShowAgain.Top + lngAdjust

        ' Change Form's Height
        Me.Height = Me.Height + lngAdjust
    End Sub

    ''' <summary>
    ''' Turns the style's button bits into visible buttons and captions, using the framework's
    ''' values OkCancel=1, YesNoCancel=3 and YesNo=4. For example, YesNoCancel (3) passes both the
    ''' first test (3 And 1) and the second test, giving three buttons. YesNo plus Question (36)
    ''' passes only the YesNo test.
    ''' </summary>
    Private Sub SetActionButtonsStyle(ByVal nMsgBoxStyle As MsgBoxStyle)
        Dim lngButtonsWidth As Integer
        Dim bOnlyOneActionButton As Boolean = False
        Dim bThreeActionButtons As Boolean = False

        ' Show Yes/OK Button (Mandatory by default)
        Me.btnYesOK.Visible = True
        ' OK is the baseline caption; the Yes/No branches below replace it, and btnYesOK_Click
        ' compares against this exact text.
        Me.btnYesOK.Text = "OK"
        Me.AcceptButton = Me.btnYesOK
        m_objButtonType = MsgBoxStyle.OkOnly

        ' If Cancel is present
        If (nMsgBoxStyle And MsgBoxStyle.OkCancel) = MsgBoxStyle.OkCancel Then
            Me.btnNoCancel.Visible = True
            Me.btnNoCancel.Text = "Cancel"
            ' This flag means one extra button beside Yes/OK, i.e. two in total; the YesNoCancel
            ' branch resets it to False.
            bOnlyOneActionButton = True
            m_objButtonType = MsgBoxStyle.OkCancel
        End If

        ' If Yes/No/Cancel is present
        If (nMsgBoxStyle And MsgBoxStyle.YesNoCancel) = MsgBoxStyle.YesNoCancel Then
            ' Reached only after the OkCancel branch has already made btnNoCancel visible, since 3
            ' includes bit 1.
            Me.btnCancel.Visible = True
            Me.btnYesOK.Text = "Yes"
            Me.btnNoCancel.Text = "No"
            Me.btnCancel.Text = "Cancel"
            bOnlyOneActionButton = False
            bThreeActionButtons = True
            m_objButtonType = MsgBoxStyle.YesNoCancel
        End If

        ' If No is present
        If (nMsgBoxStyle And MsgBoxStyle.YesNo) = MsgBoxStyle.YesNo Then
            Me.btnNoCancel.Visible = True
            Me.btnYesOK.Text = "Yes"
            Me.btnNoCancel.Text = "No"
            bOnlyOneActionButton = True
            m_objButtonType = MsgBoxStyle.YesNo
        End If

        ' If CUSTOM labels
        If m_strCustomYesText <> "" Then Me.btnYesOK.Text = m_strCustomYesText
        ' Custom captions change what the click handlers record, because they compare against "OK"
        ' and "Cancel". A custom Yes caption makes that button report Yes instead of OK.
        If m_strCustomNoText <> "" Then Me.btnNoCancel.Text = m_strCustomNoText


        ' Normalize position (Width of Yes/No/Cancel Buttons)
        lngButtonsWidth = Me.btnCancel.Width + 8

        ' The designer places three button slots; with three buttons they already fill them.
        If bThreeActionButtons = True Then
            'nothing at this moment
        Else
            If bOnlyOneActionButton = True Then
                ' Two buttons shift right by one slot (Cancel width plus an 8-pixel spacing). For
                ' example, a 75-wide button gives a shift of 83.
                Me.btnNoCancel.Left = Me.btnNoCancel.Left + lngButtonsWidth
                Me.btnYesOK.Left = Me.btnYesOK.Left + lngButtonsWidth
            Else
                ' A lone OK button shifts right two slots, 166 pixels in the 75-wide example, so
                ' it ends where the last button would be.
                lngButtonsWidth = lngButtonsWidth * 2
                Me.btnYesOK.Left = Me.btnYesOK.Left + lngButtonsWidth
            End If
        End If
    End Sub

    ''' <summary>
    ''' Subtracting the button group leaves only the icon bits. For example, YesNo plus Question is
    ''' 36; minus YesNo (4) leaves 32, which picks the question icon.
    ''' </summary>
    Private Sub SetIconStyle(ByVal nMsgBoxStyle As MsgBoxStyle)
        ' Obtain the only style of the Icon
        Dim nOnlyIconStyle As MsgBoxStyle = CType(nMsgBoxStyle - m_objButtonType, MsgBoxStyle)

        ' Default used when no icon bits are set, e.g. a plain OkOnly style.
        Me.picIcon.Image = SystemIcons.Information.ToBitmap()
        ' Get the Image Icon
        If (nOnlyIconStyle And MsgBoxStyle.Information) = MsgBoxStyle.Information Then
            Me.picIcon.Image = SystemIcons.Information.ToBitmap()
        ElseIf (nOnlyIconStyle And MsgBoxStyle.Exclamation) = MsgBoxStyle.Exclamation Then
            Me.picIcon.Image = SystemIcons.Exclamation.ToBitmap()
        ElseIf (nOnlyIconStyle And MsgBoxStyle.Question) = MsgBoxStyle.Question Then
            Me.picIcon.Image = SystemIcons.Question.ToBitmap()
        ElseIf (nOnlyIconStyle And MsgBoxStyle.Critical) = MsgBoxStyle.Critical Then
            Me.picIcon.Image = SystemIcons.Error.ToBitmap()
        End If
    End Sub

    ''' <summary>
    ''' Same grow-and-shift approach as SetStandardMessage, but only for a non-empty extra message.
    ''' An empty one leaves its designer height in place, and CalculateFormHeight removes that space
    ''' later.
    ''' </summary>
    Private Sub SetExtraMessage(ByVal strExtraMessage As String)
        Dim lngOldHeight As Integer
        Dim lngAdjust As Integer
        Dim lngAjustedHeight As Integer

        lngOldHeight = Me.txtExtraMessage.Height

        'If there is no extra message
        If strExtraMessage = "" Then
            ' Tag stays False here, which is what CalculateFormHeight checks to collapse the
            ' block.
            Me.txtExtraMessage.Visible = False
            Me.lblMoreInfo.Visible = False
        Else
            Me.txtExtraMessage.Visible = True
            Me.lblMoreInfo.Visible = True

            ' SEt the tag as True
            Me.txtExtraMessage.Tag = True

            ' Insert Extra Message
            Me.txtExtraMessage.Text = strExtraMessage

            ' Ajust the Height of the Extra Message Box
            Me.txtExtraMessage.Height = Me.GetStandardMessageHeight(Me.txtExtraMessage, strExtraMessage)
            ' Difference between measured and designer height moves the link rows, buttons and
            ' check box, and resizes the form.
            lngAjustedHeight = Me.txtExtraMessage.Height

            ' Get the variation 
            lngAdjust = lngAjustedHeight - lngOldHeight

            ' Adjust Vertical Top Placements
            Me.LinkLabel1.Top = Me.LinkLabel1.Top + lngAdjust
            Me.LinkLabel2.Top = Me.LinkLabel2.Top + lngAdjust
            Me.LinkLabel3.Top = Me.LinkLabel3.Top + lngAdjust
            Me.LinkLabel4.Top = Me.LinkLabel4.Top + lngAdjust
            Me.LinkLabel5.Top = Me.LinkLabel5.Top + lngAdjust
            Me.pbLink1.Top = Me.pbLink1.Top + lngAdjust
            Me.pbLink2.Top = Me.pbLink2.Top + lngAdjust
            Me.pbLink3.Top = Me.pbLink3.Top + lngAdjust
            Me.pbLink4.Top = Me.pbLink4.Top + lngAdjust
            Me.pbLink5.Top = Me.pbLink5.Top + lngAdjust
            Me.btnYesOK.Top = Me.btnYesOK.Top + lngAdjust
            Me.btnNoCancel.Top = Me.btnNoCancel.Top + lngAdjust
            Me.btnCancel.Top = Me.btnCancel.Top + lngAdjust
            Me.btnHelp.Top = Me.btnHelp.Top + lngAdjust
            Me.chkDontShowAgain.Top = Me.chkDontShowAgain.Top + lngAdjust

            ' Change Form's Height
            Me.Height = Me.Height + lngAdjust
        End If
    End Sub

    ''' <summary>
    ''' Maps the array by position onto the five link rows: element 1 to row 1, and so on. Elements
    ''' past the fifth are ignored.
    ''' </summary>
    Private Sub SetLinksInfo(ByVal arrLinkInfo() As sttLinkInfo)
        Dim lngCount As Integer = 1
        Dim objLinkInfo As sttLinkInfo

        Try
            ' A Nothing array leaves all five Tags as Nothing, so every link row is collapsed.
            If Not arrLinkInfo Is Nothing Then
                For Each objLinkInfo In arrLinkInfo
                    Select Case lngCount
                        Case 1
                            ' An entry with empty text keeps its row hidden with a Nothing Tag.
                            ' Its slot is still consumed, and the row is collapsed later.
                            If objLinkInfo.LinkText = "" Then
                                ' nothing
                            Else
                                Me.LinkLabel1.Visible = True
                                Me.pbLink1.Visible = True
                                ' The stored sttLinkInfo both marks the row as used for
                                ' CalculateFormHeight and supplies the link type to the click
                                ' handler.
                                Me.LinkLabel1.Tag = objLinkInfo
                                Me.LinkLabel1.Text = objLinkInfo.LinkText
                                Me.LinkLabel1.Links(0).LinkData = objLinkInfo.LinkText
                                ' The added link spans the whole caption and carries the entry's
                                ' LinkURL as its data.
                                Me.LinkLabel1.Links.Add(0, objLinkInfo.LinkText.Length, objLinkInfo.LinkURL)
                            End If
                        Case 2
                            If objLinkInfo.LinkText = "" Then
                                ' nothing
                            Else
                                Me.LinkLabel2.Visible = True
                                Me.pbLink2.Visible = True
                                Me.LinkLabel2.Tag = objLinkInfo
                                Me.LinkLabel2.Text = objLinkInfo.LinkText
                                Me.LinkLabel2.Links(0).LinkData = objLinkInfo.LinkText
                                Me.LinkLabel2.Links.Add(0, objLinkInfo.LinkText.Length, objLinkInfo.LinkURL)
                            End If
                        Case 3
                            If objLinkInfo.LinkText = "" Then
                                ' nothing
                            Else
                                Me.LinkLabel3.Visible = True
                                Me.pbLink3.Visible = True
                                Me.LinkLabel3.Tag = objLinkInfo
                                Me.LinkLabel3.Text = objLinkInfo.LinkText
                                Me.LinkLabel3.Links(0).LinkData = objLinkInfo.LinkText
                                Me.LinkLabel3.Links.Add(0, objLinkInfo.LinkText.Length, objLinkInfo.LinkURL)
                            End If
                        Case 4
                            If objLinkInfo.LinkText = "" Then
                                ' nothing
                            Else
                                Me.LinkLabel4.Visible = True
                                Me.pbLink4.Visible = True
                                Me.LinkLabel4.Tag = objLinkInfo
                                Me.LinkLabel4.Text = objLinkInfo.LinkText
                                Me.LinkLabel4.Links(0).LinkData = objLinkInfo.LinkText
                                Me.LinkLabel4.Links.Add(0, objLinkInfo.LinkText.Length, objLinkInfo.LinkURL)
                            End If
                        Case 5
                            If objLinkInfo.LinkText = "" Then
                                ' nothing
                            Else
                                Me.LinkLabel5.Visible = True
                                Me.pbLink5.Visible = True
                                Me.LinkLabel5.Tag = objLinkInfo
                                Me.LinkLabel5.Text = objLinkInfo.LinkText
                                Me.LinkLabel5.Links(0).LinkData = objLinkInfo.LinkText
                                Me.LinkLabel5.Links.Add(0, objLinkInfo.LinkText.Length, objLinkInfo.LinkURL)
                            End If
                        Case Else
                            ' Do nothing
                    End Select
                    ' Counts every element, including skipped empty ones, so positions stay
                    ' aligned with row numbers.
                    lngCount = lngCount + 1
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Tag mirrors the visibility so CalculateFormHeight can tell whether to remove the check box
    ''' space.
    ''' </summary>
    Private Sub SetDontShowMeAgainVisibility(ByVal bDontShowMe As Boolean)
        Me.chkDontShowAgain.Visible = bDontShowMe
        Me.chkDontShowAgain.Tag = bDontShowMe
    End Sub

    Private Sub SetHelpButtonVisibility(ByVal bShowHelp As Boolean)
        Me.btnHelp.Visible = bShowHelp
    End Sub

#End Region

#Region "Form Controls Events"

    ''' <summary>
    ''' One handler serves all five link labels; the clicked link's LinkData is passed to help, a
    ''' browser launch or a plain message box depending on the stored link type.
    ''' </summary>
    Private Sub LinkLabel_LinkClicked(ByVal sender As System.Object, _
                                      ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs _
                                     ) Handles LinkLabel1.LinkClicked, _
                                               LinkLabel2.LinkClicked, _
                                               LinkLabel3.LinkClicked, _
                                               LinkLabel4.LinkClicked, _
                                               LinkLabel5.LinkClicked
        Dim objLink As LinkLabel
        Dim objLinkInfo As sttLinkInfo

        objLink = CType(sender, LinkLabel)
        If objLink.GetType Is GetType(LinkLabel) Then
            objLink = CType(sender, LinkLabel)
            If objLink.Tag Is Nothing Then
                ' nothing
            Else
                ' The Tag holds the sttLinkInfo placed by SetLinksInfo, whose LinkType selects the
                ' action below.
                objLinkInfo = CType(objLink.Tag, sttLinkInfo)
            End If
        End If

        If objLink Is Nothing Then
            Call ShowHelp(e.Link.LinkData.ToString())
        ElseIf objLink.Tag Is Nothing Then
            Call ShowHelp(e.Link.LinkData.ToString())
        Else
            Select Case objLinkInfo.LinkType
                Case LinkTypes.HelpLink
                    Call ShowHelp(e.Link.LinkData.ToString())
                Case LinkTypes.Url
                    ' Shows the busy cursor while the external application is being started, then
                    ' restores it.
                    Me.Cursor = Cursors.AppStarting
                    Call LaunchExternalApp(e.Link.LinkData.ToString(), True)
                    Me.Cursor = Cursors.Default
                Case LinkTypes.WindowsInformationMessageBox
                    ' Shows the link data itself as the message text, titled with the product
                    ' name.
                    MsgBox(e.Link.LinkData.ToString(), MsgBoxStyle.Information, GetProductName(ProductType.NotDefined))
                Case Else
                    ' Do nothing
            End Select
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs _
                             ) Handles btnHelp.Click
        ' Displays the stored help link in a plain message box.
        MsgBox("go to : " & m_strHelpLink)
    End Sub

    ''' <summary>
    ''' Opens the help file at HelpFileLocation with the given string as its keyword; any failure is
    ''' reported in an information box instead of being thrown to the caller.
    ''' </summary>
    Private Sub ShowHelp(ByVal strHelpLink As String)
        Try
            Help.ShowHelp(Me, HelpFileLocation, strHelpLink)
        Catch ex As Exception
            MsgBox("It was not possible to launch the help." & vbNewLine & _
                   vbNewLine & _
                   ex.Message, _
                   MsgBoxStyle.Information, _
                   GetProductName(ProductType.NotDefined) _
                  )
        End Try
    End Sub

    ''' <summary>
    ''' Records OK or Yes depending on the current caption, then closes the dialog.
    ''' </summary>
    Private Sub btnYesOK_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs _
                              ) Handles btnYesOK.Click
        ' Exact text match, so a custom Yes caption records Yes even in an OK-only dialog.
        If btnYesOK.Text = "OK" Then
            m_DialogResult = DialogResult.OK
        Else
            m_DialogResult = DialogResult.Yes
        End If

        ' The form's own result is always OK here; callers must read QUAVOVEXDialogResult for the
        ' real choice.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnNoCancel_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs _
                                 ) Handles btnNoCancel.Click
        ' Reports Cancel only for the exact caption "Cancel"; the "No" caption or any custom text
        ' records No.
        If btnNoCancel.Text = "Cancel" Then
            m_DialogResult = DialogResult.Cancel
        Else
            m_DialogResult = DialogResult.No
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs _
                               ) Handles btnCancel.Click
        ' The third button exists only in Yes/No/Cancel mode and always means Cancel, whatever the
        ' style.
        m_DialogResult = DialogResult.Cancel

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

#End Region

End Class

#End Region
