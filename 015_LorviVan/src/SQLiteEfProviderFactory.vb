Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Reflection

''' <summary>
''' The ADO.NET provider factory for the invariant name System.Data.SQLite that the job file's
''' Entity Framework connection string names. The netstandard build of System.Data.SQLite has no
''' IServiceProvider on its factory, so Entity Framework cannot reach the provider services of
''' System.Data.SQLite.Linq through it; this factory hands them on. A host registers it under
''' system.data/DbProviderFactories (see the README).
''' </summary>
Public NotInheritable Class SQLiteEfProviderFactory
    Inherits DbProviderFactory
    Implements IServiceProvider

    Public Shared ReadOnly Instance As New SQLiteEfProviderFactory

    Public Overrides Function CreateConnection() As DbConnection
        Return New SQLiteConnection
    End Function

    Public Overrides Function CreateCommand() As DbCommand
        Return New SQLiteCommand
    End Function

    Public Overrides Function CreateParameter() As DbParameter
        Return New SQLiteParameter
    End Function

    Public Overrides Function CreateConnectionStringBuilder() As DbConnectionStringBuilder
        Return New SQLiteConnectionStringBuilder
    End Function

    Public Overrides Function CreateDataAdapter() As DbDataAdapter
        Return New SQLiteDataAdapter
    End Function

    Public Overrides Function CreateCommandBuilder() As DbCommandBuilder
        Return New SQLiteCommandBuilder
    End Function

    Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
        If serviceType IsNot GetType(DbProviderServices) Then Return Nothing
        Return Type.GetType("System.Data.SQLite.Linq.SQLiteProviderServices, System.Data.SQLite.Linq", True).
            GetField("Instance", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static).GetValue(Nothing)
    End Function

End Class
