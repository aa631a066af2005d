Imports System.Data
Imports DorvaBex.Factories
Imports QUAVOVEXSpecificationUpdater

Public Class JobDetailsRepository
    Inherits BaseRepository(Of DorvaBex.JobDetails)

    Public Sub New(ByVal objSpec As Specification, ByVal objConn As IDbConnection)
        MyBase.New(objSpec, objConn)
    End Sub

    ''' <summary>
    ''' Copies the integer BuildingType and ProjectType codes of Document row 1 into the text
    ''' columns as enum names, with "_" replaced by a space; e.g. a name A_B is stored as A B.
    ''' Errors are not caught here and go to the caller.
    ''' </summary>
    Public Sub Do14Fix()

        Dim intBuildingType As Integer?
        Dim intProjectType As Integer?

        'go to the database and get the building and project type ints, if they are null
        'then do not update anything, but remove the string placeholders if they do contain strings
        'if no "real" values found
        Dim strCmd As String = "SELECT ""BuildingType"" , ""ProjectType"" FROM Document WHERE ""ID"" = 1" 'do not change Document to new repository

        Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strCmd, m_objConnection)

            Using objReader As IDataReader = objCmd.ExecuteReader()
            ' If there is no row, both values stay Nothing and nothing is updated.
            While objReader.Read()

                intBuildingType = If(IsDBNull(objReader("BuildingType")), Nothing, objReader("BuildingType"))
                intProjectType = If(IsDBNull(objReader("ProjectType")), Nothing, objReader("ProjectType"))

            End While

            End Using
        End Using

        ' When both codes are NULL, no UPDATE is issued and the string columns are left as they
        ' are.
        If intBuildingType IsNot Nothing OrElse intProjectType IsNot Nothing Then
            'only try to convert if not nothing, such an operation would not succeed
            'write queries to the database if either is not nothing
            Dim strUpdateCmd As String = "Update Document SET {0}  WHERE ""ID"" = 1"
            Dim strTmp As String = ""

            If intBuildingType IsNot Nothing Then
                ' [Enum].GetName returns Nothing for a code the enum does not define. The Replace
                ' call would then throw.
                strTmp = "" & String.Format("""BuildingTypeString"" = ""{0}"" ", [Enum].GetName(GetType(DorvaBex.Specification.enumBuildingType), intBuildingType).Replace("_"c, " "c))
            End If

            ' The comma is added only when both columns are set, so the SET list stays valid with
            ' one or two assignments.
            If strTmp <> "" AndAlso intProjectType IsNot Nothing Then
                strTmp += ", "
            End If

            If intProjectType IsNot Nothing Then

                strTmp += "" & String.Format("""ProjectTypeString"" = ""{0}"" ", [Enum].GetName(GetType(DorvaBex.Specification.enumProjectType), intProjectType).Replace("_"c, " "c))
            End If

            strUpdateCmd = String.Format(strUpdateCmd, strTmp)
            Using objCmd As IDbCommand = ConnectionFactory.GetIDBCommand(m_objSpec.URL, strUpdateCmd, m_objConnection)

                objCmd.ExecuteNonQuery()

            End Using

        End If

    End Sub


End Class
