' Stand-in for Xceed.Grid.GridControl (see Parts.vb): the data rows are made from DataRowTemplate,
' one cell per column, filled from DataSource, grouped by the first group template, and shown on
' a DataGridView that the control hosts. Double-clicking a cell raises that cell's DoubleClick.
Imports System.ComponentModel

Namespace Grid

    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_objView As New DataGridView
        Private m_objDataRowTemplate As DataRow
        Private m_objDataSource As Object
        Private m_intInit As Integer
        ''' <summary>The grid's row for each line of the view; Nothing for a group header.</summary>
        Private ReadOnly m_lstLines As New List(Of DataRow)
        ''' <summary>The columns in the order of their VisibleIndex, as the view shows them.</summary>
        Private m_lstShown As New List(Of Column)

        Public ReadOnly Property Columns As New ColumnList
        Public ReadOnly Property DataRows As New List(Of DataRow)
        Public ReadOnly Property FixedHeaderRows As New List(Of Row)
        Public ReadOnly Property GroupTemplates As New List(Of Group)
        Public ReadOnly Property RowSelectorPane As New Pane
        ''' <summary>
        ''' These settings are only stored, and nothing in this stub reads them. The view keeps the
        ''' look and behaviour set in New, whereas Xceed Grid applies each of them to the grid it
        ''' draws.
        ''' </summary>
        Public Property AllowCellNavigation As Boolean = True
        Public Property BorderStyle As BorderStyle
        Public Property GridLineColor As Color = SystemColors.ControlDark
        Public Property [ReadOnly] As Boolean
        Public Property ScrollBars As GridScrollBars = GridScrollBars.Both
        Public Property SelectionMode As SelectionMode = SelectionMode.One
        Public Property ShowFocusRectangle As Boolean = True
        Public Property ShowTreeLines As Boolean = True
        Public Property UIStyle As UI.UIStyle

        Public Sub New()
            With m_objView
                .Dock = DockStyle.Fill
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                ' The view is read-only whatever the grid's ReadOnly property says, unlike Xceed
                ' Grid, whose cells can be edited while ReadOnly is False.
                .ReadOnly = True
                .RowHeadersVisible = False
                .MultiSelect = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .BackgroundColor = SystemColors.Window
                .AutoGenerateColumns = False
            End With
            AddHandler m_objView.CellDoubleClick, AddressOf View_CellDoubleClick
            AddHandler m_objView.CellPainting, AddressOf View_CellPainting
            AddHandler m_objView.CellMouseDown, AddressOf View_CellMouseDown
            Controls.Add(m_objView)
        End Sub

        Public Property DataRowTemplate As DataRow
            Get
                Return m_objDataRowTemplate
            End Get
            Set(ByVal value As DataRow)
                m_objDataRowTemplate = value
                FillTemplate()
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return m_objDataSource
            End Get
            Set(ByVal value As Object)
                m_objDataSource = value
                If m_intInit = 0 Then Rebuild()
            End Set
        End Property

        ''' <summary>The data row of the view's current line, or Nothing.</summary>
        Public Property CurrentRow As Row
            Get
                If m_objView.CurrentRow Is Nothing Then Return Nothing
                Return m_lstLines(m_objView.CurrentRow.Index)
            End Get
            Set(ByVal value As Row)
                Dim nLine As Integer = m_lstLines.IndexOf(TryCast(value, DataRow))
                If nLine >= 0 Then m_objView.CurrentCell = m_objView.Rows(nLine).Cells(FirstShownColumn())
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_intInit += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_intInit = Math.Max(0, m_intInit - 1)
            If m_intInit = 0 Then
                FillTemplate()
                Rebuild()
            End If
        End Sub

        ''' <summary>Gives the template a cell for each column that it has none for.</summary>
        Private Sub FillTemplate()
            If m_objDataRowTemplate Is Nothing Then Return
            For Each objColumn As Column In Columns
                objColumn.Grid = Me
                If objColumn.FieldName <> "" AndAlso TemplateCell(objColumn) Is Nothing Then
                    m_objDataRowTemplate.Cells.Add(m_objDataRowTemplate.NewCell(objColumn))
                End If
            Next
        End Sub

        Private Function TemplateCell(ByVal objColumn As Column) As Cell
            Return m_objDataRowTemplate.Cells.Find(Function(c) c.FieldName = objColumn.FieldName)
        End Function

        ''' <summary>The items of the data source: a list, a list source such as a DataTable, or a BindingSource.</summary>
        Private Function SourceItems() As IList
            If TypeOf m_objDataSource Is IListSource Then Return DirectCast(m_objDataSource, IListSource).GetList()
            Return TryCast(m_objDataSource, IList)
        End Function

        ''' <summary>Makes the data rows from the template and shows them.</summary>
        Private Sub Rebuild()
            DataRows.Clear()
            Dim lstItems As IList = SourceItems()
            If lstItems IsNot Nothing AndAlso m_objDataRowTemplate IsNot Nothing Then
                FillTemplate()
                For Each objItem As Object In lstItems
                    Dim objFields As PropertyDescriptorCollection = TypeDescriptor.GetProperties(objItem)
                    Dim objRow As DataRow = DirectCast(m_objDataRowTemplate.CopyRow(), DataRow)
                    For Each objColumn As Column In Columns
                        Dim objTemplateCell As Cell = TemplateCell(objColumn)
                        Dim objCell As Cell = If(objTemplateCell IsNot Nothing, objTemplateCell.CopyCell(), objRow.NewCell(objColumn))
                        objCell.ParentColumn = objColumn
                        objCell.ParentRow = objRow
                        Dim objField As PropertyDescriptor = objFields.Find(objColumn.FieldName, False)
                        If objField IsNot Nothing Then objCell.Value = objField.GetValue(objItem)
                        objRow.Cells.Add(objCell)
                    Next
                    DataRows.Add(objRow)
                Next
            End If
            ShowRows()
        End Sub

        ''' <summary>The first shown column wide enough for a group title, else the first shown one.</summary>
        Private Function FirstShownColumn() As Integer
            Dim nFirst As Integer = m_lstShown.FindIndex(Function(c) c.Visible)
            Dim nWide As Integer = m_lstShown.FindIndex(Function(c) c.Visible AndAlso c.Width >= 100)
            Return Math.Max(0, If(nWide >= 0, nWide, nFirst))
        End Function

        ''' <summary>Lays the columns and lines out on the view, one header line before each group.</summary>
        Private Sub ShowRows()
            m_objView.Rows.Clear()
            m_objView.Columns.Clear()
            m_lstLines.Clear()
            m_objView.ColumnHeadersVisible = FixedHeaderRows.Exists(Function(r) TypeOf r Is ColumnManagerRow AndAlso r.Visible)
            m_lstShown = Columns.OrderBy(Function(c) c.VisibleIndex).ToList()
            For Each objColumn As Column In m_lstShown
                Dim objViewColumn As New DataGridViewTextBoxColumn
                objViewColumn.HeaderText = objColumn.Title
                objViewColumn.MinimumWidth = 2
                objViewColumn.Visible = objColumn.Visible
                objViewColumn.Width = Math.Max(objColumn.Width, 2)
                objViewColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                m_objView.Columns.Add(objViewColumn)
            Next

            ' Only the first group template is used here, so rows get a single level of grouping,
            ' whereas Xceed Grid nests one level for each group template in the collection.
            Dim objGroup As Group = GroupTemplates.FirstOrDefault()
            Dim nGroupField As Integer = If(objGroup Is Nothing, -1, Columns.FindIndex(Function(c) c.FieldName = objGroup.GroupBy))
            If nGroupField < 0 Then
                For Each objRow As DataRow In DataRows
                    AddLine(objRow)
                Next
            Else
                For Each objSet In DataRows.GroupBy(Function(r) Convert.ToString(r.Cells(nGroupField).Value))
                    Dim objHeader As GroupManagerRow = objGroup.HeaderRows.OfType(Of GroupManagerRow)().FirstOrDefault()
                    Dim strTitle As String = If(objHeader Is Nothing, "%GroupTitle%", objHeader.TitleFormat)
                    Dim nLine As Integer = m_objView.Rows.Add()
                    m_lstLines.Add(Nothing)
                    m_objView.Rows(nLine).Cells(FirstShownColumn()).Value = strTitle.Replace("%GroupTitle%", objSet.Key).Replace("%DataRowCount%", objSet.Count().ToString())
                    If objHeader IsNot Nothing Then
                        m_objView.Rows(nLine).DefaultCellStyle.BackColor = objHeader.BackColor
                        If objHeader.Font IsNot Nothing Then m_objView.Rows(nLine).DefaultCellStyle.Font = objHeader.Font
                    End If
                    For Each objRow As DataRow In objSet
                        AddLine(objRow)
                    Next
                Next
            End If
        End Sub

        Private Sub AddLine(ByVal objRow As DataRow)
            Dim nLine As Integer = m_objView.Rows.Add(m_lstShown.Select(Function(c) objRow.Cells(Columns.IndexOf(c)).Value).ToArray())
            m_objView.Rows(nLine).Height = Math.Max(objRow.Height, 2)
            m_lstLines.Add(objRow)
        End Sub

        Friend Sub ShowColumnWidth(ByVal objColumn As Column)
            Dim nColumn As Integer = m_lstShown.IndexOf(objColumn)
            If nColumn >= 0 AndAlso nColumn < m_objView.Columns.Count Then m_objView.Columns(nColumn).Width = Math.Max(objColumn.Width, 2)
        End Sub

        Private Function CellAt(ByVal nLine As Integer, ByVal nColumn As Integer) As Cell
            If nLine < 0 OrElse nColumn < 0 OrElse m_lstLines(nLine) Is Nothing Then Return Nothing
            Return m_lstLines(nLine).Cells(Columns.IndexOf(m_lstShown(nColumn)))
        End Function

        Private Sub View_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            Dim objCell As Cell = CellAt(e.RowIndex, e.ColumnIndex)
            If objCell IsNot Nothing Then objCell.OnDoubleClick()
        End Sub

        ''' <summary>A right click makes the line current, so the context menu works on it.</summary>
        Private Sub View_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                m_objView.CurrentCell = m_objView.Rows(e.RowIndex).Cells(e.ColumnIndex)
            End If
        End Sub

        ''' <summary>Each data cell paints its own foreground, so a derived cell can draw an icon.</summary>
        Private Sub View_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
            Dim objCell As Cell = CellAt(e.RowIndex, e.ColumnIndex)
            If objCell Is Nothing Then Return
            e.PaintBackground(e.ClipBounds, (e.State And DataGridViewElementStates.Selected) <> 0)
            objCell.Paint(New GridPaintEventArgs(e.Graphics, e.CellBounds))
            e.Handled = True
        End Sub

        Public Overrides Property ContextMenuStrip As ContextMenuStrip
            Get
                Return MyBase.ContextMenuStrip
            End Get
            Set(ByVal value As ContextMenuStrip)
                MyBase.ContextMenuStrip = value
                m_objView.ContextMenuStrip = value
            End Set
        End Property

    End Class

End Namespace
