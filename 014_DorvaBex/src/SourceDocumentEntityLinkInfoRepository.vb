''' <summary>Repository for Source Document to Entity link</summary>
Public Class SourceDocumentEntityLinkInfoRepository
    Inherits BaseRepository(Of SourceDocumentEntityLinkInfo)

#Region "Constructor"
    ''' <summary>
    ''' Only passes the spec and connection on; all data access is inherited.
    ''' </summary>
    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
#End Region

End Class
