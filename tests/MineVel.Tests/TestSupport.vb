Imports System.IO
Imports System.Windows.Forms
Imports MineVel

''' <summary>A window holding the annotator control, as the Annotator program does.</summary>
Friend NotInheritable Class Host
    Implements IDisposable

    Public ReadOnly Form As New Form With {.Width = 600, .Height = 500}
    Public ReadOnly Control As New ucAnnotationControl With {.Dock = DockStyle.Fill}
    Public ReadOnly Titles As New List(Of String)
    Public ReadOnly Selected As New List(Of Annotation)

    Public Sub New()
        Form.Controls.Add(Control)
        AddHandler Control.NewTitle, Sub(t) Titles.Add(t)
        AddHandler Control.AnnotationSelected, Sub(a) Selected.Add(a)
        Form.Show()
        Control.InitForStandAlone()
        Application.DoEvents()
    End Sub

    Public ReadOnly Property Tree As TreeView
        Get
            Return Control.tvFilePreview
        End Get
    End Property

    ''' <summary>The texts of all nodes, depth first, as "parent\child" paths.</summary>
    ''' <summary>Clicks an item of the tree's context menu, as its ItemClicked handler sees it.</summary>
    Public Sub ClickTreeMenu(ByVal strItem As String)
        Dim cms As ContextMenuStrip = Control.cms_treeView
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(cms, {New ToolStripItemClickedEventArgs(cms.Items(strItem))})
    End Sub

    Public Function Paths() As List(Of String)
        Dim lst As New List(Of String)
        AddPaths(Tree.Nodes, lst)
        Return lst
    End Function

    Private Shared Sub AddPaths(ByVal nodes As TreeNodeCollection, ByVal lst As List(Of String))
        For Each n As TreeNode In nodes
            lst.Add(n.FullPath)
            AddPaths(n.Nodes, lst)
        Next
    End Sub

    Public Function Node(ByVal strPath As String) As TreeNode
        Dim parts As String() = strPath.Split("\"c)
        Dim nodes As TreeNodeCollection = Tree.Nodes
        Dim found As TreeNode = Nothing
        For Each p As String In parts
            found = nodes.Cast(Of TreeNode)().First(Function(n) n.Text = p)
            nodes = found.Nodes
        Next
        Return found
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        Form.Dispose()
    End Sub
End Class

''' <summary>Documents of each kind, written to a new folder.</summary>
Friend Module Samples

    Friend Const SPEC As String =
        "<Specification Title='Office'>" &
        "<Group Key='A' Title='Preliminaries'><Worksection Key='10' Title='Project particulars' FractionComplete='1'>" &
        "<Clause Number='110' Title='The project' Status='10'/></Worksection></Group>" &
        "<Group Key='F' Title='Masonry'><Worksection Key='10' Title='Brick walling' FractionComplete='0.5'>" &
        "<Clause Number='110' Title='Clay facing brickwork' Status='10'/>" &
        "<Clause Number='130' Title='Concrete blockwork' Status='30'/></Worksection></Group>" &
        "</Specification>"

    Friend Const COST_SHEET As String =
        "<CostTrackingSpreadSheet><Title>Office</Title><Constructions>" &
        "<Construction><Index>01</Index><VisibleKey>1</VisibleKey><Title>Walls</Title><TopLevelHeadingTitle>Groundworks</TopLevelHeadingTitle></Construction>" &
        "<Construction><Index>02</Index><VisibleKey>2</VisibleKey><Title>Drains</Title><TopLevelHeadingTitle>Groundworks</TopLevelHeadingTitle></Construction>" &
        "<Construction><Index>03</Index><VisibleKey>3</VisibleKey><Title>Pipes</Title><TopLevelHeadingTitle>Plumbing</TopLevelHeadingTitle></Construction>" &
        "</Constructions></CostTrackingSpreadSheet>"

    Friend Function NewFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "MineVelTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    Friend Function Write(ByVal strName As String, ByVal strContent As String) As String
        Dim strFile As String = Path.Combine(NewFolder(), strName)
        File.WriteAllText(strFile, strContent)
        Return strFile
    End Function

    Friend Function ResourceFile(ByVal strName As String, ByVal strContent As String) As String
        Return Write(strName, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & strContent)
    End Function

    ''' <summary>Puts the user settings the tests change back to their defaults.</summary>
    Friend Sub ResetSettings()
        Global.MineVel.My.MySettings.Default.boolAlwaysOnTop = False
        Global.MineVel.My.MySettings.Default.boolHideExcludedClauses = False
        modAnnot.g_bAlwaysOnTop = False
        modAnnot.g_bDisableAnnotationButton = False
        modAnnot.SetKeyValue("Options", "Format", CInt(modAnnot.enOptionAnnotationFormat.AsSourceDocument), modAnnot.REG_DWORD)
        modAnnot.g_enOptionAnnotationFormat = modAnnot.enOptionAnnotationFormat.AsSourceDocument
    End Sub
End Module
