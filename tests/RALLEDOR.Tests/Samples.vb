Imports System.IO
Imports System.IO.Compression
Imports OpenMcdf
Imports SchedData

''' <summary>
''' The files the Viewer opens: a specification (the SpecData2 XML file), a schedule and a prelims
''' file written through SchedData's clsFileAccessor, a zip and a job data file; and a driver
''' for the modal windows the Viewer opens.
''' </summary>
Friend Module Samples

    ''' <summary>
    ''' Each test run gets its own folder under the temp path. The GUID in "N" format has no
    ''' hyphens. Every Make function writes inside this folder.
    ''' </summary>
    Friend ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "rd" & Guid.NewGuid().ToString("N"))

    Friend Function NewPath(ByVal strName As String) As String
        ' CreateDirectory does nothing if the folder already exists, so every call can make sure
        ' it is there.
        Directory.CreateDirectory(Dir)
        ' The first six characters of a new GUID are put before the name, so repeated names such
        ' as ".spec" do not collide.
        Return Path.Combine(Dir, Guid.NewGuid().ToString("N").Substring(0, 6) & strName)
    End Function

    Friend Function MakeSpec() As String
        Dim strFile As String = NewPath(".spec")
        Dim strClauses As String = ""
        ' Sixty clauses are built, numbered 101 to 160. The first has Status 10 and the rest
        ' Status 20, which the viewer tests tie to two different clause images. This many clauses
        ' makes the worksection preview run to more than one page.
        For i As Integer = 1 To 60
            strClauses &= String.Format("<Clause Number='{0}' Suffix='' Title='Clause {0}' HeadingOrder='1' Status='{1}'>" &
                "<ClauseBody><Fragment><Text>Text of clause {0}.</Text></Fragment></ClauseBody></Clause>", 100 + i, If(i = 1, 10, 20))
        Next
        ' Group A's worksection 10 is half complete and holds the clauses. Group F's worksection
        ' 10 is signed off, fully complete and empty. The footer fields give the page number, page
        ' count and section code.
        File.WriteAllText(strFile,
            "<Specification Title='Office refurbishment' CoverSheet='1'>" &
            "<StyleSheet CashColumnCount='0' CashColumnWidth='1440'/>" &
            "<PageLayout TopMargin='1440' BottomMargin='1440' LeftMargin='1440' RightMargin='1440' Indent='720' FooterLeft='[!PageXofY] [!SectionCode]'/>" &
            "<Group Key='A' Title='Preliminaries'><Worksection Key='10' Title='Project particulars' FractionComplete='0.5'>" &
            strClauses & "</Worksection></Group>" &
            "<Group Key='F' Title='Masonry'><Worksection Key='10' Title='Brick walling' SignedOff='1' FractionComplete='1'/></Group>" &
            "</Specification>")
        Return strFile
    End Function

    Friend Function NewStorage(ByVal strExt As String) As String
        Dim strFile As String = NewPath(strExt)
        ' An empty version 3 compound file is created and closed at once, so clsFileAccessor can
        ' open it and add storages.
        RootStorage.Create(strFile, OpenMcdf.Version.V3, StorageModeFlags.None).Dispose()
        Return strFile
    End Function

    Friend Function MakeSchedule() As String
        Dim strFile As String = NewStorage(".sdl")
        Using fa As New clsFileAccessor(strFile)
            ' Storages are created parent before child, each under the path of the one above it:
            ' root "", then Schedules, then default, then ConstructionStore. CleanUp follows every
            ' call.
            fa.StoreCreate("", "Schedules") : fa.CleanUp()
            fa.StoreCreate("Schedules", "default") : fa.CleanUp()
            fa.StoreCreate("Schedules/default", "ConstructionStore") : fa.CleanUp()
            ' The outline names heading H10 holding construction C1. The content of C1 is saved as
            ' a stream of the same name inside ConstructionStore.
            fa.StreamSave("Schedules/default", "SchedulePropertiesXml",
                "<Root><Outline><Heading ID='H10' Title='Groundworks' Code='10'>" &
                "<Construction ID='C1' Title='Walls' Number='1'/></Heading></Outline></Root>") : fa.CleanUp()
            fa.StreamSave("Schedules/default/ConstructionStore", "C1",
                "<Construction><WorkItem ID='W1' Trade='Bricklayer' Title='Lay bricks'><Property ID='P1' Name='Colour' Value='Red'/></WorkItem></Construction>") : fa.CleanUp()
        End Using
        Return strFile
    End Function

    Friend Function MakePrelims() As String
        Dim strFile As String = NewStorage(".plm")
        Using fa As New clsFileAccessor(strFile)
            fa.StoreCreate("", "Prelims") : fa.CleanUp()
            ' The summaryStream holds the contract name and the section and clause titles. The
            ' default stream adds the clause content with its text fragment.
            fa.StreamSave("Prelims", "summaryStream",
                "<Prelims contract='Office contract'><SectionHeading key='A10' title='Project particulars'>" &
                "<Clause key='c1' title='Site address'/></SectionHeading></Prelims>") : fa.CleanUp()
            fa.StreamSave("Prelims", "default",
                "<Prelims><SectionHeading key='A10' title='Project particulars'>" &
                "<Clause key='c1' title='Site address'><Frag type='T' value='1 High Street'/></Clause></SectionHeading></Prelims>") : fa.CleanUp()
        End Using
        Return strFile
    End Function

    Friend Function MakeZip() As String
        Dim strFile As String = NewPath(".zip")
        ' The zip has one entry, Office.spec, which holds the text of a newly made specification.
        Using zip As ZipArchive = ZipFile.Open(strFile, ZipArchiveMode.Create)
            Using w As New StreamWriter(zip.CreateEntry("Office.spec").Open())
                w.Write(File.ReadAllText(MakeSpec()))
            End Using
        End Using
        Return strFile
    End Function

    Friend Function MakeJobData() As String
        ' With an empty name, NewPath returns just the six-character prefix. This becomes a new
        ' folder, so the file can be named exactly JobData.xml.
        Dim strDir As String = NewPath("")
        Directory.CreateDirectory(strDir)
        Dim strFile As String = Path.Combine(strDir, "JobData.xml")
        File.WriteAllText(strFile, "<JobData ProjectID='P42'><JobDetails Name='Office'/>" &
            "<TeamList><Member Name='Ann' Role='Architect'/></TeamList><SubContracts/><SecComp/><Forms/></JobData>")
        Return strFile
    End Function

    ''' <summary>Pumps messages until the condition holds or 30 seconds pass.</summary>
    Friend Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        ' Unlike FormDriver.WaitFor, this waits up to 30 seconds and returns False when the time
        ' runs out, without checking the condition again.
        Dim started As DateTime = DateTime.Now
        While Not condition()
            If (DateTime.Now - started).TotalSeconds > 30 Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>
    ''' Runs body while a timer closes every other form that is shown, recording its type name, so
    ''' no modal window can hold a test.
    ''' </summary>
    Friend Function ShownForms(ByVal body As Action, ByVal keep As Form) As List(Of String)
        Dim names As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick,
            Sub()
                ' OpenForms is copied to a list first, because closing a form changes the
                ' collection while it is being walked. Every visible form other than keep is
                ' closed on each tick.
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f IsNot keep AndAlso f.Visible Then
                        ' If a form has a private msgbox_text field, its value is added after the
                        ' type name, as "Name: text". Otherwise only the type name is recorded.
                        Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        names.Add(f.GetType().Name & If(fld Is Nothing, "", ": " & CStr(fld.GetValue(f))))
                        f.Close()
                    End If
                Next
            End Sub
        t.Start()
        Try
            body()
        Finally
            ' The timer is stopped before it is disposed, so no tick runs after the body has
            ' returned.
            t.Stop()
            t.Dispose()
        End Try
        Return names
    End Function

    Friend Function Member(ByVal obj As Object, ByVal strName As String) As Object
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        ' A property is tried first, then a field. If neither exists, GetField returns Nothing and
        ' the call fails with a NullReferenceException.
        Dim p = obj.GetType().GetProperty(strName, flags)
        If p IsNot Nothing Then Return p.GetValue(obj, Nothing)
        Return obj.GetType().GetField(strName, flags).GetValue(obj)
    End Function

End Module
