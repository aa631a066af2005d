''' <summary>
''' Modal dialog that lets the user pick an export format and, for PDF, an optional password, then
''' reports the choice through three read-only properties once it closes with OK. Each radio
''' button's CheckedChanged handler writes its enum value into m_selectedExport, while the PDF and
''' password check box handlers decide which password controls can be edited. The constructor
''' decides whether the three keynote options appear and whether they can be chosen. OK checks that
''' both password boxes match before setting DialogResult, and the help button builds a compiled
''' help file path from registry values.
''' </summary>
Public Class frmExportOptions


#Region "Constructor"

    ''' <summary>
    ''' bIsSched shows the three keynote buttons and makes the form taller to fit them;
    ''' bDisableKeynote only matters when they are shown, and leaves them visible but unselectable.
    ''' </summary>
    Public Sub New(ByVal bIsSched As Boolean, ByVal bDisableKeynote As Boolean)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = My.Resources.quavovex_scheduler

        'set the pdf format on load
        m_selectedExport = ExportOptions.PDF

        ' Base height for the plain layout; the 360 below adds 60 pixels for the keynote buttons.
        Me.Height = 300

        If bIsSched Then
            Me.Height = 360
            radExportKNTxt.Visible = True
            radExportKNMdb.Visible = True
            radExportKNSpc.Visible = True

            If bDisableKeynote Then
                radExportKNTxt.Enabled = False
                radExportKNMdb.Enabled = False
                radExportKNSpc.Enabled = False
            End If
        End If
    End Sub

#End Region

#Region "Enum"

    Public Enum ExportOptions
        PDF
        RTF
        TXT
        RVT
        MDB
        SPC
    End Enum

#End Region

#Region "Private Vars"

    ''' <summary>
    ''' Set to PDF in the constructor, so pressing OK without touching any button returns PDF.
    ''' </summary>
    Private m_selectedExport As ExportOptions
    Private m_boolIsPasswordProtected As Boolean
    ''' <summary>
    ''' Stays Nothing unless OK is pressed with PDF and protection chosen and both boxes matching.
    ''' </summary>
    Private m_strPassword As String

#End Region

#Region "Properties"

    Public ReadOnly Property ExportSelected() As ExportOptions
        Get
            Return Me.m_selectedExport
        End Get
    End Property

    Public ReadOnly Property PasswordProtected() As Boolean
        Get
            Return Me.m_boolIsPasswordProtected
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return Me.m_strPassword
        End Get
    End Property

#End Region

#Region "Form Functions"

    Private Sub rbPDF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPDF.CheckedChanged
        'set the selected export and enable the password option
        Me.m_selectedExport = ExportOptions.PDF

        ' This runs on both checking and unchecking, so the else branch locks the password
        ' controls whenever another format is picked, while the check box keeps its ticked state.
        If rbPDF.Checked = True Then
            cbPDFpassword.Enabled = True

            'make sure that if we have selected password protection enable the text boxes
            If Me.m_boolIsPasswordProtected = True Then
                ' The text boxes come back only if protection was already ticked before the user
                ' left PDF.
                tbPassword1.Enabled = True
                tbPassword2.Enabled = True
            End If
        Else
            cbPDFpassword.Enabled = False

            'enable or disable the textboxes
            tbPassword1.Enabled = False
            tbPassword2.Enabled = False
        End If
    End Sub

    Private Sub cbPDFpassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPDFpassword.CheckedChanged
        'enable / disable the password textboxes
        Me.m_boolIsPasswordProtected = cbPDFpassword.Checked

        ' This flag is what btnOK_Click reads to decide whether the two boxes must be compared.
        If Me.m_boolIsPasswordProtected = True Then
            tbPassword1.Enabled = True
            tbPassword2.Enabled = True
        Else
            tbPassword1.Enabled = False
            tbPassword2.Enabled = False
        End If
    End Sub

    Private Sub rbRTF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRTF.CheckedChanged
        'set the selected export
        Me.m_selectedExport = ExportOptions.RTF
    End Sub

    Private Sub rbPlainText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPlainText.CheckedChanged
        'set the selected export
        Me.m_selectedExport = ExportOptions.TXT
    End Sub

    ''' <summary>
    ''' The three keynote buttons map to RVT, MDB and SPC in that order, and can only fire when the
    ''' constructor made them visible and enabled.
    ''' </summary>
    Private Sub radExportKNTxt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExportKNTxt.CheckedChanged
        'set the selected export
        Me.m_selectedExport = ExportOptions.RVT
    End Sub

    Private Sub radExportKNMdb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExportKNMdb.CheckedChanged
        'set the selected export
        Me.m_selectedExport = ExportOptions.MDB
    End Sub

    Private Sub radExportKNSpc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExportKNSpc.CheckedChanged
        'set the selected export
        Me.m_selectedExport = ExportOptions.SPC
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Dim strHelpPath As String

        ' When this registry value exists it is a folder holding the scheduler help file;
        ' otherwise the install location below is tried instead.
        strHelpPath = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\QUAVABEX Ltd.\QUAVOVEXScheduler\Operation", "QUAVOVEXLibraryPath", Nothing)

        If strHelpPath Is Nothing Then
            Dim strInstallPath As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\QUAVABEX Ltd.\QUAVOVEXPerspective\Install", "InstallLocation", Nothing)

            ' InstallLocation is treated as a file path, e.g. C:\App\run.exe gives parent C:\App
            ' and help folder C:\App\Resources; a missing value or missing folder leaves
            ' strHelpPath Nothing.
            If My.Computer.FileSystem.FileExists(strInstallPath) = True Then
                strInstallPath = My.Computer.FileSystem.GetParentPath(strInstallPath)

                'confirm that the resources path still exists
                If My.Computer.FileSystem.DirectoryExists(strInstallPath & "\Resources") = True Then
                    strHelpPath = strInstallPath & "\Resources"
                End If
            End If

            'load the help
            If strHelpPath Is Nothing Then
                MessageBox.Show("Unable to locate help files.", "Export", MessageBoxButtons.OK)
                Exit Sub
            Else
                ' The fallback folder uses a different help file name from the scheduler branch
                ' below.
                strHelpPath = strHelpPath & "\QUAVOVEXPerspective.chm"
            End If
        Else
            strHelpPath = strHelpPath & "\QUAVOVEXHelp_S.chm"
        End If

        'load the help file
        Help.ShowHelp(Me, strHelpPath, HelpNavigator.Topic, "exporting.htm")
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'make sure that we have the PDF pass and we selected to password protect
        If m_selectedExport = ExportOptions.PDF AndAlso m_boolIsPasswordProtected = True Then
            ' Two empty boxes match, so an empty password is accepted. With "abc" and "abd" the
            ' message shows, the first box is selected and the dialog stays open with no
            ' DialogResult set.
            If tbPassword1.Text = tbPassword2.Text Then
                'set the password
                Me.m_strPassword = tbPassword1.Text
            Else
                MessageBox.Show("The passwords no not match please re-enter", "Export", MessageBoxButtons.OK)
                tbPassword1.SelectAll()
                Exit Sub
            End If
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without setting DialogResult to OK, so the caller does not see an OK result.
        Me.Close()
    End Sub

#End Region

End Class
