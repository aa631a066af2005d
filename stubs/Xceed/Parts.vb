' Stand-in for the commercial Xceed Grid for WinForms (Xceed.Grid, Xceed.UI), which no registry
' serves. Only the members that 005 ZipViewer calls. Columns, rows, cells and the pieces of the
' grid's look are plain holders here; GridControl (GridControl.vb) shows them on a DataGridView.
Imports System.ComponentModel

Namespace UI
    ''' <summary>
    ''' Holds the grid's model for GridControl. Template rows and cells pass their look, field and
    ''' DoubleClick handlers on to new copies through CopyRow, CopyCell and DataRow.NewCell, which
    ''' also links each new cell to its column and row. Cells paint their value as text in the
    ''' column's format and alignment. A column's Width never goes below MinWidth and is passed on
    ''' to the grid that owns the column.
    ''' </summary>
    Public Enum UIStyle
        Standard
    End Enum
End Namespace

Namespace Grid

    Public Enum GridScrollBars
        None
        Horizontal
        Vertical
        Both
    End Enum

    Public Enum SortDirection
        None
        Ascending
        Descending
    End Enum

    Public Enum HorizontalAlignment
        Left
        Center
        Right
    End Enum

    Public Enum VerticalAlignment
        Top
        Center
        Bottom
    End Enum

    Public Enum AutoHeightMode
        None
        AllContent
    End Enum

    ''' <summary>The key is kept; this stand-in checks none.</summary>
    Public NotInheritable Class Licenser
        Public Shared Property LicenseKey As String
    End Class

    ''' <summary>A part of the grid that can be shown or hidden (row selectors).</summary>
    Public Class Pane
        Public Property Visible As Boolean = True
        Public Property BackColor As Color = SystemColors.Window
    End Class

    Public Class GridPaintEventArgs
        Inherits EventArgs
        Public Sub New(ByVal objGraphics As Graphics, ByVal rcDisplay As Rectangle)
            Graphics = objGraphics
            DisplayRectangle = rcDisplay
        End Sub
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property DisplayRectangle As Rectangle
    End Class

    Public Class Column
        Private m_intWidth As Integer = 75
        Friend Grid As GridControl

        Public Property FieldName As String = ""
        Public Property Title As String = ""
        Public Property Visible As Boolean = True
        Public Property VisibleIndex As Integer
        Public Property MinWidth As Integer
        Public Property SortDirection As SortDirection
        Public Property FormatSpecifier As String = ""
        Public Property HorizontalAlignment As HorizontalAlignment
        Public Property Tag As Object

        Public Property Width As Integer
            Get
                Return m_intWidth
            End Get
            Set(ByVal value As Integer)
                m_intWidth = Math.Max(value, MinWidth)
                If Grid IsNot Nothing Then Grid.ShowColumnWidth(Me)
            End Set
        End Property

        Public Sub Initialize(ByVal strFieldName As String)
            FieldName = strFieldName
        End Sub
    End Class

    Public Class DataBoundColumn
        Inherits Column
    End Class

    Public Class ColumnList
        Inherits List(Of Column)

        ''' <summary>The column bound to the field, or Nothing.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal strFieldName As String) As Column
            Get
                Return Find(Function(c) c.FieldName = strFieldName)
            End Get
        End Property
    End Class

    Public MustInherit Class Cell
        Private m_evDoubleClick As EventHandler
        Private m_objValue As Object

        Public Property FieldName As String = ""
        Public Property ParentColumn As Column
        Public Property ParentRow As Row
        Public Property FormatSpecifier As String = ""

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal parentColumn As Column)
            Me.ParentColumn = parentColumn
            FieldName = parentColumn.FieldName
        End Sub

        ''' <summary>A copy of a template cell keeps its field and its DoubleClick handlers.</summary>
        Protected Sub New(ByVal template As Cell)
            FieldName = template.FieldName
            ParentColumn = template.ParentColumn
            FormatSpecifier = template.FormatSpecifier
            m_evDoubleClick = template.m_evDoubleClick
        End Sub

        Public Custom Event DoubleClick As EventHandler
            AddHandler(ByVal value As EventHandler)
                m_evDoubleClick = DirectCast([Delegate].Combine(m_evDoubleClick, value), EventHandler)
            End AddHandler
            RemoveHandler(ByVal value As EventHandler)
                m_evDoubleClick = DirectCast([Delegate].Remove(m_evDoubleClick, value), EventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
                If m_evDoubleClick IsNot Nothing Then m_evDoubleClick(sender, e)
            End RaiseEvent
        End Event

        Public Property Value As Object
            Get
                Return m_objValue
            End Get
            Set(ByVal value As Object)
                m_objValue = value
            End Set
        End Property

        Public Sub Initialize(ByVal strFieldName As String)
            FieldName = strFieldName
        End Sub

        Protected MustOverride Function CreateInstance() As Cell

        ''' <summary>Draws the value as text, in the column's format and alignment.</summary>
        Protected Overridable Sub PaintForeground(ByVal e As GridPaintEventArgs)
            Dim strFormat As String = If(ParentColumn IsNot Nothing, ParentColumn.FormatSpecifier, FormatSpecifier)
            Dim strText As String
            If TypeOf m_objValue Is IFormattable AndAlso strFormat <> "" Then
                strText = DirectCast(m_objValue, IFormattable).ToString(strFormat, Nothing)
            Else
                strText = Convert.ToString(m_objValue)
            End If
            Dim nFlags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis
            If ParentColumn IsNot Nothing AndAlso ParentColumn.HorizontalAlignment = HorizontalAlignment.Right Then nFlags = nFlags Or TextFormatFlags.Right
            Dim objFont As Font = If(ParentRow IsNot Nothing AndAlso ParentRow.Font IsNot Nothing, ParentRow.Font, Control.DefaultFont)
            Dim objColour As Color = If(ParentRow IsNot Nothing AndAlso Not ParentRow.ForeColor.IsEmpty, ParentRow.ForeColor, SystemColors.ControlText)
            TextRenderer.DrawText(e.Graphics, strText, objFont, e.DisplayRectangle, objColour, nFlags)
        End Sub

        Friend Function CopyCell() As Cell
            Return CreateInstance()
        End Function

        Friend Sub Paint(ByVal e As GridPaintEventArgs)
            PaintForeground(e)
        End Sub

        Friend Sub OnDoubleClick()
            RaiseEvent DoubleClick(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class DataCell
        Inherits Cell

        Public Sub New()
        End Sub

        Public Sub New(ByVal parentColumn As Column)
            MyBase.New(parentColumn)
        End Sub

        Protected Sub New(ByVal template As DataCell)
            MyBase.New(template)
        End Sub

        Protected Overrides Function CreateInstance() As Cell
            Return New DataCell(Me)
        End Function
    End Class

    Public Class ColumnManagerCell
        Inherits Cell

        Public Sub New()
        End Sub

        Protected Sub New(ByVal template As ColumnManagerCell)
            MyBase.New(template)
        End Sub

        Protected Overrides Function CreateInstance() As Cell
            Return New ColumnManagerCell(Me)
        End Function
    End Class

    Public Class CellList
        Inherits List(Of Cell)
    End Class

    Public Class Row
        Implements ISupportInitialize

        Public ReadOnly Property Cells As New CellList
        Public ReadOnly Property RowSelector As New Pane
        Public Property Visible As Boolean = True
        Public Property Height As Integer = 18
        Public Property Font As Font
        Public Property ForeColor As Color
        Public Property BackColor As Color
        Public Property HorizontalAlignment As HorizontalAlignment
        Public Property VerticalAlignment As VerticalAlignment
        Public Property AutoHeightMode As AutoHeightMode
        Public Property AllowDrop As Boolean
        Public Property CanBeSelected As Boolean = True
        Public Property WordWrap As Boolean = True
        Public Property AccessibleDescription As String
        Public Property AccessibleDefaultActionDescription As String

        Public Sub New()
        End Sub

        ''' <summary>A row made from a template takes its look; the grid gives it its cells.</summary>
        Protected Sub New(ByVal template As Row)
            Height = template.Height
            Font = template.Font
            ForeColor = template.ForeColor
            BackColor = template.BackColor
            HorizontalAlignment = template.HorizontalAlignment
            VerticalAlignment = template.VerticalAlignment
            AutoHeightMode = template.AutoHeightMode
            WordWrap = template.WordWrap
        End Sub

        Protected Overridable Function CreateInstance() As Row
            Return New Row(Me)
        End Function

        Friend Function CopyRow() As Row
            Return CreateInstance()
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class DataRow
        Inherits Row

        Public Sub New()
        End Sub

        Protected Sub New(ByVal template As DataRow)
            MyBase.New(template)
        End Sub

        Protected Overridable Function CreateCell(ByVal parentColumn As Column) As Cell
            Return New DataCell(parentColumn)
        End Function

        Protected Overrides Function CreateInstance() As Row
            Return New DataRow(Me)
        End Function

        Friend Function NewCell(ByVal parentColumn As Column) As Cell
            Dim objCell As Cell = CreateCell(parentColumn)
            objCell.ParentColumn = parentColumn
            objCell.ParentRow = Me
            Return objCell
        End Function
    End Class

    Public Class ColumnManagerRow
        Inherits Row
    End Class

    Public Class GroupByRow
        Inherits Row
    End Class

    ''' <summary>The header of a group; %GroupTitle% and %DataRowCount% are filled in.</summary>
    Public Class GroupManagerRow
        Inherits Row
        Public Property TitleFormat As String = "%GroupTitle%"
    End Class

    ''' <summary>Groups the data rows by the GroupBy field.</summary>
    Public Class Group
        Public Property GroupBy As String = ""
        Public ReadOnly Property HeaderRows As New List(Of Row)
        Public ReadOnly Property SideMargin As New Pane
    End Class

End Namespace
