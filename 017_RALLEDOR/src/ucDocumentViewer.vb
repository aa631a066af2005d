' Declares the designer-side half of a COM-visible user control that views documents: the events
' it exposes, its per-instance state, its menu, browser and ActiveReports viewer controls, and the
' teardown it runs on dispose. Dispose works in a fixed order. It first stops any running
' background worker, then closes the shared document workspace if a document is open, then
' disposes the summary view and drops the preview view, and only then lets the base control
' dispose. Option Strict is off, so members of the imported libraries can be called late-bound.
Option Strict Off
Option Explicit On

Imports QuadeLix.clsDateAndTime

Imports CCDI = QUAVOVEX.clsCCDIMakeSpecDefault
Imports QUAVOVEX_SpecsDB
Imports QUAVOVEX_SpecsDB.QUAVOVEXObjects
Imports QUAVOVEX_SpecsDB.QUAVOVEXDocuments
Imports QUAVOVEX_SpecsDB.QUAVOVEXRefKOS

Imports Desaware.StorageTools
Imports WELRONOR.Perspective.ZipViewer

Imports DataDynamics.ActiveReports.Viewer
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Design


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<ComClass()> _
Partial Public Class ucDocumentViewer
    Inherits System.Windows.Forms.UserControl

    Public Event ExitButtonClicked As ExitButtonClickedEventHandler
    Public Event PinClicked As PinClickedEventHandler
    Public Event AlwaysOnTopClicked As AlwaysOnTopClickedEventHandler
    Public Event ViewFileFromZipArchive As ViewFileFromZipArchiveEventHandler


    Dim m_objSelectedNode As clsNodeTag
    Dim m_objDocument As clsQUAVOVEXDocument
    Dim m_bForceReportGeneration As Boolean
    Dim m_bOpeningDocument As Boolean

    ''' <summary>
    ''' Declared Shared, so every instance of the control reads and writes one common value rather
    ''' than each keeping its own.
    ''' </summary>
    Private Shared m_bCreateDummyReport As Boolean

    Dim m_bShowExitMenu As Boolean
    Dim m_bShowCloseMenu As Boolean

    ''' <summary>
    ''' WithEvents lets methods of this class bind to this object's events through Handles clauses;
    ''' the online-updates object, both views and the worker below are declared the same way.
    ''' </summary>
    Dim WithEvents m_startUpManager As StartUpManager

    Dim m_MRU As clsMRU

    Dim m_boolCheckUpdates As Boolean
    Dim WithEvents m_objOnlineUpdates As QuadeLix.clsQUAVOVEXOnlineUpdates

    Const REG_SZ As Long = 1
#Region " Windows Form Designer generated code "

    Private WithEvents m_objDocumentSummaryView As clsDocumentSummaryView
    Private WithEvents m_objDocumentPreviewView As clsDocumentPreviewView

    Private WithEvents m_objWorker As System.ComponentModel.BackgroundWorker
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Nothing beyond the base call runs unless disposing is True and components has been created,
    ''' so a call with disposing False only reaches MyBase.Dispose.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()

            ' The worker is handled before the workspace is closed further down. If CancelAsync
            ' throws, the reference is dropped and a garbage collection is forced instead.
            If Not (m_objWorker) Is Nothing Then
                If m_objWorker.IsBusy Then
                    Try
                        m_objWorker.CancelAsync()
                    Catch ex As Exception
                        m_objWorker = Nothing
                        GC.Collect()
                    End Try
                End If

                ' Pumping pending messages lets a completion that the worker posts back to the UI
                ' thread be processed, so IsBusy can turn False before the next check; if it is
                ' still busy, the reference is released and a collection is forced.
                Application.DoEvents()

                If m_objWorker IsNot Nothing AndAlso m_objWorker.IsBusy Then
                    m_objWorker = Nothing
                    GC.Collect()
                End If
            End If

            ' CloseWorkspace is a shared call on the document class, and it is made only while
            ' this control holds a document.
            If Not (m_objDocument Is Nothing) Then
                clsQUAVOVEXDocument.CloseWorkspace()
                m_objDocument = Nothing
            End If

            If Not m_objDocumentSummaryView Is Nothing Then
                m_objDocumentSummaryView.Dispose()
                m_objDocumentSummaryView = Nothing
            End If

            ' Only the reference is cleared here; unlike the summary view above, no Dispose call
            ' is made on the preview view.
            m_objDocumentPreviewView = Nothing
        End If

        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuFileNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilePublishSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFilePublish As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExitSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoomSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewZoom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpHelpTopics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAboutSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoom10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoom25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoom50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoom75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoom100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoom200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoom400 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoom800 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoomPageWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewZoomWholePage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenWith As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenWithBuilding As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenWithCA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenWithES As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenWithLandscape As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenWithScheduler As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KryptonManager1 As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents pnlOtherControls As System.Windows.Forms.Panel
    Friend WithEvents mnuFileClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents wbStartupPage As System.Windows.Forms.WebBrowser
    Friend WithEvents mnuCheckForUpdates As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This is the ActiveReports viewer from the DataDynamics.ActiveReports.Viewer namespace
    ''' imported at the top, declared alongside the zoom menu items above.
    ''' </summary>
    Friend WithEvents arvViewer As DataDynamics.ActiveReports.Viewer.Viewer
#End Region

End Class
