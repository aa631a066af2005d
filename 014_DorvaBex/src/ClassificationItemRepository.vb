' Reads and writes ClassificationItem rows in the specification's database, adding lookups by ID,
' by guidance ID, by a list of guidance IDs and by notation prefix to the generic base repository.
' Every method that returns whole items sets ParentSpec to m_objSpec and IsPersisted to True on
' each one, whether the items come from the base class or from this class's own SQL mapped through
' m_bizObjMapperFactory. The narrower queries return dictionaries keyed by item ID rather than
' full objects. The methods that run their own SQL catch failures and write them to the log, so
' callers get Nothing, an empty collection or a partly filled one instead of an exception.
Imports DorvaBex.Factories

Public Class ClassificationItemRepository
    Inherits BaseRepository(Of ClassificationItem)

    ''' <summary>
    ''' Hands the specification and connection to the base class; the queries below read them back
    ''' as m_objSpec, whose URL is passed to every ConnectionFactory call, and m_objConnection.
    ''' </summary>
    Public Sub New(ByVal objSpec As Specification, ByVal objConnection As IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub

    ''' <summary>
    ''' Looks an item up by primary key through the base Get overload, using a new instance built
    ''' from the ID as the key. A Nothing result is returned as it is, and a found item gets the
    ''' spec back-reference and the persisted flag. Add relies on this Nothing to decide whether to
    ''' insert.
    ''' </summary>
    Public Overloads Function [Get](ByVal classificationItemID As Guid) As ClassificationItem
        Dim obj As New ClassificationItem(classificationItemID)
        obj = [Get](obj)

        If obj IsNot Nothing Then
            obj.ParentSpec = m_objSpec
            obj.IsPersisted = True
        End If

        Return obj
    End Function

    Public Overloads Function [Get](ByVal guidanceId As String) As ClassificationItem
        Dim result As ClassificationItem = Nothing

        ' Both this method and GetByGuidanceIds hand their rows to the same mapper, so keep the
        ' two column lists in step.
        Dim sql As String = "SELECT ""ClassificationItemID"", ""SourceClassificationItemID"", ""Title"", ""Notation"", ""GuidanceID"", ""ClassificationID"", ""ParentID"", ""Description"", ""DescriptionStatus"", ""Type"", ""Excluded"", ""CheckedOutDate"", ""CheckedOutUserID"", ""CheckedOutMachine"", ""CreatedDate"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""ClassificationItem"" WHERE ""GuidanceID"" = @id"

        Try
            Using command As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, sql, m_objConnection)
                command.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", guidanceId))

                Using dr As IDataReader = command.ExecuteReader()
                    If dr.Read() Then
                        Dim obj As ClassificationItem = m_bizObjMapperFactory.MapClassificationItem(dr)
                        obj.ParentSpec = m_objSpec
                        obj.IsPersisted = True

                        result = obj
                    End If
                End Using
            End Using

        Catch objException As System.Data.SQLite.SQLiteException

            ' Only the Locked and Busy result codes are logged here; any other SQLite error leaves
            ' result as Nothing with no log entry.
            If objException.ResultCode = SQLite.SQLiteErrorCode.Locked Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.Get() - Database is locked{0}{1}", Environment.NewLine, objException.StackTrace))
            ElseIf objException.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.Get() - Database is busy{0}{1}", Environment.NewLine, objException.StackTrace))
            End If
        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.Get() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Fetches every item whose GuidanceID is in the list with one IN query, in whatever order the
    ''' database returns them. IDs that have no row are simply absent, so the result can be shorter
    ''' than the input. A Nothing list fails at ToArray inside the Try, which logs the failure and
    ''' returns the empty list.
    ''' </summary>
    Public Overloads Function GetByGuidanceIds(ByVal guidanceIds As List(Of String)) As List(Of ClassificationItem)
        Dim result As New List(Of ClassificationItem)

        Dim sql As String = "SELECT ""ClassificationItemID"", ""SourceClassificationItemID"", ""Title"", ""Notation"", ""GuidanceID"", ""ClassificationID"", ""ParentID"", ""Description"", ""DescriptionStatus"", ""Type"", ""Excluded"", ""CheckedOutDate"", ""CheckedOutUserID"", ""CheckedOutMachine"", ""CreatedDate"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""ClassificationItem"" WHERE ""GuidanceID"" IN ({0})"

        Try
            ' ConvertCollectionToSQLString turns the IDs into the text that fills the {0}
            ' placeholder; the values are written into the SQL itself, so no parameters are added
            ' to the command below.
            Dim strList = ConvertCollectionToSQLString(guidanceIds.ToArray())
            sql = String.Format(sql, strList)
            Using command As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, sql, m_objConnection)
                Using dr As IDataReader = command.ExecuteReader()
                    While dr.Read()
                        Dim obj As ClassificationItem = m_bizObjMapperFactory.MapClassificationItem(dr)
                        obj.ParentSpec = m_objSpec
                        obj.IsPersisted = True

                        result.Add(obj)
                    End While
                End Using
            End Using

        Catch objException As System.Data.SQLite.SQLiteException

            ' As in Get, SQLite errors other than Locked and Busy produce no log entry; after any
            ' failure the list still holds the items mapped before it.
            If objException.ResultCode = SQLite.SQLiteErrorCode.Locked Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetByGuidanceIds() - Database is locked{0}{1}", Environment.NewLine, objException.StackTrace))
            ElseIf objException.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetByGuidanceIds() - Database is busy{0}{1}", Environment.NewLine, objException.StackTrace))
            End If

        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetByGuidanceIds() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Inserts the item within the caller's transaction unless a row with the same
    ''' ClassificationItemID already exists. When the row exists, or the insert hits a constraint
    ''' conflict and the row can then be read, the stored copy is raised through
    ''' RaisePrimeCacheWithItems instead. A successful insert raises no such event. No exception
    ''' leaves this method; every failure is logged.
    ''' </summary>
    Public Overloads Sub Add(ByVal item As ClassificationItem, trans As IDbTransaction)
        ' The insert statement and its named field values are built before the existence check,
        ' though they are used only when the item is missing.
        Dim sql As QueryObject = m_objQueryFactory.GetSqlFor_Insert(item)

        'In some circumstances the item may already exist and we should not be attempting to
        'insert again.  When NOT merging with a package module, the item is already included in the query
        'when the specification is loaded.  If the specification is then edited again we attempt to insert
        'again unless we check if the object already exists, hence the check below.
        Dim objClassificationItem = Me.[Get](item.ClassificationItemID)
        If (objClassificationItem Is Nothing) Then
            Try
                Using command As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, sql.SqlStatement, m_objConnection, trans)
                    ' Each FieldParameters entry becomes one command parameter, from name to
                    ' value, so the statement text and this dictionary must use the same names.
                    For Each kvp As KeyValuePair(Of String, Object) In sql.FieldParameters
                        command.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, kvp.Key, kvp.Value))
                    Next
                    command.ExecuteNonQuery()
                End Using
            Catch objException As System.Data.SQLite.SQLiteException

                If objException.ErrorCode = SQLite.SQLiteErrorCode.Constraint Then
                    'As of 3.5.9 primary key constraint conflict now returns
                    'sqlite_errorcode = SQLITE_CONSTRAINT(19)
                    'http://www.sqlite.org/c3ref/c_abort.html
                    objClassificationItem = Me.[Get](item.ClassificationItemID)
                    ' If the row exists despite the earlier check, the stored copy is read
                    ' back and primed into the cache. The duplicate insert is treated like the
                    ' found case.
                    If objClassificationItem IsNot Nothing Then
                        m_objSpec.RaisePrimeCacheWithItems(Me, New PrimeCacheEventArgs(New List(Of ClassificationItem)({objClassificationItem})))
                    Else
                        ' Reached when the insert reported a constraint conflict but a row with
                        ' this ID still cannot be read back; nothing is primed and the failure is
                        ' only logged.
                        QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.Add() - Constraint violation{0}{1}", Environment.NewLine, objException.StackTrace))
                    End If
                ElseIf objException.ResultCode = SQLite.SQLiteErrorCode.Locked Then
                    QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.Add() - Database is locked{0}{1}", Environment.NewLine, objException.StackTrace))
                ElseIf objException.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                    QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.Add() - Database is busy{0}{1}", Environment.NewLine, objException.StackTrace))
                Else
                    ' Other SQLite codes are logged as a generic exception, whereas the read
                    ' methods in this class drop them.
                    QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.Add() - Exception thrown{0}{1}", Environment.NewLine, objException.StackTrace))
                End If

            Catch ex As Exception
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.Add() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
            End Try
        Else
            ' For an existing row, the stored copy is primed, not the passed item, and no update
            ' is issued, so values that differ on item are not written.
            m_objSpec.RaisePrimeCacheWithItems(Me, New PrimeCacheEventArgs(New List(Of ClassificationItem)({objClassificationItem})))
        End If
    End Sub

    ''' <summary>
    ''' Delegates to the base GetAll, passing the optional predicate through, then marks every
    ''' returned item with the spec and the persisted flag as the other read paths do. An empty
    ''' result passes through unchanged.
    ''' </summary>
    Public Overrides Function GetAll(Optional ByVal predicate As System.Func(Of ClassificationItem, Boolean) = Nothing) As System.Collections.Generic.List(Of ClassificationItem)

        Dim result As List(Of ClassificationItem) = MyBase.GetAll(predicate)
        For Each clsClassificationItem As ClassificationItem In result
            clsClassificationItem.ParentSpec = m_objSpec
            clsClassificationItem.IsPersisted = True
        Next

        Return result
    End Function

    ''' <summary>
    ''' Returns each listed item's Excluded flag keyed by its ID, using one query. The IDs are
    ''' written as SQLite blob literals, so only rows whose ClassificationItemID is stored as the 16
    ''' bytes of Guid.ToByteArray will match. IDs with no row are absent from the result.
    ''' </summary>
    Public Function GetExcluedFlags(ByVal classificationItemIds As List(Of Guid)) As Dictionary(Of Guid, Boolean)

        Dim sb As New System.Text.StringBuilder
        For Each id As Guid In classificationItemIds
            ' Guid.ToByteArray puts the first three groups in little-endian order, so
            ' 00112233-4455-6677-8899-AABBCCDDEEFF becomes 33221100554477668899AABBCCDDEEFF once
            ' BitConverter.ToString's dashes are removed.
            Dim sId As String = BitConverter.ToString(id.ToByteArray)
            sId = sId.Replace("-", "")
            ' Each ID is appended as X'…' followed by a comma; for two IDs the text is X'…',X'…',
            ' and the Trim below removes the final comma.
            sb.Append("X'")
            sb.Append(sId)
            sb.Append("',")
        Next

        Dim sql = String.Format("SELECT ""ClassificationItemID"", ""Excluded"" FROM ClassificationItem WHERE ClassificationItemID IN ({0})", sb.ToString.Trim(","c))

        Dim result As New Dictionary(Of Guid, Boolean)

        Try
            Using command As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, sql, m_objConnection)
                Using dr As IDataReader = command.ExecuteReader()
                    While dr.Read

                        Dim classificationItemID As Object = If(IsDBNull(dr("ClassificationItemID")), Nothing, dr("ClassificationItemID"))
                        Dim excluded As Object = If(IsDBNull(dr("Excluded")), Nothing, dr("Excluded"))

                        ' Dictionary.Add throws on a repeated ID, and the general Catch then logs
                        ' it and the partly filled dictionary is returned. A NULL Excluded is
                        ' Nothing, which converts to False when stored as the Boolean value, and a
                        ' NULL ID likewise becomes Guid.Empty.
                        result.Add(classificationItemID, excluded)
                    End While
                End Using
            End Using

        Catch objException As System.Data.SQLite.SQLiteException

            If objException.ResultCode = SQLite.SQLiteErrorCode.Locked Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Database is locked{0}{1}", Environment.NewLine, objException.StackTrace))
            ElseIf objException.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Database is busy{0}{1}", Environment.NewLine, objException.StackTrace))
            End If

        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Gives the same result shape as the list overload, but selects items by notation prefix with
    ''' a LIKE parameter instead of by ID.
    ''' </summary>
    Public Function GetExcluedFlags(ByVal notation As String) As Dictionary(Of Guid, Boolean)

        '24/01/2013 - No longer used as GetExcluedFlags(classificationItemIds As List(Of Guid)) is faster,
        'even though it requires a round trip to the db to get the notation required in the first place.

        Dim sql = "SELECT ""ClassificationItemID"", ""Excluded"" FROM ClassificationItem WHERE ""Notation"" LIKE @notation"

        Dim result As New Dictionary(Of Guid, Boolean)

        Try
            Using command As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, sql, m_objConnection)
                ' Appending % makes this a prefix match: notation "4.2" matches "4.2", "4.2.1" and
                ' "4.20". Any % or _ inside notation also acts as a wildcard, and SQLite's LIKE
                ' ignores case for ASCII letters by default.
                command.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@notation", notation & "%"))

                Using dr As IDataReader = command.ExecuteReader()
                    While dr.Read

                        Dim classificationItemID As Object = If(IsDBNull(dr("ClassificationItemID")), Nothing, dr("ClassificationItemID"))
                        Dim excluded As Object = If(IsDBNull(dr("Excluded")), Nothing, dr("Excluded"))

                        ' There is no ContainsKey guard here, unlike the two methods below, so a
                        ' repeated ID ends the loop through the logged exception.
                        result.Add(classificationItemID, excluded)
                    End While
                End Using
            End Using

        Catch objException As System.Data.SQLite.SQLiteException

            If objException.ResultCode = SQLite.SQLiteErrorCode.Locked Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Database is locked{0}{1}", Environment.NewLine, objException.StackTrace))
            ElseIf objException.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Database is busy{0}{1}", Environment.NewLine, objException.StackTrace))
            End If

        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

        Return result
    End Function

    ''' <summary>
    ''' For each non-excluded item whose notation starts with the argument, returns {CreatedUserID,
    ''' CreatedDate} keyed by item ID. The LEFT JOIN to Entity on PrimaryClassificationItemID keeps
    ''' items that have no entity, whose CreatedUserID then comes back as Nothing, and it can yield
    ''' several rows for one item.
    ''' </summary>
    Public Function GetClassificationInfoByNotation(ByVal notation As String) As Dictionary(Of Guid, Object())
        Dim sql = "SELECT ""ClassificationItem"".""ClassificationItemID"", ""Entity"".""CreatedUserID"", ""ClassificationItem"".""CreatedDate"" FROM ""ClassificationItem"" LEFT JOIN ""Entity"" on ""ClassificationItemID"" = ""PrimaryClassificationItemID"" WHERE ""ClassificationItem"".""Excluded"" = ""0"" AND ""ClassificationItem"".""Notation"" LIKE @notation ORDER BY ""ClassificationItem"".""CreatedDate"" DESC"

        Dim result As New Dictionary(Of Guid, Object())

        Try
            Using command As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, sql, m_objConnection)
                command.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@notation", notation & "%"))

                Using dr As IDataReader = command.ExecuteReader()
                    While dr.Read

                        Dim classificationItemID As Object = If(IsDBNull(dr("ClassificationItemID")), Nothing, dr("ClassificationItemID"))
                        Dim createdUserID As Object = If(IsDBNull(dr("CreatedUserID")), Nothing, dr("CreatedUserID"))
                        Dim createdDate As Object = If(IsDBNull(dr("CreatedDate")), Nothing, dr("CreatedDate"))

                        ' Only the first row read for an ID is kept, so any later rows that the
                        ' join produces for the same item are dropped.
                        If Not result.ContainsKey(classificationItemID) Then
                            result.Add(classificationItemID, New Object() {createdUserID, createdDate})
                        End If

                    End While
                End Using
            End Using

        Catch objException As System.Data.SQLite.SQLiteException

            If objException.ResultCode = SQLite.SQLiteErrorCode.Locked Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Database is locked{0}{1}", Environment.NewLine, objException.StackTrace))
            ElseIf objException.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Database is busy{0}{1}", Environment.NewLine, objException.StackTrace))
            End If

        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns {ParentID, Excluded} keyed by item ID for every item whose notation starts with the
    ''' argument, excluded ones included. The values stay as Object, so a NULL ParentID or Excluded
    ''' is kept as Nothing rather than converted.
    ''' </summary>
    Public Function GetClassificationItemToClassificationItemLinkInfo(ByVal notation As String) As Dictionary(Of Guid, Object())
        Dim sql = "SELECT ""ClassificationItemID"", ""ParentID"", ""Excluded"" FROM ""ClassificationItem"" WHERE ""Notation"" LIKE @notation"

        Dim result As New Dictionary(Of Guid, Object())

        Try
            Using command As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, sql, m_objConnection)
                command.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@notation", notation & "%"))

                Using dr As IDataReader = command.ExecuteReader()
                    While dr.Read

                        Dim classificationItemID As Object = If(IsDBNull(dr("ClassificationItemID")), Nothing, dr("ClassificationItemID"))
                        Dim parentID As Object = If(IsDBNull(dr("ParentID")), Nothing, dr("ParentID"))
                        Dim excluded As Object = If(IsDBNull(dr("Excluded")), Nothing, dr("Excluded"))

                        ' The guard keeps the first row for each ID, so a repeated ID is skipped
                        ' instead of throwing as it would in GetExcluedFlags.
                        If Not result.ContainsKey(classificationItemID) Then
                            result.Add(classificationItemID, New Object() {parentID, excluded})
                        End If

                    End While
                End Using
            End Using

        Catch objException As System.Data.SQLite.SQLiteException

            If objException.ResultCode = SQLite.SQLiteErrorCode.Locked Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Database is locked{0}{1}", Environment.NewLine, objException.StackTrace))
            ElseIf objException.ResultCode = SQLite.SQLiteErrorCode.Busy Then
                QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Database is busy{0}{1}", Environment.NewLine, objException.StackTrace))
            End If

        Catch ex As Exception
            QUAVOVEXLogging.Logging.WriteLogEntry(QUAVOVEXLogging.Logging.enumItemSeverity.Error, String.Format("ClassificationItemRepository.GetExcluedFlags() - Exception thrown{0}{1}", Environment.NewLine, ex.StackTrace))
        End Try

        Return result
    End Function

End Class
