' Parses an underscore-separated keyword id into a section (the first three parts), a clause, and
' up to three keyword levels, and rebuilds the id string from them. The level is the part count
' minus four, and it decides which level fields ToString, GetParentID and GetKeywordIDSimple read.
' The mutating methods copy segments from a new parent id into this one to re-home a keyword. They
' may raise or lower the level as they do so. CalculateMovementType compares a moved id with this
' one to classify the change.
Namespace KeywordChanges
    'some sort of object to hide the strange complexities here
    <Obsolete("This needs refactoring for 1.5 - calls deprecated functionality", True)>
Public Class NBSID
    Public Property KeywordLevel As Integer
        Get
            Return m_intKeywordLevel
        End Get
        Private Set(value As Integer)
            m_intKeywordLevel = value
        End Set
    End Property
    Public Sub New(strFullQuavovexId As String)
        ' Empty parts are dropped, so doubled underscores add no segment. At least five parts are
        ' needed, because index 4 is read unconditionally. Example: "A_B_C_D_E_F" has 6 parts,
        ' giving level 2, section "A_B_C", clause "D", first "E" and second "F".
        Dim lstComponents As String() = strFullQuavovexId.Split("_".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
        'get the level and break down into the components - final level is technically optional even though we want it :)
        KeywordLevel = lstComponents.Length - 4
        m_strSection = String.Concat(lstComponents(0), "_", lstComponents(1), "_", lstComponents(2))
        m_strClause = lstComponents(3)
        m_strFirstLevel = lstComponents(4)
        If KeywordLevel > 1 Then
            m_strSecondLevel = lstComponents(5)
            If KeywordLevel > 2 Then
                m_strThirdLevel = lstComponents(6)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares the rebuilt strings, so parts beyond the seventh and extra underscores in the
    ''' source do not affect equality.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim blnRet As Boolean = False
        If obj IsNot Nothing AndAlso TypeOf obj Is NBSID Then
            Dim objXmlID As NBSID = CType(obj, NBSID)
            blnRet = (Me.ToString() = objXmlID.ToString())
        End If
        Return blnRet
    End Function

    ''' <summary>
    ''' The left operand must not be Nothing, since Equals is called on it.
    ''' </summary>
    Public Shared Operator =(id1 As NBSID, id2 As NBSID) As Boolean
        Return id1.Equals(id2)
    End Operator

    Public Shared Operator <>(id1 As NBSID, id2 As NBSID) As Boolean
        Return Not id1.Equals(id2)
    End Operator

    ''' <summary>
    ''' Segments above KeywordLevel are left out even if their fields still hold values from an
    ''' earlier level.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strDeserial As String
        strDeserial = String.Concat(m_strSection, "_", m_strClause, "_", m_strFirstLevel)
        If KeywordLevel > 1 Then
            strDeserial &= String.Concat("_", m_strSecondLevel)
            If KeywordLevel > 2 Then
                strDeserial &= String.Concat("_", m_strThirdLevel)
            End If
        End If
        Return strDeserial
    End Function

    ''' <summary>
    ''' Gives the segment one level above this keyword's own, or an empty string for level 1.
    ''' </summary>
    Public Function GetParentID() As String
        Dim strParent As String = ""
        If KeywordLevel = 2 Then
            strParent = m_strFirstLevel
        ElseIf KeywordLevel = 3 Then
            strParent = m_strSecondLevel
        End If
        Return strParent
    End Function

    ''' <summary>
    ''' Gives this keyword's own segment at its level, or an empty string when the level is outside
    ''' 1 to 3.
    ''' </summary>
    Public Function GetKeywordIDSimple() As String
        Dim strRet As String = String.Empty
        Select Case KeywordLevel
            Case 1
                strRet = m_strFirstLevel
            Case 2
                strRet = m_strSecondLevel
            Case 3
                strRet = m_strThirdLevel
        End Select
        Return strRet
    End Function

    Public Function GetFullClauseNotation() As String
        Return String.Concat(m_strSection, "_", m_strClause)
    End Function

    ''' <summary>
    ''' Only a level-3 id shifts its third segment into second and takes intNewLevel. Example:
    ''' "S_C_X_Y_Z" under level-1 parent "P" at level 2 becomes "S_C_P_Z".
    ''' </summary>
    Public Sub SetNewParentAtLevel(quavovexIdNewParent As NBSID, intNewLevel As Integer)
        'set the new level as appropriate - if we are at the third (or greater?) level, move everything up a level too
        If KeywordLevel = 3 Then
            m_strSecondLevel = m_strThirdLevel
            KeywordLevel = intNewLevel
        End If
        ChangeHigherKeyword(quavovexIdNewParent)
    End Sub

    ''' <summary>
    ''' The appended "_" stops "E" matching "E2". Any greater level counts, so grandchildren qualify
    ''' as well.
    ''' </summary>
    Public Function IsChildOf(other As NBSID) As Boolean
        Dim blnRet As Boolean = False
        If (KeywordLevel > other.KeywordLevel) Then
            If Me.ToString().StartsWith(other.ToString() & "_") Then blnRet = True
        End If
        Return blnRet
    End Function

    ''' <summary>
    ''' A level-2 parent turns a level-2 keyword into level 3. Example: "S_C_E_F" under parent
    ''' "S_C_G_H" becomes "S_C_G_H_F". A parent of any other level changes nothing.
    ''' </summary>
    Public Sub ChangeHigherKeyword(idRevisedParent As NBSID)
        'this will happen only when a keyword id is changed from ReparentKeyword as opposed to what the client is doing
        If idRevisedParent.KeywordLevel = 3 Then
            Throw New KeywordUpdateException("Attempted to modify a keyword as a child of a third level keyword.")
        End If
        Select Case idRevisedParent.KeywordLevel
            Case 1
                m_strFirstLevel = idRevisedParent.GetKeywordIDSimple()
            Case 2
                If KeywordLevel = 2 Then
                    m_strThirdLevel = m_strSecondLevel
                    KeywordLevel = 3
                End If
                m_strFirstLevel = idRevisedParent.GetParentID()
                m_strSecondLevel = idRevisedParent.GetKeywordIDSimple()
        End Select
    End Sub

    Public Sub ChangeGrandParentKeyword(idRevisedParent As NBSID)
        If Me.KeywordLevel <> 3 Then
            Throw New KeywordUpdateException(
                "Attempted to change the grandparent ID of a " & If(Me.KeywordLevel = 1, "first", "second") &
                " level keyword."
            )
        End If
        ' The first segment is taken from the parent of the revised id, not from its own segment.
        m_strFirstLevel = idRevisedParent.GetParentID()
    End Sub

    ''' <summary>
    ''' Checks run in order, starting with equality. A moved id one or two levels lower means a
    ''' promotion, and one or two levels higher means a demotion. At the same level, the same own
    ''' segment and same parent mean the grandparent changed. Level gaps above two yield the enum's
    ''' zero value.
    ''' </summary>
    Public Function CalculateMovementType(idMoved As NBSID) As MoveType
        If idMoved = Me Then
            Return MoveType.SORT_ORDER_CHANGED
        ElseIf idMoved.KeywordLevel = KeywordLevel - 1 Then
            Return MoveType.PROMOTE_ONE
        ElseIf idMoved.KeywordLevel = KeywordLevel - 2 Then
            Return MoveType.PROMOTE_TWO
        ElseIf idMoved.KeywordLevel = KeywordLevel + 1 Then
            Return MoveType.DEMOTE_ONE
        ElseIf idMoved.KeywordLevel = KeywordLevel + 2 Then
            Return MoveType.DEMOTE_TWO
        ElseIf idMoved.KeywordLevel = KeywordLevel Then
            If idMoved.GetKeywordIDSimple() = GetKeywordIDSimple() Then
                If idMoved.GetParentID() = GetParentID() Then
                    Return MoveType.GRANDPARENT_CHANGED
                Else
                    Return MoveType.PARENT_CHANGED
                End If
            End If
            Return MoveType.KEYWORD_CHANGED
        End If
        Return Nothing
    End Function

    Private m_intKeywordLevel As Integer

    ''' <summary>
    ''' Holds the first three parts already joined with underscores.
    ''' </summary>
    Private m_strSection As String
    Private m_strClause As String
    Private m_strFirstLevel As String
    Private m_strSecondLevel As String
    Private m_strThirdLevel As String
End Class
End Namespace
