Partial Class frmPrintOptions
    Inherits System.Windows.Forms.Form

    Private m_colStyles As Collection = New Collection()
    Private m_bSectionsNeedSaving As Boolean = False
    Private m_bAllowEvents As Boolean = True
    Private m_bShowHeaderFooterAndStylesTab As Boolean = True
    Private m_bAllowCheck As Boolean = True
    Private m_bAllowGroupCheck As Boolean = True
    Private m_bInitialising As Boolean = True
    Private REGLOC_DONTSHOWMEAGAIN As String = ""

    <System.CLSCompliant(False)>
    Public Sub New(ByVal objWorkspace As SpecData2.Workspace, ByVal objSpecification As SpecData2.Specification, ByVal enOpType As modPublicMethods.enuOperationType, Optional ByVal enExportType As modPublicMethods.ExportType = modPublicMethods.ExportType.PDF, Optional ByVal colSelectedSections As Collection = Nothing, Optional ByVal colDirtySections As Collection = Nothing, Optional ByVal isSpecListView As Boolean = False, Optional ByVal colSelectedSchedules As Collection = Nothing, Optional ByVal bSpecContainsSchedules As Boolean = False)
        InitializeComponent()
        InitializeCustom(objWorkspace, objSpecification, enOpType, enExportType, colSelectedSections, colDirtySections, isSpecListView, colSelectedSchedules, bSpecContainsSchedules)
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlTabLabels As System.Windows.Forms.Panel
    Friend WithEvents lblStyles As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlContentLayout As System.Windows.Forms.Panel
    Friend WithEvents chkContents As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents pnlStyles As System.Windows.Forms.Panel
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents cmdColorPick As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chkUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents cboFontFamily As System.Windows.Forms.ComboBox
    Friend WithEvents cboStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents radRunAll As System.Windows.Forms.RadioButton
    Friend WithEvents radRunGroups As System.Windows.Forms.RadioButton
    Friend WithEvents txtRunAll As System.Windows.Forms.TextBox
    Friend WithEvents txtRunGroups As System.Windows.Forms.TextBox
    Friend WithEvents pnlSpecification As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents radPrintAll As System.Windows.Forms.RadioButton
    Friend WithEvents radPrintPartial As System.Windows.Forms.RadioButton
    Friend WithEvents lblHandF As System.Windows.Forms.Label
    Friend WithEvents cmdPageNo As System.Windows.Forms.Button
    Friend WithEvents cmdPageXofY As System.Windows.Forms.Button
    Friend WithEvents cmdDate As System.Windows.Forms.Button
    Friend WithEvents cmdTime As System.Windows.Forms.Button
    Friend WithEvents cmdPageTotal As System.Windows.Forms.Button
    Friend WithEvents cmdProject As System.Windows.Forms.Button
    Friend WithEvents cmdLogo As System.Windows.Forms.Button
    Friend WithEvents cmdWSStatus As System.Windows.Forms.Button
    Friend WithEvents cmdWSTitle As System.Windows.Forms.Button
    Friend WithEvents cmdWSCode As System.Windows.Forms.Button
    Friend WithEvents cmdOpPreview As System.Windows.Forms.Button
    Friend WithEvents cmdOp As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cboFontStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents chkSectionSeperator As System.Windows.Forms.CheckBox
    Friend WithEvents pnlDefaults As System.Windows.Forms.Panel
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Friend WithEvents cmdSaveAs As System.Windows.Forms.Button
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents chkWSNewPage As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents chkShowWarning As System.Windows.Forms.CheckBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents pnlCashColumn As System.Windows.Forms.Panel
    Friend WithEvents txtCol4 As System.Windows.Forms.TextBox
    Friend WithEvents txtCol3 As System.Windows.Forms.TextBox
    Friend WithEvents numCashCol As System.Windows.Forms.NumericUpDown
End Class
