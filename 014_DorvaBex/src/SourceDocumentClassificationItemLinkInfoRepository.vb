''' <summary>Repository for Source Document Classification-Item link</summary>
Public Class SourceDocumentClassificationItemLinkInfoRepository
    Inherits BaseRepository(Of SourceDocumentCILinkInfo)

#Region "Constructor"
    ''' <summary>
    ''' Only forwards the specification and connection to the base repository; this class adds no
    ''' members of its own.
    ''' </summary>
    Public Sub New(objSpec As Specification, objConnection As System.Data.IDbConnection)
        MyBase.New(objSpec, objConnection)
    End Sub
#End Region

End Class
