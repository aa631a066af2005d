' Reads rows of the Keyword table into Keyword objects for one specification, by id, by parent
' entity, by classification notation, by selection mode, by guidance value or by lists of ids.
' Each hand-written query repeats the same column list in the same order and is run through a
' command from Factories.ConnectionFactory on the inherited connection. Each row is turned into an
' object by the inherited mapper factory and then stamped with the repository's spec and
' IsPersisted = True. Most methods catch every exception, log it as a warning and return whatever
' was collected so far. A few methods let exceptions reach the caller instead.
Option Strict On
Option Explicit On 

Imports QUAVOVEXLogging
Imports QUAVOVEXLogging.Logging
Imports QUAVOVEXLogging.Logging.enumItemSeverity
Imports System.Data.SQLite
Imports System.Data.SqlClient
Imports QUAVOVEXManagers

''' <summary>
''' Repository for Keyword objects. It adds no fields of its own and works only through the
''' inherited m_objSpec, m_objConnection, m_bizObjMapperFactory and m_objQueryFactory members, so
''' every query here runs against the store that the spec and connection given to the constructor
''' point at.
''' </summary>
Public Class KeywordRepository
    Inherits BaseRepository(Of Keyword)

#Region " enumerations "
#End Region

#Region " member variables "
#End Region

#Region " constructors / destructors / initializers "

    ''' <summary>
    ''' Hands the spec and the connection to the base class unchanged. No method in this class
    ''' opens, closes or disposes the connection; only the commands and readers it creates are
    ''' disposed. The connection's lifetime and state are therefore left to whoever built the
    ''' repository.
    ''' </summary>
    Public Sub New(ByVal objSpec As Specification, ByVal objConn As IDbConnection)
        MyBase.New(objSpec, objConn)
    End Sub

#End Region

#Region " properties "
#End Region

