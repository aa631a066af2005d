' Stand-in for the commercial ActiproSoftware Wizard control: a header (page caption and
' description), the selected page and a button area with Back, Next, Finish and Cancel. Only the
' members that 008 frmLicenceWizard calls are here.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

''' <summary>How a page's Finish button is enabled: forced on, forced off, or on for the last page.</summary>
Public Enum WizardButtonEnabledDefault
    [True] = 0
    [False] = 1
    [Default] = 2
End Enum

''' <summary>Which wizard button becomes the form's AcceptButton.</summary>
Public Enum WizardAcceptButtonDefault
    None = 0
    [Next] = 1
    NextOrFinish = 2
End Enum

''' <summary>Whether the wizard's Cancel button becomes the form's CancelButton.</summary>
Public Enum WizardCancelButtonDefault
    None = 0
    Cancel = 1
End Enum

Public Class WizardPageCancelEventArgs
    Inherits CancelEventArgs
End Class

''' <summary>One page of the wizard; the page raises the button events while it is selected.</summary>
Public Class WizardPage
    Inherits Panel

    Private m_bLoaded As Boolean

    Public Property PageCaption As String = ""
    Public Property PageDescription As String = ""
    Private m_bBackVisible As Boolean = True
    Private m_enFinishEnabled As WizardButtonEnabledDefault = WizardButtonEnabledDefault.Default

    Public Property BackButtonVisible As Boolean
        Get
            Return m_bBackVisible
        End Get
        Set(ByVal value As Boolean)
            m_bBackVisible = value
            RefreshWizard()
        End Set
    End Property

    Public Property FinishButtonEnabled As WizardButtonEnabledDefault
        Get
            Return m_enFinishEnabled
        End Get
        Set(ByVal value As WizardButtonEnabledDefault)
            m_enFinishEnabled = value
            RefreshWizard()
        End Set
    End Property

    Private Sub RefreshWizard()
        If TypeOf Parent Is Wizard Then DirectCast(Parent, Wizard).ShowPage()
    End Sub

    Public Shadows Event Load As EventHandler
    Public Event NextButtonClick As EventHandler(Of WizardPageCancelEventArgs)
    Public Event BackButtonClick As EventHandler(Of WizardPageCancelEventArgs)
    Public Event FinishButtonClick As EventHandler
    Public Event CancelButtonClick As EventHandler

    ' Load is raised the first time the page is shown.
    Friend Sub RaiseLoad()
        If m_bLoaded Then Return
        m_bLoaded = True
        RaiseEvent Load(Me, EventArgs.Empty)
    End Sub

    Friend Function RaiseNext() As Boolean
        Dim e As New WizardPageCancelEventArgs
        RaiseEvent NextButtonClick(Me, e)
        Return Not e.Cancel
    End Function

    Friend Function RaiseBack() As Boolean
        Dim e As New WizardPageCancelEventArgs
        RaiseEvent BackButtonClick(Me, e)
        Return Not e.Cancel
    End Function

    Friend Sub RaiseFinish()
        RaiseEvent FinishButtonClick(Me, EventArgs.Empty)
    End Sub

    Friend Sub RaiseCancel()
        RaiseEvent CancelButtonClick(Me, EventArgs.Empty)
    End Sub
End Class

