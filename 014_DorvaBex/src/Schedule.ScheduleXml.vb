Partial Public Class Schedule

    ''' <summary>
    ''' The schedule table of the clauses linked to this schedule, built from their clause XML.
    ''' </summary>
    Public Function GetScheduleXML() As XDocument
        Dim lstEntities As List(Of Entity) = Me.GetScheduleLinks().Select(Function(l) l.EntityLink).ToList()
        Dim objEntitiesElement As New XElement("Ents", lstEntities.Select(Function(e) e.GetXML()))
        Return New XDocument(GetScheduleTableXML(lstEntities, objEntitiesElement))
    End Function

End Class
