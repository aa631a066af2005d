' Collects the settings for a new cost-tracking spreadsheet, which is either blank or built from
' an existing schedule file, and exposes them through read-only properties for the caller once the
' dialog returns OK. On load, the currency combo is filled from the currency enum and the save
' location is seeded from StartUpFilePath. The browse buttons and the mode radio button keep the
' file name, the save-location label and StartUpFilePath in step, and StartUpFilePath is both read
' and written here. Create validates according to the chosen mode. It closes with DialogResult OK
' only when every check passes, and only the schedule path records the file type.
Imports QuadeLix

Public Class frmCreateNewSpreadsheet

    ''' <summary>
    ''' Assigned only in btnCreate_Click's schedule branch after validation passes, so in blank mode
    ''' it keeps the enum's default value.
    ''' </summary>
    Private m_eSelectedQUAVOVEXFileType As NBSCTShared.QUAVOVEXFileType

#Region "Properites"
    ''' <summary>
    ''' Spreadsheet Save Location
    ''' </summary>
    ''' <returns>String</returns>
    Friend ReadOnly Property NewSpreadSheetLocation() As String
        Get
            Return lblSaveLocation2.Text
        End Get
    End Property
    ''' <summary>
    ''' Spreadsheet Name
    ''' </summary>
    ''' <returns>String</returns>
    Friend ReadOnly Property NewSpreadSheetName() As String
        Get
            Dim strName As String
            ' Appends the spreadsheet extension when it is missing. For example, "Costs" becomes
            ' "Costs." plus the extension, while a name that already ends with that extension is
            ' only trimmed.
            If txtFileName.Text.EndsWith("." & My.Settings.NBSCT_FILE_EXTENSION) Then
                strName = txtFileName.Text.Trim
            Else
                strName = (txtFileName.Text & "." & My.Settings.NBSCT_FILE_EXTENSION).Trim
            End If
            Return strName
        End Get
    End Property
    ''' <summary>
    ''' Spreadsheet Location
    ''' </summary>
    ''' <returns>String</returns>
    Friend ReadOnly Property SpreadSheetLocation() As String
        Get
            ' Derived from the schedule path, not from the save label. For example,
            ' C:\Jobs\plan.xml gives C:\Jobs.
            Return IO.Path.GetDirectoryName(txtBrowseSched.Text)
        End Get
    End Property
    ''' <summary>
    ''' Spreadsheet Name
    ''' </summary>
    ''' <returns>String</returns>
    Friend ReadOnly Property SpreadSheetName() As String
        Get
            Return IO.Path.GetFileName(txtBrowseSched.Text).Trim
        End Get
    End Property

    ''' <summary>
    ''' Selected Schedule Of Work Type
    ''' </summary>
    ''' <returns>QUAVOVEXFileType</returns>
    Friend ReadOnly Property SelectedQUAVOVEXFileType() As NBSCTShared.QUAVOVEXFileType
        Get
            Return m_eSelectedQUAVOVEXFileType
        End Get
    End Property
    ''' <summary>
    ''' Schedule of Work Location
    ''' </summary>
    ''' <returns>String</returns>
    Friend ReadOnly Property ScheduleLocation() As String
        Get
            Return txtBrowseSched.Text
        End Get
    End Property
    ''' <summary>
    ''' New Database Currency Type
    ''' </summary>
    ''' <returns>String</returns>
    Friend ReadOnly Property Currency() As String
        Get
            ' Yields the Value of the selected DictionaryEntry, which is the currency enum member
            ' name, because Load sets ValueMember to "Value".
            Return cbbCurrency.SelectedValue
        End Get
    End Property
    ''' <summary>
    '''  Check for which Database creation type
    ''' </summary>
    ''' <returns>Boolean</returns>
    Friend ReadOnly Property CreateBlankDataBase() As Boolean
        Get
            Return rbCreateBlank.Checked
        End Get
    End Property
