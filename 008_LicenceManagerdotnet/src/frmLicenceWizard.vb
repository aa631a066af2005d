#Region "Imports..."

#End Region
''' <summary>
''' Runs a licence activation wizard: the user chooses a new or existing licence store, picks store
''' and backup paths, gets a request code tied to the store's drive, and types an unlock code that
''' is decoded into a clsLicence. Before showing the form, the caller sets the mode flags
''' (FirstNewLic, NewLic, ModifyLic, RenewLic) and LicenceManagerSettingsCopy, and for modify or
''' renew also Licence; Load uses these to remove pages. Results go back through DialogResult, the
''' Licence property and the paths written into the settings copy.
''' </summary>
Public Class frmLicenceWizard

#Region "Member Variables"
    ''' <summary>
    ''' Tracks the New/Existing radio pair; it starts True, which matches WizardPage1_Load checking
    ''' New.
    ''' </summary>
    Private m_bIsNew As Boolean = True
    Private m_bIsScheduler As Boolean = False
    Private m_strProduct As String
    ''' <summary>
    ''' Holds the licence passed in for modify or renew, where Load reads its expiry. Each unlock
    ''' attempt replaces it with the decoded licence, or with Nothing if decoding fails.
    ''' </summary>
    Private m_objLicence As clsLicence
    ''' <summary>
    ''' The wizard reads paths and product from this shared settings object and writes the chosen
    ''' licence and backup paths back into it. Most handlers dereference it directly, so it must be
    ''' set before the pages run.
    ''' </summary>
    Private m_objLicenceManagerSettingsCopy As clsLicenceManagerSettings
    ''' <summary>
    ''' Back colours for the backup Browse button, switched together with its Enabled state.
    ''' </summary>
    Private m_activeColor As Color = Color.LightSteelBlue
    Private m_inactiveColor As Color = Color.LightGray
    Private m_bFirstNewLic As Boolean = False
    Private m_bNewLic As Boolean = False
    Private m_bModifyLic As Boolean = False
    Private m_bRenewLic As Boolean = False
    ''' <summary>
    ''' Kept equal to txtLicCode by its TextChanged handler, and copied into each decoded licence.
    ''' </summary>
    Private m_strRequestCode As String
    ''' <summary>
    ''' Products already installed; only the third constructor sets it. The first-column text of
    ''' each item is compared with the decoded ProductID.
    ''' </summary>
    Private m_productList As ListView
    ''' <summary>
    ''' True only after a successful unlock; it gates Finish and is cleared by Back on page 3.
    ''' </summary>
    Private m_bUnlocked As Boolean = False
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' For modify and renew flows, where Load needs Licence.ExpiryDate.
    ''' </summary>
    Public Sub New(ByVal objLicence As clsLicence)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_objLicence = objLicence
    End Sub

    ''' <summary>
    ''' For new-licence flows, where cmdUnlock_Click checks whether the decoded product is already
    ''' in this list.
    ''' </summary>
    Public Sub New(ByVal productList As ListView)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_productList = productList
    End Sub

#Region "Properties..."
    Public Property RequestCode() As String
        Get
            Return m_strRequestCode
        End Get
        Set(ByVal Value As String)
            m_strRequestCode = Value
        End Set
    End Property

    Public Property FirstNewLic() As Boolean
        Get
            Return m_bFirstNewLic
        End Get
        Set(ByVal Value As Boolean)
            m_bFirstNewLic = Value
        End Set
    End Property

    Public Property NewLic() As Boolean
        Get
            Return m_bNewLic
        End Get
        Set(ByVal Value As Boolean)
            m_bNewLic = Value
        End Set
    End Property

    Public Property ModifyLic() As Boolean
        Get
            Return m_bModifyLic
        End Get
        Set(ByVal Value As Boolean)
            m_bModifyLic = Value
        End Set
    End Property


    Public Property RenewLic() As Boolean
        Get
            Return m_bRenewLic
        End Get
        Set(ByVal Value As Boolean)
            m_bRenewLic = Value
        End Set
    End Property

    Public Property Product() As String
        Get
            Return m_strProduct
        End Get
        Set(ByVal Value As String)
            m_strProduct = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, page 2 appends "-E" to the generated request code.
    ''' </summary>
    Public WriteOnly Property IsScheduler() As Boolean
        Set(ByVal Value As Boolean)
            m_bIsScheduler = Value
        End Set
    End Property

    Public Property IsNew() As Boolean
        Get
            Return m_bIsNew
        End Get
        Set(ByVal Value As Boolean)
            m_bIsNew = Value
        End Set
    End Property

    Public Property LicenceManagerSettingsCopy() As clsLicenceManagerSettings
        Get
            Return m_objLicenceManagerSettingsCopy
        End Get
        Set(ByVal Value As clsLicenceManagerSettings)
            m_objLicenceManagerSettingsCopy = Value
        End Set
    End Property


    ''' <summary>
    ''' Assigning the function name is VB's way of setting the return value, so this getter behaves
    ''' like a plain Return.
    ''' </summary>
    Public Property Licence() As clsLicence
        Get
            Licence = m_objLicence
        End Get
        Set(ByVal Value As clsLicence)
            m_objLicence = Value
        End Set
    End Property

