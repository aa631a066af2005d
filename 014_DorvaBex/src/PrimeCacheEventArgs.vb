''' <summary>
''' Event data that carries a sequence of spec objects to prime. The sequence reference is kept as
''' passed to the constructor and returned unchanged by ItemsToPrime.
''' </summary>
Public Class PrimeCacheEventArgs
    Inherits System.EventArgs

    Private _PrimeItems As System.Collections.Generic.IEnumerable(Of QUAVOVEXSpecObject)

    Public Sub New(ByVal items As System.Collections.Generic.IEnumerable(Of QUAVOVEXSpecObject))
        _PrimeItems = items
    End Sub

    Public ReadOnly Property ItemsToPrime As System.Collections.Generic.IEnumerable(Of QUAVOVEXSpecObject)
        Get
            Return _PrimeItems
        End Get
    End Property

End Class
