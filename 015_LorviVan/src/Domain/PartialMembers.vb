Imports System.Data.Objects

Namespace Domain

    Partial Public Class emSpecification

        ''' <summary>
        ''' Saves the changes, holding the job file's write lock around the save when bUseWriteLock
        ''' is True.
        ''' </summary>
        Public Overloads Function SaveChanges(ByVal strConnectionUrl As String, ByVal bUseWriteLock As Boolean) As Integer
            If bUseWriteLock Then Repositories.ConnectionFactory.GetWriteLock(strConnectionUrl)
            Try
                Return SaveChanges()
            Finally
                If bUseWriteLock Then Repositories.ConnectionFactory.CloseLockFile()
            End Try
        End Function

    End Class

    Partial Public Class Entity
        ''' <summary>The Type of a system entity (the system outline).</summary>
        Public Const TYPE_SYSTEM As Integer = 0
    End Class

    Partial Public Class Keyword
        ''' <summary>KeywordType values: 1 is the universal (plain text) keyword.</summary>
        Public Enum eKeywordType
            Text = 1
        End Enum
    End Class

    ''' <summary>KeywordType values: relational keywords hold entity links and are not edited.</summary>
    Public Enum QUAVOVEXKeywordType
        [ReadOnly] = 3
    End Enum

    Partial Public Class ValidateGuidance
        Public Enum enumValidateFlagType
            CheckKeyword = 11
        End Enum
    End Class

End Namespace
