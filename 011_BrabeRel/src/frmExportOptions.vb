' Windows Forms dialog in which the user picks an export format and its options. Each radio
' button's Click handler records the choice in m_enExportType, which the caller reads through
' ExportChosenType after the dialog closes. CheckedChanged handlers enable the PDF password
' controls and the spec checkboxes only while their format is selected. btnOK_Click checks the
' choice first and sets the form's DialogResult back to None to keep the dialog open when no
' format is chosen, when the caller flagged a font problem through PDFFontIssue, or when the
' password pair fails. When ApplicationType is 6, the spec option and help are hidden and F1 is
' ignored.
Option Explicit On
Option Strict On

Imports MelreRix
Imports System.Text.RegularExpressions
Public Class frmExportOptions


    ''' <summary>
    ''' Input exports
    ''' </summary>
    Public Enum ExportType
        ''' <summary>
        ''' First member, so it is the default value of m_enExportType and marks "nothing chosen
        ''' yet".
        ''' </summary>
        ExportUndefined
        ExportPDF
        ExportRTF
        ExportTXT
        ExportSpec
        ExportKeyNoteText
        ExportKeyNoteMDB
        ExportKeyNoteSPC
    End Enum

    ''' <summary>
    ''' Set by the radio buttons' Click handlers, and to the spec option that New preselects
    ''' where it is shown. It stays ExportUndefined until then, and btnOK_Click checks for that.
    ''' </summary>
    Private m_enExportType As ExportType
    ''' <summary>
    ''' Set by the caller through PDFFontIssue and read only when PDF is the chosen format.
    ''' </summary>
    Private m_boolPDFNotPossible As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        If ApplicationType = 6 Then
            radSpec.Visible = False
            chkSpecRemoveUserGuidance.Visible = False
            chkSpecMakeSpecReadOnly.Visible = False
            chkSpecRemoveDocumentPermissions.Visible = False
            btnHelp.Visible = False
            ' The two height changes leave the form at 344 - 39 = 305 with the spec rows gone.
            Me.Height = 344
            ' Pinning these controls to top-left keeps them in place when the height is reduced
            ' below.
            radPDF.Anchor = AnchorStyles.Left Or AnchorStyles.Top
            chkPdfPasswordProtect.Anchor = AnchorStyles.Left Or AnchorStyles.Top
            txtPdfPassword.Anchor = AnchorStyles.Left Or AnchorStyles.Top
            txtPdfPassword2.Anchor = AnchorStyles.Left Or AnchorStyles.Top
            radRTF.Anchor = AnchorStyles.Left Or AnchorStyles.Top
            radTXT.Anchor = AnchorStyles.Left Or AnchorStyles.Top
            radKeyNoteMDB.Anchor = AnchorStyles.Left Or AnchorStyles.Top
            radKeyNoteSPC.Anchor = AnchorStyles.Left Or AnchorStyles.Top
            radKeyNoteText.Anchor = AnchorStyles.Left Or AnchorStyles.Top
            Me.Height = Me.Height - 39
        End If
        ' radSpec.Tag holds the format string: {0} gets the product name and {1} the spec
        ' extension in upper case without its dot, so ".spx" becomes "SPX".
        radSpec.Text = String.Format(CStr(radSpec.Tag), GetProductName, GetFileExtSpec(ApplicationType).ToUpper.Replace(".", ""))
        ' Setting Checked in code raises CheckedChanged, which enables the spec checkboxes, but it
        ' does not raise Click, so the chosen type is set on the next line.
        Me.radSpec.Checked = True
        ' In type 6 the spec option is hidden, so the type stays ExportUndefined until the user
        ' clicks a visible option.
        If ApplicationType <> 6 Then m_enExportType = ExportType.ExportSpec
    End Sub

    Friend ReadOnly Property ExportChosenType() As  _
        ExportType
        Get
            Return m_enExportType
        End Get
    End Property

    Friend WriteOnly Property PDFFontIssue() As  _
        Boolean
        Set(ByVal Value As Boolean)
            m_boolPDFNotPossible = Value
        End Set
    End Property

    Private Sub frmExportOptions_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' The help button is hidden in type 6, so F1 is swallowed here instead of opening help.
        If ApplicationType = 6 AndAlso e.KeyCode = Keys.F1 Then
            e.SuppressKeyPress = True
            Exit Sub
        ElseIf e.KeyCode = Keys.F1 Then
            ShowHelp()
        End If

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnHelp.Click
        ShowHelp()
    End Sub

    Private Sub ShowHelp()

        Try
            Help.ShowHelp(Me, HelpFileLocation, _
            GetHelpPage(HelpPage.SaveAsToFormat))
        Catch ex As Exception
            ' A failure to open help is only reported, and the dialog stays usable.
            MsgBox("It was not possible to launch the help." & vbCrLf & _
            vbCrLf & ex.Message, MsgBoxStyle.Information, _
            GetProductName(ProductType.DocumentPublisher))
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnOK.Click

        ' Reachable mainly in type 6, where nothing is preselected.
        If m_enExportType = ExportType.ExportUndefined Then
            MessageBox.Show("Please select a format to export to.", _
            GetProductName, _
            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If

        If m_enExportType = ExportType.ExportPDF Then
            ' The font check comes before the password checks, so password messages appear only
            ' when no font problem is flagged.
            If m_boolPDFNotPossible Then
                MessageBox.Show( _
                "A style within this document is set to the Calibri font." & vbCrLf & _
                "This font will not export correctly to PDF documents.", _
                GetProductName, _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = DialogResult.None
                Exit Sub
            ElseIf chkPdfPasswordProtect.Checked AndAlso _
            Not PdfPasswordIsValid() Then
                Me.DialogResult = DialogResult.None
                Exit Sub
            End If
        End If

    End Sub

    Private Sub radPDF_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles radPDF.Click
        m_enExportType = ExportType.ExportPDF
    End Sub

    Private Sub radRTF_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles radRTF.Click
        m_enExportType = ExportType.ExportRTF
    End Sub

    Private Sub radTXT_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles radTXT.Click
        m_enExportType = ExportType.ExportTXT
    End Sub

    Private Sub radPDF_CheckedChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles radPDF.CheckedChanged
        ' This runs both when PDF becomes checked and when it is unchecked. The text boxes follow
        ' the checkbox, so they stay disabled while protection is off.
        If Me.radPDF.Checked Then
            chkPdfPasswordProtect.Enabled() = True
            txtPdfPassword.Enabled = Me.chkPdfPasswordProtect.Checked
            Me.txtPdfPassword2.Enabled = chkPdfPasswordProtect.Checked
        Else
            chkPdfPasswordProtect.Enabled() = False
            Me.txtPdfPassword.Enabled = False
            Me.txtPdfPassword2.Enabled = False
        End If
    End Sub

    Private Sub chkPdfPasswordProtect_CheckedChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles chkPdfPasswordProtect.CheckedChanged
        If Me.chkPdfPasswordProtect.Checked Then
            Me.txtPdfPassword.Enabled() = True
            Me.txtPdfPassword2.Enabled = True
            ' Focus and select-all let the user type over any earlier entry at once.
            Me.txtPdfPassword.Focus()
            Me.txtPdfPassword.SelectAll()
        Else
            Me.txtPdfPassword.Enabled = False
            Me.txtPdfPassword2.Enabled = False
        End If
    End Sub

    Public ReadOnly Property SetPdfPassword() As Boolean
        Get
            ' Reflects the checkbox whatever format was chosen, so callers must also check
            ' ExportChosenType.
            Return Me.chkPdfPasswordProtect.Checked
        End Get
    End Property

    Public ReadOnly Property PdfPassword() As String
        Get
            ' Only the first box is returned; btnOK_Click has already checked that the second box
            ' matches it.
            Return Me.txtPdfPassword.Text
        End Get
    End Property

    Private Function PdfPasswordIsValid() As Boolean

        ' The compare is case-sensitive. Two empty boxes count as equal and pass, since no minimum
        ' length is enforced.
        If String.Compare(Me.txtPdfPassword.Text, Me.txtPdfPassword2.Text) <> 0 Then
            MessageBox.Show( _
            "The two passwords you entered did not match each other. Please try again.", _
            GetProductName, _
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' The pattern is the single pound sign named in the message, so any password containing it
        ' is rejected.
        If Regex.IsMatch(Me.txtPdfPassword.Text, ChrW(&HA3)) Then
            MessageBox.Show( _
            "The PDF password cannot contain the following characters: £", _
            GetProductName, _
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Return True

    End Function

    Private Sub radSpec_CheckedChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles radSpec.CheckedChanged
        ' The spec options only apply while the spec format is selected.
        chkSpecMakeSpecReadOnly.Enabled = radSpec.Checked
        chkSpecRemoveDocumentPermissions.Enabled = _
        radSpec.Checked
        chkSpecRemoveUserGuidance.Enabled = radSpec.Checked
    End Sub

    Private Sub radSpec_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles radSpec.Click
        m_enExportType = ExportType.ExportSpec
    End Sub

    Private Sub radKeyNoteMDB_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles radKeyNoteMDB.Click
        m_enExportType = ExportType.ExportKeyNoteMDB
    End Sub

    Private Sub radKeyNoteText_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles radKeyNoteText.Click
        m_enExportType = ExportType.ExportKeyNoteText
    End Sub

    Private Sub radKeyNoteSPC_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles radKeyNoteSPC.Click
        m_enExportType = ExportType.ExportKeyNoteSPC
    End Sub

    Private Sub llPerspectiveInformation_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llPerspectiveInformation.LinkClicked
        ' This help call has no exception handling, unlike ShowHelp.
        Help.ShowHelp(Me, HelpFileLocation, GetHelpPage(HelpPage.DOCPImportFromRevit))
    End Sub

    Private Sub frmExportOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The link and its icon are hidden on every load, so the link handler runs only if other
        ' code shows them.
        llPerspectiveInformation.Hide()
        pbxHelp.Hide()
    End Sub

End Class
