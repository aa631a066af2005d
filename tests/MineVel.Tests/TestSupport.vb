Imports System.IO
Imports System.Windows.Forms
Imports MineVel

''' <summary>A window holding the annotator control, as the Annotator program does.</summary>
Friend NotInheritable Class Host
    Implements IDisposable

    ''' <summary>
    ''' The form is a plain top-level window. The control fills it, so the tree has room to lay out
    ''' its nodes.
    ''' </summary>
    Public ReadOnly Form As New Form With {.Width = 600, .Height = 500}
    Public ReadOnly Control As New ucAnnotationControl With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Titles and Selected keep each event argument in the order the control raised it, so a test
    ''' can check both the count and the sequence.
    ''' </summary>
    Public ReadOnly Titles As New List(Of String)
    Public ReadOnly Selected As New List(Of Annotation)

    Public Sub New()
        ' The control is added before Show, so it is created as a child of the form's window.
        Form.Controls.Add(Control)
        ' The handlers are attached before InitForStandAlone, so titles and selections raised
        ' during initialisation are recorded too.
        AddHandler Control.NewTitle, Sub(t) Titles.Add(t)
        AddHandler Control.AnnotationSelected, Sub(a) Selected.Add(a)
        Form.Show()
        Control.InitForStandAlone()
        ' DoEvents runs the window messages queued by Show and the init call before the
        ' constructor returns.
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
        ' OnItemClicked is protected on ToolStrip, so reflection calls it and raises ItemClicked
        ' as a real click would, without showing the menu. Items(strItem) looks the item up by its
        ' Name.
        Dim cms As ContextMenuStrip = Control.cms_treeView
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(cms, {New ToolStripItemClickedEventArgs(cms.Items(strItem))})
    End Sub

    ''' <summary>
    ''' The walk is depth first and pre-order: each node's FullPath comes before its children's.
    ''' FullPath joins texts with the tree's PathSeparator, which is "\" by default.
    ''' </summary>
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
        ' The path is split on "\" and matched one level at a time by node text. A name with no
        ' "\" finds a root node.
        Dim parts As String() = strPath.Split("\"c)
        Dim nodes As TreeNodeCollection = Tree.Nodes
        Dim found As TreeNode = Nothing
        For Each p As String In parts
            ' First throws InvalidOperationException when no node at that level has the text.
            ' Among siblings with equal texts, the first one wins.
            found = nodes.Cast(Of TreeNode)().First(Function(n) n.Text = p)
            nodes = found.Nodes
        Next
        Return found
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is closed before it is disposed, so the form's close events still run for the
        ' hosted control.
        Form.Close()
        Form.Dispose()
    End Sub
End Class

''' <summary>Documents of each kind, written to a new folder.</summary>
Friend Module Samples

    ''' <summary>
    ''' Both groups hold a Worksection with Key '10' and a Clause with Number '110'. A clause is
    ''' therefore only identified by its group, work section and number together.
    ''' </summary>
    Friend Const SPEC As String =
        "<Specification Title='Office'>" &
        "<Group Key='A' Title='Preliminaries'><Worksection Key='10' Title='Project particulars' FractionComplete='1'>" &
        "<Clause Number='110' Title='The project' Status='10'/></Worksection></Group>" &
        "<Group Key='F' Title='Masonry'><Worksection Key='10' Title='Brick walling' FractionComplete='0.5'>" &
        "<Clause Number='110' Title='Clay facing brickwork' Status='10'/>" &
        "<Clause Number='130' Title='Concrete blockwork' Status='30'/></Worksection></Group>" &
        "</Specification>"

    ''' <summary>A cost-tracking sheet as the cost-tracking program saves it.</summary>
    Friend Const COST_SHEET As String =
        "<CostTrackingSpreadSheet><Schedule title='Office' currency='GPB'><Constructions>" &
        "<Construction key='01' visKey='1' title='Walls' contractCost='0.00' headingtitle='Groundworks'><ProgressDetails/></Construction>" &
        "<Construction key='02' visKey='2' title='Drains' contractCost='0.00' headingtitle='Groundworks'><ProgressDetails/></Construction>" &
        "<Construction key='03' visKey='3' title='Pipes' contractCost='0.00' headingtitle='Plumbing'><ProgressDetails/></Construction>" &
        "</Constructions><Prelims/><ProvSums/></Schedule></CostTrackingSpreadSheet>"

    ''' <summary>
    ''' The heading holds two constructions, each with its own ID, Number and GuID. MakeSchedule
    ''' stores this text in the schedule's properties stream.
    ''' </summary>
    Friend Const OUTLINE As String =
        "<Root><Outline><Heading ID='H10' Title='Groundworks' Code='10'>" &
        "<Construction ID='C1' Title='Walls' Number='1' GuID='G1'/><Construction ID='C2' Title='Drains' Number='2' GuID='G2'/></Heading>" &
        "</Outline></Root>"

    ''' <summary>A schedule (.sdl): a compound file holding Schedules/default/SchedulePropertiesXML.</summary>
    Friend Function MakeSchedule() As String
        ' All storages and streams below are created read-write with exclusive sharing.
        Const MODE As Integer = Desaware.StorageTools.dwStg.STGM.STGM_READWRITE Or Desaware.StorageTools.dwStg.STGM.STGM_SHARE_EXCLUSIVE
        Dim strFile As String = Path.Combine(NewFolder(), "Works.sdl")
        ' OpenMcdf first makes an empty V3 compound file. The storage class then opens it
        ' transacted, so nothing written below reaches the disk until Commit.
        OpenMcdf.RootStorage.Create(strFile, OpenMcdf.Version.V3, OpenMcdf.StorageModeFlags.None).Dispose()
        Dim objRoot = New Desaware.StorageTools.dwStg.dwStorageClass().OpenStorageFile(strFile, MODE Or Desaware.StorageTools.dwStg.STGM.STGM_TRANSACTED)
        ' The nesting builds the path Schedules/default. ConstructionStore is created empty beside
        ' the properties stream.
        Dim objDefault = objRoot.CreateStorage("Schedules", MODE).CreateStorage("default", MODE)
        objDefault.CreateStorage("ConstructionStore", MODE)
        Dim objStream = objDefault.CreateStream("SchedulePropertiesXML", MODE)
        ' The outline's length is written to the stream before the outline text itself.
        objStream.VariantPut(0, OUTLINE.Length)
        objStream.Put(-1, OUTLINE)
        objStream.Finalize()
        ' Commit makes the transacted writes permanent. Without it the file would keep only the
        ' empty storage made by OpenMcdf.
        objRoot.Commit(0)
        objRoot.Finalize()
        Return strFile
    End Function

    ''' <summary>
    ''' A job file (.spex) made from DorvaBex's shipped schema: CAWS group 24, subgroup 24_67, work
    ''' section 24_67_09 with a system, and one product at 24_67_09_310.
    ''' </summary>
    Friend Function MakeJob() As String
        Dim strFile As String = Path.Combine(NewFolder(), "Job.spex")
        Dim strSchema As String
        ' The database schema is read from a resource embedded in the assembly that defines
        ' QUAVOVEXSpecMan, so the tables match the ones that code opens.
        Using sr As New StreamReader(GetType(DorvaBex.QUAVOVEXSpecMan).Assembly.GetManifestResourceStream("DorvaBex.Specification.sql"))
            strSchema = sr.ReadToEnd()
        End Using
        ' New GUIDs are made on every call, so no two job files share row IDs.
        Dim gClass As Guid = Guid.NewGuid(), gGroup As Guid = Guid.NewGuid(), gSub As Guid = Guid.NewGuid()
        Dim gWS As Guid = Guid.NewGuid(), gItem As Guid = Guid.NewGuid(), gSystem As Guid = Guid.NewGuid(), gProduct As Guid = Guid.NewGuid()
        Using conn As New System.Data.SQLite.SQLiteConnection("Data Source=" & strFile)
            conn.Open()
            Sql(conn, strSchema)
            Sql(conn, "INSERT INTO Classification (ClassificationID, ClassificationName) VALUES (@0, 'CAWS')", gClass)
            ' Each row is an Object array of ID, parent, notation, title and type. The group's
            ' parent is Nothing, which Sql stores as NULL; the others chain group, subgroup, work
            ' section, item.
            For Each item In {({gGroup, Nothing, "24", "Structures", 0}), ({gSub, gGroup, "24_67", "Walls", 0}),
                              ({gWS, gSub, "24_67_09", "Masonry walls", 3}), ({gItem, gWS, "24_67_09_310", "Facing brickwork", 0})}
                Sql(conn, "INSERT INTO ClassificationItem (ClassificationItemID, ParentID, Notation, Title, Type, ClassificationID, Excluded, CreatedDate) VALUES (@0, @1, @2, @3, @4, @5, 0, @6)",
                    item(0), item(1), item(2), item(3), item(4), gClass, New Date(2020, 1, 1))
            Next
            ' The system hangs off the work section and the product off the item. The link rows
            ' then tie the product to both the system and the item.
            For Each item In {({gSystem, gWS, "Masonry wall system", 0}), ({gProduct, gItem, "Facing brickwork", 4})}
                Sql(conn, "INSERT INTO Entity (EntityID, PrimaryClassificationItemID, Title, Type, GuidanceID, Excluded, IsUserClause, IsHeading, CreatedDate, SortOrder) VALUES (@0, @1, @2, @3, 'G', 0, 0, 0, @4, 1)",
                    item(0), item(1), item(2), item(3), New Date(2020, 1, 1))
            Next
            Sql(conn, "INSERT INTO LinkEntityToParentSystem (EntityID, SystemID, IsExcluded) VALUES (@0, @1, 0)", gProduct, gSystem)
            Sql(conn, "INSERT INTO LinkEntityToClassificationItem (EntityID, ClassificationItemID) VALUES (@0, @1)", gProduct, gItem)
        End Using
        ' LoggedInUser is a shared static and is set on every call. Tests that open the job
        ' therefore find a user in place.
        DorvaBex.QUAVOVEXSpecMan.LoggedInUser = New DorvaBex.User("tester@example.org", "tester", Nothing, 7)
        Return strFile
    End Function

    Private Sub Sql(ByVal conn As System.Data.SQLite.SQLiteConnection, ByVal strSql As String, ParamArray values() As Object)
        Using cmd As New System.Data.SQLite.SQLiteCommand(strSql, conn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@" & i, If(values(i), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Friend Function NewFolder() As String
        ' A GUID in "N" form makes every folder unique. Files from different tests never collide,
        ' and nothing here deletes them.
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
        ' The declaration and CRLF are added in front of the caller's content; the content is
        ' written unchanged after them.
        Return Write(strName, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & strContent)
    End Function

    ''' <summary>Puts the user settings the tests change back to their defaults.</summary>
    Friend Sub ResetSettings()
        ' Both the saved user settings and the module globals are reset. Code that reads either
        ' place sees the defaults.
        Global.MineVel.My.MySettings.Default.boolAlwaysOnTop = False
        Global.MineVel.My.MySettings.Default.boolHideExcludedClauses = False
        modAnnot.g_bAlwaysOnTop = False
        modAnnot.g_bDisableAnnotationButton = False
        ' The format is written to the registry as well as set in memory, so a reload from the
        ' registry keeps AsSourceDocument.
        modAnnot.SetKeyValue("Options", "Format", CInt(modAnnot.enOptionAnnotationFormat.AsSourceDocument), modAnnot.REG_DWORD)
        modAnnot.g_enOptionAnnotationFormat = modAnnot.enOptionAnnotationFormat.AsSourceDocument
    End Sub
End Module
