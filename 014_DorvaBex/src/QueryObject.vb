''' <summary>
''' Holds one SQL statement and the parameter values it binds, keyed by parameter name.
''' </summary>
Public Class QueryObject

    Public Property SqlStatement As String = String.Empty
    Public Property FieldParameters As New Dictionary(Of String, Object)

#Region "Static Factory Method"

    Public Shared Function CreateQueryObject_WithoutWhereClause(sqlQuery As String) As QueryObject
        Try
            Dim queryObject As New QueryObject
            queryObject.SqlStatement = sqlQuery

            Return queryObject
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' sqlQuery must hold a {0} slot for the WHERE conditions. The keys are kept as the
    ''' parameter names, so they should carry the leading "@" that the SQL refers to.
    ''' </summary>
    Public Shared Function CreateQueryObject_WithWhereClause(sqlQuery As String, fieldParams As Dictionary(Of String, Object)) As QueryObject
        Try

            Dim queryObject As New QueryObject
            Dim fieldNamesInClause As String = String.Empty

            'Build up our where clause fields
            For Each fieldParam In fieldParams
                ' Each key is written with one leading "@" removed. For example, "@id" becomes
                ' "id" = @id AND.
                fieldNamesInClause &= String.Format("""{0}"" = @{0} AND ", fieldParam.Key.TrimStart("@"c))
            Next

            ' Cuts the trailing " AND ". An empty fieldParams leaves nothing to cut, so Remove
            ' gets a negative index and throws, and the exception is rethrown.
            fieldNamesInClause = fieldNamesInClause.Remove(fieldNamesInClause.Count - 5, 5) 'This removes the last " AND " in the loop above

            'Build our SQL statement using the where clause
            queryObject.SqlStatement = String.Format(sqlQuery, fieldNamesInClause)
            queryObject.FieldParameters = fieldParams

            Return queryObject
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' This method will create a QueryObject with a "VALUES" part of a parameterized INSERT statement based on the passed in dictionary.  In an INSERT
    ''' statement the values are placed in the same order as the fields are listed in the VALUES part.  Therefore, this methed is built to regard the
    ''' given dictionary's fieldNames as the order in which the fields are listed (e.g. dictionary(coordinate_x, coordinate_y, coordinate_z) 
    ''' means in the insert statement the values will be in the respective ....VALUES(@coordinate_x, @coordinate_y, @coordinate_z) of the SQL statement
    ''' </summary>
    ''' <param name="sqlQuery">The Sql query that will have the "VALUES" part of the parameterized INSERT statement replaced in the given Queryobject
    ''' The created Sql statement will be in the following format:
    ''' "Insert into playlog(playlogentry_id, modifiedby, modifieddate, ...) VALUES({0})"</param>
    ''' <param name="fieldParams">The field parameters that will be used to create the VALUES part of the parameterized insert statement</param>
    ''' <returns>The QueryObject containing the created parameterized Sql insert statement, its field parameters and values</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateQueryObject_WithInsertClause(sqlQuery As String, fieldParams As Dictionary(Of String, Object)) As QueryObject
        Try
            Dim queryObject As New QueryObject
            Dim fieldParametersList As String = String.Empty

            'Build up our list of field parameters
            For Each fieldParam In fieldParams
                ' Keys are written exactly as given, so they must already start with "@". For
                ' example, {@x, @y} gives "@x, @y".
                fieldParametersList &= String.Format("{0}, ", fieldParam.Key)
            Next

            ' Trim strips commas and spaces at both ends, not only the last ", ". An empty
            ' fieldParams leaves an empty VALUES().
            fieldParametersList = fieldParametersList.Trim(", ".ToCharArray()) 'This removes the last ", " in the loop above

            'Build our SQL statement using the list of field parameters
            queryObject.FieldParameters = fieldParams
            queryObject.SqlStatement = String.Format(sqlQuery, fieldParametersList)

            Return queryObject
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' sqlQuery needs {0} for the SET list and {1} for the WHERE conditions. whereParams must
    ''' not be empty, because the WHERE builder throws on an empty dictionary.
    ''' </summary>
    Public Shared Function CreateQueryObject_WithUpdateClause(sqlQuery As String, specObject As QUAVOVEXSpecObject, whereParams As Dictionary(Of String, Object)) As QueryObject
        Try

            Dim updateFieldParams As New Dictionary(Of String, Object)
            Dim updateFieldNamesInClause As String = String.Empty

            'Build up our update clause fields
            For Each changedField In specObject.Changes.Keys
                Dim previousValue As Object = Nothing
                Dim currentValue As Object = Nothing

                ' No space follows the comma, so TrimEnd(","c) below removes exactly the final
                ' separator.
                updateFieldNamesInClause &= String.Format("""{0}"" = @{0},", changedField)
                specObject.GetChange(changedField, previousValue, currentValue)
                updateFieldParams.Add(String.Format("@{0}", changedField), currentValue)
            Next

            updateFieldNamesInClause = updateFieldNamesInClause.TrimEnd(","c)
            ' Passing the text "{0}" as the second argument turns {1} back into a {0} slot,
            ' which the WHERE builder fills next.
            sqlQuery = String.Format(sqlQuery, updateFieldNamesInClause, "{0}") 'Partially fill our SQL statement with the update clause so that the FactoryMethod only has to slot in the WHERE clause 

            Dim queryObject As QueryObject = QueryObject.CreateQueryObject_WithWhereClause(sqlQuery, whereParams) 'Build up our Query object using the where clause fields and the SQL statement that was partially filled with the update clause

            For Each fieldParamKVP In updateFieldParams
                ' When a changed field has the same name as a where key, the where value is
                ' kept and binds both uses of that parameter.
                If Not queryObject.FieldParameters.ContainsKey(fieldParamKVP.Key) Then
                    queryObject.FieldParameters.Add(fieldParamKVP.Key, fieldParamKVP.Value)
                End If
            Next

            Return queryObject

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
