Imports System.ComponentModel

Partial Public Class SystemEntity

    ''' <summary>
    ''' Removes this system and everything it holds (RemoveEntitySpidered) and reports to listener
    ''' (from progressStart); index counts the items removed so far of totalItemsToRemove.
    ''' </summary>
    Public Overloads Sub Remove(ByVal listener As BackgroundWorker, Optional ByVal isStructural As Boolean = True,
                                Optional ByVal progressStart As Integer = 0, Optional ByRef index As Decimal = 0,
                                Optional ByVal reportProgress As Boolean = True, Optional ByVal totalItemsToRemove As Integer = 1)
        Me.InitRemoveSystemProgress()
        If reportProgress AndAlso listener IsNot Nothing AndAlso listener.WorkerReportsProgress Then
            listener.ReportProgress(progressStart, {String.Format("Removing {0} {1}", Me.FormatedNotation, Me.Title), Nothing})
        End If
        Me.RemoveEntitySpidered(New List(Of Guid) From {Me.EntityID}, isStructural, Nothing, listener, totalItemsToRemove, index)
    End Sub

End Class
