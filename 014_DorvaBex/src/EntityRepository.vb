' Reads rows of the Entity table from a SQLite-backed store and turns them into Entity objects,
' found by id, by a list of ids, by classification notation, by GuidanceID prefix, or through the
' link tables that tie entities to parent systems and to keyword children. Each query builds an
' IDbCommand through ConnectionFactory from the specification's URL and the connection given to
' the constructor. Rows are read with an IDataReader and mapped by the base mapper, and each
' result is stamped with the owning specification and IsPersisted = True. Every query method
' catches its own exceptions. It logs SQLite Locked and Busy results and non-SQLite exceptions at
' Debug severity, writes nothing for other SQLite errors, and returns what it had gathered, so an
' empty result may mean either no match or a failure. GetAllDescendentEntities chains
' GetChildEntityIds level by level and then loads the found ids in one GetByEntityIds call.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports System.Data
Imports System.Data.SQLite
Imports QUAVOVEXLogging
Imports QUAVOVEXLogging.Logging
Imports DorvaBex.Factories

''' <summary>
''' Adds Entity-specific queries to BaseRepository(Of Entity). It relies on m_objSpec for the
''' connection target, on m_objConnection for the connection, on m_bizObjMapperFactory to turn
''' reader rows into objects, and on m_objQueryFactory for the generic select-all statement.
''' </summary>
Public Class EntityRepository
    Inherits BaseRepository(Of Entity)

#Region "Constructors"
    ''' <summary>
    ''' No method in this class opens or closes the connection, so the caller must supply one on
    ''' which commands can run and keep it alive while the repository is in use.
    ''' </summary>
    Public Sub New(ByVal objSpec As Specification, ByVal objConnection As IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns the one Entity whose EntityID equals id. It returns Nothing when no row matches,
    ''' when the matching row has no PrimaryClassificationItemID, or when the query fails.
    ''' </summary>
    Public Function [Get](ByVal id As Guid) As Entity
        Dim obj As Entity = Nothing
        ' The same long column list is repeated in each full-row query in this class, so a column
        ' added to the table has to be added to every copy to reach the mapper.
        Dim strSql As String = "SELECT ""EntityID"", ""PrimaryClassificationItemID"", ""Suffix"", ""IsClassificationVisible"", ""QUAVOVEXPlusID"", ""Title"", ""Type"", ""BodyXml"", ""IdentifierTextValue"", ""IfcEntityID"", ""IfcGUID"", ""IfcIdentifierName"", ""IfcIdentifierValue"", ""GuidanceID"", ""CostGuidanceID"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""CreatedUserID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""BodyLastModifiedDate"", ""CreatedDate"", ""QUAVOVEXPublicationLabel"", ""PreviousClauseID"", ""LinkedClauseID"", ""AnnotationText"", ""SortOrder"", ""CheckedOutUserId"", ""CheckedOutTime"", ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""PrimarySourceDocumentID"", ""SourceEntityID"", ""IsHeading"", ""IsUserClause"", ""OfficeMasterID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""CreatedDateQUAVOVEX"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Entity"" WHERE ""EntityID"" = @id"

        Try

            ' ConnectionFactory builds the command from the specification URL, the SQL text and
            ' the shared connection. The Using block disposes the command at the end of each call.
            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)

                ' Here the Guid is bound as a parameter and the provider converts it.
                ' GetByEntityIds and GetEntityTitles instead write ids into the SQL text as blob
                ' literals.
                cmdSql.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", id))

                Using dr As IDataReader = cmdSql.ExecuteReader

                ' Only the first row is read; EntityID is treated as matching at most one row.
                If dr.Read Then
                    ' A row with a NULL primary classification gives the same result as a missing
                    ' row. Returning from inside the Using blocks still disposes the reader and
                    ' the command.
                    If IsDBNull(dr.Item("PrimaryClassificationItemID")) Then Return Nothing

                    ' This lookup maps through MapEntity, while the list queries below go through
                    ' MapBusinessObject and a TryCast.
                    Dim r As Entity = m_bizObjMapperFactory.MapEntity(dr)
                    ' Setting ParentSpec and IsPersisted marks the object as belonging to this
                    ' specification and as already stored.
                    r.ParentSpec = m_objSpec
                    r.IsPersisted = True
                    obj = r
                End If

                End Using
            End Using


        Catch ex As SQLiteException
            ' Only the Locked and Busy codes are written to the log. Any other SQLite error passes
            ' silently, and the method returns Nothing as though the row did not exist.
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.Get() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.Get() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            ' Mapping errors and other non-SQLite exceptions land here. Only the stack trace is
            ' logged, not the message, and the caller still receives Nothing.
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.Get() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        ' obj is assigned only after mapping succeeds, so a failure part-way through never returns
        ' a half-built entity.
        Return obj
    End Function

    ''' <summary>
    ''' Loads every Entity whose EntityID is in entityIds, in whatever order SQLite returns them.
    ''' Ids without a row are skipped without notice.
    ''' </summary>
    Public Function GetByEntityIds(ByVal entityIds As List(Of Guid)) As IEnumerable(Of Entity)
        Dim sbArray As New StringBuilder
        For Each eId In entityIds
            ' Each Guid becomes a SQLite blob literal. ToByteArray gives its 16 bytes in .NET byte
            ' order, and BitConverter renders them as dash-separated pairs. For bytes 01 to 10
            ' that text is "01-02-...-10", and removing the dashes leaves 32 hex digits.
            Dim g = BitConverter.ToString(eId.ToByteArray)
            g = g.Replace("-", "")
            sbArray.Append("X'")
            sbArray.Append(g)
            ' That example produces the fragment X'0102030405060708090A0B0C0D0E0F10', so ids match
            ' only when EntityID is stored as those same 16 bytes. Each fragment ends with a
            ' comma.
            sbArray.Append("',")
        Next

        ' Trim removes the final comma, so three ids give X'..',X'..',X'..'. With an empty id list
        ' the IN list is empty and an empty list comes back.
        Dim strSql As String = String.Format("SELECT ""EntityID"", ""PrimaryClassificationItemID"", ""Suffix"", ""IsClassificationVisible"", ""QUAVOVEXPlusID"", ""Title"", ""Type"", ""BodyXml"", ""IdentifierTextValue"", ""IfcEntityID"", ""IfcGUID"", ""IfcIdentifierName"", ""IfcIdentifierValue"", ""GuidanceID"", ""CostGuidanceID"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""CreatedUserID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""BodyLastModifiedDate"", ""CreatedDate"", ""QUAVOVEXPublicationLabel"", ""PreviousClauseID"", ""LinkedClauseID"", ""AnnotationText"", ""SortOrder"", ""CheckedOutUserId"", ""CheckedOutTime"", ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""PrimarySourceDocumentID"", ""SourceEntityID"", ""IsHeading"", ""IsUserClause"", ""OfficeMasterID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""CreatedDateQUAVOVEX"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Entity"" WHERE ""EntityID"" IN ({0})", sbArray.ToString.Trim(","c))

        ' lst is created outside the Try so that the Return below always has a list, even after a
        ' failure.
        Dim lst As New List(Of Entity)
        Try
            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)
                Using dr As IDataReader = cmdSql.ExecuteReader

                While dr.Read
                    Dim r As Entity = TryCast(m_bizObjMapperFactory.MapBusinessObject(dr), Entity)
                    r.ParentSpec = m_objSpec
                    r.IsPersisted = True

                    lst.Add(r)
                End While

                End Using
            End Using


        Catch ex As SQLiteException

            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotationAndSuffix() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotationAndSuffix() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If

        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotationAndSuffix() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        ' The list is returned even after a caught exception, so it can hold just the rows mapped
        ' before the failure.
        Return lst
    End Function

    ''' <summary>
    ''' Finds entities whose GuidanceID starts with notation and whose Suffix equals suffix exactly.
    ''' Compare GetByNotation, which matches the classification item's Notation instead.
    ''' </summary>
    Public Function GetByNotationAndSuffix(ByVal notation As String, ByVal suffix As String) As IEnumerable(Of Entity)
        Dim lst As New List(Of Entity)

        Dim strSql As String = "SELECT ""EntityID"", ""PrimaryClassificationItemID"", ""Suffix"", ""IsClassificationVisible"", ""QUAVOVEXPlusID"", ""Title"", ""Type"", ""BodyXml"", ""IdentifierTextValue"", ""IfcEntityID"", ""IfcGUID"", ""IfcIdentifierName"", ""IfcIdentifierValue"", ""GuidanceID"", ""CostGuidanceID"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""CreatedUserID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""BodyLastModifiedDate"", ""CreatedDate"", ""QUAVOVEXPublicationLabel"", ""PreviousClauseID"", ""LinkedClauseID"", ""AnnotationText"", ""SortOrder"", ""CheckedOutUserId"", ""CheckedOutTime"", ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""PrimarySourceDocumentID"", ""SourceEntityID"", ""IsHeading"", ""IsUserClause"", ""OfficeMasterID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""CreatedDateQUAVOVEX"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Entity"" WHERE ""GuidanceID"" LIKE @notation AND ""Suffix"" = @suffix"

        Try

            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)

                ' Appending % turns the LIKE into a prefix match: "A1" becomes "A1%", which
                ' matches "A1", "A10" and "A1.2". A % or _ already inside notation also acts as a
                ' wildcard. A Nothing notation concatenates to just "%", which matches every
                ' non-NULL GuidanceID.
                cmdSql.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@notation", notation & "%"))
                ' A Nothing suffix is sent as the empty string, so it matches only rows whose
                ' Suffix is ''. Rows whose Suffix is NULL never satisfy "=" and are not returned.
                cmdSql.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@suffix", If(suffix, String.Empty)))

                Using dr As IDataReader = cmdSql.ExecuteReader

                While dr.Read

                    Dim r As Entity = TryCast(m_bizObjMapperFactory.MapBusinessObject(dr), Entity)
                    r.ParentSpec = m_objSpec
                    r.IsPersisted = True

                    lst.Add(r)

                End While

                End Using
            End Using


        Catch ex As SQLiteException

            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotationAndSuffix() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotationAndSuffix() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If

        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotationAndSuffix() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return lst
    End Function

    ''' <summary>
    ''' Returns the parent systems of childEntityID. Rows of LinkEntityToParentSystem whose EntityID
    ''' is the child point, through SystemID, at the Entity rows returned here.
    ''' </summary>
    Public Function GetParentSystems(ByVal childEntityID As Guid) As IEnumerable(Of Entity)
        Dim lst As New List(Of Entity)

        ' EntityID is qualified because both joined tables have that column. One Entity is
        ' produced per matching link row, so a system linked twice to the same child appears
        ' twice.
        Dim strSql As String = "SELECT ""Entity"".""EntityID"", ""PrimaryClassificationItemID"", ""Suffix"", ""IsClassificationVisible"", ""QUAVOVEXPlusID"", ""Title"", ""Type"", ""BodyXml"", ""IdentifierTextValue"", ""IfcEntityID"", ""IfcGUID"", ""IfcIdentifierName"", ""IfcIdentifierValue"", ""GuidanceID"", ""CostGuidanceID"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""CreatedUserID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""BodyLastModifiedDate"", ""CreatedDate"", ""QUAVOVEXPublicationLabel"", ""PreviousClauseID"", ""LinkedClauseID"", ""AnnotationText"", ""SortOrder"", ""CheckedOutUserId"", ""CheckedOutTime"", ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""PrimarySourceDocumentID"", ""SourceEntityID"", ""IsHeading"", ""IsUserClause"", ""OfficeMasterID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""CreatedDateQUAVOVEX"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM Entity JOIN LinkEntityToParentSystem ON Entity.EntityID=LinkEntityToParentSystem.SystemID WHERE LinkEntityToParentSystem.EntityID = @id"

        Try

            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)

                cmdSql.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", childEntityID))

                Using dr As IDataReader = cmdSql.ExecuteReader

                While dr.Read
                    Dim r As Entity = TryCast(m_bizObjMapperFactory.MapBusinessObject(dr), Entity)
                    r.ParentSpec = m_objSpec
                    r.IsPersisted = True

                    lst.Add(r)
                End While

                End Using
            End Using

        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetParentSystems() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetParentSystems() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetParentSystems() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return lst
    End Function

    ''' <summary>
    ''' Returns entities whose primary classification item has a Notation exactly equal to one of
    ''' the notations given. Excluded entities are included.
    ''' </summary>
    Public Function GetByNotations(ByVal notations As String()) As IEnumerable(Of Entity)
        Dim lst As New List(Of Entity)
        Dim notationString As String

        Try
            ' ConvertCollectionToSQLString supplies the text placed inside IN (...). It runs
            ' inside the Try, so a failure there is logged like a query failure and yields an
            ' empty list.
            notationString = ConvertCollectionToSQLString(notations)
            ' Every column is qualified with Entity because ClassificationItem is joined in. Only
            ' Entity columns are selected, so the mapper receives the same row shape as in the
            ' other full-row queries.
            Dim strSql As String = String.Format("SELECT Entity.EntityID, Entity.PrimaryClassificationItemID, Entity.Suffix, Entity.IsClassificationVisible, Entity.QUAVOVEXPlusID, Entity.Title, Entity.Type, Entity.BodyXml, Entity.IdentifierTextValue, Entity.IfcEntityID, Entity.IfcGUID, Entity.IfcIdentifierName, Entity.IfcIdentifierValue, Entity.GuidanceID, Entity.CostGuidanceID, Entity.LastModifiedQUAVOVEXAuthorID, Entity.LastModifiedQUAVOVEXEditorID, Entity.CreatedUserID, Entity.LastModifiedUserID, Entity.LastModifiedDate, Entity.BodyLastModifiedDate, Entity.CreatedDate, Entity.QUAVOVEXPublicationLabel, Entity.PreviousClauseID, Entity.LinkedClauseID, Entity.AnnotationText, Entity.SortOrder, Entity.CheckedOutUserId, Entity.CheckedOutTime, Entity.CheckedOutMachine, Entity.CheckedOutLockCount, Entity.Status01, Entity.Status02, Entity.Status03, Entity.Status04, Entity.Status05, Entity.Excluded, Entity.PrimarySourceDocumentID, Entity.SourceEntityID, Entity.IsHeading, Entity.IsUserClause, Entity.OfficeMasterID, Entity.IsTemporaryValidate, Entity.ValidatePollingID, Entity.CreatedDateQUAVOVEX, Entity.LastQUAVOVEXValidatedDate, Entity.LastOMValidatedDate FROM Entity INNER JOIN ClassificationItem ON Entity.PrimaryClassificationItemID = ClassificationItem.ClassificationItemID WHERE ClassificationItem.Notation IN ({0})", notationString)

            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)

                Using dr As IDataReader = cmdSql.ExecuteReader

                While dr.Read
                    Dim r As Entity = TryCast(m_bizObjMapperFactory.MapBusinessObject(dr), Entity)
                    r.ParentSpec = m_objSpec
                    r.IsPersisted = True

                    lst.Add(r)
                End While

                End Using
            End Using

        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotations() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotations() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotations() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return lst
    End Function

    ''' <summary>
    ''' Like GetByNotations, but with a single prefix instead of exact values: "B2" becomes "B2%"
    ''' and matches classification notations "B2", "B20" and "B2.1". Excluded entities are returned
    ''' too.
    ''' </summary>
    Public Function GetByNotation(ByVal notation As String) As IEnumerable(Of Entity)
        Dim lst As New List(Of Entity)

        Dim strSql As String = "SELECT Entity.EntityID, Entity.PrimaryClassificationItemID, Entity.Suffix, Entity.IsClassificationVisible, Entity.QUAVOVEXPlusID, Entity.Title, Entity.Type, Entity.BodyXml, Entity.IdentifierTextValue, Entity.IfcEntityID, Entity.IfcGUID, Entity.IfcIdentifierName, Entity.IfcIdentifierValue, Entity.GuidanceID, Entity.CostGuidanceID, Entity.LastModifiedQUAVOVEXAuthorID, Entity.LastModifiedQUAVOVEXEditorID, Entity.CreatedUserID, Entity.LastModifiedUserID, Entity.LastModifiedDate, Entity.BodyLastModifiedDate, Entity.CreatedDate, Entity.QUAVOVEXPublicationLabel, Entity.PreviousClauseID, Entity.LinkedClauseID, Entity.AnnotationText, Entity.SortOrder, Entity.CheckedOutUserId, Entity.CheckedOutTime, Entity.CheckedOutMachine, Entity.CheckedOutLockCount, Entity.Status01, Entity.Status02, Entity.Status03, Entity.Status04, Entity.Status05, Entity.Excluded, Entity.PrimarySourceDocumentID, Entity.SourceEntityID, Entity.IsHeading, Entity.IsUserClause, Entity.OfficeMasterID, Entity.IsTemporaryValidate, Entity.ValidatePollingID, Entity.CreatedDateQUAVOVEX, Entity.LastQUAVOVEXValidatedDate, Entity.LastOMValidatedDate FROM Entity INNER JOIN ClassificationItem ON Entity.PrimaryClassificationItemID = ClassificationItem.ClassificationItemID WHERE ClassificationItem.Notation LIKE @notation"

        Try

            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)

                ' A Nothing notation becomes "%", which returns every entity whose classification
                ' item has a non-NULL Notation.
                cmdSql.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@notation", notation & "%"))

                Using dr As IDataReader = cmdSql.ExecuteReader

                While dr.Read
                    Dim r As Entity = TryCast(m_bizObjMapperFactory.MapBusinessObject(dr), Entity)
                    r.ParentSpec = m_objSpec
                    r.IsPersisted = True

                    lst.Add(r)
                End While

                End Using
            End Using

        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotation() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotation() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetByNotation() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return lst
    End Function

    ''' <summary>
    ''' Returns ids only, and differs from GetByNotation in two ways: Notation must match exactly,
    ''' and entities marked Excluded are left out.
    ''' </summary>
    Public Function GetEntityIdsByNotation(ByVal notation As String) As IEnumerable(Of Guid)
        Dim ids As New List(Of Guid)

        Dim strSql As String = "SELECT Entity.EntityID FROM Entity INNER JOIN ClassificationItem ON Entity.PrimaryClassificationItemID = ClassificationItem.ClassificationItemID WHERE ClassificationItem.Notation = @notation AND Entity.Excluded = 0"

        Try

            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)

                ' Nothing is sent as the empty string rather than NULL, so the query still runs
                ' and matches only an empty Notation.
                cmdSql.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@notation", If(notation, String.Empty)))

                Using dr As IDataReader = cmdSql.ExecuteReader

                While dr.Read
                    ' A NULL EntityID would become Nothing, which VB turns into Guid.Empty when
                    ' stored in a Guid variable.
                    Dim id As Guid = If(IsDBNull(dr("EntityID")), Nothing, dr("EntityID"))
                    ids.Add(id)
                End While

                End Using
            End Using

        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetEntityIdsByNotation() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetEntityIdsByNotation() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetEntityIdsByNotation() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return ids
    End Function

    ''' <summary>
    ''' Collects every entity reachable from entityId through the keyword links read by
    ''' GetChildEntityIds, one level at a time. It then loads them all in one query and drops those
    ''' flagged Excluded; entityId itself is never part of the result.
    ''' </summary>
    Public Function GetAllDescendentEntities(entityId As Guid) As IEnumerable(Of Entity)
        ' iterateIds is the current level to expand, and allIds holds every id found so far, in
        ' the order found.
        Dim iterateIds As New List(Of Guid) From {entityId}
        Dim allIds As New List(Of Guid)
        Dim nextIterateIds As List(Of Guid)

        ' Each pass expands one level. The loop ends when a level adds no new id, which has to
        ' happen because each id can enter allIds only once.
        While iterateIds.Any
            nextIterateIds = New List(Of Guid)

            For Each checkId As Guid In iterateIds
                ' There is one child query per expanded id, so n descendants cost n + 1 child
                ' queries plus the final load. A failed lookup returns no children or only some,
                ' and that branch quietly stops there.
                Dim childIds = GetChildEntityIds(checkId)
                For Each childId As Guid In childIds
                    ' The Contains check and the comparison with the root stop cycles. Example:
                    ' root R links to A and B, and A links back to R and to B. Pass one adds A and
                    ' B. Pass two finds B already known and R as the root, adds nothing, and the
                    ' loop ends with {A, B}.
                    If Not allIds.Contains(childId) AndAlso childId <> entityId Then
                        allIds.Add(childId)
                        nextIterateIds.Add(childId)
                    End If
                Next
            Next

            iterateIds = nextIterateIds
        End While

        ' Excluded entities are still walked through, so their non-excluded descendants are kept.
        ' Only the excluded entities themselves are filtered out here, and ToList returns a
        ' concrete list.
        Dim entities = GetByEntityIds(allIds)
        Return entities.Where(Function(e) e.Excluded = False).ToList()
    End Function

    ''' <summary>
    ''' Returns the ids of entities linked below entityId. The entity's Keyword rows (by
    ''' ParentEntityID) lead to LinkKeywordToEntity rows (by ParentKeywordID), whose ChildEntityID
    ''' values are collected. Links flagged Excluded are skipped, but the child entity's own
    ''' Excluded flag is not checked.
    ''' </summary>
    Public Function GetChildEntityIds(entityId As Guid) As List(Of Guid)
        Dim childIds As New List(Of Guid)
        Dim sql As String
        ' The inner join with Entity means nothing comes back unless entityId has its own Entity
        ' row. A child reached through two keywords of the same parent is listed twice;
        ' GetAllDescendentEntities removes such repeats.
        sql = "SELECT ""LinkKeywordToEntity"".""ChildEntityID"" " & _
            "FROM Entity " & _
                "INNER JOIN Keyword ON Entity.EntityID = Keyword.ParentEntityID " & _
                "INNER JOIN LinkKeywordToEntity ON Keyword.KeywordID = LinkKeywordToEntity.ParentKeywordID " & _
            "WHERE Keyword.ParentEntityID = @id " & _
            "AND LinkKeywordToEntity.Excluded = 0"

        Try
            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, sql, m_objConnection)
                cmdSql.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", entityId))

                Using dr As IDataReader = cmdSql.ExecuteReader()
                While dr.Read()
                    ' A NULL child id is stored as Nothing, which enters the Guid list as
                    ' Guid.Empty.
                    Dim objId As Object = If(IsDBNull(dr("ChildEntityID")), Nothing, dr("ChildEntityID"))
                    childIds.Add(objId)
                End While
                End Using
            End Using
        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetChildEntityIds() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetChildEntityIds() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetChildEntityIds() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return childIds
    End Function

    ''' <summary>
    ''' Gets the list of all entities using the optional filter criteria
    ''' </summary>
    ''' <param name="predicate">Optional filter criteria</param>
    ''' <returns>List of entities</returns>
    Public Function GetAll(ByVal predicate As Func(Of Entity, Boolean)) As List(Of Entity)
        ' The statement comes from m_objQueryFactory.GetSqlFor_SelectAll, so the selected table
        ' and columns are decided by that factory rather than by a literal here.
        Dim lst As New List(Of Entity)

        Try
            Dim query As QueryObject = m_objQueryFactory.GetSqlFor_SelectAll
            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, query.SqlStatement, m_objConnection)
                Using dr As IDataReader = cmdSql.ExecuteReader

                ' Every row is mapped before any filtering, so the whole table is loaded into
                ' memory first.
                While dr.Read
                    Dim e As Entity = TryCast(m_bizObjMapperFactory.MapBusinessObject(dr), Entity)
                    e.ParentSpec = m_objSpec
                    e.IsPersisted = True

                    lst.Add(e)
                End While

                ' The predicate is applied only when rows exist and it is not Nothing. Otherwise
                ' the full list is returned by the Return after the Try, so a Nothing predicate
                ' means no filter.
                If lst.Count > 0 Then
                    If predicate IsNot Nothing Then
                        ' Returning here still disposes the reader and the command through the
                        ' enclosing Using blocks.
                        Return lst.Where(predicate).ToList
                    End If
                End If

                End Using
            End Using
        Catch ex As SQLite.SQLiteException

            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetAll() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))

            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetAll() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))

            End If

        Catch ex As System.Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetAll() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return lst
    End Function

    ''' <summary>
    ''' Gets the list of all entity titles and suffixes using the passed in list of entityIds
    ''' </summary>
    ''' <param name="entityIds">The list of entity ids to be queried for titles/suffix</param>
    ''' <returns>Dictionary of guids with title/suffix tuples</returns>
    Public Function GetEntityTitles(entityIds As List(Of Guid)) As Dictionary(Of Guid, Tuple(Of String, String))
        ' Builds the same X'...' blob list as GetByEntityIds, so only ids stored in that 16-byte
        ' form are found, and an empty list yields an empty dictionary.
        Dim sbArray As New StringBuilder
        For Each e In entityIds
            Dim g = BitConverter.ToString(e.ToByteArray)
            g = g.Replace("-", "")
            sbArray.Append("X'")
            sbArray.Append(g)
            sbArray.Append("',")
        Next

        Dim strSql As String = String.Format("SELECT ""EntityID"", ""Title"", ""Suffix"" FROM Entity WHERE EntityID IN ({0})", sbArray.ToString.Trim(","c))
        Dim dictTitles As New Dictionary(Of Guid, Tuple(Of String, String))

        Try

            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)

                Using dr As IDataReader = cmdSql.ExecuteReader

                While dr.Read
                    ' Each tuple holds Title first and Suffix second, and a NULL column becomes
                    ' Nothing in its slot. Ids without a row are absent from the dictionary, so
                    ' callers need to check for the key.
                    Dim id As Object = If(IsDBNull(dr.Item("EntityID")), Nothing, dr.Item("EntityID"))
                    Dim title As Object = If(IsDBNull(dr.Item("Title")), Nothing, dr.Item("Title"))
                    Dim suffix As Object = If(IsDBNull(dr.Item("Suffix")), Nothing, dr.Item("Suffix"))
                    ' Dictionary.Add throws on a repeated key. The general catch logs that and
                    ' returns the entries added before it.
                    dictTitles.Add(id, New Tuple(Of String, String)(title, suffix))
                End While

                End Using
            End Using


        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetEntityTitles() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetEntityTitles() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetEntityTitles() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return dictTitles
    End Function

    ''' <summary>
    ''' Returns (Title, Suffix) for one entity, or Nothing when no row matches or the query fails.
    ''' Either item can be Nothing when its column is NULL.
    ''' </summary>
    Public Function GetEntityTitle(entityId As Guid) As Tuple(Of String, String)
        Dim title As Tuple(Of String, String) = Nothing

        Dim id As String = BitConverter.ToString(entityId.ToByteArray)
        id = id.Replace("-", "")
        id = "X'" & id & "'"

        Dim strSql As String = "SELECT ""Title"", ""Suffix"" FROM Entity WHERE EntityID = @id"

        Try
            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)
                ' The Guid itself is bound as @id, so the provider handles its conversion.
                cmdSql.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", entityId))

                Using dr As IDataReader = cmdSql.ExecuteReader
                ' If more than one row matched, the loop would keep the values of the last one.
                While dr.Read
                    Dim tTitle As Object = If(IsDBNull(dr.Item("Title")), Nothing, dr.Item("Title"))
                    Dim tSuffix As Object = If(IsDBNull(dr.Item("Suffix")), Nothing, dr.Item("Suffix"))

                    title = New Tuple(Of String, String)(tTitle, tSuffix)
                End While
                End Using
            End Using
        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetEntityTitle() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetEntityTitle() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetEntityTitle() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return title
    End Function

    ''' <summary>
    ''' Gets the list of entity ids and their corresponding excluded flags using the passed in list of entityIds
    ''' </summary>
    ''' <param name="entityIds">The list of entity ids to be queried for excluded flag</param>
    ''' <returns>Dictionary of guids with excluded flags and lastModifiedDates and lastModifiedUserIDs</returns>
    Public Function GetExcluedFlags(entityIds As List(Of Guid)) As Dictionary(Of Guid, Object())
        ' For each found id the value array holds Excluded, LastModifiedDate and
        ' LastModifiedUserID at indexes 0, 1 and 2, with NULL columns stored as Nothing.
        Dim sbArray As New StringBuilder

        For Each id As Guid In entityIds
            ' ConvertGuidToSqlLiteBlob produces each literal. A comma follows each one and the
            ' final comma is trimmed below, as in GetEntityTitles.
            sbArray.Append(ConvertGuidToSqlLiteBlob(id))
            sbArray.Append(",")
        Next

        Dim strSql As String = String.Format("SELECT ""EntityID"", ""Excluded"", ""LastModifiedDate"", ""LastModifiedUserID"" FROM Entity WHERE EntityID IN ({0})", sbArray.ToString.Trim(","c))
        Dim dictExcludedFlags As New Dictionary(Of Guid, Object())

        Try
            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)
                Using dr As IDataReader = cmdSql.ExecuteReader
                While dr.Read
                    Dim id As Object = If(IsDBNull(dr("EntityID")), Nothing, dr("EntityID"))
                    Dim excluded As Object = If(IsDBNull(dr.Item("Excluded")), Nothing, dr.Item("Excluded"))
                    Dim lastModifiedDate As Object = If(IsDBNull(dr.Item("LastModifiedDate")), Nothing, dr.Item("LastModifiedDate"))
                    Dim lastModifiedUserID As Object = If(IsDBNull(dr.Item("LastModifiedUserID")), Nothing, dr.Item("LastModifiedUserID"))

                    ' The values are stored as the provider returned them, so callers convert each
                    ' Object entry themselves. Missing ids have no key.
                    dictExcludedFlags.Add(id, New Object() {excluded, lastModifiedDate, lastModifiedUserID})
                End While
                End Using
            End Using
        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetExcluedFlags() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetExcluedFlags() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetExcluedFlags() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return dictExcludedFlags
    End Function

    ''' <summary>
    ''' This overload selects by GuidanceID prefix with the same rule as GetByNotationAndSuffix, so
    ''' "C3" becomes "C3%". It maps each matching EntityID to its Excluded flag.
    ''' </summary>
    Public Function GetExcluedFlags(notation As String) As Dictionary(Of Guid, Boolean)
        Dim strSql As String = "SELECT ""EntityID"", ""Excluded"" FROM Entity WHERE GuidanceID LIKE @notation"
        Dim dictExcludedFlags As New Dictionary(Of Guid, Boolean)

        Try
            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)
                cmdSql.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@notation", notation & "%"))

                Using dr As IDataReader = cmdSql.ExecuteReader
                While dr.Read
                    Dim id As Object = If(IsDBNull(dr("EntityID")), Nothing, dr("EntityID"))
                    Dim excluded As Object = If(IsDBNull(dr.Item("Excluded")), Nothing, dr.Item("Excluded"))

                    ' CBool(Nothing) is False, so a NULL Excluded reads as not excluded, while any
                    ' non-zero stored value reads as True.
                    dictExcludedFlags.Add(id, CBool(excluded))
                End While
                End Using
            End Using
        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetExcluedFlags() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetExcluedFlags() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetExcluedFlags() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return dictExcludedFlags
    End Function

    ''' <summary>
    ''' Returns the ids of entities that have Type strictly between 0 and 8, are not excluded, and
    ''' appear as the child in no LinkEntityToParentSystem row. An entity whose parents are all
    ''' excluded is not reported here; GetOrphanedEntities covers that case.
    ''' </summary>
    Public Function FindOrphanEntities() As List(Of Guid)
        Dim lst As New List(Of Guid)
        Dim sql As String

        sql = "SELECT ""EntityID"" " + _
            "FROM Entity " + _
            "WHERE ""Type"" > 0 AND ""Type"" < 8 AND ""Excluded"" = 0 AND NOT EXISTS (SELECT ""EntityID"" FROM LinkEntityToParentSystem WHERE ""Entity"".""EntityID"" = ""LinkEntityToParentSystem"".""EntityID"")"

        Try
            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, sql, m_objConnection)
                Using dr As IDataReader = cmdSql.ExecuteReader
                While dr.Read
                    ' A NULL id becomes Nothing and enters the Guid list as Guid.Empty.
                    Dim objId As Object = If(IsDBNull(dr.Item("EntityID")), Nothing, dr.Item("EntityID"))
                    lst.Add(objId)
                End While

                End Using
            End Using
        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.FindOrphanEntities() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.FindOrphanEntities() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.FindOrphanEntities() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try
        Return lst
    End Function

    ''' <summary>
    ''' Given a childEntityID it returns a list of parent entities
    ''' </summary>
    ''' <returns>List of Entities</returns>
    Public Function GetParentEntities(ChildEntityID As Guid) As List(Of Entity)
        ' Follows the keyword link in the opposite direction to GetChildEntityIds.
        ' LinkKeywordToEntity rows naming the child lead to their Keyword, and the Keyword's
        ' ParentEntityID leads to the parent Entity. Unlike GetChildEntityIds, no Excluded filter
        ' is applied to the links or to the parents.
        Dim lst As New List(Of Entity)

        ' A parent that reaches the child through two of its keywords is returned once per
        ' keyword.
        Dim strSql As String = "SELECT ""Entity"".""EntityID"", ""Entity"".""PrimaryClassificationItemID"", ""Entity"".""Suffix"", ""Entity"".""IsClassificationVisible"", ""Entity"".""QUAVOVEXPlusID"", ""Entity"".""Title"", ""Entity"".""Type"", ""Entity"".""BodyXml"", ""Entity"".""IdentifierTextValue"", ""Entity"".""IfcEntityID"", ""Entity"".""IfcGUID"", ""Entity"".""IfcIdentifierName"", ""Entity"".""IfcIdentifierValue"", ""Entity"".""GuidanceID"", ""Entity"".""CostGuidanceID"", ""Entity"".""LastModifiedQUAVOVEXAuthorID"", ""Entity"".""LastModifiedQUAVOVEXEditorID"", ""Entity"".""CreatedUserID"", ""Entity"".""LastModifiedUserID"", ""Entity"".""LastModifiedDate"", ""Entity"".""BodyLastModifiedDate"", ""Entity"".""CreatedDate"", ""Entity"".""QUAVOVEXPublicationLabel"", ""Entity"".""PreviousClauseID"", ""Entity"".""LinkedClauseID"", ""Entity"".""AnnotationText"", ""Entity"".""SortOrder"", ""Entity"".""CheckedOutUserId"", ""Entity"".""CheckedOutTime"", ""Entity"".""CheckedOutMachine"", ""Entity"".""CheckedOutLockCount"", ""Entity"".""Status01"", ""Entity"".""Status02"", ""Entity"".""Status03"", ""Entity"".""Status04"", ""Entity"".""Status05"", ""Entity"".""Excluded"", ""Entity"".""PrimarySourceDocumentID"", ""Entity"".""SourceEntityID"", ""Entity"".""IsHeading"", ""Entity"".""IsUserClause"", ""Entity"".""OfficeMasterID"", ""Entity"".""IsTemporaryValidate"", ""Entity"".""ValidatePollingID"", ""Entity"".""CreatedDateQUAVOVEX"", ""Entity"".""LastQUAVOVEXValidatedDate"", ""Entity"".""LastOMValidatedDate"" FROM Entity INNER JOIN Keyword ON Entity.EntityID = Keyword.ParentEntityID INNER JOIN LinkKeywordToEntity ON Keyword.KeywordID = LinkKeywordToEntity.ParentKeywordID WHERE LinkKeywordToEntity.ChildEntityID = @id"

        Try

            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)

                cmdSql.Parameters.Add(ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", ChildEntityID))

                Using dr As IDataReader = cmdSql.ExecuteReader

                While dr.Read
                    Dim r As Entity = TryCast(m_bizObjMapperFactory.MapBusinessObject(dr), Entity)
                    r.ParentSpec = m_objSpec
                    r.IsPersisted = True

                    lst.Add(r)
                End While

                End Using
            End Using

        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetParentEntities() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetParentEntities() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetParentEntities() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return lst
    End Function

    ''' <summary>
    ''' Returns non-excluded entities that have at least one parent-system link and whose linked
    ''' parent systems are all excluded.
    ''' </summary>
    Public Function GetOrphanedEntities() As List(Of Entity)
        Dim lst As New List(Of Entity)


        ' The joins pair each link with its child e and its parent pe, and GROUP BY lk.EntityID
        ' gives one row per child. With 0 and 1 flags, MIN(pe.Excluded) = 1 holds only when every
        ' parent is excluded: parents flagged 1 and 1 return the child, while 1 and 0 give MIN 0
        ' and do not. SQLite allows the bare e columns in the grouped select, and they agree
        ' because every row in a group joins the same e. Entities with no link never reach the
        ' join; FindOrphanEntities reports those.
        Dim strSql As String = "SELECT ""e"".""EntityID"", ""e"".""PrimaryClassificationItemID"", ""e"".""Suffix"", ""e"".""IsClassificationVisible"", ""e"".""QUAVOVEXPlusID"", ""e"".""Title"", ""e"".""Type"", ""e"".""BodyXml"", ""e"".""IdentifierTextValue"", ""e"".""IfcEntityID"", ""e"".""IfcGUID"", ""e"".""IfcIdentifierName"", ""e"".""IfcIdentifierValue"", ""e"".""GuidanceID"", ""e"".""CostGuidanceID"", ""e"".""LastModifiedQUAVOVEXAuthorID"", ""e"".""LastModifiedQUAVOVEXEditorID"", ""e"".""CreatedUserID"", ""e"".""LastModifiedUserID"", ""e"".""LastModifiedDate"", ""e"".""BodyLastModifiedDate"", ""e"".""CreatedDate"", ""e"".""QUAVOVEXPublicationLabel"", ""e"".""PreviousClauseID"", ""e"".""LinkedClauseID"", ""e"".""AnnotationText"", ""e"".""SortOrder"", ""e"".""CheckedOutUserId"", ""e"".""CheckedOutTime"", ""e"".""CheckedOutMachine"", ""e"".""CheckedOutLockCount"", ""e"".""Status01"", ""e"".""Status02"", ""e"".""Status03"", ""e"".""Status04"", ""e"".""Status05"", ""e"".""Excluded"", ""e"".""PrimarySourceDocumentID"", ""e"".""SourceEntityID"", ""e"".""IsHeading"", ""e"".""IsUserClause"", ""e"".""OfficeMasterID"", ""e"".""IsTemporaryValidate"", ""e"".""ValidatePollingID"", ""e"".""CreatedDateQUAVOVEX"", ""e"".""LastQUAVOVEXValidatedDate"", ""e"".""LastOMValidatedDate"" FROM LinkEntityToParentSystem lk inner join Entity e On lk.EntityID = e.EntityID inner join Entity pe On lk.SystemID = pe.EntityID GROUP BY lk.EntityID HAVING e.Excluded = 0 And MIN(pe.Excluded) = 1 "

        Try

            Using cmdSql As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)

                Using dr As IDataReader = cmdSql.ExecuteReader

                While dr.Read
                    Dim r As Entity = TryCast(m_bizObjMapperFactory.MapBusinessObject(dr), Entity)
                    r.ParentSpec = m_objSpec
                    r.IsPersisted = True

                    lst.Add(r)
                End While

                End Using
            End Using

        Catch ex As SQLiteException
            If ex.ResultCode = SQLiteErrorCode.Locked Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetOrphanedEntities() - Database is locked{0}{1}", System.Environment.NewLine, ex.StackTrace))
            ElseIf ex.ResultCode = SQLiteErrorCode.Busy Then
                WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetOrphanedEntities() - Database is busy{0}{1}", System.Environment.NewLine, ex.StackTrace))
            End If
        Catch ex As Exception
            WriteLogEntry(Logging.enumItemSeverity.Debug, String.Format("EntityRepository.GetOrphanedEntities() - Exception thrown{0}{1}", System.Environment.NewLine, ex.StackTrace))
        End Try

        Return lst
    End Function

#End Region

End Class
