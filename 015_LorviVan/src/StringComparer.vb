' Orders strings by their numeric value after underscores and letter pairs are removed, so "9"
' sorts before "10". Ties and non-numeric input fall back to length.
Option Strict On

Imports System.Text.RegularExpressions


Public Class StringComparer : Implements IComparer(Of String)

    ''' <summary>
    ''' Custom string comparer to handle 1, 10, 100 comparisons.
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
        Dim iRet As Integer = 0
        ' Removes each underscore and each capital-lowercase pair, e.g. "Ab_10" becomes "10".
        x = Regex.Replace(x, "_|[A-Z][a-z]", "")
        y = Regex.Replace(y, "_|[A-Z][a-z]", "")
        Try
            Dim ulX As ULong = Convert.ToUInt64(x)
            Dim ulY As ULong = Convert.ToUInt64(y)
            iRet = ulX.CompareTo(ulY)
        Catch ex As Exception

        End Try

        ' A failed conversion leaves 0 here, and equal lengths return 1, never 0.
        If iRet = 0 Then
            Dim iX As Integer = x.Length
            Dim iY As Integer = y.Length
            iRet = iX.CompareTo(iY)
            If iRet = 0 Then iRet = 1
        End If
        Return iRet
    End Function
End Class