#End Region


    Private Sub frmCreateNewSpreadsheet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim LDictionaryList As New ArrayList
        ' Enum member names are used both to look up each currency symbol and as the value
        ' returned by Currency.
        Dim LCurrencyNames() = [Enum].GetNames(GetType(CostTrackingSpreadSheet.QUAVOVEXCurrencyValue))
        'build a simpele combobox datasource and bind to the combo
        For Each LNames As String In LCurrencyNames
            ' Each entry pairs a display Key (the symbol from ReturnCurrencySymbol) with a Value
            ' (the enum name), so the combo shows symbols but reports names.
            LDictionaryList.Add( _
               New DictionaryEntry(CostTrackingSpreadSheet.ReturnCurrencySymbol([Enum].Parse(GetType(CostTrackingSpreadSheet.QUAVOVEXCurrencyValue), LNames)), LNames))
        Next
        cbbCurrency.DataSource = LDictionaryList
        cbbCurrency.DisplayMember = "Key"
        cbbCurrency.ValueMember = "Value"
        ' The save location starts at the shared StartUpFilePath until a browse changes it.
        lblSaveLocation2.Text = StartUpFilePath
    End Sub

    ''' <summary>
    ''' Handles both text boxes and only ever enables Create, never disables it. Create therefore
    ''' stays enabled until rbBrowse_CheckedChanged turns it off, and btnCreate_Click re-checks
    ''' everything regardless.
    ''' </summary>
    Private Sub txtBrowseSched_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBrowseSched.TextChanged, txtFileName.TextChanged
        If rbCreateBlank.Checked Then
            If Not String.IsNullOrEmpty(txtFileName.Text) Then
                btnCreate.Enabled = True
            End If
        ElseIf Not String.IsNullOrEmpty(txtBrowseSched.Text) AndAlso Not String.IsNullOrEmpty(txtFileName.Text) Then
            btnCreate.Enabled = True
        End If
    End Sub

    Private Sub btnBrowseSched_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseSched.Click
        With OpenFileDialog1
            .InitialDirectory = StartUpFilePath
            ' The text box normally holds a file path, so the dialog starts at StartUpFilePath
            ' unless the text happens to name an existing folder.
            If IO.Directory.Exists(txtBrowseSched.Text) Then
                .InitialDirectory = txtBrowseSched.Text
            End If

            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                txtBrowseSched.Text = .FileName
                Dim lFile As New IO.FileInfo(.FileName)
                lblSaveLocation2.Text = lFile.DirectoryName
                txtFileName.Text = IO.Path.GetFileNameWithoutExtension(.FileName) & "." & My.Settings.NBSCT_FILE_EXTENSION
                StartUpFilePath = lFile.DirectoryName
            End If
        End With
    End Sub

    Private Sub btnBrowseSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseSave.Click
        With FolderBrowserDialog1
            ' Uses the file-name text as the starting folder only if it names an existing
            ' directory, and otherwise starts at StartUpFilePath.
            If IO.Directory.Exists(txtFileName.Text) Then
                .SelectedPath = txtFileName.Text
            Else
                .SelectedPath = StartUpFilePath
            End If

            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If rbCreateBlank.Checked Then
                    lblSaveLocation2.Text = .SelectedPath
                    btnCreate.Enabled = True
                    StartUpFilePath = .SelectedPath
                Else
                    ' Passing the name through NewSpreadSheetName adds the spreadsheet extension
                    ' if the user removed it.
                    txtFileName.Text = NewSpreadSheetName
                    lblSaveLocation2.Text = .SelectedPath
                    StartUpFilePath = .SelectedPath
                End If
            End If

        End With
    End Sub

    Private Sub btnCreate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim lReturn As Boolean = True
        Dim LMsgBoxResult As MsgBoxResult
        If rbCreateBlank.Checked Then
            If Not String.IsNullOrEmpty(lblSaveLocation2.Text) Then
                Dim lDirectory As New IO.DirectoryInfo(lblSaveLocation2.Text)
                ' The target path is the save label and the name joined with a backslash, which is
                ' the same path checked for overwrite below.
                Dim lFullFile As String = NewSpreadSheetLocation & "\" & NewSpreadSheetName
                'File Already Exists
                If IO.File.Exists(lFullFile) Then
                    LMsgBoxResult = MsgBox(lFullFile & vbNewLine & _
                                "already exists." & vbNewLine & vbNewLine & _
                                "Do you want to overwrite it?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Settings.NBSCT_APPLICATION_TITLE)
                    If LMsgBoxResult = MsgBoxResult.No Then
                        txtFileName.SelectAll()
                        txtFileName.Focus()
                        lReturn = False
                    End If
                End If
                'check for a valid save location
                If Not lDirectory.Exists Then
                    MessageBox.Show("Please select a valid save location.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    lReturn = False
                End If
                If String.IsNullOrEmpty(txtFileName.Text) Then
                    MessageBox.Show("Please enter a name for your project.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    lReturn = False
                End If
                ' Closes only when no check failed, so the user can correct the inputs while the
                ' dialog stays open.
                If lReturn Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Else
                MessageBox.Show("Please select a location for your project.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                lReturn = False
                Exit Sub
            End If
        Else
            ' lFile is Nothing when the schedule path does not exist. The check below catches this
            ' before lFile.Name is read when the file type is recorded.
            Dim lFile As IO.FileInfo = If(IO.File.Exists(txtBrowseSched.Text), New IO.FileInfo(txtBrowseSched.Text), Nothing)
            Dim lDirectory As New IO.DirectoryInfo(lblSaveLocation2.Text)

            Dim lFullFile As String = NewSpreadSheetLocation & "\" & NewSpreadSheetName
            'File Already Exists
            If IO.File.Exists(lFullFile) Then
                LMsgBoxResult = MsgBox(lFullFile & vbNewLine & _
                                "already exists." & vbNewLine & vbNewLine & _
                                "Do you want to overwrite it?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Settings.NBSCT_APPLICATION_TITLE)
                If LMsgBoxResult = MsgBoxResult.No Then
                    txtFileName.SelectAll()
                    txtFileName.Focus()
                    lReturn = False
                End If
            End If
            'File does not exists
            If lFile Is Nothing OrElse Not lDirectory.Exists Then
                MessageBox.Show("Please select a valid Schedule file and save location.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtFileName.SelectAll()
                txtFileName.Focus()
                lReturn = False
            End If
            If String.IsNullOrEmpty(lblSaveLocation2.Text) Then
                MessageBox.Show("Please select a location for your project.", My.Settings.NBSCT_APPLICATION_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                lReturn = False
            End If
            ' Rejects names containing any character in Path.GetInvalidFileNameChars, for example
            ' '?' or '|'. This check exists only in the schedule branch.
            If NewSpreadSheetName.IndexOfAny(IO.Path.GetInvalidFileNameChars()) <> -1 Then
                MessageBox.Show("There is an Invalid character in the filename.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                lReturn = False
            End If
            If lReturn Then
                ' The file type comes from the schedule file's name and is stored so
                ' SelectedQUAVOVEXFileType can report it after the dialog closes.
                m_eSelectedQUAVOVEXFileType = NBSCTShared.GetFileTypeBasedOnFileName(lFile.Name)
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub llblHelpLink1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblHelpLink1.LinkClicked
        ' Opens the named topic in the help file that MakeResource resolves. The second link opens
        ' a different topic, and the Help button reuses this one.
        Help.ShowHelp(Me, MakeResource(enResType.Help, ""), HelpNavigator.Topic, "CostTrackingCreate.htm")
    End Sub
    Private Sub llblHelpLink2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblHelpLink2.LinkClicked
        Help.ShowHelp(Me, MakeResource(enResType.Help, ""), HelpNavigator.Topic, "CostTrackingEditing.htm")
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, MakeResource(enResType.Help, ""), HelpNavigator.Topic, "CostTrackingCreate.htm")
    End Sub

    Private Sub rbBrowse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbBrowse.CheckedChanged
        Dim tSchedFile As NBSCTShared.QUAVOVEXFileType
        If rbBrowse.Checked Then
            txtBrowseSched.BackColor = System.Drawing.Color.FromName("window")
            If Not String.IsNullOrEmpty(txtBrowseSched.Text) Then
                ' Detects the schedule type from the file name so its extension can be stripped in
                ' the next step.
                tSchedFile = GetFileTypeBasedOnFileName(New IO.FileInfo(txtBrowseSched.Text).Name)
                ' Replace removes every occurrence of the schedule extension string from the name
                ' before the spreadsheet extension is appended, so the name switches to the
                ' schedule's base name with the spreadsheet extension.
                txtFileName.Text = New IO.FileInfo(txtBrowseSched.Text).Name.Replace(QUAVOVEXFileExtension(tSchedFile), "") & "." & My.Settings.NBSCT_FILE_EXTENSION
            Else
                ' With no schedule chosen, Create is disabled and the name is cleared until a
                ' schedule is browsed.
                btnCreate.Enabled = False
                txtFileName.Text = String.Empty
            End If
        Else
            txtBrowseSched.BackColor = System.Drawing.Color.FromName("control")
            ' Blank mode always resets the name to this fixed default, overwriting whatever was
            ' typed.
            txtFileName.Text = "New Document.sdlx"
        End If
        ' The schedule text box and its browse button are usable only in schedule mode.
        txtBrowseSched.Enabled = rbBrowse.Checked
        btnBrowseSched.Enabled = rbBrowse.Checked
        ' Each mode switch resets the save label to StartUpFilePath, which every successful browse
        ' also updates.
        lblSaveLocation2.Text = StartUpFilePath
    End Sub

End Class
