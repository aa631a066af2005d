Imports System.Runtime.CompilerServices

''' <summary>
''' GetValueOrDefault on values that the code reads the same way whether or not they are nullable.
''' </summary>
Public Module ValueExtensions

    <Extension()>
    Public Function GetValueOrDefault(ByVal value As Guid) As Guid
        Return value
    End Function

    <Extension()>
    Public Function GetValueOrDefault(ByVal value As Boolean) As Boolean
        Return value
    End Function

End Module
