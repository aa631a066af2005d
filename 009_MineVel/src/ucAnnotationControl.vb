Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Drawing
Imports MineVel.modAnnot

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<ComVisible(True)> _
<PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
Partial Public Class ucAnnotationControl : Inherits UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


#Region "Variables"
    ''' <summary>
    ''' Enum fields start at their zero member until assigned.
    ''' </summary>
    Private m_enOptionAnnotationFormat As enOptionAnnotationFormat
    ''' <summary>
    ''' Holds Nothing until assigned, not an empty string, so checks on it need to handle Nothing.
    ''' </summary>
    Private m_strFilename As String

    Public Event NewTitle As NewTitleEventHandler

    Private m_lstMRU As List(Of String)

    Private m_MRU As clsMRU


    Private m_strGUID_URL As String
    Private m_strManuf_URL As String
    Private m_boolCheckNetGuidance As Boolean
    Private m_boolUseClipboard As Boolean
    Private m_boolCheckUpdates As Boolean


    ''' <summary>
    ''' False until assigned.
    ''' </summary>
    Private m_bValidLicence As Boolean
    ''' <summary>
    ''' False until assigned, so at construction the startup update check counts as not yet done.
    ''' </summary>
    Private m_boolStartupUpdateChecked As Boolean


    Private m_strUpdateMessage As String

    'this is used to determine which tab should be active at startup
    Private m_enViewTabOnStartUp As ViewTab
    ' used to determine which annotation record should be highlighted on startup
    Private m_objAnnOnStartUp As Annotation

    ''' <summary>
    ''' This is a field, not a Const, so its value can be set at run time. It holds Nothing until
    ''' assigned.
    ''' </summary>
    Private CONST_REG_SIZEKEY As String

    ''' <summary>
    ''' 1 is the Win32 registry value type for a string (REG_SZ). It is declared Long, which is
    ''' 64-bit in VB.NET.
    ''' </summary>
    Const REG_SZ As Long = 1


#End Region

    ''' <summary>
    ''' Starts at the zero member of OpeningMode until assigned.
    ''' </summary>
    Private m_enumOpenMode As OpeningMode

    Private TabGuidance As System.Windows.Forms.TabPage
    Private TabManuf As System.Windows.Forms.TabPage

    ''' <summary>
    ''' contains the list of keywords for all annotations
    ''' </summary>
    Private m_listKeys As List(Of String)

    ''' <summary>
    ''' contains the search query
    ''' </summary>
    Private m_strSearchQuery As String

    ''' <summary>
    ''' contains the list of annotation numbers which are a match for the query
    ''' </summary>
    Private m_listResults As List(Of String)

    ''' <summary>
    ''' Flag for the Dispose pattern. It starts False.
    ''' </summary>
    Private disposedValue As Boolean

End Class
