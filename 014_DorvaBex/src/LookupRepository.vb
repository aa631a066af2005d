''' <summary>
''' Look-ups kept in the Options table. The "InstalledUnits" option holds the units installed by
''' hand, as &lt;InstalledUnits&gt;&lt;Unit SingularTypeName="..." ImportId="guid"/&gt;&lt;/InstalledUnits&gt;.
''' </summary>
Public Class LookupRepository
    Inherits BaseRepository(Of Options)

    Public Const INSTALLED_UNITS_KEY As String = "InstalledUnits"

    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub

    ''' <summary>
    ''' The import ID of the unit installed by hand under unitType, or Nothing.
    ''' </summary>
    Public Function GetManuallyInstalledUnitImportId(ByVal unitType As String) As Guid?
        Dim strXml As String = Nothing
        Using objCommand As IDbCommand = Factories.ConnectionFactory.GetIDBCommand(m_objSpec.URL, "SELECT ""OptionValue"" FROM Options WHERE ""OptionKey"" = @key", m_objConnection)
            objCommand.Parameters.Add(Factories.ConnectionFactory.GetIDBParameter(m_objSpec.URL, "@key", INSTALLED_UNITS_KEY))
            Dim objValue As Object = objCommand.ExecuteScalar()
            If objValue IsNot Nothing AndAlso Not IsDBNull(objValue) Then strXml = CStr(objValue)
        End Using
        If String.IsNullOrEmpty(strXml) Then Return Nothing

        Dim objUnit As XElement = XElement.Parse(strXml).Elements("Unit").FirstOrDefault(Function(u) CStr(u.Attribute("SingularTypeName")) = unitType)
        Dim objImportId As Guid
        If objUnit IsNot Nothing AndAlso Guid.TryParse(CStr(objUnit.Attribute("ImportId")), objImportId) Then Return objImportId
        Return Nothing
    End Function

End Class
