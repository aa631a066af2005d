' Stores manufacturer link records and keeps the specification's cache in step with the database.
' Add inserts only when Get finds no stored match. When a stored copy already exists, whether
' found up front or after a constraint failure, Add raises the prime-cache event with that stored
' copy rather than the caller's item. GetAll ties each loaded record to this specification and
' marks it persisted.
Imports QUAVOVEXLogging.Logging

''' <summary>
''' Repository for C_ManufacturerLink
''' </summary>
Public Class ManufacturerLinkInfoRepository
    Inherits BaseRepository(Of ManufacturerLinkInfo)

#Region "Constructor"
    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
#End Region

#Region "Overridden"
    Public Overloads Sub Add(item As ManufacturerLinkInfo, trans As System.Data.IDbTransaction)
        Dim comp As ManufacturerLinkInfo
        comp = Me.[Get](item)
        If comp Is Nothing Then
            Try
                ' Runs the three-argument Add inside the caller's transaction; a successful fresh
                ' insert raises no prime-cache event.
                Me.Add(item, trans, Nothing)
            Catch ex As System.Data.SQLite.SQLiteException
                ' A constraint failure means a matching row exists despite the earlier Get, so the
                ' row is re-read and cached instead of reported; any other SQLite error is logged
                ' and rethrown.
                If ex.ErrorCode = SQLite.SQLiteErrorCode.Constraint Then
                    comp = Me.[Get](item)
                    m_objSpec.RaisePrimeCacheWithItems(Me, New PrimeCacheEventArgs(New ManufacturerLinkInfo() {comp}.ToList))
                Else
                    WriteLogEntry(ex)
                    Throw
                End If

            End Try
        Else
            m_objSpec.RaisePrimeCacheWithItems(Me, New PrimeCacheEventArgs(New ManufacturerLinkInfo() {comp}.ToList))
        End If
    End Sub

    Public Overloads Function GetAll(predicate As System.Func(Of ManufacturerLinkInfo, Boolean)) As System.Collections.Generic.List(Of ManufacturerLinkInfo)
        ' Each result gets this specification as its parent and IsPersisted set to True.
        Dim objReturn As System.Collections.Generic.List(Of ManufacturerLinkInfo) = MyBase.GetAll(predicate)
        For Each m As ManufacturerLinkInfo In objReturn
            m.ParentSpec = m_objSpec
            m.IsPersisted = True
        Next
        Return objReturn
    End Function

#End Region

End Class
