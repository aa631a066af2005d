Imports System.IO
Imports System.Xml
Imports SchedData
Imports Xunit

''' <summary>
''' Tests of clsScheduleDocument, its RefSpec sections and its print style sheets, mostly on
''' temporary schedules from MakeSchedule. Each test deletes the files it created.
''' </summary>
Public Class ScheduleDocumentTests

    ''' <summary>
    ''' This outline is handed straight to the document. It has one heading with a construction
    ''' whose work item is inline, and a specification with one auto section (F10, with two
    ''' subsections) and one extra section (A01).
    ''' </summary>
    Private Shared Function RawSchedule() As XmlDocument
        Dim xml As New XmlDocument
        xml.LoadXml("<Outline>" &
            "<Heading ID='R1' Title='Masonry' Code='F'><Construction ID='K1' Title='Walls' Number='1'>" &
            "<WorkItem ID='W1' Trade='Mason' Title='Build'/></Construction></Heading>" &
            "<RefSpecRoot><Specification>" &
            "<AutoSections><Section Number='F10' Title='Brick walling'>" &
            "<SubSection Title='Types'><Clause ID='110'>Facing brick</Clause><Clause ID='120'>Common brick</Clause></SubSection>" &
            "<SubSection Title='Workmanship'><Clause ID='510'>Laying</Clause></SubSection></Section></AutoSections>" &
            "<ExtraSections><Section Number='A01' Title='Extra'/></ExtraSections>" &
            "</Specification></RefSpecRoot></Outline>")
        Return xml
    End Function

    <Fact>
    Public Sub OpenSchedule_ReadsOutlineConstructionsAndTrades_AndAddsPrintSettings()
        Dim strFile As String = MakeSchedule(True)
        Using doc As New clsScheduleDocument(strFile)
            ' There are two top-level headings, H10 and H20; passing True also counts the nested
            ' H11, giving 3.
            Assert.Equal(2, doc.GetTotalNumberOfHeadings())
            Assert.Equal(3, doc.GetTotalNumberOfHeadings(True))
            ' Trades are listed once each. Plumber leads, as in C3, the first construction in the
            ' outline's document order, and not as in C1, the first in the construction store.
            Assert.Equal(New String() {"Plumber", "Bricklayer"}, doc.Trades.ToArray())
            Dim ground As SDHeading = doc.GetSelectedSections(New List(Of String) From {"H10"})(0)
            Dim cons = ground.GetConstructions(True)
            ' True brings in C2 from the nested H11. C1 is expected first even though C2 precedes
            ' it in the outline XML.
            Assert.Equal(New String() {"C1", "C2"}, cons.Select(Function(c) c.ID).ToArray())
            Assert.Equal("Lay bricks", cons(0).WorkItems(0).Title)
            ' The file was written without print settings, yet both named sheets are available
            ' after opening.
            Assert.NotNull(doc.GetNamedPrintStyleSheet("ScheduleOfWork").GetSelectedStyle("Cash Column"))
            Assert.NotNull(doc.GetNamedPrintStyleSheet("RefSpec").GetSelectedStyle("Title"))
        End Using
        ' With False the work items are not read, so C3 is present but its WorkItems list is
        ' empty.
        Using doc As New clsScheduleDocument(strFile, False)
            Assert.Empty(doc.GetHeadings().Single(Function(h) h.ID = "H20").GetConstructions()(0).WorkItems)
        End Using
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub BuildFromXml_AndReload()
        Dim strFile As String = MakeSchedule(False)
        ' The file has only the empty default storage, so the outline, trades and specification
        ' all come from the XML given.
        Dim doc As New clsScheduleDocument(strFile, RawSchedule())
        Assert.Equal("Masonry", doc.GetHeadings().Single().Title)
        Assert.Equal(New String() {"Mason"}, doc.Trades.ToArray())
        ' The extra section A01 is expected ahead of the auto section F10.
        Assert.Equal(New String() {"A01", "F10"}, doc.RefSpec.AllSections.Select(Function(s) s.SectionKey).ToArray())

        Dim other As New XmlDocument
        other.LoadXml("<Outline><Heading ID='Z' Title='Roofing' Code='H'/><RefSpecRoot><Specification/></RefSpecRoot></Outline>")
        ' Reload replaces everything: the old heading, its trade and both spec sections are gone
        ' afterwards.
        doc.Reload(other)
        Assert.Equal("Roofing", doc.GetHeadings().Single().Title)
        Assert.Empty(doc.Trades)
        Assert.Empty(doc.RefSpec.AllSections)
        ' The document is disposed explicitly rather than by Using, before the file is deleted.
        doc.Dispose()
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub Query_SelectedSectionsAndSectionsByTrade()
        Dim strFile As String = MakeSchedule(True)
        Using doc As New clsScheduleDocument(strFile)
            ' The unknown key is ignored, and the result is ordered by number, 10 then 20, not by
            ' the order of the request.
            Dim sel = doc.GetSelectedSections(New List(Of String) From {"H20", "nope", "H10"})
            Assert.Equal(New String() {"10", "20"}, sel.Select(Function(h) h.Number).ToArray())

            ' H10 qualifies only through H11's C2, and H20 through C3; both are plumbers' items.
            Dim plumber = doc.GetReleventSectionsByTrade("Plumber")
            Assert.Equal(New String() {"10", "20"}, plumber.Select(Function(h) h.Number).ToArray())
            ' H10 stays only as the parent of Drains; unsuppressed it keeps its own constructions.
            Assert.Single(plumber(0).GetConstructions())
            ' When suppressed, H10 keeps none of its own constructions, and C3 keeps only the
            ' plumber's W3 and drops the bricklayer's W4.
            Dim suppressed = doc.GetReleventSectionsByTrade("Plumber", True)
            Assert.Empty(suppressed(0).GetConstructions())
            Assert.Equal(New String() {"W3"}, suppressed(1).GetConstructions()(0).WorkItems.Select(Function(w) w.ID).ToArray())
            ' A trade that no item has yields an empty list rather than an error.
            Assert.Empty(doc.GetReleventSectionsByTrade("Glazier"))
        End Using
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub RefSpecSections_SubSectionsAndClauses()
        Dim strFile As String = MakeSchedule(False)
        Using doc As New clsScheduleDocument(strFile, RawSchedule())
            Dim sect As clsRefSpecSectionLite = doc.RefSpec.GetSelectedSections(New List(Of String) From {"F10"}).Single()
            Assert.Equal(New String() {"Types", "Workmanship"}, sect.ListOfSubSectionTitles.ToArray())
            ' As with prelims clauses, the sheet is set before a subsection fragment is fetched
            ' and then appears inside that fragment.
            sect.SetStyleSheetElement(doc.GetNamedPrintStyleSheet("RefSpec").RetrieveStyleSheet().DocumentElement)
            Dim frag = sect.GetNamedSubSection("Workmanship")
            Assert.NotNull(frag.SelectSingleNode("/Fragment/StyleSheet/TitleStyle"))
            Assert.Equal("Laying", frag.SelectSingleNode("/Fragment/SubSection/Clause").InnerText)
            ' Types holds clauses 110 and 120.
            Assert.Equal(2, sect.GetListClauseXML("Types").Count)
        End Using
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub RefSpecSubSection_TitledWithAnApostrophe()
        Dim raw As XmlDocument = RawSchedule()
        ' The subsection title gets an apostrophe, so lookups by name must handle a single quote.
        DirectCast(raw.SelectSingleNode("//SubSection[@Title='Workmanship']"), XmlElement).SetAttribute("Title", "Contractor's work")
        Dim strFile As String = MakeSchedule(False)
        Using doc As New clsScheduleDocument(strFile, raw)
            Dim sect As clsRefSpecSectionLite = doc.RefSpec.GetSelectedSections(New List(Of String) From {"F10"}).Single()
            Assert.Equal("Laying", sect.GetNamedSubSection("Contractor's work").SelectSingleNode("/Fragment/SubSection/Clause").InnerText)
            Assert.Single(sect.GetListClauseXML("Contractor's work"))
        End Using
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub TradeLimitedCopy_KeepsGuidanceIdRefSpecIdAndExtraValues()
        Dim xml As New XmlDocument
        ' The copy is taken for Mason, the trade of the only item, so nothing is filtered out; the
        ' check is that the extra attributes survive the copy.
        xml.LoadXml("<Construction ID='K1' Title='Walls' Number='1' GuID='G1'>" &
            "<WorkItem ID='W1' Trade='Mason' Title='Build' RefSpecID='F10'>" &
            "<Property ID='P1' Name='Colour' Value='Red'><AddPropertyValue Value='Buff'/></Property></WorkItem></Construction>")
        Dim copy As SDConstruction = New SDConstruction(xml.DocumentElement).GetTradeLimitedCopy("Mason")
        Assert.Equal("G1", copy.GuidanceID)
        Assert.Equal("F10", copy.WorkItems(0).RefSpecID)
        ' Only the added value Buff is listed; the property's own Value, Red, is not part of
        ' PropValues.
        Assert.Equal(New String() {"Buff"}, copy.WorkItems(0).Props(0).PropValues.ToArray())
    End Sub

    <Fact>
    Public Sub TextExport_OfHeadingsTradesAndRefSpec()
        Dim strFile As String = MakeSchedule(True)
        Using doc As New clsScheduleDocument(strFile)
            Dim all = doc.GetSectionsForTextExport()
            ' An export without keys holds the two top-level headings; the nested H11 is not
            ' counted at this level.
            Assert.Equal(2, all.SelectNodes("/TextExport/Heading").Count)
            Dim one = doc.GetSectionsForTextExport(New List(Of String) From {"H20"})
            ' A key list limits the export to H20, whose construction C3 is titled Pipes.
            Assert.Equal("Pipes", one.SelectSingleNode("/TextExport/Heading[@Code='20']/Construction/@Title").Value)
            Dim byTrade = doc.GetSectionsForTextExportByTrade("Bricklayer")
            ' WI has no Trade yet is kept along with the bricklayer's W1 and W4, while the
            ' plumbers' W2 and W3 are dropped. W1 comes before W4, as H10 comes before H20.
            Assert.Equal(New String() {"W1", "WI", "W4"},
                         byTrade.SelectNodes("//WorkItem").Cast(Of XmlElement)().Select(Function(e) e.GetAttribute("ID")).ToArray())
        End Using
        Using doc As New clsScheduleDocument(strFile, RawSchedule())
            ' The RefSpec export uses this second open, which reads the raw specification, since
            ' the sample file holds none.
            Dim spec = doc.RefSpec.GetSectionsForTextExport(New List(Of String) From {"F10"})
            Assert.Equal("Brick walling", spec.SelectSingleNode("/TextExport/Section/@Title").Value)
            ' With no keys, both A01 and F10 are exported.
            Assert.Equal(2, doc.RefSpec.GetSectionsForTextExport().SelectNodes("/TextExport/Section").Count)
        End Using
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub PrintStyleSheets_ReplaceInMemory_SaveToFile_AndClone()
        Dim strFile As String = MakeSchedule(True)
        Using doc As New clsScheduleDocument(strFile)
            Dim sheet As clsPrintStyleSheet = doc.GetNamedPrintStyleSheet("ScheduleOfWork")
            ' The clone is independent: changes to its header and to the Title style's extra
            ' option leave the original sheet's values empty.
            Dim copy As clsPrintStyleSheet = DirectCast(sheet.Clone(), clsPrintStyleSheet)
            copy.HeaderLeft = "Project X"
            copy.GetSelectedStyle("Title").SetExtraOptions("TitleText", "Schedule of work")
            Assert.Equal("", sheet.HeaderLeft)
            Assert.Equal("", sheet.GetSelectedStyle("Title").GetExtraOption("TitleText"))

            ' SavePrintSettings puts this very object in place of the named sheet in memory; the
            ' file is written only by SavePrintSettingsToFile.
            doc.SavePrintSettings(copy)
            Assert.Same(copy, doc.GetNamedPrintStyleSheet("ScheduleOfWork"))
            doc.SavePrintSettingsToFile()
        End Using
        Using doc As New clsScheduleDocument(strFile)
            Dim sheet As clsPrintStyleSheet = doc.GetNamedPrintStyleSheet("ScheduleOfWork")
            Assert.Equal("Project X", sheet.HeaderLeft)
            Assert.Equal("Schedule of work", sheet.GetSelectedStyle("Title").GetExtraOption("TitleText"))
            ' Only ScheduleOfWork was changed, so RefSpec reopens with its empty header.
            Assert.Equal("", doc.GetNamedPrintStyleSheet("RefSpec").HeaderLeft)
        End Using
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub PrintStyleSheets_ComeFromTheUsersOfficeSettingsWhenSet()
        Dim strUser As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Dim master As New XmlDocument
        Dim strFile As String = MakeSchedule(True)
        Using doc As New clsScheduleDocument(strFile)
            ' The sheets of a normally opened schedule serve as the master from which the office
            ' file is cut.
            master = doc.GetPrintStyleSheets()
        End Using
        ' The user's file holds only a changed ScheduleOfWork sheet; RefSpec comes from the master.
        Dim sow As XmlElement = DirectCast(master.SelectSingleNode("//StyleSheet[@id='ScheduleOfWork']"), XmlElement)
        sow.SelectSingleNode("DocumentSettings/Headers/Left").InnerText = "Office header"
        File.WriteAllText(strUser, "<PrintSettings>" & sow.OuterXml & "</PrintSettings>")
        ' The current user's OfficePrintSettings value is pointed at the office file before a new
        ' schedule is made and opened.
        Dim key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\QUAVABEX Ltd.\QUAVOVEXScheduler\UserSettings")
        key.SetValue("OfficePrintSettings", strUser)
        Try
            ' This fresh schedule has no sheets of its own. On opening, ScheduleOfWork is expected
            ' from the office file and RefSpec, which is absent there, from the master.
            Dim strNew As String = MakeSchedule(True)
            Using doc As New clsScheduleDocument(strNew)
                Assert.Equal("Office header", doc.GetNamedPrintStyleSheet("ScheduleOfWork").HeaderLeft)
                Assert.NotNull(doc.GetNamedPrintStyleSheet("RefSpec").GetSelectedStyle("Title"))
            End Using
            File.Delete(strNew)
        Finally
            ' This runs even when an assertion fails, so the registry value and the files do not
            ' outlast the test.
            key.DeleteValue("OfficePrintSettings")
            File.Delete(strUser)
            File.Delete(strFile)
        End Try
    End Sub

    <Fact>
    Public Sub PrintStyleSheets_AnOlderSheetGetsTheMasterStylesItLacks()
        Dim strFile As String = MakeSchedule(True)
        Dim master As XmlDocument
        Using doc As New clsScheduleDocument(strFile)
            master = doc.GetPrintStyleSheets()
        End Using
        Using fa As New clsFileAccessor(strFile)
            For Each strId As String In {"ScheduleOfWork", "RefSpec"}
                Dim sheet As XmlElement = DirectCast(master.SelectSingleNode("//StyleSheet[@id='" & strId & "']"), XmlElement)
                ' Each sheet is downgraded to 1.0.8 and stripped of its Title style, then written
                ' as the stream named by its id.
                sheet.SetAttribute("version", "1.0.8")
                sheet.SelectSingleNode("Styles").RemoveChild(sheet.SelectSingleNode("Styles/StyleElement[@id='Title']"))
                fa.StreamSave("Schedules/default/PrintSettings", strId, sheet.OuterXml)
                fa.CleanUp()
            Next
        End Using
        ' Reopening must bring Title back into both older sheets.
        Using doc As New clsScheduleDocument(strFile)
            Assert.NotNull(doc.GetNamedPrintStyleSheet("ScheduleOfWork").GetSelectedStyle("Title"))
            Assert.NotNull(doc.GetNamedPrintStyleSheet("RefSpec").GetSelectedStyle("Title"))
        End Using
        File.Delete(strFile)
    End Sub

End Class
