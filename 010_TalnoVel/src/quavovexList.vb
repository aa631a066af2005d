''' <summary>
''' An item that a quavovexList can find by its key (Index), sort and copy.
''' </summary>
Public Interface iQUAVOVEXListable
    Inherits IComparable, ICloneable

    Property Index() As String

End Interface

''' <summary>
''' The keyed list of the spreadsheet model: items are found by position or by their Index key.
''' A key or position that is not in the list gives Nothing.
''' </summary>
<Serializable()> _
Public Class quavovexList(Of T As iQUAVOVEXListable)
    Inherits List(Of T)

    Default Public Overloads Property Item(ByVal index As Integer) As T
        Get
            If index < 0 OrElse index >= Count Then Return Nothing
            Return MyBase.Item(index)
        End Get
        Set(ByVal value As T)
            MyBase.Item(index) = value
        End Set
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal key As String) As T
        Get
            For Each objItem As T In Me
                If objItem.Index = key Then Return objItem
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property LastItem() As T
        Get
            Return Item(Count - 1)
        End Get
    End Property

    Public Overloads Sub Remove(ByVal key As String)
        Dim objItem As T = Item(key)
        If objItem IsNot Nothing Then MyBase.Remove(objItem)
    End Sub

    ''' <summary>
    ''' A copy of the list holding copies of the items.
    ''' </summary>
    Public Function Clone() As quavovexList(Of T)
        Dim colCopy As New quavovexList(Of T)
        For Each objItem As T In Me
            colCopy.Add(CType(objItem.Clone(), T))
        Next
        Return colCopy
    End Function

End Class
