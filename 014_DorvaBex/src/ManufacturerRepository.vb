' Adds manufacturers without duplicating stored rows, and loads manufacturers tied to this
' specification. Add first calls Get; only a miss leads to an insert. A hit, or a later constraint
' failure, instead re-announces the stored manufacturer through the specification's prime-cache
' event.
Imports QUAVOVEXLogging.Logging

Public Class ManufacturerRepository
    Inherits BaseRepository(Of Manufacturer)

#Region "Constructor"
    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
#End Region

#Region "Overridden"
    Public Overloads Sub Add(item As Manufacturer, trans As System.Data.IDbTransaction)
        Dim comp As Manufacturer
        comp = Me.[Get](item)
        If comp Is Nothing Then
            Try
                ' The insert joins the caller's transaction, so it is only permanent if the caller
                ' commits.
                Me.Add(item, trans, Nothing)
            Catch ex As System.Data.SQLite.SQLiteException
                ' A constraint error is treated as "already stored": the existing row is fetched
                ' and cached instead, and the caller sees no exception.
                If ex.ErrorCode = SQLite.SQLiteErrorCode.Constraint Then
                    comp = Me.[Get](item)
                    m_objSpec.RaisePrimeCacheWithItems(Me, New PrimeCacheEventArgs(New Manufacturer() {comp}.ToList))
                Else
                    WriteLogEntry(ex)
                    Throw
                End If
            End Try
        Else
            ' The record found in the database is the one that gets cached, not the item passed
            ' in.
            m_objSpec.RaisePrimeCacheWithItems(Me, New PrimeCacheEventArgs(New Manufacturer() {comp}.ToList))
        End If
    End Sub
    Public Overloads Function GetAll(predicate As System.Func(Of Manufacturer, Boolean)) As System.Collections.Generic.List(Of Manufacturer)
        Dim objReturn As System.Collections.Generic.List(Of Manufacturer) = MyBase.GetAll(predicate)
        For Each m As Manufacturer In objReturn
            ' Marks every returned manufacturer as owned by this specification and already saved.
            m.ParentSpec = m_objSpec
            m.IsPersisted = True
        Next

        Return objReturn
    End Function
#End Region

End Class