''' <summary>The wizard's pages in order; removing the selected page selects another.</summary>
Public Class WizardPageCollection
    Inherits Collection(Of WizardPage)

    Private ReadOnly m_owner As Wizard

    Friend Sub New(ByVal owner As Wizard)
        m_owner = owner
    End Sub

    Public Sub AddRange(ByVal pages As WizardPage())
        For Each page As WizardPage In pages
            Add(page)
        Next
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As WizardPage)
        MyBase.InsertItem(index, item)
        If Not m_owner.Controls.Contains(item) Then m_owner.Controls.Add(item)
        m_owner.ShowPage()
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Items(index).Visible = False
        MyBase.RemoveItem(index)
        m_owner.ShowPage()
    End Sub
End Class

Public Class Wizard
    Inherits UserControl

    Private ReadOnly m_pages As WizardPageCollection
    Private m_intSelected As Integer
    Private ReadOnly m_pnlHeader As New Panel
    Private ReadOnly m_picHeader As New PictureBox
    Private ReadOnly m_lblCaption As New Label
    Private ReadOnly m_lblDescription As New Label
    Private ReadOnly m_pnlButtons As New Panel
    Private ReadOnly m_btnHelp As New Button
    Private ReadOnly m_btnBack As New Button
    Private ReadOnly m_btnNext As New Button
    Private ReadOnly m_btnFinish As New Button
    Private ReadOnly m_btnCancel As New Button

    Public Property FormAcceptButton As WizardAcceptButtonDefault = WizardAcceptButtonDefault.NextOrFinish
    Public Property FormCancelButton As WizardCancelButtonDefault = WizardCancelButtonDefault.Cancel

    Public Sub New()
        m_pages = New WizardPageCollection(Me)
        m_pnlHeader.Dock = DockStyle.Top
        m_pnlHeader.Height = 64
        m_picHeader.Dock = DockStyle.Right
        m_picHeader.Width = 64
        m_picHeader.SizeMode = PictureBoxSizeMode.CenterImage
        m_lblCaption.SetBounds(12, 8, 260, 18)
        m_lblDescription.SetBounds(24, 28, 248, 32)
        m_pnlHeader.Controls.AddRange(New Control() {m_lblDescription, m_lblCaption, m_picHeader})

        m_pnlButtons.Dock = DockStyle.Bottom
        m_pnlButtons.Height = 30
        SetButton(m_btnHelp, "HelpButton", "Help")
        SetButton(m_btnBack, "BackButton", "< Back")
        SetButton(m_btnNext, "NextButton", "Next >")
        SetButton(m_btnFinish, "FinishButton", "Finish")
        SetButton(m_btnCancel, "CancelButton", "Cancel")
        m_btnCancel.DialogResult = DialogResult.Cancel
        Controls.Add(m_pnlHeader)
        Controls.Add(m_pnlButtons)
        LayoutButtons()

        AddHandler m_btnBack.Click, Sub() GoBack()
        AddHandler m_btnNext.Click, Sub() GoNext()
        AddHandler m_btnFinish.Click, Sub() If SelectedPage IsNot Nothing Then SelectedPage.RaiseFinish()
        AddHandler m_btnCancel.Click, Sub() If SelectedPage IsNot Nothing Then SelectedPage.RaiseCancel()
    End Sub

    Private Sub SetButton(ByVal btn As Button, ByVal name As String, ByVal text As String)
        btn.Name = name
        btn.Text = text
        btn.Size = New Size(64, 22)
        m_pnlButtons.Controls.Add(btn)
    End Sub

    Private Sub LayoutButtons()
        Dim x As Integer = m_pnlButtons.Width - 4
        For Each btn As Button In New Button() {m_btnCancel, m_btnFinish, m_btnNext, m_btnBack, m_btnHelp}
            If btn.Width > 0 Then
                x -= btn.Width + 4
                btn.Location = New Point(x, 4)
            End If
        Next
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Pages As WizardPageCollection
        Get
            Return m_pages
        End Get
    End Property

    Public ReadOnly Property SelectedPage As WizardPage
        Get
            If m_intSelected >= 0 AndAlso m_intSelected < m_pages.Count Then Return m_pages(m_intSelected)
            Return Nothing
        End Get
    End Property

    Public Property SelectedIndex As Integer
        Get
            Return m_intSelected
        End Get
        Set(ByVal value As Integer)
            m_intSelected = value
            ShowPage()
        End Set
    End Property

    Public Property ButtonAreaBackColor As Color
        Get
            Return m_pnlButtons.BackColor
        End Get
        Set(ByVal value As Color)
            m_pnlButtons.BackColor = value
        End Set
    End Property

    Public Property ButtonAreaHeight As Integer
        Get
            Return m_pnlButtons.Height
        End Get
        Set(ByVal value As Integer)
            m_pnlButtons.Height = value
        End Set
    End Property

    Public Property ButtonFlatStyle As FlatStyle
        Get
            Return m_btnNext.FlatStyle
        End Get
        Set(ByVal value As FlatStyle)
            For Each btn As Button In m_pnlButtons.Controls
                btn.FlatStyle = value
            Next
        End Set
    End Property

    Public Property HeaderBackColor As Color
        Get
            Return m_pnlHeader.BackColor
        End Get
        Set(ByVal value As Color)
            m_pnlHeader.BackColor = value
        End Set
    End Property

    Public Property HeaderImage As Image
        Get
            Return m_picHeader.Image
        End Get
        Set(ByVal value As Image)
            m_picHeader.Image = value
        End Set
    End Property

    ''' <summary>Width of the Help button; 0 hides it.</summary>
    Public Property HelpButtonWidth As Integer
        Get
            Return m_btnHelp.Width
        End Get
        Set(ByVal value As Integer)
            m_btnHelp.Width = value
            m_btnHelp.Visible = value > 0
            LayoutButtons()
        End Set
    End Property

    Public Property PageCaptionFont As Font
        Get
            Return m_lblCaption.Font
        End Get
        Set(ByVal value As Font)
            m_lblCaption.Font = value
        End Set
    End Property

    Public Property PageDescriptionFont As Font
        Get
            Return m_lblDescription.Font
        End Get
        Set(ByVal value As Font)
            m_lblDescription.Font = value
        End Set
    End Property

    ''' <summary>Raises the page's NextButtonClick and moves on unless a handler cancels.</summary>
    Public Sub GoNext()
        Dim page As WizardPage = SelectedPage
        If page Is Nothing Then Return
        If page.RaiseNext() AndAlso m_intSelected < m_pages.Count - 1 AndAlso page Is SelectedPage Then
            SelectedIndex = m_intSelected + 1
        End If
    End Sub

    ''' <summary>Raises the page's BackButtonClick and goes back unless a handler cancels.</summary>
    Public Sub GoBack()
        Dim page As WizardPage = SelectedPage
        If page Is Nothing Then Return
        If page.RaiseBack() AndAlso m_intSelected > 0 AndAlso page Is SelectedPage Then
            SelectedIndex = m_intSelected - 1
        End If
    End Sub

    ' Shows the selected page, hides the others and sets the header and buttons from it.
    Friend Sub ShowPage()
        If m_intSelected >= m_pages.Count Then m_intSelected = m_pages.Count - 1
        If m_intSelected < 0 Then m_intSelected = 0
        Dim page As WizardPage = SelectedPage
        For Each p As WizardPage In m_pages
            p.Visible = p Is page
        Next
        If page Is Nothing Then Return
        page.BringToFront()
        m_lblCaption.Text = page.PageCaption
        m_lblDescription.Text = page.PageDescription
        Dim isLast As Boolean = m_intSelected = m_pages.Count - 1
        m_btnBack.Enabled = m_intSelected > 0
        m_btnBack.Visible = page.BackButtonVisible
        m_btnNext.Enabled = Not isLast
        Select Case page.FinishButtonEnabled
            Case WizardButtonEnabledDefault.True : m_btnFinish.Enabled = True
            Case WizardButtonEnabledDefault.False : m_btnFinish.Enabled = False
            Case Else : m_btnFinish.Enabled = isLast
        End Select
        Dim frm As Form = FindForm()
        If frm IsNot Nothing Then
            If FormCancelButton = WizardCancelButtonDefault.Cancel Then frm.CancelButton = m_btnCancel
            If FormAcceptButton = WizardAcceptButtonDefault.Next OrElse (FormAcceptButton = WizardAcceptButtonDefault.NextOrFinish And Not isLast) Then
                frm.AcceptButton = m_btnNext
            ElseIf FormAcceptButton = WizardAcceptButtonDefault.NextOrFinish Then
                frm.AcceptButton = m_btnFinish
            End If
        End If
        If Created Then page.RaiseLoad()
    End Sub

    ' Pages shown before the control was created get their Load event now.
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        LayoutButtons()
        ShowPage()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        LayoutButtons()
    End Sub
End Class