#Region " methods "

    ''' <summary>
    ''' Looks up one keyword by its KeywordID. The result is Nothing when no row matches, and also
    ''' when any exception is caught below, so callers cannot tell "not found" from "read failed" by
    ''' the return value alone.
    ''' </summary>
    Public Function [Get](ByVal id As Guid) As Keyword
        Dim objKeyword As Keyword = Nothing

        ' The id is passed as the bound parameter @id rather than spliced into the text, so the
        ' statement text is the same for every call.
        Dim strSQL As String = "SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", ""IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""CheckedOutUserId"", ""CheckedOutTime"", ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"" WHERE ""KeywordID"" = @id"

        Try
            ' The command is built by the connection factory from the spec's URL, the SQL text and
            ' the shared connection. The Using block disposes it, and the reader inside it, before
            ' the Catch blocks run.
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
                command.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", id))

                Using dataReader As IDataReader = command.ExecuteReader()
                ' The loop does not stop after the first row. If more than one row came back, each
                ' would overwrite objKeyword and the last one read would be returned.
                While dataReader.Read()
                    objKeyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    ' Every object handed out by this class gets the same two assignments right
                    ' after mapping: the owning spec and IsPersisted = True. A new query method
                    ' should do the same so its results behave like the others.
                    objKeyword.ParentSpec = m_objSpec
                    objKeyword.IsPersisted = True
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.Get() - Database is locked" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.Get() - Database is busy" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))

            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.Get() - Exception thrown" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          ex.StackTrace))

        End Try

        ' Returns Nothing, or the last keyword mapped before the loop ended or an exception
        ' stopped it.
        Return objKeyword

    End Function

    ''' <summary>
    ''' Returns every keyword whose ParentEntityID equals the given id, as an array. The array is
    ''' empty when nothing matches or when the query fails before the first row. If a failure
    ''' happens partway through, the keywords read before it are still returned.
    ''' </summary>
    Public Function [GetByParentEntityID](ByVal id As Guid) As Keyword()
        Dim lstOfBusObjs As New List(Of Keyword)

        ' Same column list as Get. Only the WHERE clause differs, comparing ParentEntityID with
        ' the bound @id.
        Dim strSQL As String = "SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", " &
            """IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""CheckedOutUserId"", ""CheckedOutTime""," &
            " ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"" WHERE ""ParentEntityID"" = @id"

        Try
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
                command.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", id))

                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim objKeyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    objKeyword.ParentSpec = m_objSpec
                    objKeyword.IsPersisted = True
                    ' Rows are appended in the order the reader yields them. The query has no
                    ' ORDER BY, so that order is whatever the database returns.
                    lstOfBusObjs.Add(objKeyword)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetByParentEntityID() - Database is locked" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetByParentEntityID() - Database is busy" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))

            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetByParentEntityID() - Exception thrown" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          ex.StackTrace))

        End Try

        ' Copies the collected list into a new array. An empty list gives a zero-length array,
        ' never Nothing.
        Return lstOfBusObjs.ToArray()
    End Function

    ''' <summary>
    ''' Retrieves Keywords by U_Tpe Notation
    ''' </summary>
    Public Function GetUniversalTypeKeywordsForNotation(notation As String) As List(Of Keyword)
        'changes made accomodate IsIdentifier - 20150212
        Dim lstOfKeywords As List(Of Keyword) = New List(Of Keyword)
        Dim strSql As String
        ' Keyword is joined to its parent entity through ParentEntityID, and the entity to its
        ' primary classification item through PrimaryClassificationItemID. A keyword is returned
        ' only when its parent entity's primary classification item has the requested Notation and
        ' the keyword's GuidanceID matches the second parameter. Keywords whose parent entity has
        ' no matching classification item drop out because both joins are inner joins.
        strSql = "SELECT ""Keyword"".""KeywordID"", ""Keyword"".""QUAVOVEXKeywordID"", " &
        """Keyword"".""KeywordName"", ""Keyword"".""KeywordValue"", ""Keyword"".""SortOrder"", ""Keyword"".""SelectionMode"", " &
        """Keyword"".""IsEditableByDefault"", ""Keyword"".""GuidanceID"", ""Keyword"".""Constraint"", ""Keyword"".""ParentEntityID"", " &
        """Keyword"".""ParentKeywordID"", ""Keyword"".""HasSVals"", ""Keyword"".""IsComponent"", ""Keyword"".""KeywordType"", " &
        """Keyword"".""LastModifiedQUAVOVEXAuthorID"", ""Keyword"".""LastModifiedQUAVOVEXEditorID"", ""Keyword"".""LastModifiedUserID"", " &
        """Keyword"".""LastModifiedDate"", ""Keyword"".""NumericValue"", ""Keyword"".""DateValue"", ""Keyword"".""IsIdentifier"", " &
        """Keyword"".""CheckedOutUserId"", ""Keyword"".""CheckedOutTime"", ""Keyword"".""CheckedOutMachine"", " &
        """Keyword"".""CheckedOutLockCount"", ""Keyword"".""Status01"", ""Keyword"".""Status02"", ""Keyword"".""Status03"", " &
        """Keyword"".""Status04"", ""Keyword"".""Status05"", ""Keyword"".""Excluded"", ""Keyword"".""SourceKeywordID"", " &
        """Keyword"".""PrimarySourceDocumentID"", ""Keyword"".""AuthEnvID"", ""Keyword"".""IsTemporaryValidate"", " &
        """Keyword"".""ValidatePollingID"", ""Keyword"".""OfficeMasterID"", ""Keyword"".""CreatedDate"", ""Keyword"".""CompilerID"", " &
        """Keyword"".""LastQUAVOVEXValidatedDate"", ""Keyword"".""LastOMValidatedDate"" FROM ""Keyword"" INNER JOIN ""ENTITY"" ON " &
        """Entity"".""EntityID"" = ""Keyword"".""ParentEntityID"" INNER JOIN ""ClassificationItem"" ON " &
        "ClassificationItem.ClassificationItemID = Entity.PrimaryClassificationItemID WHERE ""ClassificationItem""." &
        """Notation"" = @id AND ""Keyword"".""GuidanceID"" = @guidanceID"

        Try
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)
                ' The notation is bound under the name @id even though it is a string. The
                ' parameter names must stay in step with the placeholders in strSql.
                command.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id", notation))
                ' The GuidanceID filter is fixed to the value U_Tpe and bound as a parameter
                ' rather than written into the SQL. Changing which guidance value this method
                ' finds means changing only this argument.
                command.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@guidanceID", "U_Tpe"))

                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim newKeyword As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    newKeyword.ParentSpec = m_objSpec
                    newKeyword.IsPersisted = True
                    lstOfKeywords.Add(newKeyword)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetUniversalTypeKeywordsForNotation() - Database is locked{0}{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetUniversalTypeKeywordsForNotation() - Database is busy" +
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning,
                String.Format("KeywordRepository.GetUniversalTypeKeywordsForNotation() - Exception thrown{0}{1}",
                    Environment.NewLine, ex.StackTrace))
        End Try

        ' Never Nothing. The list is empty when no keyword matched or the query failed before its
        ' first row.
        Return lstOfKeywords
    End Function

    ''' <summary>
    ''' Retrieves Identifier Keywords given Parent Entity ID.
    ''' </summary>
    ''' <param name="entityId"></param>
    Public Function GetIdentifierKeywordByParentEntityId(entityId As Guid) As Keyword
        Dim strSql As String
        ' Restricts to rows flagged as identifiers under one parent entity. The entity id is bound
        ' as @id, while the identifier flag is compared with a value written into the statement
        ' text.
        strSql = "SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", " &
            """IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""CheckedOutUserId"", ""CheckedOutTime""," &
            " ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"" WHERE ""IsIdentifier"" = ""1"" AND ""ParentEntityID"" = @id"

        ' In Visual Basic, assigning to the function's own name sets its return value. This makes
        ' Nothing the result unless a row is read below.
        GetIdentifierKeywordByParentEntityId = Nothing

        Try
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql, m_objConnection)
                command.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@id",
                    entityId))

                ' Each row read replaces the function's result, so with several identifier
                ' keywords under one entity only the last one read is returned. The choice among
                ' them is not fixed, because the query has no ORDER BY.
                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    GetIdentifierKeywordByParentEntityId = m_bizObjMapperFactory.MapKeyword(dataReader)
                    GetIdentifierKeywordByParentEntityId.ParentSpec = m_objSpec
                    GetIdentifierKeywordByParentEntityId.IsPersisted = True
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetUniversalTypeKeywordsForNotation() - Database is locked" + _
                                  "{0}" + _
                                  "{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetUniversalTypeKeywordsForNotation() - Database is busy" +
                                  "{0}" + _
                                  "{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning,
                String.Format("KeywordRepository.GetUniversalTypeKeywordsForNotation() - Exception thrown" + _
                              "{0}" + _
                              "{1}",
                    Environment.NewLine, ex.StackTrace))
        End Try

        ' Explicitly returns the value held in the function-name variable.
        Return GetIdentifierKeywordByParentEntityId
    End Function

    ''' <summary>
    ''' Returns the Type Identifier Keywords for a given notation, excluding the ParentEntityIDs passed in.
    ''' </summary>
    ''' <param name="notation"></param>
    ''' <param name="parentEntityIDs"></param>
    Public Function GetTypeIdentifierKeywordsForNotation(notation As String, parentEntityIDs As List(Of Guid)) _
        As List(Of Keyword)
        ' Returns identifier keywords of KeywordType 1 that are not excluded, whose parent
        ' entity's primary classification item has the given notation, and whose parent entity is
        ' not in parentEntityIDs. The exclusion list is written into the SQL as blob literals, not
        ' bound.
        Dim lstOfKeywords = New List(Of Keyword)
        Dim strSQL As String

        ' The list-building loop is inside the Try. If parentEntityIDs is Nothing, the resulting
        ' exception is logged and an empty list is returned instead of reaching the caller.
        Try
            ' Added cleaning tool filters
            '============================================================================================
            Dim sb As New System.Text.StringBuilder
            ' Each Guid becomes a SQL blob literal from the 16 bytes that ToByteArray gives. The
            ' first three groups of a .NET Guid come out little-endian. For example,
            ' 00112233-4455-6677-8899-aabbccddeeff yields bytes 33 22 11 00 55 44 77 66 88 99 AA
            ' BB CC DD EE FF, and BitConverter.ToString gives "33-22-11-00-...". Removing the
            ' dashes leaves 32 hex digits, and the literal appended is
            ' X'33221100554477668899AABBCCDDEEFF'.
            For Each ID As Guid In parentEntityIDs
                Dim hexValue As String = System.BitConverter.ToString(ID.ToByteArray)
                hexValue = hexValue.Replace("-", "")

                sb.Append("X'")
                sb.Append(hexValue)
                ' Every literal, including the last one, is followed by a comma. The trailing
                ' comma is stripped by the Trim when the string is placed into the SQL.
                sb.Append("',")
            Next

            ' The {0} slot receives the joined literals with the trailing comma trimmed off. Two
            ' ids give X'aa..',X'bb..' inside NOT IN (...). With an empty parentEntityIDs the list
            ' inside NOT IN () is empty. The remaining conditions fix KeywordType = 1, Excluded =
            ' 0 and IsIdentifier = 1.
            strSQL = String.Format("SELECT ""Keyword"".""KeywordID"", ""Keyword"".""QUAVOVEXKeywordID"", " & _
                """Keyword"".""KeywordName"", ""Keyword"".""KeywordValue"", ""Keyword"".""SortOrder"", " & _
                """Keyword"".""SelectionMode"", ""Keyword"".""IsEditableByDefault"", ""Keyword"".""GuidanceID"", " & _
                """Keyword"".""Constraint"", ""Keyword"".""ParentEntityID"", ""Keyword"".""ParentKeywordID"", " & _
                """Keyword"".""HasSVals"", ""Keyword"".""IsComponent"", ""Keyword"".""KeywordType"", " & _
                """Keyword"".""LastModifiedQUAVOVEXAuthorID"", ""Keyword"".""LastModifiedQUAVOVEXEditorID"", " & _
                """Keyword"".""LastModifiedUserID"", ""Keyword"".""LastModifiedDate"", ""Keyword"".""NumericValue"", " & _
                """Keyword"".""DateValue"", ""Keyword"".""IsIdentifier"", ""Keyword"".""CheckedOutUserId"", " & _
                """Keyword"".""CheckedOutTime"", ""Keyword"".""CheckedOutMachine"", ""Keyword"".""CheckedOutLockCount"", " & _
                """Keyword"".""Status01"", ""Keyword"".""Status02"", ""Keyword"".""Status03"", ""Keyword"".""Status04"", " & _
                """Keyword"".""Status05"", ""Keyword"".""Excluded"", ""Keyword"".""SourceKeywordID"", " & _
                """Keyword"".""PrimarySourceDocumentID"", ""Keyword"".""AuthEnvID"", ""Keyword"".""IsTemporaryValidate"", " & _
                """Keyword"".""ValidatePollingID"", ""Keyword"".""OfficeMasterID"", ""Keyword"".""CreatedDate"", " & _
                """Keyword"".""CompilerID"", ""Keyword"".""LastQUAVOVEXValidatedDate"", ""Keyword"".""LastOMValidatedDate"" " & _
                "FROM ""Keyword"" INNER JOIN ""ENTITY"" ON ""Entity"".""EntityID"" = ""Keyword"".""ParentEntityID"" " & _
                "INNER JOIN ""ClassificationItem"" ON ""ClassificationItem"".""ClassificationItemID"" = " & _
                """Entity"".""PrimaryClassificationItemID"" " & _
                "WHERE ""ClassificationItem"".""Notation"" = @notation AND ""Entity"".""EntityID"" NOT IN ({0})" & _
                " AND ""Keyword"".""KeywordType"" = 1 AND ""Keyword"".""Excluded"" = 0" & _
                " AND ""Keyword"".""IsIdentifier"" = 1",
                sb.ToString.Trim(","c))
            '============================================================================================

            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL,
                m_objConnection)
                ' Only the notation is a bound parameter. The excluded entity ids are already part
                ' of the statement text.
                command.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@notation",
                    notation))

                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim newKeyword As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    newKeyword.ParentSpec = m_objSpec
                    newKeyword.IsPersisted = True
                    lstOfKeywords.Add(newKeyword)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetTypeIdentifierKeywordsForNotation() - Database is locked" + _
                                  "{0}" + _
                                  "{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetTypeIdentifierKeywordsForNotation() - Database is busy" + _
                                  "{0}" + _
                                  "{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning,
                String.Format("KeywordRepository.GetTypeIdentifierKeywordsForNotation() - Exception thrown" +
                              "{0}" + _
                              "{1}",
                    Environment.NewLine, ex.StackTrace))
        End Try

        ' Holds the keywords collected before the end of the reader or before the first failure.
        Return lstOfKeywords
    End Function

    ''' <summary>
    ''' Retrieves Universal Keywords
    ''' </summary>
    Public Function GetUniversalKeywords() As List(Of Keyword)
        ' Returns every keyword with KeywordType = 1. Unlike the location and type-identifier
        ' queries, it applies no Excluded, Status02 or GuidanceID filter and takes no parameters.
        Dim lstOfKeywords As List(Of Keyword) = New List(Of Keyword)
        ' The line break in the string falls inside a quoted identifier. The closing """ and the
        ' opening "IsEditableByDefault"" together produce "IsEditableByDefault", so the column
        ' list is the same as in the other queries.
        Dim strSQL = "SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", """ &
            "IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", " &
            """HasSVals"", ""IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", " &
            """LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", " &
            """CheckedOutUserId"", ""CheckedOutTime"", ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", " &
            """Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", " &
            """PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", " &
            """OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" " &
            "FROM ""Keyword"" WHERE ""KeywordType"" = 1"

        Try
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL,
                m_objConnection)

                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim newKeyword As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    newKeyword.ParentSpec = m_objSpec
                    newKeyword.IsPersisted = True
                    lstOfKeywords.Add(newKeyword)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetUniversalKeywords() - Database is locked{0}{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetUniversalKeywords() - Database is busy{0}{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning,
                String.Format("KeywordRepository.GetUniversalKeywords() - Exception thrown{0}{1}",
                    Environment.NewLine, ex.StackTrace))
        End Try

        ' An empty list means either no KeywordType 1 rows or a caught failure before any row was
        ' read.
        Return lstOfKeywords
    End Function

    ''' <summary>
    ''' Retrieves Special Value Keywords which are Independent
    ''' </summary>
    ''' <param name="intMask"></param>
    Public Function GetSpecialValueKeywords(intMask As Integer) As List(Of Keyword)
        ' Returns non-excluded keywords with Status02 = 0 whose SelectionMode equals intMask. The
        ' comparison is a plain equality test on the whole value, not a bitwise test.
        Dim lstOfSVkeywords As List(Of Keyword) = New List(Of Keyword)
        ' intMask is an Integer, so String.Format writes it as plain decimal digits. For example,
        ' 4 yields ... AND "SelectionMode" = 4. No parameter is added to the command.
        Dim strSQL = String.Format("SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", " & _
            """SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", " &
            """Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", ""IsComponent"", " &
            """KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", " &
            """LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", " &
            """CheckedOutUserId"", ""CheckedOutTime"", ""CheckedOutMachine"", ""CheckedOutLockCount"", " &
            """Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", " &
            """SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", " &
            """ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", """ &
            "LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"" WHERE ""Status02"" = 0 AND ""Excluded"" = 0 AND ""SelectionMode"" = {0}", intMask)

        Try
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL,
                m_objConnection)

                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim newKey As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    newKey.ParentSpec = m_objSpec
                    newKey.IsPersisted = True
                    lstOfSVkeywords.Add(newKey)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetSpecialValueKeywords() - Database is locked{0}{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetSpecialValueKeywords() - Database is busy{0}{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning,
                String.Format("KeywordRepository.GetSpecialValueKeywords() - Exception thrown{0}{1}",
                    Environment.NewLine, ex.StackTrace))
        End Try

        ' Holds the matching keywords, or the part read before a caught failure.
        Return lstOfSVkeywords
    End Function

    ''' <summary>
    ''' Retrieves Special Value Keywords which are Independent in a list of mask values
    ''' </summary>
    ''' <param name="intMasks"></param>
    Public Function GetSpecialValueKeywordsInList(intMasks As List(Of Integer)) As List(Of Keyword)
        ' Same filter as GetSpecialValueKeywords, but SelectionMode may equal any of several
        ' values given in intMasks.
        Dim lstOfSVkeywords As List(Of Keyword) = New List(Of Keyword)

        Try
            ' row counts the values already written, so that a separator goes before every value
            ' except the first. For intMasks {2, 5} the builder ends up as "2, 5", and the clause
            ' becomes SelectionMode IN (2, 5). A duplicate value is simply repeated in the list
            ' and does not duplicate rows.
            Dim row As Integer = 0
            Dim sbSelectionModeValue As New Text.StringBuilder
            ' intMasks is read inside the Try, so a Nothing list is logged as a warning and an
            ' empty result is returned.
            For Each value As Integer In intMasks
                If (row > 0) Then sbSelectionModeValue.Append(", ")
                sbSelectionModeValue.Append(value)
                row = row + 1
            Next
            ' With an empty intMasks the placeholder becomes an empty IN () list.
            Dim strSQL = String.Format("SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", " &
                """IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""CheckedOutUserId"", ""CheckedOutTime""," &
                " ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"" WHERE ""Status02"" = 0 AND ""Excluded"" = 0 AND ""SelectionMode"" IN ({0})", sbSelectionModeValue.ToString)

            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim newKey As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    newKey.ParentSpec = m_objSpec
                    newKey.IsPersisted = True
                    lstOfSVkeywords.Add(newKey)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetSpecialValueKeywords() - Database is locked" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetSpecialValueKeywords() - Database is busy" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))

            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetSpecialValueKeywords() - Exception thrown" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          ex.StackTrace))

        End Try

        ' Never Nothing, and possibly partial after a caught failure.
        Return lstOfSVkeywords
    End Function

    ''' <summary>
    ''' Loads every row the query factory's select-all statement returns, then filters in memory.
    ''' This method has no Try block, so any database or mapping exception propagates to the caller.
    ''' </summary>
    Public Function GetAll(ByVal predicate As Func(Of Keyword, Boolean)) As List(Of Keyword)

        ' The SQL comes from the inherited query factory rather than a hand-written string, so its
        ' column list is not necessarily the one used by the other methods.
        Dim objQuery As QueryObject = m_objQueryFactory.GetSqlFor_SelectAll()
        Dim lstOfBusObjs = New List(Of Keyword)

        Using objCommand As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, objQuery.SqlStatement, m_objConnection)
            Using objDataReader As IDataReader = objCommand.ExecuteReader()
            While objDataReader.Read()
                ' Rows are mapped through MapBusinessObject and cast with TryCast, whereas the
                ' other methods call MapKeyword directly.
                Dim kw As Keyword = TryCast(m_bizObjMapperFactory.MapBusinessObject(objDataReader), Keyword)
                kw.ParentSpec = m_objSpec
                kw.IsPersisted = True
                lstOfBusObjs.Add(kw)
            End While

            ' The predicate runs only when at least one row was loaded and a predicate was
            ' supplied. A Nothing predicate returns the full list, and an empty table returns the
            ' empty list without calling the predicate. For 10 rows of which 3 satisfy the
            ' predicate, a new list of those 3 is returned.
            If lstOfBusObjs.Count > 0 Then
                If predicate IsNot Nothing Then
                    Return lstOfBusObjs.Where(predicate).ToList()
                End If
            End If

            ' Returning from inside the Using blocks still disposes the reader and then the
            ' command before control leaves the method.
            Return lstOfBusObjs
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns keywords whose QUAVOVEXKeywordID is in the list, restricted to Status02 = 0 and
    ''' Excluded = 0.
    ''' </summary>
    Public Function GetKeywordsForNotationList(quavovexKeywordId As List(Of String)) As List(Of Keyword)
        ' Returns non-excluded keywords with Status02 = 0 whose QUAVOVEXKeywordID is any of the
        ' given strings. Each value is bound as its own parameter rather than written into the
        ' SQL.
        Dim lstOfKeywords As List(Of Keyword) = New List(Of Keyword)

        Try
            ' ToArray runs inside the Try, so a Nothing list is logged and gives an empty result.
            Dim arrID() As String = quavovexKeywordId.ToArray()

            Dim sb As New Text.StringBuilder
            ' Builds one named placeholder per id, separated by commas. Three ids give
            ' "@keywordId0, @keywordId1, @keywordId2", and a parameter with the same index is
            ' added for each one below.
            For i As Integer = 0 To arrID.Length - 1
                If (i > 0) Then sb.Append(", ")
                sb.Append("@keywordId")
                sb.Append(i)
            Next
            ' The placeholder list fills the IN (...). For an empty id list it becomes IN () and
            ' no parameters are added.
            Dim strSQL = String.Format("SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", " &
                                       """IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""CheckedOutUserId"", ""CheckedOutTime""," &
                                       " ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"" WHERE ""Status02"" = 0 AND ""Excluded"" = 0 AND ""QUAVOVEXKeywordID"" IN ({0})", sb.ToString)

            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
                For i As Integer = 0 To arrID.Length - 1
                    ' A Nothing entry is bound as String.Empty, so it can never match a NULL
                    ' QUAVOVEXKeywordID. The parameter name must match the placeholder built
                    ' for the same index above.
                    command.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@keywordId" & i.ToString(), If(arrID(i), String.Empty)))
                Next

                ' Duplicate ids in the input do not produce duplicate keywords, because IN tests
                ' membership once per row.
                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim newKeyword As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    newKeyword.ParentSpec = m_objSpec
                    newKeyword.IsPersisted = True
                    lstOfKeywords.Add(newKeyword)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetKeywordsForNotationList() - Database is locked" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetKeywordsForNotationList() - Database is busy" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))

            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetKeywordsForNotationList() - Exception thrown" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          ex.StackTrace))

        End Try

        ' Never Nothing.
        Return lstOfKeywords

    End Function

    ''' <summary>
    ''' Returns keywords whose KeywordID is one of the given Guids. The ids are written into the IN
    ''' list as blob literals rather than bound, and the results are not filtered on Status02 or
    ''' Excluded.
    ''' </summary>
    Public Function GetKeywordsForKeywordIdList(keywordIds As List(Of Guid)) As List(Of Keyword)

        Dim lstOfKeywords As List(Of Keyword) = New List(Of Keyword)

        Try
            ' keywordIds is read inside the Try, so Nothing is logged and yields an empty list.
            Dim arrID() As Guid = keywordIds.ToArray()

            Dim sb As New Text.StringBuilder
            For i As Integer = 0 To arrID.Length - 1
                If (i > 0) Then sb.Append(", ")
                ' Each Guid becomes X'<32 hex digits>' using the byte order of ToByteArray, the
                ' same encoding as in GetTypeIdentifierKeywordsForNotation. Separators go before
                ' every literal except the first, so there is no trailing comma to trim.
                Dim hexValue As String = System.BitConverter.ToString(arrID(i).ToByteArray)
                hexValue = hexValue.Replace("-", "")
                hexValue = "X'" + hexValue + "'"
                sb.Append(hexValue)
            Next
            ' With an empty keywordIds the clause becomes KeywordID IN ().
            Dim strSQL = String.Format("SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", " &
                                       """IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""CheckedOutUserId"", ""CheckedOutTime""," &
                                       " ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"" WHERE ""KeywordID"" IN ({0})", sb.ToString)

            ' No parameters are added; the whole filter is already in the statement text.
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim newKeyword As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    newKeyword.ParentSpec = m_objSpec
                    newKeyword.IsPersisted = True
                    lstOfKeywords.Add(newKeyword)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetKeywordsForKeywordIdList() - Database is locked" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetKeywordsForKeywordIdList() - Database is busy" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetKeywordsForKeywordIdList() - Exception thrown" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          ex.StackTrace))

        End Try

        ' Holds the keywords read before the end of the reader or before a caught failure.
        Return lstOfKeywords
    End Function

    ''' <summary>
    ''' Returns every keyword with Status02 = 0 and Excluded = 0. The query does not test
    ''' KeywordValue at all. There is no Try block, so database and mapping exceptions reach the
    ''' caller.
    ''' </summary>
    Public Function GetKeywordsForEmptyValues() As List(Of Keyword)
        Dim lstOfKeywords As List(Of Keyword) = New List(Of Keyword)

        Dim strSQL As String = "SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", " &
            """IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""CheckedOutUserId"", ""CheckedOutTime""," &
            " ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"" WHERE ""Status02"" = 0 AND ""Excluded"" = 0"

        ' Runs without parameters. The reader and the command are disposed by the Using blocks
        ' even when an exception escapes.
        Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
            Using dataReader As IDataReader = command.ExecuteReader()
            While dataReader.Read()
                Dim newKeyword As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                newKeyword.ParentSpec = m_objSpec
                newKeyword.IsPersisted = True
                lstOfKeywords.Add(newKeyword)
            End While
            End Using
        End Using

        ' Holds every row that passed the two status filters.
        Return lstOfKeywords
    End Function

    ''' <summary>Retrieves Keywords SpecialValueKeywords which have KeywordValue with RlEnt</summary>
    Public Function GetAllKeywordsWithRlEnts() As List(Of Keyword)
        ' Collects keywords whose KeywordValue is not equal to the empty literal and matches the
        ' LIKE pattern %RlEnt%, with no status or Excluded filter. There is no Try block, so
        ' failures propagate to the caller.
        Dim lstOfKeywords As List(Of Keyword) = New List(Of Keyword)

        ' The pattern places % on both sides, so RlEnt may appear anywhere in the value.
        Dim strSQL As String = "SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", " &
        """Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", ""IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", ""LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier""," &
        " ""CheckedOutUserId"", ""CheckedOutTime"", ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded""," &
        " ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate""" &
        " FROM ""Keyword"" WHERE ""KeywordValue"" <> """" AND KeywordValue LIKE ""%RlEnt%"""

        ' No parameters are bound; both conditions are fixed in the statement text.
        Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
            Using dataReader As IDataReader = command.ExecuteReader()
            While dataReader.Read()
                Dim newKeyword As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                newKeyword.ParentSpec = m_objSpec
                newKeyword.IsPersisted = True
                lstOfKeywords.Add(newKeyword)
            End While
            End Using
        End Using

        ' Holds every matching row. An exception means the caller receives no list at all, because
        ' nothing here catches it.
        Return lstOfKeywords
    End Function

    ''' <summary>
    ''' Returns non-excluded keywords of KeywordType 1 whose GuidanceID is the fixed value U_Loc,
    ''' across all parent entities. GetByLocationKeywordsByParentEntityIDs applies the same three
    ''' conditions and then narrows them to chosen parents.
    ''' </summary>
    Public Function GetLocationKeywords() As List(Of Keyword)
        'changes performed to accomodate IsIdentifier - 20150212
        Dim strSQL As String = "SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", ""SelectionMode"", ""IsEditableByDefault"", " &
            """GuidanceID"", ""Constraint"", ""ParentEntityID"", ""ParentKeywordID"", ""HasSVals"", ""IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", " &
            """LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", ""DateValue"", ""IsIdentifier"", ""CheckedOutUserId"", " &
            """CheckedOutTime"", ""CheckedOutMachine"", ""CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", ""Excluded"", " &
            """SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", ""ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", " &
            """CompilerID"", ""LastQUAVOVEXValidatedDate"", ""LastOMValidatedDate"" FROM ""Keyword"" WHERE ""KeywordType"" = 1 AND GuidanceID = 'U_Loc' AND Excluded = 0"

        Dim lstOfKeywords As List(Of Keyword) = New List(Of Keyword)

        ' Failures are logged and swallowed, and the list read so far is returned.
        Try
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL, m_objConnection)
                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim newKeyword As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    newKeyword.ParentSpec = m_objSpec
                    newKeyword.IsPersisted = True
                    lstOfKeywords.Add(newKeyword)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetKeywordsForKeywordIdList() - Database is locked{0}{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetKeywordsForKeywordIdList() - Database is busy{0}{1}",
                        Environment.NewLine, objSQLException.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning,
                String.Format("KeywordRepository.GetKeywordsForKeywordIdList() - Exception thrown{0}{1}",
                    Environment.NewLine, ex.StackTrace))
        End Try

        ' Never Nothing.
        Return lstOfKeywords
    End Function

    ''' <summary>
    ''' Same conditions as GetLocationKeywords, limited to keywords whose ParentEntityID is in
    ''' parentEntityIDs. The id list and the SQL are built before the Try, so a Nothing list raises
    ''' its exception to the caller, while failures during the query itself are logged and
    ''' swallowed.
    ''' </summary>
    Public Function GetByLocationKeywordsByParentEntityIDs(parentEntityIDs As List(Of Guid)) _
        As List(Of Keyword)
        Dim lstOfKeywords As List(Of Keyword) = New List(Of Keyword)
        Dim arrIDs() As Guid = parentEntityIDs.ToArray()
        Dim sb As New Text.StringBuilder
        ' Each parent id is written as a blob literal with the byte order of ToByteArray, and
        ' commas are placed before every literal after the first. Two ids give X'...', X'...'.
        For i As Integer = 0 To arrIDs.Length - 1
            If (i > 0) Then sb.Append(", ")
            Dim hexValue As String = System.BitConverter.ToString(arrIDs(i).ToByteArray)
            hexValue = hexValue.Replace("-", "")
            hexValue = "X'" + hexValue + "'"
            sb.Append(hexValue)
        Next

        ' The literals fill IN ({0}). With an empty parentEntityIDs this becomes IN ().
        Dim strSql As String = String.Format("SELECT ""KeywordID"", ""QUAVOVEXKeywordID"", ""KeywordName"", ""KeywordValue"", ""SortOrder"", " &
            """SelectionMode"", ""IsEditableByDefault"", ""GuidanceID"", ""Constraint"", ""ParentEntityID"", " &
            """ParentKeywordID"", ""HasSVals"", ""IsComponent"", ""KeywordType"", ""LastModifiedQUAVOVEXAuthorID"", " &
            """LastModifiedQUAVOVEXEditorID"", ""LastModifiedUserID"", ""LastModifiedDate"", ""NumericValue"", " &
            """DateValue"", ""IsIdentifier"", ""CheckedOutUserId"", ""CheckedOutTime"", ""CheckedOutMachine"", " &
            """CheckedOutLockCount"", ""Status01"", ""Status02"", ""Status03"", ""Status04"", ""Status05"", " &
            """Excluded"", ""SourceKeywordID"", ""PrimarySourceDocumentID"", ""AuthEnvID"", ""IsTemporaryValidate"", " &
            """ValidatePollingID"", ""OfficeMasterID"", ""CreatedDate"", ""CompilerID"", ""LastQUAVOVEXValidatedDate"", " &
            """LastOMValidatedDate"" FROM ""Keyword"" WHERE ""KeywordType"" = 1 AND GuidanceID = 'U_Loc' " &
            "AND Excluded = 0 AND ""ParentEntityID"" IN ({0})",
            sb.ToString)

        Try
            ' No parameters are added, because all of the filter values are already in the text.
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSql,
                m_objConnection)
                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim newKeyword As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    newKeyword.ParentSpec = m_objSpec
                    newKeyword.IsPersisted = True
                    lstOfKeywords.Add(newKeyword)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetByLocationKeywordsByParentEntityIDs() - Database is locked" + _
                                  "{0}" + _
                                  "{1}", Environment.NewLine, objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning,
                    String.Format("KeywordRepository.GetByLocationKeywordsByParentEntityIDs() - Database is busy" + _
                                  "{0}" + _
                                  "{1}", Environment.NewLine, objSQLException.StackTrace))
            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning,
                String.Format("KeywordRepository.GetByLocationKeywordsByParentEntityIDs() - Exception thrown" + _
                              "{0}" + _
                              "{1}", Environment.NewLine, ex.StackTrace))
        End Try
        ' Holds the keywords read before the end of the reader or before a caught failure.
        Return lstOfKeywords
    End Function

    ''' <summary>
    ''' Returns non-excluded identifier keywords linked to one document through the
    ''' LinkKeywordToDrawingAndDocument table.
    ''' </summary>
    Public Function GetKeywordsByDocumentID(documentID As Guid) As List(Of Keyword)
        Dim lstOfKeywords As New List(Of Keyword)

        'added to support IsIdentifier on 20150212
        Dim sb As New Text.StringBuilder
        ' The document id is converted with the same byte order as the other Guid conversions and
        ' the dashes are stripped. For example, 00112233-4455-6677-8899-aabbccddeeff becomes the
        ' 32-character string 33221100554477668899AABBCCDDEEFF. Unlike the other methods, no
        ' X'...' wrapper is added here.
        Dim hexValue As String = System.BitConverter.ToString(documentID.ToByteArray)
        hexValue = hexValue.Replace("-", "")

        ' The join keeps one output row per link row. If a keyword is linked to the same document
        ' more than once, it appears that many times in the result.
        Dim strSQL As String = "SELECT ""Keyword"".""KeywordID"", ""Keyword"".""QUAVOVEXKeywordID"", ""Keyword"".""KeywordName"", " &
            """Keyword"".""KeywordValue"", ""Keyword"".""SortOrder"", ""Keyword"".""SelectionMode"", ""Keyword"".""IsEditableByDefault"", " &
            """Keyword"".""GuidanceID"", ""Keyword"".""Constraint"", ""Keyword"".""ParentEntityID"", ""Keyword"".""ParentKeywordID"", " &
            """Keyword"".""HasSVals"", ""Keyword"".""IsComponent"", ""Keyword"".""KeywordType"", ""Keyword"".""LastModifiedQUAVOVEXAuthorID"", " &
            """Keyword"".""LastModifiedQUAVOVEXEditorID"", ""Keyword"".""LastModifiedUserID"", ""Keyword"".""LastModifiedDate"", ""Keyword"".""NumericValue"", " &
            """Keyword"".""DateValue"", ""Keyword"".""IsIdentifier"", ""Keyword"".""CheckedOutUserId"", ""Keyword"".""CheckedOutTime"", " &
            """Keyword"".""CheckedOutMachine"", ""Keyword"".""CheckedOutLockCount"", ""Keyword"".""Status01"", ""Keyword"".""Status02"", " &
            """Keyword"".""Status03"", ""Keyword"".""Status04"", ""Keyword"".""Status05"", ""Keyword"".""Excluded"", ""Keyword"".""SourceKeywordID"", " &
            """Keyword"".""PrimarySourceDocumentID"", ""Keyword"".""AuthEnvID"", ""Keyword"".""IsTemporaryValidate"", ""Keyword"".""ValidatePollingID"", " &
            """Keyword"".""OfficeMasterID"", ""Keyword"".""CreatedDate"", ""Keyword"".""CompilerID"", ""Keyword"".""LastQUAVOVEXValidatedDate"", " &
            """Keyword"".""LastOMValidatedDate"" FROM ""Keyword"" INNER JOIN ""LinkKeywordToDrawingAndDocument"" ON " &
            """LinkKeywordToDrawingAndDocument"".""KeywordID"" = ""Keyword"".""KeywordID"" WHERE ""LinkKeywordToDrawingAndDocument""." &
            """DocumentID"" = @documentID " &
            " AND ""Keyword"".""Excluded"" = 0 AND ""Keyword"".""IsIdentifier"" = 1"

        Try
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL,
                m_objConnection)
                ' The 32-character hex string, not the Guid itself, is bound as @documentID. The
                ' comparison therefore depends on how the factory's parameter and the column's
                ' stored type compare.
                command.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@documentID",
                    hexValue))
                ' Rows are mapped and stamped exactly as in the other list methods.
                Using dataReader As IDataReader = command.ExecuteReader()
                While dataReader.Read()
                    Dim objKeyword As Keyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    objKeyword.ParentSpec = m_objSpec
                    objKeyword.IsPersisted = True
                    lstOfKeywords.Add(objKeyword)
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetTypeIdentifierKeywordsForNotation() - Database is locked" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetTypeIdentifierKeywordsForNotation() - Database is busy" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))

            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetTypeIdentifierKeywordsForNotation() - Exception thrown" + _
                                                                      "{0}" + _
                                                                      "{1}", _
                                                                      Environment.NewLine, _
                                                                      ex.StackTrace))
        End Try

        ' Never Nothing.
        Return lstOfKeywords
    End Function

    ''' <summary>
    ''' Returns the keyword with this QUAVOVEXKeywordID under parentEntityID, or Nothing when
    ''' none matches or the read fails. The parent id is spliced in as a blob literal. Only the
    ''' keyword id is bound, and a Nothing id is bound as String.Empty.
    ''' </summary>
    Public Function GetKeywordByQUAVOVEXKeywordID(quavovexKeywordID As String, parentEntityID As Guid) As Keyword
        ' Stays Nothing unless the loop below reads a row.
        Dim objKeyword As Keyword = Nothing
        ' Uses the same conversion as elsewhere: ToByteArray order, dashes removed, wrapped as
        ' X'...'. This literal is placed straight into the WHERE clause through {0}.
        Dim hexValue As String = System.BitConverter.ToString(parentEntityID.ToByteArray)
        hexValue = hexValue.Replace("-", "")
        hexValue = "X'" + hexValue + "'"
        ' Filters on both the bound @keywordId and the inline parent literal. Only a keyword with
        ' that QUAVOVEXKeywordID under that exact parent can match.
        Dim strSQL As String = String.Format("SELECT ""Keyword"".""KeywordID"", ""Keyword"".""QUAVOVEXKeywordID"", " &
            """Keyword"".""KeywordName"", ""Keyword"".""KeywordValue"", ""Keyword"".""SortOrder"", " &
            """Keyword"".""SelectionMode"", ""Keyword"".""IsEditableByDefault"", ""Keyword"".""GuidanceID"", " &
            """Keyword"".""Constraint"", ""Keyword"".""ParentEntityID"", ""Keyword"".""ParentKeywordID"", " &
            """Keyword"".""HasSVals"", ""Keyword"".""IsComponent"", ""Keyword"".""KeywordType"", " &
            """Keyword"".""LastModifiedQUAVOVEXAuthorID"", ""Keyword"".""LastModifiedQUAVOVEXEditorID"", " &
            """Keyword"".""LastModifiedUserID"", ""Keyword"".""LastModifiedDate"", ""Keyword"".""NumericValue"", " &
            """Keyword"".""DateValue"", ""Keyword"".""IsIdentifier"", ""Keyword"".""CheckedOutUserId"", " &
            """Keyword"".""CheckedOutTime"", ""Keyword"".""CheckedOutMachine"", ""Keyword"".""CheckedOutLockCount"", " &
            """Keyword"".""Status01"", ""Keyword"".""Status02"", ""Keyword"".""Status03"", ""Keyword"".""Status04"", " &
            """Keyword"".""Status05"", ""Keyword"".""Excluded"", ""Keyword"".""SourceKeywordID"", " &
            """Keyword"".""PrimarySourceDocumentID"", ""Keyword"".""AuthEnvID"", ""Keyword"".""IsTemporaryValidate"", " &
            """Keyword"".""ValidatePollingID"", ""Keyword"".""OfficeMasterID"", ""Keyword"".""CreatedDate"", " &
            """Keyword"".""CompilerID"", ""Keyword"".""LastQUAVOVEXValidatedDate"", ""Keyword"".""LastOMValidatedDate"" " &
            "FROM ""Keyword"" WHERE ""Keyword"".""QUAVOVEXKeywordID"" = @keywordId And ""Keyword"".""ParentEntityID"" = {0}",
            hexValue)

        Try
            Using command As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, strSQL,
                m_objConnection)
                command.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@keywordId",
                    If(quavovexKeywordID, String.Empty)))

                Using dataReader As IDataReader = command.ExecuteReader()
                ' Each row overwrites objKeyword, so if several rows share the id and parent, the
                ' last one read is returned.
                While dataReader.Read()
                    objKeyword = m_bizObjMapperFactory.MapKeyword(dataReader)
                    objKeyword.ParentSpec = m_objSpec
                    objKeyword.IsPersisted = True
                End While
                End Using
            End Using
        Catch objSQLException As SQLiteException
            If objSQLException.ResultCode = SQLiteErrorCode.Locked Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetTypeIdentifierKeywordsForNotation() - Database is locked" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))
            ElseIf objSQLException.ResultCode = SQLiteErrorCode.Busy Then
                Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetTypeIdentifierKeywordsForNotation() - Database is busy" + _
                                                                          "{0}" + _
                                                                          "{1}", _
                                                                          Environment.NewLine, _
                                                                          objSQLException.StackTrace))

            End If
        Catch ex As Exception
            Logging.WriteLogEntry(enumItemSeverity.Warning, String.Format("KeywordRepository.GetTypeIdentifierKeywordsForNotation() - Exception thrown" + _
                                                                      "{0}" + _
                                                                      "{1}", _
                                                                      Environment.NewLine, _
                                                                      ex.StackTrace))
        End Try

        ' Returns the single keyword found, or Nothing.
        Return objKeyword
    End Function


#End Region

End Class
