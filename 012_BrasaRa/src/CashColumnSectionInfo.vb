''' <summary>
''' Where one section (or, in continuous mode, one page) of a report with cash columns starts and
''' ends, and the summary page that lists it. The reports sort these by the page they start on.
''' </summary>
Public Class CashColumnSectionInfo
    Implements IComparable(Of CashColumnSectionInfo)

    Public Property FirstPage As Integer
    Public Property LastPage As Integer
    Public Property PageOfSectionCollection As Integer
    Public Property SectionNumber As String = ""
    Public Property SectionTitle As String = ""

    ''' <summary>Orders by first page, then by section number.</summary>
    Public Function CompareTo(ByVal other As CashColumnSectionInfo) As Integer Implements IComparable(Of CashColumnSectionInfo).CompareTo
        If other Is Nothing Then Return 1
        Dim result As Integer = FirstPage.CompareTo(other.FirstPage)
        If result = 0 Then result = String.CompareOrdinal(SectionNumber, other.SectionNumber)
        Return result
    End Function
End Class
