''' <summary>
''' A message dialog shown through QUAVOVEXMsgBox. The designer lays the form out at full size with
''' every part present, and InitializeCustom then moves controls up and shrinks the form for the
''' parts not in use.
''' </summary>
Public Class frmQUAVOVEXMsgBox

    ''' <summary>
    ''' Holds the button the user actually chose; every button closes the form with OK, so this
    ''' field, not Form.DialogResult, carries Yes, No, OK or Cancel back to the caller.
    ''' </summary>
    Dim m_DialogResult As DialogResult
    Dim m_strHelpLink As String
    Dim m_strCustomYesText As String = ""
    Dim m_strCustomNoText As String = ""
    ''' <summary>
    ''' Button set picked by SetActionButtonsStyle, which SetIconStyle later subtracts from the
    ''' style value to isolate the icon bits.
    ''' </summary>
    Dim m_objButtonType As MsgBoxStyle

    ''' <summary>
    ''' Chooses what LinkLabel_LinkClicked does with a clicked link's data: open help, launch it
    ''' externally, or show it in a plain message box.
    ''' </summary>
    Public Enum LinkTypes
        HelpLink
        Url
        WindowsInformationMessageBox
    End Enum

    ''' <summary>
    ''' One row of link information; each entry is stored whole in the Tag of a LinkLabel slot,
    ''' where a non-Nothing Tag marks the slot as used.
    ''' </summary>
    Public Structure sttLinkInfo
        Dim LinkText As String
        Dim LinkURL As String
        Dim LinkType As LinkTypes

        ''' <summary>
        ''' The link type defaults to HelpLink, so a caller that passes only text and a target gets
        ''' the help-file behaviour.
        ''' </summary>
        Sub New(ByVal strLinkText As String, ByVal strLinkUrl As String, Optional ByVal objLinkType As LinkTypes = LinkTypes.HelpLink)
            LinkText = strLinkText
            LinkURL = strLinkUrl
            LinkType = objLinkType
        End Sub

    End Structure

#Region "Init Form"
    ''' <summary>
    ''' Builds the form in designer layout first, because InitializeCustom measures and shifts the
    ''' designer positions of the controls.
    ''' </summary>
    Public Sub New(ByVal strStandardMessage As String, Optional ByVal nMsgBoxStyle As MsgBoxStyle = MsgBoxStyle.OkOnly, _
                    Optional ByVal strTitle As String = "", Optional ByVal strExtraMessage As String = "", _
                    Optional ByVal arrLinkInfo() As sttLinkInfo = Nothing, Optional ByVal bDontShowMe As Boolean = False, _
                    Optional ByRef bShowHelp As Boolean = False, Optional ByVal strHelpLink As String = "", Optional ByVal bShowAcceptCheckBox As Boolean = False, Optional ByVal strAcceptCheckBoxText As String = "", _
                    Optional ByVal strCustomYesText As String = "" _
                    , Optional ByVal strCustomNoText As String = "", Optional ByVal bCenterInScreen As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitializeCustom(strStandardMessage, nMsgBoxStyle, strTitle, strExtraMessage, _
                        arrLinkInfo, bDontShowMe, bShowHelp, strHelpLink, bShowAcceptCheckBox, strAcceptCheckBoxText, strCustomYesText, _
                        strCustomNoText, bCenterInScreen)

    End Sub

    ''' <summary>
    ''' Configures the dialog in a fixed order: reset the Tag flags, apply each optional part, then
    ''' collapse unused space; later steps read Tags and positions written by earlier ones.
    ''' </summary>
    Private Sub InitializeCustom(ByVal strStandardMessage As String, ByVal nMsgBoxStyle As MsgBoxStyle, ByVal strTitle As String, _
                        ByVal strExtraMessage As String, ByVal arrLinkInfo() As sttLinkInfo, ByVal bDontShowMe As Boolean, _
                        ByRef bShowHelp As Boolean, ByVal strHelpLink As String, ByVal bShowAcceptCheckBox As Boolean, ByVal strAcceptCheckBoxText As String, _
                        ByVal strCustomYesText As String, ByVal strCustomNoText As String, ByVal bCenterInScreen As Boolean)

        ' Tags act as "in use" flags that CalculateFormHeight reads; clearing them here makes
        ' every part count as absent until a setter marks it present.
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

        Dim bIsBold As Boolean = False

        ' A bold main message is used only when an extra message follows it.
        If strExtraMessage <> "" Then bIsBold = True

        Me.Text = strTitle

        ' Must run before SetStandardMessage, which reads chkAcceptMessage.Tag to decide whether
        ' the accept checkbox moves down with the text.
        SetAcceptCheckBoxVisibility(bShowAcceptCheckBox)
        If String.IsNullOrEmpty(strAcceptCheckBoxText) = False Then chkAcceptMessage.Text = strAcceptCheckBoxText

        SetStandardMessage(strStandardMessage, bIsBold)

        ' Must run before SetIconStyle, which relies on m_objButtonType being set here.
        SetActionButtonsStyle(nMsgBoxStyle)

        SetIconStyle(nMsgBoxStyle)

        SetExtraMessage(strExtraMessage)

        SetLinksInfo(arrLinkInfo)

        SetDontShowMeAgainVisibility(bDontShowMe)

        ' The help button is always hidden, whatever the caller passes.
        bShowHelp = False
        SetHelpButtonVisibility(bShowHelp)

        ' Runs last because it needs every Tag flag set and every control already shifted for the
        ' measured message heights.
        CalculateFormHeight()

        'decide where to display the form, center to owner or to screen
        StartPosition = FormStartPosition.Manual
        ' The later CenterToScreen call sets the final position; it uses the size
        ' CalculateFormHeight has just fixed.
        BringToFront()

        CenterToScreen()


        ' Cancel is the result if the form closes without a button handler running.
        m_DialogResult = DialogResult.Cancel

    End Sub
#End Region

#Region "Properties"
    Public Property QUAVOVEXDialogResult() As DialogResult
        Get
            Return m_DialogResult
        End Get
        Set(ByVal value As DialogResult)
            m_DialogResult = value
        End Set
    End Property

    ''' <summary>
    ''' Only meaningful when the checkbox was shown; QUAVOVEXMsgBox reads it only in that case.
    ''' </summary>
    Public ReadOnly Property DontShowMeAgain() As Boolean
        Get
            Return chkDontShowAgain.Checked
        End Get
    End Property

    Public ReadOnly Property AcceptMessageCheckBoxChecked() As Boolean
        Get
            Return chkAcceptMessage.Checked
        End Get
    End Property
