Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Reads the contract items of a new spreadsheet from a CSV file: one item a line, as
''' code, title, cost (the layout of the spreadsheet's own CSV export of a specifier sheet).
''' Lines with no code (totals, prelims) are not items.
''' </summary>
Public Class csvReader

    ''' <summary>
    ''' The items, numbered 1, 2, ... in file order. A heading line (no number in the cost
    ''' column) on the first line is skipped. blnSuccess is set False when any other line could
    ''' not be read; that line is left out.
    ''' </summary>
    Public Shared Function Read(ByVal strFileName As String, ByRef blnSuccess As Boolean) As quavovexList(Of Construction)
        Dim colItems As New quavovexList(Of Construction)
        blnSuccess = True
        Using objParser As New TextFieldParser(strFileName, System.Text.Encoding.GetEncoding(1252))
            objParser.TextFieldType = FieldType.Delimited
            objParser.SetDelimiters(",")
            objParser.HasFieldsEnclosedInQuotes = True
            Do While Not objParser.EndOfData
                Dim lngLine As Long = objParser.LineNumber
                Dim strFields() As String
                Try
                    strFields = objParser.ReadFields()
                Catch ex As MalformedLineException
                    blnSuccess = False
                    Continue Do
                End Try
                If strFields Is Nothing OrElse strFields(0).Trim = "" Then Continue Do

                Dim dblCost As Double = 0
                Dim boolCost As Boolean = strFields.Length >= 3 AndAlso Double.TryParse(strFields(2).Trim, dblCost)
                If Not boolCost AndAlso strFields.Length >= 3 AndAlso strFields(2).Trim = "" Then boolCost = True
                If Not boolCost Then
                    If lngLine <> 1 Then blnSuccess = False
                    Continue Do
                End If

                Dim objItem As New Construction
                objItem.Index = CStr(colItems.Count + 1)
                objItem.VisibleKey = strFields(0).Trim
                objItem.Title = strFields(1).Trim
                objItem.AgreedCost = dblCost
                colItems.Add(objItem)
            Loop
        End Using
        Return colItems
    End Function

End Class
