' Orders entities by the clause number in their primary classification notation, so lists sort in
' the right order for search. Compare first compares the numbers that GetClauseNumber extracts. It
' then breaks ties on the entity's Suffix or on the notation's trailing text. It never reports two
' entities as equal.
Option Strict On

Imports System.Text.RegularExpressions


Public Class ClauseNumberComparer : Implements IComparer(Of LorviVan.Domain.Entity)

    ''' <summary>
    ''' Compares two clause numbers.  Used to sort list in proper order for search.
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Compare(ByVal x As LorviVan.Domain.Entity, ByVal y As LorviVan.Domain.Entity) As Integer Implements System.Collections.Generic.IComparer(Of LorviVan.Domain.Entity).Compare
        Dim iRet As Integer = 0
        ' Both sides become 0 when the notation has fewer than four segments or no number that
        ' parses, so such entities sort together ahead of numbered ones.
        Dim ulX As ULong = ClauseNumberComparer.GetClauseNumber(x.PrimaryClassificationItem.Notation)
        Dim ulY As ULong = ClauseNumberComparer.GetClauseNumber(y.PrimaryClassificationItem.Notation)

        iRet = ulX.CompareTo(ulY)
        ' If the tie-break text is also equal, iRet stays 0 and is turned into 1 below, so
        ' Compare(a, b) and Compare(b, a) both return 1.
        If iRet = 0 Then
            Dim strX As String
            Dim strY As String

            If Not String.IsNullOrEmpty(x.Suffix) Then
                strX = x.Suffix
            Else
                ' Without a Suffix, the tie-break text is the notation with its leading run of
                ' digits and underscores removed, e.g. "12_5b" gives "b".
                strX = Regex.Replace(x.PrimaryClassificationItem.Notation, "^[0-9|_]*", "")
            End If

            If Not String.IsNullOrEmpty(y.Suffix) Then
                strY = y.Suffix
            Else
                strY = Regex.Replace(y.PrimaryClassificationItem.Notation, "^[0-9|_]*", "")
            End If
            
            If Not strX Is Nothing AndAlso Not strY Is Nothing Then
                iRet = strX.CompareTo(strY)
            End If

            '-- If blank make sure not duplicates so one overrides the other.
            If iRet = 0 Then iRet = 1

        End If
        Return iRet
    End Function

    ''' <summary>
    ''' Takes the fourth underscore-separated segment, with empty segments dropped, strips one
    ''' leading and one trailing letter, and parses the rest. "A_B_C_x12b" gives 12, while a segment
    ''' "ab12" leaves "b12" and gives 0.
    ''' </summary>
    Private Shared Function GetClauseNumber(ByVal strNotation As String) As ULong
        Dim ulRet As ULong = 0
        Dim arNotation() As String = strNotation.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)

        If arNotation.Length > 3 Then
            Dim strClauseNumber As String = arNotation(3)
            strClauseNumber = Regex.Replace(strClauseNumber, "^[A-Z|a-z]", "")
            strClauseNumber = Regex.Replace(strClauseNumber, "[A-Z|a-z]$", "")
            ULong.TryParse(strClauseNumber, ulRet)
        End If
        Return ulRet
    End Function

    Private Shared Function GetClauseSuffix(ByVal strNotation As String) As String
        Dim ulRet As ULong = 0
        Dim arNotation() As String = strNotation.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)

        If arNotation.Length > 3 Then
            Dim strClauseNumberSuffix As String = arNotation(3)
            strClauseNumberSuffix = Regex.Replace(strClauseNumberSuffix, "^[0-9|_]*", "")
            ULong.TryParse(strClauseNumberSuffix, ulRet)
        End If
        Return CStr(ulRet)
    End Function


End Class
