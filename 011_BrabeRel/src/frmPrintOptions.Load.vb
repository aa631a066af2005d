Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class frmPrintOptions
    Inherits System.Windows.Forms.Form

#Region " Private Members "

    'Current Operation Type

    'Current print tab

    ' Active pages colour

    ' Inactive pages colour

    ' Inactive pages colour

    ' Specifier not recognising changes within elements: 2 ways to solve it - Supporting function based on the member below
    ' Specifier not recognising changes within elements: 2 ways to solve it - Supporting function based on the member Below
    Private WithEvents m_clsDocumentPublisher As clsPublisher
    ' Specifier not recognising changes within elements: 2 ways to solve it - New collection calling to establish modifications to sections in the publisher

    ' Specifier not recognising changes within elements: 2 ways to solve it - Exposed SectionsNeedSaving property
    Public ReadOnly Property SectionsNeedSaving As Boolean
        Get
            ' Tells the caller whether any sections still need saving once the dialog is finished
            ' with.
            Return m_bSectionsNeedSaving
        End Get
    End Property


    ' Specifier not recognising changes within elements: 2 ways to solve it - Exposed the collection holding the dirty sections
    Public ReadOnly Property OriginalDirtySections As Collection
        Get
            ' Returns the form's own collection object, so anything the caller adds to or removes
            ' from it changes what this form holds as well.
            Return m_colDirtySections
        End Get
    End Property

    Private Sub frmPrintOptions_Load(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the reg location to hold the 'don't show again' flag
        REGLOC_DONTSHOWMEAGAIN = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\" & _
        MelreRix.modPublicValues.ServiceLevelName & "\Options\DontShowAgain"

        'Hide items for day to day use
        If MelreRix.modPublicValues.ApplicationType = MelreRix.modPublicValues.ProductType.DayToDay _
        OrElse MelreRix.modPublicValues.ApplicationType = MelreRix.modPublicValues.ProductType.DayToDayLite Then
            ' The perspective link and its help icon are hidden for both the day-to-day and the
            ' day-to-day lite products.
            llPerspectiveInformation.Hide()
            pbxHelp.Hide()
        End If

        'Set the tab label tag
        lblContentLayout.Tag = pnlContentLayout
        ' Each tab label keeps its panel in Tag, so a label can bring its own page to the front
        ' without a lookup.
        lblStyles.Tag = pnlStyles
        lblHandF.Tag = pnlHeaderFooter
        lblSMReports.Tag = pnlSMReports
        lblTenderSummary.Tag = pnlTenderSummary

        'Set tab one to default
        lblSMReports.Tag.BringToFront()
        m_enuPrintTab = modPublicMethods.enuPrintTab.TabOne

        'Setup for active/inactive pages
        m_activeColor = Color.FromArgb(255, 255, 255)
        ' Active pages are plain white. Inactive pages get a pale blue tint, and inactive lists
        ' use WhiteSmoke.
        m_inactiveColor = Color.FromArgb(230, 247, 255)
        m_listinactiveColor = Color.FromKnownColor(KnownColor.WhiteSmoke)

        ' Allows the form to interact with the script file
        wbStyles.ObjectForScripting = Me

        ' Any exception from these steps is discarded. A failure stops the steps that follow it,
        ' but the form still opens.
        Try

            ' Set the user interface
            DoSetup()
            'Set the tooltips according to the personality
            SetToolTips()

            ' Runs only when DoSetup and SetToolTips have both finished without throwing.
            SetPreviewReport()

        Catch ex As Exception

        End Try

        ' Set flag to show that form has been initialised
        m_blnIsInitialised = True

    End Sub

    ''' <summary>
    ''' Gives hover hints to the buttons and the style areas. On Windows 98 it returns early, so no
    ''' tooltips are set.
    ''' </summary>
    Private Sub SetToolTips()

        'check if running on win98
        If MelreRix.modPublicValues.IsWindows98 Then Exit Sub

        're-writing the frm_[form] method so that the tooltip delay is set for the forms ie buttons
        Dim toolTip1 As New ToolTip()

        ' Set up the tooltip (when you hover over the command button)
        toolTip1.ShowAlways = True
        ' A single ToolTip serves every control. With ShowAlways set, tips appear even when the
        ' form is not the active window.
        toolTip1.SetToolTip(cmdSaveAs, "Save print settings into a stylesheet")
        toolTip1.SetToolTip(cmdLoad, "Retrieve a saved stylesheet")
        toolTip1.SetToolTip(cmdOK, "Apply all changes, and close the dialog box")
        ' Chr(13) & Chr(10) is a carriage return plus line feed, which breaks the tip onto a
        ' second line.
        toolTip1.SetToolTip(cmdApply, "Apply all changes, but keep the dialog box open" & Chr(13) & Chr(10) & _
                            "Used mainly to preview style changes on the 'Styles' tab")
        toolTip1.SetToolTip(cmdCancel, "Discard any changes made")
        toolTip1.SetToolTip(cmdOp, "Open the Print Wizard")
        toolTip1.SetToolTip(cmdOpPreview, "Preview the document")
        toolTip1.SetToolTip(cmdDate, "Prints today's date")
        toolTip1.SetToolTip(cmdTime, "Prints the current time")
        toolTip1.SetToolTip(cmdLogo, "Prints your company logo")
        toolTip1.SetToolTip(cmdProject, "Prints the document title")
        toolTip1.SetToolTip(cmdWSCode, "Prints the section key")
        toolTip1.SetToolTip(cmdWSTitle, "Prints the section title")
        toolTip1.SetToolTip(cmdWSStatus, "Prints the section status")
        toolTip1.SetToolTip(cmdPageNo, "Prints the page number for every page")
        toolTip1.SetToolTip(cmdPageXofY, "Prints 'Page' + page number + 'of' + total number of pages")
        toolTip1.SetToolTip(cmdPageTotal, "Prints the total number of pages")
        ' The panel and its label share the same hint, so hovering anywhere in the indent area
        ' points to the Style dropdown.
        toolTip1.SetToolTip(pnlIndent, "To set the indent value, go to 'Style' dropdown box and select 'Indent'")
        toolTip1.SetToolTip(lblIndent, "To set the indent value, go to 'Style' dropdown box and select 'Indent'")
        ' Every cash column label and the panel carry the same text. If the wording changes, all
        ' eight calls must change together.
        toolTip1.SetToolTip(pnlCashColumn, "To set the cash columns properties," & Chr(13) & Chr(10) & _
                            "go to 'Style' dropdown box and select 'Cash columns'")
        toolTip1.SetToolTip(lblCC, "To set the cash columns properties," & Chr(13) & Chr(10) & _
                            "go to 'Style' dropdown box and select 'Cash columns'")
        toolTip1.SetToolTip(lblCCWidth, "To set the cash columns properties," & Chr(13) & Chr(10) & _
                            "go to 'Style' dropdown box and select 'Cash columns'")
        toolTip1.SetToolTip(lblCCTitle, "To set the cash columns properties," & Chr(13) & Chr(10) & _
                            "go to 'Style' dropdown box and select 'Cash columns'")
        toolTip1.SetToolTip(lblCol1, "To set the cash columns properties," & Chr(13) & Chr(10) & _
                            "go to 'Style' dropdown box and select 'Cash columns'")
        toolTip1.SetToolTip(lblCol2, "To set the cash columns properties," & Chr(13) & Chr(10) & _
                            "go to 'Style' dropdown box and select 'Cash columns'")
        toolTip1.SetToolTip(lblCol3, "To set the cash columns properties," & Chr(13) & Chr(10) & _
                            "go to 'Style' dropdown box and select 'Cash columns'")
        toolTip1.SetToolTip(lblCol4, "To set the cash columns properties," & Chr(13) & Chr(10) & _
                            "go to 'Style' dropdown box and select 'Cash columns'")
        toolTip1.SetToolTip(cmdTSAdd, "Add selected items to financial summary")
        toolTip1.SetToolTip(cmdTSRemove, "Remove selected items from financial summary")
        toolTip1.SetToolTip(cmdTSAddCustom, "Add custom item to financial summary")
        toolTip1.SetToolTip(cmdTSUp, "Move selected item up the financial summary")
        toolTip1.SetToolTip(cmdTSDown, "Move selected item down the financial summary")
        toolTip1.SetToolTip(cmdTSDeleteItem, "Remove selected items from the financial summary")
        toolTip1.SetToolTip(cmdTSInsertSpace, "Insert a space into the financial summary")
        toolTip1.SetToolTip(cmdTSEditItem, "Edit the currently selected item")

    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Decides what cmdOp runs. If it is never set, cmdOp gets the enum's zero value.
    ''' </summary>
    Public Property Operation() As modPublicMethods.enuOperationType
        Get
            Return m_enuOpType
        End Get
        Set(ByVal value As modPublicMethods.enuOperationType)
            m_enuOpType = value
        End Set
    End Property

    Public Property ExportType() As modPublicMethods.ExportType
        Get
            ' The property and its field use different enum types. Option Strict Off lets the
            ' value convert implicitly between them.
            ExportType = m_enuExportType
        End Get
        Set(ByVal value As modPublicMethods.ExportType)
            m_enuExportType = value
        End Set
    End Property

#End Region

#Region " Public Events "

    Public Event PrintOrExportRequest As PrintOrExportRequestEventHandler

#End Region

#Region " Page "
    Private Sub cmdOpPreview_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdOpPreview.Click
        ' Preview always runs as PrintPreview, whatever Operation holds.
        RunReport(modPublicMethods.enuOperationType.PrintPreview, True, "Processing Document...")
    End Sub

    Private Sub cmdOp_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdOp.Click
        ' Runs whichever print or export operation the caller set through Operation.
        RunReport(m_enuOpType, True, "Processing Document...")
    End Sub

#End Region


End Class
