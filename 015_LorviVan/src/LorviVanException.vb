Imports System.IO

''' <summary>
''' The data layer's own exception: every repository wraps its failures in it. IsLostConnection
''' tells a lost job file (the file or its share gone, or SQLite unable to reach it) from other
''' data errors, and raises clsLostConnectionHandler.LostConnection when it finds one.
''' </summary>
Public Class LorviVanException : Inherits ApplicationException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub

    Public Sub New(ByVal strMessage As String, ByVal objInnerException As Exception)
        MyBase.New(strMessage, objInnerException)
    End Sub

    Public ReadOnly Property IsLostConnection As Boolean
        Get
            Dim objEx As Exception = InnerException
            While objEx IsNot Nothing
                Dim objSQLiteEx = TryCast(objEx, System.Data.SQLite.SQLiteException)
                If TypeOf objEx Is IOException OrElse
                    (objSQLiteEx IsNot Nothing AndAlso (objSQLiteEx.ResultCode = System.Data.SQLite.SQLiteErrorCode.CantOpen OrElse
                                                        objSQLiteEx.ResultCode = System.Data.SQLite.SQLiteErrorCode.IoErr)) Then
                    clsLostConnectionHandler.RaiseLostConnection()
                    Return True
                End If
                objEx = objEx.InnerException
            End While
            Return False
        End Get
    End Property

End Class
