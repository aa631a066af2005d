''' <summary>
''' Orders clause-number strings by their leading number, treating one trailing non-digit as a
''' suffix, so "3" sorts before "12", "12" before "12a" and "12a" before "12b"; strings whose number
''' part can't be converted sort after all convertible ones.
''' </summary>
Friend Class ClauseNumberItemComparer
    Implements IComparer ' Implement the IComparer interface.

    Public Function [Compare](ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare

        Dim intX As Integer
        Dim intY As Integer

        ' Stays 0 if anything below throws.
        Compare = 0

        Try
            If x = y Then
                'If clauses are the same, return as equal
                [Compare] = String.Compare(x, y)
                Exit Function
            End If

            ' A clause whose body isn't numeric sorts after parseable ones, and such clauses are
            ' ordered among themselves as strings.
            Dim okX As Boolean = TryClauseBody(x, intX)
            Dim okY As Boolean = TryClauseBody(y, intY)
            If okX <> okY Then Return If(okX, -1, 1)
            If Not okX Then Return String.Compare(x, y)

            ' When the numbers are equal, "12" against "12a" lowers the plain number by one (11 <
            ' 12) so it sorts first. Two suffixed clauses compare by their last character alone,
            ' "a" before "b". Two plain numbers fall back to string order.
            If intX = intY Then
                If IsNumeric(Right(x, 1)) = True Then
                    If IsNumeric(Right(y, 1)) = True Then Return String.Compare(x, y)
                    intX -= 1
                Else
                    If IsNumeric(Right(y, 1)) = True Then
                        intY -= 1
                    Else
                        If Right(x, 1) <> Right(y, 1) Then
                            If IsNumeric(Right(x, 1)) = False Then
                                Return String.Compare(Right(x, 1), Right(y, 1))
                            End If
                        End If
                        If Right(x, 1) <> Right(y, 1) Then
                            If IsNumeric(Right(y, 1)) = False Then
                                Return String.Compare(Right(y, 1), Right(x, 1))
                            End If
                        End If
                    End If
                End If
            End If
            Return Decimal.Compare(intX, intY)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the clause's number through body. That is the whole string when it ends in a digit,
    ''' otherwise all but the last character, so "12a" gives 12. Returns False when that text won't
    ''' convert to Integer, including an empty string.
    ''' </summary>
    Private Shared Function TryClauseBody(ByVal s As Object, ByRef body As Integer) As Boolean
        Try
            If IsNumeric(Right(s, 1)) = True Then
                body = s
            Else
                body = Left(s, s.Length - 1)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
