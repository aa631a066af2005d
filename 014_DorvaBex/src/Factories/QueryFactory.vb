Namespace Factories
    ''' <summary>
    ''' This class provides the IQueryFactory object to return the required 
    ''' IQueryFactory object.  Currently there is no need for the 'type param',
    ''' but it may become necessary in future releases.
    ''' </summary>
    Public NotInheritable Class QueryFactory

#Region "Fields"

        Private Shared ReadOnly _padlock As New Object()

#End Region


        ''' <summary>
        ''' Get an instance of IQueryFactory in LINQ to SQLite format
        ''' </summary>
        ''' <param name="objType">System.Type</param>
        ''' <returns>QueryFactory object</returns>
        ''' <remarks>Type not currently used, kept for future releases</remarks>
        Public Shared Function GetInstance(objType As Type) As IQueryFactory
            ' Each call builds a new SqlLiteQueryFactory, whatever objType is, so callers never
            ' share an instance.
            SyncLock _padlock
                Dim objQF As New SqlLiteQueryFactory
                ' objType is only stored here and does not affect which factory type is returned.
                objQF.FactoryType = objType
                Return objQF
            End SyncLock

        End Function

    End Class

End Namespace
