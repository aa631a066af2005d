' Shows a print-options dialog for cost-tracking printouts, covering font, font size, orientation,
' paper size and an optional progress period. Each control change writes straight into the
' clsPrintSettings object passed to the constructor and into My.Settings, so the next dialog opens
' with the same choices. An embedded browser shows an HTML page whose scripts redraw a layout
' sketch, and SetPreview only calls them after that page has loaded. The Print and Preview buttons
' save settings and raise events carrying that same settings object, leaving the printing itself
' to whoever handles them.
Imports QuadeLix

<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust"), _
            System.Runtime.InteropServices.ComVisible(True)> _
Public Class frmPrintOptionsCostTracking

#Region "Events for directing the printing"
  ''' <summary>
  ''' Both events pass the object the constructor received, so handlers see every change made in the
  ''' dialog.
  ''' </summary>
  Public Event PreviewDocument(ByVal settings As clsPrintSettings)
  Public Event PrintDocument(ByVal settings As clsPrintSettings)

#End Region
#Region "Private declarations"
  Private m_bComplete As Boolean = False
  Private m_printSettings As clsPrintSettings
#End Region

  ''' <summary>
  ''' With pPeriods Nothing the period controls are hidden; otherwise index 0 is an "all periods"
  ''' entry and each later index matches a period in list order.
  ''' </summary>
  Public Sub New(ByVal pSettings As clsPrintSettings, _
                 ByVal bSuppressPageSizes As Boolean, _
                 Optional ByVal pPeriods As quavovexList(Of ProgressPeriod) = Nothing)

    Me.InitializeComponent()

    'Progress period options.
    If pPeriods Is Nothing Then
      comboProgPeriods.Visible = False
      gbPPSplit.Visible = False
      lblPPds.Visible = False
    Else
      comboProgPeriods.Items.Clear()
      comboProgPeriods.Items.Add("Print all progress periods")
      comboProgPeriods.SelectedIndex = 0
      For Each l_period As ProgressPeriod In pPeriods
        comboProgPeriods.Items.Add(l_period.Title)
        ' Example: with two periods and a saved value equal to the second period's Index, the
        ' items are [all, p1, p2] and SelectedIndex becomes 3 - 1 = 2; with no match, index 0
        ' stays selected.
        If My.Settings.Print_SelectedPP = l_period.Index Then _
          comboProgPeriods.SelectedIndex = comboProgPeriods.Items.Count - 1
      Next
      ' The list is kept in Tag so the selection handler can map a chosen title back to its period
      ' Index.
      comboProgPeriods.Tag = pPeriods
    End If

    'load the html preview
    Me.m_printSettings = pSettings
    ' Navigation finishes later, when DocumentCompleted fires; until then SetPreview does nothing.
    wbPreview.Navigate(modMakeResource.MakeResource(modMakeResource.enResType.frmShowHTML, "CostTrackingPreview.htm"))

    ' A4 is forced before the size buttons are disabled, and because m_printSettings is already
    ' stored, its CheckedChanged handler also writes A4 into the settings.
    If bSuppressPageSizes Then
      'page sizes have been suppressed. Note that there is no need: the
      'page size will be set by the default printer.
      rbSizeA4.Checked = True
      rbSizeA4.Enabled = False
      rbSizeA3.Enabled = False
      pnlPageSize.Visible = False
      lblNoPageSize.Visible = True
      picBHelpIcon1.Visible = True
      llblHelpLink.Visible = True
    Else
      lblNoPageSize.Visible = False
      picBHelpIcon1.Visible = False
      llblHelpLink.Visible = False
      pnlPageSize.Visible = True
      ' A stored value other than "A4" or "A3" leaves both size buttons unchanged here.
      Select Case My.Settings.Print_PaperSize
        Case "A4"
          rbSizeA4.Checked = True
        Case "A3"
          rbSizeA3.Checked = True
      End Select
    End If


    ' Since m_printSettings is already set, a selection change here fires the handlers below and
    ' copies the saved font into the settings object.
    comboFont.SelectedItem = My.Settings.Print_FontName
    ' Sizes are listed with a " pt" suffix, so a saved 10 is looked up as "10 pt".
    comboFontSize.SelectedItem = My.Settings.Print_FontSize & " pt"
    If My.Settings.Print_AsPortrate Then
      rbOrPortrait.Checked = True
    Else
      rbOrLandscape.Checked = True
    End If

    ' Set only after the period combo is filled, so the SelectedIndex changes made while loading
    ' don't overwrite Print_SelectedPP.
    Me.m_boolSetUp = True
    Me.SetPreview()

  End Sub

  ''' <summary>
  ''' Each toggle fires both orientation handlers; both read rbOrPortrait, so they write the same
  ''' value.
  ''' </summary>
  Private Sub rbOrLandscape_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOrLandscape.CheckedChanged

    ' This check also skips changes raised inside InitializeComponent, before the settings object
    ' is stored.
    If Not (Me.m_printSettings Is Nothing) Then
      Me.m_printSettings.PaperIsPortrait = Me.rbOrPortrait.Checked
      My.Settings.Print_AsPortrate = Me.rbOrPortrait.Checked
      Me.SetPreview()
    End If

  End Sub

  Private Sub rbOrPortrait_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOrPortrait.CheckedChanged

    If Not (Me.m_printSettings Is Nothing) Then
      Me.m_printSettings.PaperIsPortrait = Me.rbOrPortrait.Checked
      My.Settings.Print_AsPortrate = Me.rbOrPortrait.Checked
      Me.SetPreview()
    End If

  End Sub

  Private Sub rbSizeA4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSizeA4.CheckedChanged

    If Not (Me.m_printSettings Is Nothing) Then
      Me.m_printSettings.SetPaperToStandard("A4")
      My.Settings.Print_PaperSize = "A4"
      Me.SetPreview()
    End If

  End Sub

  Private Sub rbSizeA3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSizeA3.CheckedChanged

    If Not (Me.m_printSettings Is Nothing) Then
      Me.m_printSettings.SetPaperToStandard("A3")
      My.Settings.Print_PaperSize = "A3"
      Me.SetPreview()
    End If

  End Sub

  Private Sub SetPreview()

    ' InvokeScript needs the preview page loaded, so this does nothing until DocumentCompleted
    ' sets the flag and calls it; Shown calls it again.
    If Me.m_bComplete Then
      ' Exactly one script runs for each combination; for example landscape with A3 gives bLand
      ' True and bA4 False, so only SetLandscapeA3 is called.
      Dim bLand As Boolean = (Me.rbOrLandscape.Checked)
      Dim bA4 As Boolean = (Me.rbSizeA4.Checked)

      If (bLand And bA4) Then Me.wbPreview.Document.InvokeScript("SetLandscapeA4")
      If (bLand And Not bA4) Then Me.wbPreview.Document.InvokeScript("SetLandscapeA3")
      If (Not bLand And bA4) Then Me.wbPreview.Document.InvokeScript("SetPortraitA4")
      If (Not bLand And Not bA4) Then Me.wbPreview.Document.InvokeScript("SetPortraitA3")
    End If

  End Sub

  Private Sub wbPreview_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbPreview.DocumentCompleted
    Me.m_bComplete = True
    Me.SetPreview()
  End Sub

  Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

    My.Settings.Save() 'Avoid a potential unhandled exception during printing.

    ' This handler does not close the form.
    RaiseEvent PrintDocument(Me.m_printSettings)

  End Sub


  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    ' Saved even on cancel, because each control change has already written to My.Settings and the
    ' shared settings object.
    My.Settings.Save()
    Me.Close()

  End Sub

  Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click

    My.Settings.Save()
    RaiseEvent PreviewDocument(Me.m_printSettings)

  End Sub

  Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
    Help.ShowHelp(Me, _
                  modMakeResource.MakeResource(modMakeResource.enResType.HelpFile, ""), _
                  HelpNavigator.Topic, _
                  "CostTrackingPrinting.htm")
  End Sub

  Private Sub comboFont_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboFont.SelectedIndexChanged
    If Not (Me.m_printSettings Is Nothing) Then
      Me.m_printSettings.FontName = Me.comboFont.SelectedItem
      My.Settings.Print_FontName = Me.comboFont.SelectedItem
    End If
  End Sub

  Private Sub comboFontSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboFontSize.SelectedIndexChanged
    If Not (Me.m_printSettings Is Nothing) Then
      ' Example: "12 pt" becomes the integer 12 for the settings object and the string "12" for
      ' My.Settings.
      Me.m_printSettings.FontSize = Integer.Parse(Me.comboFontSize.SelectedItem.Replace(" pt", ""))
      My.Settings.Print_FontSize = Me.comboFontSize.SelectedItem.Replace(" pt", "")
    End If
  End Sub

  Private m_boolSetUp As Boolean


  Private Sub comboProgPeriods_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles comboProgPeriods.SelectedIndexChanged
    If Not m_boolSetUp Then Return

    ' Index 0 is the "all periods" entry, stored as 0.
    If comboProgPeriods.SelectedIndex = 0 Then
      My.Settings.Print_SelectedPP = 0
      Return
    End If

    ' Reset first so a title matching no period falls back to 0; if two periods share a title, the
    ' last one's Index wins.
    My.Settings.Print_SelectedPP = 0
    'Titles array should be currently be in sync with the progress periods array.
    For Each l_pp As ProgressPeriod In comboProgPeriods.Tag
      If l_pp.Title = comboProgPeriods.SelectedItem Then _
        My.Settings.Print_SelectedPP = l_pp.Index
    Next
  End Sub

  Private Sub llblHelpLink_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblHelpLink.LinkClicked
    Help.ShowHelp(Me, _
                  modMakeResource.MakeResource(modMakeResource.enResType.HelpFile, ""), _
                  HelpNavigator.Topic, _
                  "FAQ_PageSizeProblem.htm")
  End Sub

  Private Sub frmPrintOptionsCostTracking_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
    ' Runs SetPreview once the form is on screen, in addition to the call from DocumentCompleted.
    Me.SetPreview()
  End Sub
End Class
