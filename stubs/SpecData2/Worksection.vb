' Part of the SpecData2 stand-in (see SpecData2.vb): worksections, clauses, guidance and
' revisions, read from and written to the specification file.

Imports System.Globalization
Imports System.IO

''' <summary>Status of a clause in a revision snapshot.</summary>
Public Enum RevisionStatus
    msRSAbsent = 0
    msRSIncluded = 1
    msRSDeleted = 2
End Enum

''' <summary>A worksection of a group: its clauses and revisions.</summary>
Public Class Worksection
    Implements IWorksection

    Friend Const STATUS_INCLUDED As String = "10"
    Friend Const STATUS_PENDING As String = "20"
    Friend Const STATUS_EXCLUDED As String = "30"

    Private m_objGroup As Group
    Private m_el As XmlElement
    Private m_colClauses As New KeyedList(Of Clause)(Function(c) c.ClauseNumber)
    Private m_objRevisions As Revisions

    Friend Sub New(ByVal objGroup As Group, ByVal el As XmlElement)
        m_objGroup = objGroup
        m_el = el
        For Each elClause As XmlElement In el.SelectNodes("Clause")
            m_colClauses.Add(New Clause(Me, elClause))
        Next
        m_objRevisions = New Revisions(Me)
    End Sub

    Friend ReadOnly Property Element As XmlElement
        Get
            Return m_el
        End Get
    End Property

    Public ReadOnly Property Group As Group
        Get
            Return m_objGroup
        End Get
    End Property

    ''' <summary>Group key and worksection key, e.g. "A10".</summary>
    Public ReadOnly Property Key As String
        Get
            Return m_objGroup.Key & WorksectionKey
        End Get
    End Property

    ''' <summary>The key within the group, e.g. "10".</summary>
    Public ReadOnly Property WorksectionKey As String
        Get
            Return Str(m_el, "Key")
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return Str(m_el, "Title")
        End Get
    End Property

    Public ReadOnly Property IsExcelTable As Boolean
        Get
            Return Flag(m_el, "IsExcelTable")
        End Get
    End Property

    Public ReadOnly Property FractionComplete As Double Implements IWorksection.FractionComplete
        Get
            Return Num(m_el, "FractionComplete")
        End Get
    End Property

    Public ReadOnly Property IsSignedOff As Boolean Implements IWorksection.IsSignedOff
        Get
            Return Flag(m_el, "SignedOff")
        End Get
    End Property

    Public ReadOnly Property IsCheckedOut As Boolean
        Get
            Return Flag(m_el, "CheckedOut")
        End Get
    End Property

    Public ReadOnly Property Clauses As KeyedList(Of Clause)
        Get
            Return m_colClauses
        End Get
    End Property

    Public ReadOnly Property Revisions As Revisions
        Get
            Return m_objRevisions
        End Get
    End Property

    Public ReadOnly Property LastRevisionCode As String
        Get
            Return m_objRevisions.LastRevisionCode
        End Get
    End Property

    ''' <summary>The worksection as stored in the file.</summary>
    Public ReadOnly Property XML As String
        Get
            Return m_el.OuterXml
        End Get
    End Property

    Public ReadOnly Property SectionXML As XmlDocument
        Get
            Dim xmlOut As New XmlDocument
            xmlOut.LoadXml(m_el.OuterXml)
            Return xmlOut
        End Get
    End Property

    Public Function CheckOut() As Boolean
        If IsCheckedOut Then Return False
        SetFlag(m_el, "CheckedOut", True)
        Return True
    End Function

    Public Function CheckIn() As Boolean
        SetFlag(m_el, "CheckedOut", False)
        Return True
    End Function

    Public Function SignOff() As Boolean
        SetFlag(m_el, "SignedOff", True)
        Return True
    End Function

    Public Function UnSignOff(Optional ByVal bAsk As Boolean = True) As Boolean
        SetFlag(m_el, "SignedOff", False)
        Return True
    End Function

    ''' <summary>Removes the worksection from its group.</summary>
    Public Function Delete() As Boolean
        m_el.ParentNode.RemoveChild(m_el)
        m_objGroup.Worksections.Remove(Me)
        Return True
    End Function

    Public Sub Unload()
    End Sub

    ''' <summary>Writes the whole specification back to its file.</summary>
    Public Sub Save()
        m_objGroup.Specification.Save()
    End Sub

    ''' <summary>Writes the clause table to strFile as tab-separated text (number, title,
    ''' body), the plain replacement for the engine's spreadsheet export.</summary>
    Public Function ExportAndShowExcelTable(ByVal strFile As String) As Boolean
        Dim sb As New System.Text.StringBuilder
        For Each objClause As Clause In m_colClauses
            sb.Append(objClause.ClauseNumber).Append(vbTab).Append(objClause.Title).Append(vbTab)
            sb.AppendLine(objClause.BodyText.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " "))
        Next
        File.WriteAllText(strFile, sb.ToString())
        Return True
    End Function

    ''' <summary>The print XML of the worksection: clauses of the chosen states, and of the
    ''' report type when one is given (see SpecData2.vb). Its SectionKey is Key, the one clause
    ''' bookmarks and the Viewer's clause nodes are both named by.</summary>
    Public Function GetPrintXML(ByVal bIncluded As Boolean, ByVal bPending As Boolean, ByVal bExcluded As Boolean, Optional ByVal enuReport As smReportType = smReportType.None) As String
        Dim xmlOut As New XmlDocument
        Dim elRoot As XmlElement = CType(xmlOut.AppendChild(xmlOut.CreateElement("Section")), XmlElement)
        elRoot.SetAttribute("GroupKey", m_objGroup.Key)
        elRoot.SetAttribute("SectionKey", Key)
        elRoot.SetAttribute("SectionTitle", Title)
        elRoot.AppendChild(xmlOut.ImportNode(m_objGroup.Specification.StyleSheet.Element, True))
        Dim elClauses As XmlElement = CType(elRoot.AppendChild(xmlOut.CreateElement("Clauses")), XmlElement)
        Dim nPointer As Integer = 0
        For Each objClause As Clause In m_colClauses
            nPointer += 1
            Dim strStatus As String = objClause.Status
            If (strStatus = STATUS_INCLUDED AndAlso bIncluded) OrElse (strStatus = STATUS_PENDING AndAlso bPending) _
               OrElse (strStatus = STATUS_EXCLUDED AndAlso bExcluded) Then
                If enuReport = smReportType.None OrElse objClause.InReport(enuReport) Then
                    Dim elClause As XmlElement = CType(elClauses.AppendChild(xmlOut.ImportNode(objClause.Element, True)), XmlElement)
                    ' Pointer: the clause's position in the worksection, unless the file gives one.
                    If Not elClause.HasAttribute("Pointer") Then elClause.SetAttribute("Pointer", nPointer.ToString())
                    For Each elGuidance As XmlNode In elClause.SelectNodes("Guidance")
                        elClause.RemoveChild(elGuidance)
                    Next
                End If
            End If
        Next
        Return xmlOut.OuterXml
    End Function

    ''' <summary>Stamps a revision: a snapshot of each clause's status against the last
    ''' revision's, including clauses that have ceased to exist.</summary>
    Public Function CreateRevision(ByVal strLabel As String, ByVal strCode As String) As Revision
        Dim xmlDoc As XmlDocument = m_el.OwnerDocument
        Dim elRev As XmlElement = xmlDoc.CreateElement("Revision")
        elRev.SetAttribute("Code", strCode)
        elRev.SetAttribute("Label", strLabel)
        elRev.SetAttribute("Title", strLabel)
        elRev.SetAttribute("DateTime", Date.Now.ToString("s", CultureInfo.InvariantCulture))
        Dim objLast As Revision = m_objRevisions.Item(m_objRevisions.Count)
        Dim colPrevious As New Dictionary(Of String, XmlElement)
        If Not objLast Is Nothing Then
            For Each el As XmlElement In objLast.Element.SelectNodes("Clause")
                colPrevious(el.GetAttribute("id")) = el
            Next
        End If
        For Each objClause As Clause In m_colClauses
            Dim elC As XmlElement = CType(elRev.AppendChild(xmlDoc.CreateElement("Clause")), XmlElement)
            Dim nPrevious As RevisionStatus = RevisionStatus.msRSAbsent
            If colPrevious.ContainsKey(objClause.ClauseNumber) Then
                nPrevious = CType(CInt(colPrevious(objClause.ClauseNumber).GetAttribute("status")), RevisionStatus)
                colPrevious.Remove(objClause.ClauseNumber)
            End If
            elC.SetAttribute("id", objClause.ClauseNumber)
            elC.SetAttribute("title", objClause.Title)
            elC.SetAttribute("previousStatus", CInt(nPrevious).ToString())
            elC.SetAttribute("status", CInt(If(objClause.Deleted, RevisionStatus.msRSDeleted, RevisionStatus.msRSIncluded)).ToString())
            elC.SetAttribute("userClause", If(objClause.IsUserClause, "True", "False"))
        Next
        For Each elGone As XmlElement In colPrevious.Values
            If elGone.GetAttribute("status") = CInt(RevisionStatus.msRSAbsent).ToString() Then Continue For
            Dim elC As XmlElement = CType(elRev.AppendChild(xmlDoc.ImportNode(elGone, False)), XmlElement)
            elC.SetAttribute("previousStatus", elGone.GetAttribute("status"))
            elC.SetAttribute("status", CInt(RevisionStatus.msRSAbsent).ToString())
        Next
        m_el.AppendChild(elRev)
        SetFlag(m_el, "Modified", False)
        Dim objRev As New Revision(elRev)
        m_objRevisions.Add(objRev)
        Return objRev
    End Function
End Class

''' <summary>A clause of a worksection.</summary>
Public Class Clause
    Private m_objWS As Worksection
    Private m_el As XmlElement
    Private m_colGuidance As New KeyedList(Of Guidance)(Function(g) g.Text)

    Friend Sub New(ByVal objWS As Worksection, ByVal el As XmlElement)
        m_objWS = objWS
        m_el = el
        For Each elG As XmlElement In el.SelectNodes("Guidance")
            m_colGuidance.Add(New Guidance(m_colGuidance, elG))
        Next
    End Sub

    Friend ReadOnly Property Element As XmlElement
        Get
            Return m_el
        End Get
    End Property

    Public ReadOnly Property ClauseNumber As String
        Get
            Return Str(m_el, "Number") & Str(m_el, "Suffix")
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return Str(m_el, "Title")
        End Get
    End Property

    Public ReadOnly Property HeadingOrder As Integer
        Get
            Return CInt(Num(m_el, "HeadingOrder"))
        End Get
    End Property

    Friend ReadOnly Property Status As String
        Get
            Return Str(m_el, "Status", Worksection.STATUS_INCLUDED)
        End Get
    End Property

    Friend ReadOnly Property IsUserClause As Boolean
        Get
            Return Flag(m_el, "UserClause")
        End Get
    End Property

    Friend ReadOnly Property BodyText As String
        Get
            Dim el As XmlNode = m_el.SelectSingleNode("ClauseBody")
            Return If(el Is Nothing, "", el.InnerText)
        End Get
    End Property

    Friend Function InReport(ByVal enuReport As smReportType) As Boolean
        For Each strName As String In Str(m_el, "Reports").Split(","c)
            Dim enuValue As smReportType
            If [Enum].TryParse(strName.Trim(), enuValue) AndAlso enuValue = enuReport Then Return True
        Next
        Return False
    End Function

    ''' <summary>An excluded clause.</summary>
    Public ReadOnly Property Deleted As Boolean
        Get
            Return Status = Worksection.STATUS_EXCLUDED
        End Get
    End Property

    Public ReadOnly Property Guidance As KeyedList(Of Guidance)
        Get
            Return m_colGuidance
        End Get
    End Property

    ''' <summary>Removes the clause from its worksection.</summary>
    Public Function Delete(Optional ByVal bAsk As Boolean = True) As Boolean
        m_el.ParentNode.RemoveChild(m_el)
        m_objWS.Clauses.Remove(Me)
        Return True
    End Function
End Class

''' <summary>A guidance note of a clause.</summary>
Public Class Guidance
    Private m_colOwner As KeyedList(Of Guidance)
    Private m_el As XmlElement

    Friend Sub New(ByVal colOwner As KeyedList(Of Guidance), ByVal el As XmlElement)
        m_colOwner = colOwner
        m_el = el
    End Sub

    Public ReadOnly Property Text As String
        Get
            Return m_el.InnerText
        End Get
    End Property

    Public ReadOnly Property User As String
        Get
            Return Str(m_el, "User")
        End Get
    End Property

    Public ReadOnly Property GuidanceType As smGuidanceType
        Get
            Return CType(CInt(Num(m_el, "Type")), smGuidanceType)
        End Get
    End Property

    Public ReadOnly Property CanDelete As Boolean
        Get
            Return Flag(m_el, "CanDelete", True)
        End Get
    End Property

    Public Sub Delete()
        m_el.ParentNode.RemoveChild(m_el)
        m_colOwner.Remove(Me)
    End Sub
End Class

''' <summary>The revisions of a worksection, oldest first.</summary>
Public Class Revisions
    Inherits KeyedList(Of Revision)

    Private m_objWS As Worksection

    Friend Sub New(ByVal objWS As Worksection)
        MyBase.New(Function(r) r.Code)
        m_objWS = objWS
        For Each el As XmlElement In objWS.Element.SelectNodes("Revision")
            Add(New Revision(el))
        Next
    End Sub

    ''' <summary>A new revision may be stamped: the worksection changed since its last
    ''' revision, or it has none yet.</summary>
    Public ReadOnly Property IsRevisionValid As Boolean
        Get
            Return Count = 0 OrElse Flag(m_objWS.Element, "Modified")
        End Get
    End Property

    Public ReadOnly Property LastRevisionCode As String
        Get
            If Count = 0 Then Return ""
            Return Item(Count).Code
        End Get
    End Property

    ''' <summary>The code after the last one: a number counts up, a letter moves on
    ''' ("A" to "B", "Z" to "ZA"), anything else gets "1" appended.</summary>
    Public ReadOnly Property NextRevisionCode As String
        Get
            Dim strLast As String = LastRevisionCode
            Dim n As Integer
            If strLast = "" Then Return "0"
            If Integer.TryParse(strLast, n) Then Return (n + 1).ToString()
            Dim chLast As Char = strLast(strLast.Length - 1)
            If Char.IsLetter(chLast) Then
                If Char.ToUpper(chLast) = "Z"c Then Return strLast & "A"
                Return strLast.Substring(0, strLast.Length - 1) & ChrW(AscW(chLast) + 1)
            End If
            Return strLast & "1"
        End Get
    End Property
End Class

''' <summary>One revision stamp of a worksection.</summary>
Public Class Revision
    Private m_el As XmlElement

    Friend Sub New(ByVal el As XmlElement)
        m_el = el
    End Sub

    Friend ReadOnly Property Element As XmlElement
        Get
            Return m_el
        End Get
    End Property

    Public ReadOnly Property Code As String
        Get
            Return Str(m_el, "Code")
        End Get
    End Property

    Public ReadOnly Property Label As String
        Get
            Return Str(m_el, "Label")
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return Str(m_el, "Title")
        End Get
    End Property

    Public ReadOnly Property DateTime As Date
        Get
            Dim d As Date
            Date.TryParse(Str(m_el, "DateTime"), CultureInfo.InvariantCulture, DateTimeStyles.None, d)
            Return d
        End Get
    End Property

    ''' <summary>&lt;Revision&gt;&lt;Clause id title previousStatus status userClause/&gt;...</summary>
    Public ReadOnly Property XML As String
        Get
            Return m_el.OuterXml
        End Get
    End Property
End Class