#End Region

#Region "Form Controls Management"
    ''' <summary>
    ''' Removes the space of each hidden part from the form height and moves the controls below it
    ''' upward. With a link height of 15 and a 5-pixel gap between link icons, each empty link slot
    ''' takes 20 pixels off the form and lifts every later slot, the buttons and the don't-show
    ''' checkbox by 20.
    ''' </summary>
    Private Sub CalculateFormHeight()
        Dim intDontShowAgainHeight As Integer
        Dim intExtraMessageHeight As Integer = txtExtraMessage.Height
        Dim intSpaceBetweenButtonsAndDontShowMe As Integer
        Dim intSpaceBetweenLastLinkAndButtons As Integer
        Dim intSpaceBetweenLinks As Integer
        Dim intSpaceBetweenExtraMessageAndLinks As Integer
        Dim intFormHeightSubstract As Integer
        Dim intLink1Height As Integer = LinkLabel1.Height

        intDontShowAgainHeight = chkDontShowAgain.Height

        ' Both ends of these gaps were shifted by the same amounts earlier, so the results still
        ' equal the designer spacing.
        intSpaceBetweenLastLinkAndButtons = flpButtons.Top - LinkLabel5.Bottom
        intSpaceBetweenButtonsAndDontShowMe = chkDontShowAgain.Top - flpButtons.Bottom
        intSpaceBetweenLinks = pbLink2.Top - pbLink1.Bottom

        intFormHeightSubstract = 0

        ' This adds the space between the extra message and the links to the extra message's
        ' height, giving the full block removed when it is absent.
        intExtraMessageHeight += intSpaceBetweenExtraMessageAndLinks
        intDontShowAgainHeight += intSpaceBetweenButtonsAndDontShowMe
        intLink1Height += intSpaceBetweenLinks

        'check if the extra message was written or not
        If txtExtraMessage.Tag = False Then

            ' The extra message is absent, so everything below it moves up by its height and the
            ' form shrinks by the same amount.
            intFormHeightSubstract += intExtraMessageHeight

            LinkLabel1.Top -= intExtraMessageHeight
            LinkLabel2.Top -= intExtraMessageHeight
            LinkLabel3.Top -= intExtraMessageHeight
            LinkLabel4.Top -= intExtraMessageHeight
            LinkLabel5.Top -= intExtraMessageHeight

            pbLink1.Top -= intExtraMessageHeight
            pbLink2.Top -= intExtraMessageHeight
            pbLink3.Top -= intExtraMessageHeight
            pbLink4.Top -= intExtraMessageHeight
            pbLink5.Top -= intExtraMessageHeight

            flpButtons.Top -= intExtraMessageHeight
            chkDontShowAgain.Top -= intExtraMessageHeight

        End If

        'check if some link has been positioned in each control

        If LinkLabel1.Tag Is Nothing Then

            ' Each empty slot shifts only the controls after it, so the checks run from slot 1 to
            ' 5 and the amounts add up; a blank LinkText in the middle leaves a gap that is closed
            ' here.
            intFormHeightSubstract += intLink1Height

            LinkLabel2.Top -= intLink1Height
            LinkLabel3.Top -= intLink1Height
            LinkLabel4.Top -= intLink1Height
            LinkLabel5.Top -= intLink1Height

            pbLink2.Top -= intExtraMessageHeight
            pbLink3.Top -= intExtraMessageHeight
            pbLink4.Top -= intExtraMessageHeight
            pbLink5.Top -= intExtraMessageHeight

            flpButtons.Top -= intLink1Height
            chkDontShowAgain.Top -= intLink1Height

        End If

        If LinkLabel2.Tag Is Nothing Then

            intFormHeightSubstract += intLink1Height

            LinkLabel3.Top -= intLink1Height
            LinkLabel4.Top -= intLink1Height
            LinkLabel5.Top -= intLink1Height

            pbLink3.Top -= intExtraMessageHeight
            pbLink4.Top -= intExtraMessageHeight
            pbLink5.Top -= intExtraMessageHeight

            flpButtons.Top -= intLink1Height
            chkDontShowAgain.Top -= intLink1Height

        End If

        If LinkLabel3.Tag Is Nothing Then

            intFormHeightSubstract += intLink1Height

            LinkLabel4.Top -= intLink1Height
            LinkLabel5.Top -= intLink1Height

            pbLink4.Top -= intExtraMessageHeight
            pbLink5.Top -= intExtraMessageHeight

            flpButtons.Top -= intLink1Height
            chkDontShowAgain.Top -= intLink1Height

        End If

        If LinkLabel4.Tag Is Nothing Then

            intFormHeightSubstract += intLink1Height

            LinkLabel5.Top -= intLink1Height

            pbLink5.Top -= intExtraMessageHeight

            flpButtons.Top -= intLink1Height
            chkDontShowAgain.Top -= intLink1Height

        End If

        ' The last slot also feeds the don't-show checkbox, but that checkbox sits at the bottom,
        ' so only the form height changes for it.
        If LinkLabel5.Tag Is Nothing Then

            ' An empty slot 1 is taken to mean no links at all, so the gap between the link area
            ' and the buttons is removed as well.
            If LinkLabel1.Tag Is Nothing Then
                intLink1Height += intSpaceBetweenLastLinkAndButtons
            End If

            intFormHeightSubstract += intLink1Height

            flpButtons.Top -= intLink1Height
            chkDontShowAgain.Top -= intLink1Height

        End If

        'check if the don't show me again control was written or not
        If chkDontShowAgain.Tag = False Then
            ' The checkbox is at the bottom, so hiding it needs no control to move, only a shorter
            ' form.
            intFormHeightSubstract += intDontShowAgainHeight
        End If

        ' The total is subtracted once, after all the checks, from a height that already includes
        ' the growth added by SetStandardMessage and SetExtraMessage.
        Me.Height -= intFormHeightSubstract

    End Sub

    'Function used to calculate automatically the message's height
    Private Function GetStandardMessageHeight(ByVal objLabel As Label, ByVal strText As String, Optional ByVal valAdjust As Integer = 0) As Integer

        ' The height is found by measuring the text wrapped to the label's current width with an
        ' unlimited height; LineLimit drops any partly visible last line.
        Dim intCharacters As Integer
        Dim lineFilled As Integer

        Dim objFont As Font
        Dim objGraphics As Graphics
        Dim objLayoutArea As SizeF
        Dim mySF As StringFormat
        Dim objMsgBufferSreenSpace As New SizeF

        objGraphics = objLabel.CreateGraphics()
        objFont = objLabel.Font

        mySF = New StringFormat
        mySF.FormatFlags = StringFormatFlags.LineLimit

        'obtain an estimate of the possible space that the text could fill
        objLayoutArea = New SizeF(objLabel.Width, 0)

        ' The last two arguments receive the characters fitted and the lines filled; only the
        ' returned size is used.
        objMsgBufferSreenSpace = objGraphics.MeasureString(strText, objFont, _
            objLayoutArea, mySF, intCharacters, lineFilled)

        ' The float height is rounded to whole pixels by CInt.
        Return CInt(objMsgBufferSreenSpace.Height)

    End Function

    ''' <summary>
    ''' Fits the main label to its text and pushes every control below it down by the change in
    ''' height.
    ''' </summary>
    Private Sub SetStandardMessage(ByVal strStandardMessage As String, ByVal bBold As Boolean)

        Dim intMsgSpaceIncrement As Integer
        Dim nMsgSpacePadding As Integer = txtMessage.Height

        If bBold = True Then
            txtMessage.Font = New Font(txtMessage.Font, FontStyle.Bold)
        End If

        txtMessage.Text = strStandardMessage
        ' With a designer height of 20 and a measured height of 52, the increment below is 32
        ' pixels.
        txtMessage.Height = GetStandardMessageHeight(txtMessage, strStandardMessage, 0)

        intMsgSpaceIncrement = txtMessage.Height - nMsgSpacePadding

        txtExtraMessage.Top += intMsgSpaceIncrement

        ' The accept checkbox sits directly under the message and moves with it only when shown;
        ' when it is hidden, half its height is taken back from the shift. With a height of 17 and
        ' an increment of 32, the links and buttons move by CInt(23.5) = 24.
        If chkAcceptMessage.Tag = True Then
            chkAcceptMessage.Top += intMsgSpaceIncrement
        Else
            intMsgSpaceIncrement = CInt(intMsgSpaceIncrement - chkAcceptMessage.Height / 2)
        End If

        LinkLabel1.Top += intMsgSpaceIncrement
        LinkLabel2.Top += intMsgSpaceIncrement
        LinkLabel3.Top += intMsgSpaceIncrement
        LinkLabel4.Top += intMsgSpaceIncrement
        LinkLabel5.Top += intMsgSpaceIncrement

        pbLink1.Top += intMsgSpaceIncrement
        pbLink2.Top += intMsgSpaceIncrement
        pbLink3.Top += intMsgSpaceIncrement
        pbLink4.Top += intMsgSpaceIncrement
        pbLink5.Top += intMsgSpaceIncrement

        flpButtons.Top += intMsgSpaceIncrement
        chkDontShowAgain.Top += intMsgSpaceIncrement

        ' The form grows by the same amount so the buttons stay inside it; CalculateFormHeight
        ' later subtracts what is unused.
        Me.Height += intMsgSpaceIncrement

    End Sub

    ''' <summary>
    ''' Starts from a single OK button and then applies each matching button style in turn; the last
    ''' match wins the labels, the cancel button and m_objButtonType.
    ''' </summary>
    Private Sub SetActionButtonsStyle(ByVal nMsgBoxStyle As MsgBoxStyle)

        Dim bIsYesNoCancel As Boolean
        Dim bIsYesNo As Boolean = False

        bIsYesNoCancel = False

        btnYesOK.Visible = True
        btnYesOK.Text = "OK"
        AcceptButton = btnYesOK
        m_objButtonType = MsgBoxStyle.OkOnly

        btnYesOK.Focus()

        ' The tests are bit masks, so YesNoCancel (3) also passes this OkCancel (1) test; the
        ' YesNoCancel block after it overrides the labels and the cancel button, so the order of
        ' the blocks matters.
        If (nMsgBoxStyle And MsgBoxStyle.OkCancel) = MsgBoxStyle.OkCancel Then
            btnNoCancel.Visible = True
            btnNoCancel.Text = "Cancel"
            bIsYesNo = True
            m_objButtonType = MsgBoxStyle.OkCancel
            CancelButton = btnNoCancel
        End If

        If (nMsgBoxStyle And MsgBoxStyle.YesNoCancel) = MsgBoxStyle.YesNoCancel Then
            btnCancel.Visible = True
            btnYesOK.Text = "Yes"
            btnNoCancel.Text = "No"
            btnCancel.Text = "Cancel"
            bIsYesNo = False
            bIsYesNoCancel = True
            m_objButtonType = MsgBoxStyle.YesNoCancel
            CancelButton = btnCancel
        End If

        If (nMsgBoxStyle And MsgBoxStyle.YesNo) = MsgBoxStyle.YesNo Then
            btnNoCancel.Visible = True
            btnYesOK.Text = "Yes"
            btnNoCancel.Text = "No"
            bIsYesNo = True
            m_objButtonType = MsgBoxStyle.YesNo
            CancelButton = btnNoCancel
        End If

        ' Custom texts are applied after the style labels so they replace them in every style.
        If m_strCustomYesText <> "" Then btnYesOK.Text = m_strCustomYesText
        If m_strCustomNoText <> "" Then btnNoCancel.Text = m_strCustomNoText

        ' Centres the button panel horizontally: with a client width of 400 and a panel width of
        ' 240, the panel's left edge goes to 80.
        flpButtons.Location = New Point(CInt((Me.ClientRectangle.Width() / 2) - (flpButtons.ClientRectangle.Width() / 2)), flpButtons.Top)

    End Sub

    Private Sub SetIconStyle(ByVal nMsgBoxStyle As MsgBoxStyle)

        Dim nMsgBoxCriticity As MsgBoxStyle

        ' The style combines button and icon values, so removing the button part leaves the icon
        ' part. For Question Or YesNo, 36 minus 4 leaves 32.
        nMsgBoxCriticity = CType(nMsgBoxStyle - m_objButtonType, MsgBoxStyle)

        ' Information is the default when no icon flag matches.
        picIcon.Image = SystemIcons.Information.ToBitmap

        ' Exclamation (48) shares its bits with Question (32) and Critical (16), so it is tested
        ' before both; a value of 32 fails the Exclamation test (32 And 48 = 32) and reaches the
        ' Question branch.
        If (nMsgBoxCriticity And MsgBoxStyle.Information) = MsgBoxStyle.Information Then
            picIcon.Image = SystemIcons.Information.ToBitmap
        ElseIf (nMsgBoxCriticity And MsgBoxStyle.Exclamation) = MsgBoxStyle.Exclamation Then
            picIcon.Image = SystemIcons.Exclamation.ToBitmap
        ElseIf (nMsgBoxCriticity And MsgBoxStyle.Question) = MsgBoxStyle.Question Then
            picIcon.Image = SystemIcons.Question.ToBitmap
        ElseIf (nMsgBoxCriticity And MsgBoxStyle.Critical) = MsgBoxStyle.Critical Then
            picIcon.Image = SystemIcons.Error.ToBitmap
        End If

    End Sub

    ''' <summary>
    ''' Shows the extra message only when it is non-empty, sizes it to its text and shifts the
    ''' controls below it, in the same way as SetStandardMessage.
    ''' </summary>
    Private Sub SetExtraMessage(ByVal strExtraMessage As String)

        Dim intMsgSpaceIncrement As Integer
        Dim nExtraMsgSpacePadding As Integer = txtExtraMessage.Height

        If strExtraMessage = "" Then
            txtExtraMessage.Visible = False
        Else
            txtExtraMessage.Visible = True
            ' Marks the extra message as present so CalculateFormHeight does not remove its space.
            txtExtraMessage.Tag = True
            txtExtraMessage.Text = strExtraMessage
            txtExtraMessage.Height = GetStandardMessageHeight(txtExtraMessage, strExtraMessage, 0)

            intMsgSpaceIncrement = txtExtraMessage.Height - nExtraMsgSpacePadding

            ' Unlike SetStandardMessage, a hidden accept checkbox takes back its full height here,
            ' not half of it.
            If chkAcceptMessage.Tag = True Then
                chkAcceptMessage.Top += intMsgSpaceIncrement
            Else
                intMsgSpaceIncrement -= chkAcceptMessage.Height
            End If

            LinkLabel1.Top += intMsgSpaceIncrement
            LinkLabel2.Top += intMsgSpaceIncrement
            LinkLabel3.Top += intMsgSpaceIncrement
            LinkLabel4.Top += intMsgSpaceIncrement
            LinkLabel5.Top += intMsgSpaceIncrement

            pbLink1.Top += intMsgSpaceIncrement
            pbLink2.Top += intMsgSpaceIncrement
            pbLink3.Top += intMsgSpaceIncrement
            pbLink4.Top += intMsgSpaceIncrement
            pbLink5.Top += intMsgSpaceIncrement

            flpButtons.Top += intMsgSpaceIncrement
            chkDontShowAgain.Top += intMsgSpaceIncrement

            Me.Height += intMsgSpaceIncrement

        End If

    End Sub

    ''' <summary>
    ''' Places array entries into the five link slots by position; entries past the fifth match no
    ''' Case and are ignored, and an entry with empty LinkText leaves its slot hidden and its Tag
    ''' Nothing.
    ''' </summary>
    Private Sub SetLinksInfo(ByVal arrLinkInfo() As sttLinkInfo)

        Dim intIndex As Integer
        Dim objLinkInfo As sttLinkInfo

        If Not arrLinkInfo Is Nothing Then

            intIndex = 1

            ' Any exception ends the loop silently, so the slots after the failing entry stay
            ' empty and CalculateFormHeight collapses them.
            Try
                For Each objLinkInfo In arrLinkInfo
                    Select Case intIndex
                        Case 1
                            If objLinkInfo.LinkText <> "" Then
                                LinkLabel1.Visible = True
                                pbLink1.Visible = True
                                LinkLabel1.Tag = objLinkInfo
                                LinkLabel1.Text = objLinkInfo.LinkText
                                ' Each filled slot gets the link text as the data of its first
                                ' link and a second link carrying the URL across the same
                                ' characters; the click handler reads whichever link was clicked.
                                LinkLabel1.Links(0).LinkData = objLinkInfo.LinkText
                                LinkLabel1.Links.Add(0, objLinkInfo.LinkText.Length, objLinkInfo.LinkURL)
                            End If
                        Case 2
                            If objLinkInfo.LinkText <> "" Then
                                LinkLabel2.Visible = True
                                pbLink2.Visible = True
                                LinkLabel2.Tag = objLinkInfo
                                LinkLabel2.Text = objLinkInfo.LinkText
                                LinkLabel2.Links(0).LinkData = objLinkInfo.LinkText
                                LinkLabel2.Links.Add(0, objLinkInfo.LinkText.Length, objLinkInfo.LinkURL)
                            End If
                        Case 3
                            If objLinkInfo.LinkText <> "" Then
                                LinkLabel3.Visible = True
                                pbLink3.Visible = True
                                LinkLabel3.Tag = objLinkInfo
                                LinkLabel3.Text = objLinkInfo.LinkText
                                LinkLabel3.Links(0).LinkData = objLinkInfo.LinkText
                                LinkLabel3.Links.Add(0, objLinkInfo.LinkText.Length, objLinkInfo.LinkURL)
                            End If
                        Case 4
                            If objLinkInfo.LinkText <> "" Then
                                LinkLabel4.Visible = True
                                pbLink4.Visible = True
                                LinkLabel4.Tag = objLinkInfo
                                LinkLabel4.Text = objLinkInfo.LinkText
                                LinkLabel4.Links(0).LinkData = objLinkInfo.LinkText
                                LinkLabel4.Links.Add(0, objLinkInfo.LinkText.Length, objLinkInfo.LinkURL)
                            End If
                        Case 5
                            If objLinkInfo.LinkText <> "" Then
                                LinkLabel5.Visible = True
                                pbLink5.Visible = True
                                LinkLabel5.Tag = objLinkInfo
                                LinkLabel5.Text = objLinkInfo.LinkText
                                LinkLabel5.Links(0).LinkData = objLinkInfo.LinkText
                                LinkLabel5.Links.Add(0, objLinkInfo.LinkText.Length, objLinkInfo.LinkURL)
                            End If
                    End Select

                    ' The index advances even for skipped entries, so array position decides the
                    ' slot.
                    intIndex += 1
                Next
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' With the accept checkbox in use, the OK/Yes button starts disabled and the CheckedChanged
    ''' handler enables it once the box is ticked.
    ''' </summary>
    Private Sub SetAcceptCheckBoxVisibility(ByVal bVisible As Boolean)

        chkAcceptMessage.Visible = bVisible
        chkAcceptMessage.Tag = bVisible

        If bVisible = False Then
            btnYesOK.Enabled = True
        Else
            btnYesOK.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The Tag copy is the flag CalculateFormHeight reads to decide whether to reclaim the
    ''' checkbox's space.
    ''' </summary>
    Private Sub SetDontShowMeAgainVisibility(ByVal bDontShowMe As Boolean)
        chkDontShowAgain.Visible = bDontShowMe
        chkDontShowAgain.Tag = bDontShowMe
    End Sub

    Private Sub SetHelpButtonVisibility(ByVal bShowHelp As Boolean)
        btnHelp.Visible = bShowHelp
    End Sub
#End Region

#Region "Buttons and links Actions"

    ''' <summary>
    ''' Shared by all five link labels; the slot's Tag supplies the link type and the clicked link
    ''' supplies the data.
    ''' </summary>
    Private Sub LinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel5.LinkClicked, LinkLabel4.LinkClicked, LinkLabel3.LinkClicked, LinkLabel2.LinkClicked, LinkLabel1.LinkClicked

        Dim objLinkInfo As sttLinkInfo
        Dim objLink As LinkLabel = CType(sender, LinkLabel)

        If objLink.GetType() Is GetType(LinkLabel) Then
            ' The Tag holds a boxed sttLinkInfo, so this cast unboxes a copy of it.
            If Not objLink.Tag Is Nothing Then objLinkInfo = CType(objLink.Tag, sttLinkInfo)
        End If

        If Not objLink Is Nothing AndAlso Not objLink.Tag Is Nothing Then
            Select Case objLinkInfo.LinkType
                Case LinkTypes.HelpLink
                    ShowHelp(e.Link.LinkData.ToString)
                Case LinkTypes.Url
                    Cursor = Cursors.AppStarting
                    clsQUAVOVEXPerspectiveCommon.LaunchExternalApp(e.Link.LinkData.ToString, True, Nothing, Nothing)
                    Cursor = Cursors.Default
                Case LinkTypes.WindowsInformationMessageBox
                    MsgBox(e.Link.LinkData.ToString, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Application.ProductName)
                Case Else

            End Select
        Else
            ' Without link information, the link data is treated as a help keyword.
            ShowHelp(e.Link.LinkData.ToString)
        End If

    End Sub


    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        ' Shows the stored help link as text in a message box.
        MsgBox("go to : " & m_strHelpLink)

    End Sub

    ''' <summary>
    ''' Opens the help file named by the shared HelpFileLocation at the given keyword; any failure
    ''' is reported to the user instead of being thrown.
    ''' </summary>
    Private Sub ShowHelp(ByVal strHelpLink As String)

        Try
            Help.ShowHelp(Me, clsQUAVOVEXPerspectiveCommon.HelpFileLocation, strHelpLink)
        Catch eLaunchHelp As Exception
            MsgBox("It was not possible to launch the help." & vbCrLf & vbCrLf & eLaunchHelp.Message, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Application.ProductName)
        End Try

    End Sub

    Private Sub btnYesOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYesOK.Click

        ' The result comes from the button's label, so a custom Yes text on an OK-only dialog
        ' makes this button report Yes.
        If btnYesOK.Text = "OK" Then
            m_DialogResult = DialogResult.OK
        Else
            m_DialogResult = DialogResult.Yes
        End If

        ' Every button closes the form with OK, and the real choice travels in m_DialogResult. The
        ' title-bar close gives Cancel instead, which QUAVOVEXMsgBox treats as no answer.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub btnNoCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoCancel.Click

        ' Likewise, a custom No text makes this button report No even when the style is OkCancel.
        If btnNoCancel.Text = "Cancel" Then
            m_DialogResult = DialogResult.Cancel
        Else
            m_DialogResult = DialogResult.No
        End If

        Me.DialogResult = DialogResult.OK

    End Sub

    ''' <summary>
    ''' The third button exists only in YesNoCancel and always means Cancel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        m_DialogResult = DialogResult.Cancel
        Me.DialogResult = DialogResult.OK

    End Sub

#End Region

    ''' <summary>
    ''' Shows the dialog modally and returns the user's choice. The ByRef checkbox results are
    ''' written only for parts that were shown and only when a button closed the form.
    ''' </summary>
    Public Shared Function QUAVOVEXMsgBox(ByVal strStandardMessage As String, Optional ByVal nMsgBoxStyle As MsgBoxStyle = MsgBoxStyle.OkOnly, _
                Optional ByVal strTitle As String = "", Optional ByVal strExtraMessage As String = "", _
                Optional ByVal arrLinkInfo() As sttLinkInfo = Nothing, Optional ByVal bDontShowMe As Boolean = False, _
                Optional ByRef bDontShowMeResult As Boolean = False, Optional ByVal bShowHelp As Boolean = False, _
                Optional ByVal strHelpLink As String = "", Optional ByVal bShowAcceptCheckBox As Boolean = False, Optional ByVal strAcceptCheckBoxMessage As String = "", _
                Optional ByRef bAcceptCheckBoxChecked As Boolean = False, Optional ByVal strCustomYesText As String = "", _
                Optional ByVal strCustomNoText As String = "", Optional ByVal bCenterToScreen As Boolean = False) As DialogResult

        Dim frmQUAVOVEXMsgBox As frmQUAVOVEXMsgBox
        Dim objDialogResult As DialogResult = DialogResult.Cancel

        ' An empty title is replaced by the application's product name.
        If strTitle = "" Then
            strTitle = Application.ProductName
        End If

        frmQUAVOVEXMsgBox = New frmQUAVOVEXMsgBox(strStandardMessage, nMsgBoxStyle, strTitle, strExtraMessage, arrLinkInfo, _
                                       bDontShowMe, bShowHelp, strHelpLink, bShowAcceptCheckBox, strAcceptCheckBoxMessage, _
                                       strCustomYesText, strCustomNoText, bCenterToScreen)

        ' Only the button handlers close the form with OK; any other close leaves the result at
        ' Cancel and the ByRef outputs unchanged.
        If frmQUAVOVEXMsgBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            objDialogResult = frmQUAVOVEXMsgBox.QUAVOVEXDialogResult
            If bDontShowMe Then bDontShowMeResult = frmQUAVOVEXMsgBox.DontShowMeAgain
            If bShowAcceptCheckBox Then bAcceptCheckBoxChecked = frmQUAVOVEXMsgBox.AcceptMessageCheckBoxChecked
        End If

        Return objDialogResult

    End Function

    ''' <summary>
    ''' Keeps the OK/Yes button enabled only while the accept box is ticked, and only when that box
    ''' is in use, so style changes and checkbox clicks cannot both toggle the button.
    ''' </summary>
    Private Sub chkAcceptMessage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAcceptMessage.CheckedChanged
        If Not chkAcceptMessage.Tag Is Nothing AndAlso chkAcceptMessage.Tag = True Then
            btnYesOK.Enabled = chkAcceptMessage.Checked
        End If
    End Sub

End Class