#End Region

#Region "Events"

    Public Event LoadWizardPage2()

#End Region

#Region "Controls Events ..."

    ''' <summary>
    ''' Uses the save dialog only to choose a path and creates no file. The text box shows the
    ''' settings' LicenceFilePath after ParseLicenceFilePath rather than the raw dialog name, so
    ''' both stay consistent.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim strPath As String

        With SaveFileDialog
            ' Set filter options and filter index.
            .Filter = "Licence Store (*" & STR_LICSTORE_EXTENSION & ")|*" & STR_LICSTORE_EXTENSION
            ' Set Dialog Properties
            .FileName = "LicStore" & STR_LICSTORE_EXTENSION
            If Not m_objLicenceManagerSettingsCopy Is Nothing Then
                .InitialDirectory = m_objLicenceManagerSettingsCopy.LicenceFilePath
            End If
            ' If the user cancels, both the settings and the text box are left unchanged.
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                strPath = .FileName
                m_objLicenceManagerSettingsCopy.ParseLicenceFilePath(strPath)
                txtLocation.Text = m_objLicenceManagerSettingsCopy.LicenceFilePath
            End If
        End With
    End Sub

    ''' <summary>
    ''' Fills the instruction labels, then removes wizard pages according to the mode flags set by
    ''' the caller.
    ''' </summary>
    Private Sub frmLicWiz_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblSubscriptionMessage.Text = "This Product is a subscription service and is protected against unauthorised usage." & vbCrLf & vbCrLf & _
            "To obtain a Licence to use this Product please ring QUAVOVEX Customer Centre between 9am and 5pm Monday to Friday on 01632 960 000." & _
            vbCrLf & vbCrLf & "Select ""new"" to continue the Software Security Wizard - you will then be given the opportunity to obtain a new licence." & vbCrLf & vbCrLf & _
            "Alternatively, if your organisation has already obtained a licence, select ""Existing"" to use that one."
        lblLocationOfLicenceFile.Text = "Please select a location for the LicenceStore file." & vbCrLf & _
            "This file should have read and write permissions for" & vbCrLf & _
            "all users of this software." & vbCrLf & vbCrLf & _
            "We recommend that you make a backup of this file" & vbCrLf & _
            "and keep it in safe place."

        lblUnlockText.Text = "Please ring QUAVOVEX Customer Centre between 9am" & vbCrLf & _
            "and 5pm Monday to Friday on 01632 960 000." & vbCrLf & vbCrLf & _
            "They will ask you for the Request Code" & vbCrLf & _
            "shown below." & vbCrLf & vbCrLf & _
            "They will then provide you with a Licence Unlock Code" & vbCrLf & _
            "which you should enter below. Activate the code" & vbCrLf & _
            "by pressing the Unlock button"

        ' if a deFinIt licence then show the relevant text
        If Not m_objLicenceManagerSettingsCopy Is Nothing Then
            If Not m_objLicenceManagerSettingsCopy.Product Is Nothing Then
                ' Contains is case-sensitive; only a matching registration name swaps both labels
                ' to the alternative contact wording.
                If m_objLicenceManagerSettingsCopy.Product.RegProductName.Contains("DefinIT") Then
                    lblSubscriptionMessage.Text = "This Product is a subscription service and is protected against unauthorised usage." & vbCrLf & vbCrLf & _
                    "To obtain a Licence to use this Product you must contact BRIROVIO Bookshops Customer Centre." & vbCrLf & vbCrLf & "Select ""new"" to continue the Software Security Wizard - you will then be given the opportunity to obtain a new licence." & vbCrLf & vbCrLf & _
                    "Alternatively, if your organisation has already obtained a licence, select ""Existing"" to use that one."
                    lblUnlockText.Text = "Please ring BRIROVIO Bookshops Customer Centre between" & vbCrLf & _
            "9am and 5pm Monday to Friday on 01632 960 111." & vbCrLf & vbCrLf & _
            "They will ask you for the Request Code" & vbCrLf & _
            "shown below." & vbCrLf & vbCrLf & _
            "They will then provide you with a Licence Unlock Code" & vbCrLf & _
            "which you should enter below. Activate the code" & vbCrLf & _
            "by pressing the Unlock button"
                End If
            End If
        End If

        ' FirstNewLic is tested first, so it takes priority over the other flags and keeps every
        ' page.
        If m_bFirstNewLic Then
            ' do nothing
        ElseIf m_bNewLic Then
            If Me.Wizard1.Pages.Contains(Me.WizardPage1) Then
                Me.Wizard1.Pages.Remove(Me.WizardPage1)
            End If
            Me.WizardPage2.BackButtonVisible = False
        Else
            ' This branch needs Licence to be set. DateDiff is negative once the licence has
            ' expired, e.g. an expiry 40 days in the past gives -40.
            Dim intDaysToExpiry As Int16
            intDaysToExpiry = DateDiff(DateInterval.Day, CDate(myNow()), CDate(Licence.ExpiryDate))

            ' At -30 or lower (past the grace period), the wizard goes straight to the unlock page
            ' with no way back.
            If intDaysToExpiry <= -30 Then ' Grace period over, can't cancel
                If Me.Wizard1.Pages.Contains(Me.WizardPage1) Then
                    Me.Wizard1.Pages.Remove(Me.WizardPage1)
                End If
                If Me.Wizard1.Pages.Contains(Me.WizardPage2) Then
                    Me.Wizard1.Pages.Remove(Me.WizardPage2)
                End If
                Me.WizardPage3.BackButtonVisible = False
            ElseIf (intDaysToExpiry > -30) And m_bModifyLic Then
                If Me.Wizard1.Pages.Contains(Me.WizardPage1) Then
                    Me.Wizard1.Pages.Remove(Me.WizardPage1)
                End If
                If Me.Wizard1.Pages.Contains(Me.WizardPage2) Then
                    Me.Wizard1.Pages.Remove(Me.WizardPage2)
                End If
                Me.WizardPage3.BackButtonVisible = False
            ElseIf (intDaysToExpiry <= 0) And (m_bRenewLic) Then
                If Me.Wizard1.Pages.Contains(Me.WizardPage1) Then
                    Me.Wizard1.Pages.Remove(Me.WizardPage1)
                End If
                If Me.Wizard1.Pages.Contains(Me.WizardPage2) Then
                    Me.Wizard1.Pages.Remove(Me.WizardPage2)
                End If
                Me.WizardPage3.BackButtonVisible = False
            Else
                ' Add appends, so a page re-added here goes to the end of the page collection.
                If Not Me.Wizard1.Pages.Contains(Me.WizardPage1) Then
                    Me.Wizard1.Pages.Add(Me.WizardPage1)
                End If
                If Not Me.Wizard1.Pages.Contains(Me.WizardPage2) Then
                    Me.Wizard1.Pages.Add(Me.WizardPage2)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decodes the unlock code. For a new licence whose product is already installed, it refuses a
    ''' store or backup path where a file already exists, then reports the outcome.
    ''' </summary>
    Private Sub cmdUnlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUnlock.Click
        m_bUnlocked = DoUnlock()
        Dim count As Integer
        count = 0
        Dim matchFound As Boolean
        matchFound = False
        If m_bUnlocked Then
            If Not m_productList Is Nothing Then
                If m_productList.Items.Count > 0 Then
                    ' Linear scan that stops at the first item whose text equals the decoded
                    ' ProductID. The scan only runs when decoding succeeded, so m_objLicence is
                    ' not Nothing here.
                    For count = 0 To m_productList.Items.Count - 1
                        If m_productList.Items(count).Text = m_objLicence.ProductID Then
                            matchFound = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        ' Prevents a new licence for an installed product from landing on an existing store or
        ' backup file. SelectedIndex 0 returns the user to the first page still in the wizard.
        If m_bNewLic And matchFound Then
            If IO.File.Exists(txtLocation.Text) Then
                MessageBox.Show("Path already contains the licence file for " & m_objLicence.ProductID & vbCrLf & _
                    "Please select different location for the new licence store.", _
                    "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Wizard1.SelectedIndex = 0
                Exit Sub
            ElseIf (chkBackup.Checked) AndAlso (IO.File.Exists(txtBackupFile.Text)) Then
                MessageBox.Show("Backup Path already contains the backup licence file for " & m_objLicence.ProductID & vbCrLf & _
                    "Please select different backup location for the new licence store.", _
                    "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Wizard1.SelectedIndex = 0
                Exit Sub
            End If
        End If
        If m_bUnlocked = True Then
            MessageBox.Show("Thank you, unlock code accepted." & vbCrLf & "Please click Finish to continue.", "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.WizardPage3.FinishButtonEnabled = CType(0, ActiproSoftware.Wizard.WizardButtonEnabledDefault)
        Else
            MessageBox.Show("The unlock code provided is not correct.", "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' The two radio handlers mirror each other. Setting the other button to the value it already
    ''' holds raises no further CheckedChanged, so the pair settles after one round.
    ''' </summary>
    Private Sub radNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNew.CheckedChanged
        If radNew.Checked = True Then
            radExisting.Checked = False
            m_bIsNew = True
        Else
            radExisting.Checked = True
            m_bIsNew = False
        End If
    End Sub

    Private Sub radExisting_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExisting.CheckedChanged
        If radExisting.Checked = True Then
            radNew.Checked = False
            m_bIsNew = False
        Else
            radNew.Checked = True
            m_bIsNew = True
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the backup path box and its Browse button together, with matching
    ''' colours.
    ''' </summary>
    Private Sub chkBackup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBackup.CheckedChanged
        If chkBackup.Checked = True Then
            txtBackupFile.Enabled = True
            cmdBrowseBackup.Enabled = True
            cmdBrowseBackup.BackColor = m_activeColor
        ElseIf chkBackup.Checked = False Then
            txtBackupFile.Enabled = False
            cmdBrowseBackup.Enabled = False
            cmdBrowseBackup.BackColor = m_inactiveColor
        End If
    End Sub

    ''' <summary>
    ''' Relies on SelectLicenceFileBackup to update BackupPath; an empty result leaves the text box
    ''' as it was.
    ''' </summary>
    Private Sub cmdBrowseBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseBackup.Click
        m_objLicenceManagerSettingsCopy.SelectLicenceFileBackup("Licence Backup Location")
        If Not m_objLicenceManagerSettingsCopy.BackupPath = "" Then
            txtBackupFile.Text = m_objLicenceManagerSettingsCopy.BackupPath
        End If
    End Sub
#End Region

#Region "Wizard Events"

    ''' <summary>
    ''' Defaults to New every time page 1 loads, which also sets m_bIsNew through the radio handler.
    ''' </summary>
    Private Sub WizardPage1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WizardPage1.Load
        radNew.Checked = True
    End Sub

    ''' <summary>
    ''' With New selected, page 2 is re-captioned and navigation continues. With Existing selected,
    ''' navigation is cancelled and an existing store file is picked instead.
    ''' </summary>
    Private Sub WizardPage1_NextButtonClick(ByVal sender As Object, ByVal e As ActiproSoftware.Wizard.WizardPageCancelEventArgs) Handles WizardPage1.NextButtonClick
        If m_bIsNew Then
            Me.WizardPage2.PageCaption = "New Licence"
            Me.WizardPage2.PageDescription = "Select a location for your new licence."
        Else
            ' Cancelling keeps the wizard on page 1. Setting DialogResult to OK on a modal form
            ' then closes it with the chosen file recorded in the settings.
            e.Cancel = True
            If m_objLicenceManagerSettingsCopy.SelectLicenceFile("Select LicenceStore File to Use...") Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loading page 2 enables the backup controls whatever the checkbox shows, then fills in
    ''' default or existing paths.
    ''' </summary>
    Private Sub WizardPage2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WizardPage2.Load
        txtBackupFile.Enabled = True
        cmdBrowseBackup.Enabled = True
        cmdBrowseBackup.BackColor = m_activeColor

        Dim intIndex As Integer
        Dim intFoundIndex As Integer
        Dim intAbsoluteIndex As Integer
        ' Finds the last backslash in the running assembly's path. Each hit moves the loop index
        ' to the hit, and Next steps past it; IndexOf returns -1 once none remain, which ends the
        ' loop. For C:\App\bin\LM.exe the hits are 2, 6 and 10, so intFoundIndex ends at 10.
        For intAbsoluteIndex = 0 To System.Reflection.Assembly.GetExecutingAssembly().Location.Length - 1
            intIndex = System.Reflection.Assembly.GetExecutingAssembly().Location.IndexOf("\", intAbsoluteIndex)
            If intIndex <= 0 Then
                Exit For
            Else
                intAbsoluteIndex = intIndex
                intFoundIndex = intIndex
            End If
        Next

        ' Keeps everything up to and including that backslash, e.g. C:\App\bin\. If no backslash
        ' is found after index 0, intFoundIndex stays 0 and only the first character is kept.
        Dim strPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location.Remove(intFoundIndex + 1, System.Reflection.Assembly.GetExecutingAssembly().Location.Length - intFoundIndex - 1)
        ' A first licence defaults to a Licences folder under the program folder, e.g.
        ' C:\App\bin\Licences\LicStore plus the store extension, with a backup named "Backup of "
        ' plus the file name in the same directory.
        If m_bFirstNewLic Then

            strPath = strPath.TrimEnd("\"c) & "\Licences\LicStore" & STR_LICSTORE_EXTENSION
            m_objLicenceManagerSettingsCopy.ParseLicenceFilePath(strPath)
            txtLocation.Text = m_objLicenceManagerSettingsCopy.LicenceFilePath
            m_objLicenceManagerSettingsCopy.BackupPath = m_objLicenceManagerSettingsCopy.LicenceFileDrive & "\" & m_objLicenceManagerSettingsCopy.LicenceFileDirectory & "\Backup of " & m_objLicenceManagerSettingsCopy.LicenceFileName
            txtBackupFile.Text = m_objLicenceManagerSettingsCopy.BackupPath

        Else
            ' Other modes show whatever paths the settings copy already holds.
            txtLocation.Text = m_objLicenceManagerSettingsCopy.LicenceFilePath
            txtBackupFile.Text = m_objLicenceManagerSettingsCopy.BackupPath
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failure cancels navigation: empty location, removable
    ''' drive, no drive serial, then a missing backup path when backups are on. Only when all pass
    ''' is the request code produced.
    ''' </summary>
    Private Sub WizardPage2_NextButtonClick(ByVal sender As Object, ByVal e As ActiproSoftware.Wizard.WizardPageCancelEventArgs) Handles WizardPage2.NextButtonClick
        If txtLocation.Text = "" Then
            MessageBox.Show("Please select a valid location for the licence store.", "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
            Exit Sub
        ElseIf (IsRemovableDrive(m_objLicenceManagerSettingsCopy.LicenceFileDrive)) Then
            MessageBox.Show("The location: '" & m_objLicenceManagerSettingsCopy.LicenceFilePath & "' appears to be a removable drive." & vbCrLf & _
                "You cannot have a licence store on a removable drive." & vbCrLf & vbCrLf & STR_SOFTWARE_SUPPORT_MESSAGE, "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
            Exit Sub
        ElseIf HardDriveSerial(m_objLicenceManagerSettingsCopy.LicenceFilePath) = "" Then 'we haven't got a serial number - bail out
            e.Cancel = True
            Exit Sub
        ElseIf chkBackup.Checked AndAlso txtBackupFile.Text = "" Then
            MessageBox.Show("Please select a valid location for the backup licence store.", "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
            Exit Sub
        Else ' all OK
            Dim objLicenceUtils As New clsLicenceUtils
            ' The request code comes from the licence file path. UnscrambleLicenceCode reads the
            ' drive serial from the same path, so changing the location after this point decodes
            ' against a different drive.
            Me.txtLicCode.Text = objLicenceUtils.GenerateLicenceRequestCode(m_objLicenceManagerSettingsCopy.LicenceFilePath)
            If m_bIsScheduler Then
                ' Setting the text also updates RequestCode through txtLicCode_TextChanged.
                Me.txtLicCode.Text = Me.txtLicCode.Text & "-E"
            End If
            Me.WizardPage3.FinishButtonEnabled = CType(1, ActiproSoftware.Wizard.WizardButtonEnabledDefault)
        End If
    End Sub

    ''' <summary>
    ''' Focus goes to Unlock so the user can type a code and press it straight away.
    ''' </summary>
    Private Sub WizardPage3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WizardPage3.Load
        cmdUnlock.Focus()
    End Sub

    ''' <summary>
    ''' Closes with OK only after a successful unlock; otherwise it asks the user to unlock first.
    ''' </summary>
    Private Sub WizardPage3_FinishButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardPage3.FinishButtonClick
        If m_bUnlocked Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' For new licences with backups unchecked, the backup path filled in by page 2 is
            ' cleared so the caller does not use it.
            If (Not chkBackup.Checked) And (m_bNewLic Or m_bFirstNewLic) Then
                m_objLicenceManagerSettingsCopy.BackupPath = ""
            End If
            Me.Close()
        Else
            MessageBox.Show("Please enter an unlock code and press unlock first.", "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Leaving page 3 discards the unlock, so returning requires unlocking again.
    ''' </summary>
    Private Sub WizardPage3_BackButtonClick(ByVal sender As Object, ByVal e As ActiproSoftware.Wizard.WizardPageCancelEventArgs) Handles WizardPage3.BackButtonClick
        m_bUnlocked = False
    End Sub

    ''' <summary>
    ''' Cancel on page 3 closes the form with DialogResult Cancel.
    ''' </summary>
    Private Sub WizardPage3_CancelButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardPage3.CancelButtonClick
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Uppercasing makes typed lowercase hex letters match the uppercase output of Hex() used in
    ''' the checksum test.
    ''' </summary>
    Private Function DoUnlock() As Boolean
        Dim str As String

        str = UCase(txtUnlockCode.Text)
        m_objLicence = UnscrambleLicenceCode(str)
        If Not m_objLicence Is Nothing Then
            DoUnlock = True
        Else
            DoUnlock = False
        End If
    End Function

    ''' <summary>
    ''' Splits off the last character as a checksum, recomputes a checksum over the rest, and
    ''' compares the two as hex. Because the parameter is ByRef, a variable passed in loses its last
    ''' character.
    ''' </summary>
    Public Function CompareChecksum(ByRef str_Renamed As String) As Boolean
        Dim sngCheckSum As Short
        Dim strCheckSum As String

        CompareChecksum = False 'Assume wrong checksum

        strCheckSum = Microsoft.VisualBasic.Right(str_Renamed, 1)
        str_Renamed = Microsoft.VisualBasic.Left(str_Renamed, Len(str_Renamed) - 1)

        ' Check the scrambled string for corruption, in case it has been edited.
        Dim objLicenceUtils As New clsLicenceUtils
        sngCheckSum = objLicenceUtils.GenerateChecksum(str_Renamed)

        ' Hex() yields uppercase with no leading zero, so only a checksum from 0 to 15 can equal
        ' the single character, e.g. 11 gives "B".
        If Hex(sngCheckSum) = strCheckSum Then CompareChecksum = True 'Good
    End Function

    ''' <summary>
    ''' Turns the unlock code into a licence. The code is split into two hex groups and its checksum
    ''' verified; each group is XORed with values taken from the store drive's serial; fields are
    ''' then read from fixed digit positions. Any failure returns Nothing, which DoUnlock reports as
    ''' a wrong code.
    ''' </summary>
    Private Function UnscrambleLicenceCode(ByRef licenceCode As String) As clsLicence
        Dim strHardDriveSerial As String
        Dim intLineOneDecr As Integer
        Dim intLineTwoDecr As Integer
        Dim objLicence As clsLicence
        Dim strLineOne As String
        Dim strLineTwo As String

        Try
            objLicence = New clsLicence

            strHardDriveSerial = HardDriveSerial(m_objLicenceManagerSettingsCopy.LicenceFilePath)
            'Break the code into 2 lines
            strLineOne = Microsoft.VisualBasic.Left(licenceCode, 4) & Mid(licenceCode, 6, 4)
            ' Line one is characters 1-4 and 6-9 of the code, with character 5 skipped; line two
            ' is the last six characters, the sixth being the checksum.
            strLineTwo = Microsoft.VisualBasic.Right(licenceCode, 6)
            ' The argument is an expression, so VB passes a temporary copy ByRef.
            ' CompareChecksum's removal of the last character therefore does not reach strLineTwo,
            ' which is why the next line trims it.
            If Not CompareChecksum(strLineOne & strLineTwo) Then Err.Raise(2113, "LM.LicenceManager.UnscrambleLicenceCode")
            strLineTwo = Microsoft.VisualBasic.Left(strLineTwo, 5)

            ' Convert hex string to numeric value (base 10) decrypt then convert back to hex, convert both lines back to hex strings. 
            intLineOneDecr = Val("&h" & strLineOne)
            intLineTwoDecr = Val("&h" & strLineTwo)
            ' XOR with 1st 7 characters of HD serial (which lie sometime during the Jan 1900s)
            intLineOneDecr = intLineOneDecr Xor Val("&h" & Microsoft.VisualBasic.Left(strHardDriveSerial, 7))
            ' On encoding the value XORed above was added to 268435456, hence reverse this process
            intLineTwoDecr = intLineTwoDecr Xor Val("&h1000" & Microsoft.VisualBasic.Left(strHardDriveSerial, 4))
            intLineTwoDecr = intLineTwoDecr - 268435456
            ' Line one is left-padded to 8 hex digits so the fixed positions read by the Extract
            ' functions stay put. Line two is not padded, so its positions count from its first
            ' significant digit.
            strLineOne = Microsoft.VisualBasic.Right("00000000" & Hex(intLineOneDecr), 8)
            strLineTwo = Hex(intLineTwoDecr)

            With objLicence
                ' IsStandalone is set before ProductID because ExtractProductID takes it as an
                ' argument.
                .ExpiryDate = ExtractExpiryDate(strLineOne, strLineTwo)
                .GracePeriod = -30 'The Grace Period is stored in the Settings.ini file, we set it to -30 to denote that it needs reading in.
                .InceptionDate = myNow()
                .DateLastUsed = myNow()
                .IsStandalone = ExtractIsStandAlone(strLineOne, strLineTwo)
                .ProductID = ExtractProductID(strLineOne, strLineTwo, .IsStandalone)
                .ServiceLevel = ExtractServiceLevel(strLineOne, strLineTwo)
                .Seats = ExtractSeats(strLineOne, strLineTwo)
                ' The reminder period is fixed at 30 for every decoded licence.
                .ReminderPeriod = 30
                .PathToLicence = m_objLicenceManagerSettingsCopy.LicenceFilePath
                .LicenceFileDrive = m_objLicenceManagerSettingsCopy.LicenceFileDrive
                .LicenceFileDirectory = m_objLicenceManagerSettingsCopy.LicenceFileDirectory
                .LicenceFileName = m_objLicenceManagerSettingsCopy.LicenceFileName
                .HostComputerID = strHardDriveSerial
                ' This is the request code shown on page 2, copied into the licence through
                ' txtLicCode_TextChanged.
                .RequestCode = RequestCode
                .PathToLicenceBackup = m_objLicenceManagerSettingsCopy.BackupPath
            End With

            Dim intDuration As Int16
            intDuration = ExtractDuration(strLineOne, strLineTwo)

            ' Clock sanity check: if the expiry is further ahead than the encoded duration allows,
            ' the code is rejected. For example, a 12-month licence whose expiry is 14 months from
            ' the clock's date fails.
            If myMonthDiff(myNow(), objLicence.ExpiryDate) > intDuration Then
                MessageBox.Show("QUAVOVEX Licence Manager reports that the date on your computer" & vbCrLf & _
                    "Is " & Now & ". However the licence you are trying to install" & vbCrLf & _
                    "is valid for " & CStr(intDuration) & " month(s) and expires on " & objLicence.ExpiryDate & "." & vbCrLf & _
                    "It is likely there is a problem with the clock on your system." & vbCrLf & vbCrLf & _
                    STR_SOFTWARE_SUPPORT_MESSAGE, _
                    "QUAVOVEX Licence Manager", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' The raised error is caught below, so the function returns Nothing.
                Err.Raise(2998)
                UnscrambleLicenceCode = Nothing
                Exit Function
            End If

            UnscrambleLicenceCode = objLicence
        Catch ex As Exception
            ' Catches the checksum error, the clock error and any conversion failure, such as a
            ' hex value too large for Integer.
            UnscrambleLicenceCode = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the duration in months from two hex digits: the last character of line two as the high
    ''' digit and its 4th as the low digit, e.g. "0" and "C" give 12.
    ''' </summary>
    Private Function ExtractDuration(ByRef strLOne As String, ByRef strLTwo As String) As Int16
        Try
            ExtractDuration = Val("&h" & Microsoft.VisualBasic.Right(strLTwo, 1) & Mid(strLTwo, 4, 1))
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Maps the 4th hex digit of line one to a product name. Digits n and n+8 give the same
    ''' product, e.g. 3 and 11, because the high bit of that digit carries the standalone flag
    ''' instead.
    ''' </summary>
    Public Function ExtractProductID(ByRef strLOne As String, ByRef strLTwo As String, ByVal isStandalone As Boolean) As String
        ' We base it on the 4th character of the first line (index of '3') to fit in with the scheme on
        ' the decrypted hex representation of this character
        Try
            Select Case CShort(Val("&h" & Mid(strLOne, 4, 1)))
                Case 0, 8 : Return "Scheduler"
                Case 1, 9 : Return "ContractAdministrator"
                Case 2, 10 : Return "QUAVOVEXPerspective"
                Case 3, 11 : Return "DefinIT"
                Case 4, 12 : Return "QUAVOVEXProduct5"
                Case 5, 13 : Return "QUAVOVEXProduct6"
                Case 6, 14 : Return "QUAVOVEXProduct7"
                Case 7, 15 : Return "QUAVOVEXProduct8"
                Case Else : Return "NA"
            End Select
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function ExtractIsStandAlone(ByRef strLOne As String, ByRef strLTwo As String) As String
        ' We base it on the 4th character of the first line (index of '3') to fit in with the scheme on
        ' the decrypted hex representation of this character
        Try
            ' The same digit as ExtractProductID: 0-7 means standalone and 8-15 means not, e.g.
            ' "B" (11) returns STR_FALSE.
            If CShort(Val("&h" & Mid(strLOne, 4, 1))) < 8 Then
                Return STR_TRUE
            Else
                Return STR_FALSE
            End If
        Catch ex As Exception
        End Try
        Return "NA"
    End Function

    ''' <summary>
    ''' Reads the 3rd character of line two as a decimal digit, not hex. A hex letter there fails
    ''' CShort, and the Catch returns Nothing.
    ''' </summary>
    Private Function ExtractServiceLevel(ByRef strLOne As String, ByRef strLTwo As String) As String
        Try
            Select Case CShort(Mid(strLTwo, 3, 1))
                Case 0 : Return "De Luxe"
                Case 1 : Return "Standard"
                Case 2 : Return "Basic"
                Case Else : Return "NA"
            End Select
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a dd/mm/20yy string from hex digit pairs in the two lines, each converted to decimal
    ''' and padded to two digits.
    ''' </summary>
    Private Function ExtractExpiryDate(ByRef strLOne As String, ByRef strLTwo As String) As String
        Try
            Dim strDay As String
            Dim strMonth As String
            Dim strYear As String
            'This is the decode of the DECIMAL expiry date calculation
            strYear = "20" & Microsoft.VisualBasic.Right("00" & CStr(Val("&h" & Mid(strLOne, 3, 1) & Microsoft.VisualBasic.Left(strLOne, 1))), 2)
            ' The month is one hex digit, the first of line two, e.g. "C" gives 12, which is
            ' padded to "12".
            strMonth = Microsoft.VisualBasic.Right("00" & Val("&h" & Microsoft.VisualBasic.Left(strLTwo, 1)), 2)
            ' The day uses the 5th character of line one as the high digit and the 2nd as the low,
            ' e.g. "1" and "F" give &H1F = 31.
            strDay = Microsoft.VisualBasic.Right("00" & Val("&h" & Mid(strLOne, 5, 1) & Mid(strLOne, 2, 1)), 2)

            ExtractExpiryDate = strDay & "/" & strMonth & "/" & strYear
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads seats as two hex digits: the 2nd character of line two as high and the 6th of line one
    ''' as low. The "&amp;H" string is converted to Short on assignment, so "0" and "A" give 10.
    ''' </summary>
    Public Function ExtractSeats(ByRef strLOne As String, ByRef strLTwo As String) As Short
        Try
            'The character numbers relate to the decode of the DECIMAL seats calculation
            ExtractSeats = "&H" & Mid(strLTwo, 2, 1) & Mid(strLOne, 6, 1)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Keeps RequestCode equal to the code shown, so it reaches UnscrambleLicenceCode.
    ''' </summary>
    Private Sub txtLicCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicCode.TextChanged
        Me.RequestCode = Me.txtLicCode.Text
    End Sub
End Class
