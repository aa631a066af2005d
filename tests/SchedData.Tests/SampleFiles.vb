Imports System.IO
Imports OpenMcdf
Imports SchedData

''' <summary>
''' Makes schedule and prelims files: an empty compound file, then the storages and streams
''' written through SchedData's own clsFileAccessor.
''' </summary>
Friend Module SampleFiles

    ''' <summary>
    ''' Headings are stored out of code order, with H20 before H10, and H10 holds the nested H11
    ''' (with C2) ahead of its own C1. This lets tests check sorting and nesting.
    ''' </summary>
    Friend Const OUTLINE As String =
        "<Root><Outline>" &
        "<Heading ID='H20' Title='Plumbing' Code='20'><Construction ID='C3' Title='Pipes' Number='3'/></Heading>" &
        "<Heading ID='H10' Title='Groundworks' Code='10'>" &
        "<Heading ID='H11' Title='Drains' Code='10.1'><Construction ID='C2' Title='Gullies' Number='2'/></Heading>" &
        "<Construction ID='C1' Title='Walls' Number='1'/></Heading>" &
        "</Outline></Root>"

    ''' <summary>
    ''' Each entry becomes a stream named by its key inside ConstructionStore. WI has no Trade, and
    ''' C3 mixes a plumber's item with a bricklayer's, which the trade filters rely on.
    ''' </summary>
    Friend ReadOnly CONSTRUCTIONS As New Dictionary(Of String, String) From {
        {"C1", "<Construction><WorkItem ID='W1' Trade='Bricklayer' Title='Lay bricks'><Property ID='P1' Name='Colour' Value='Red'/></WorkItem><WorkItem ID='WI' Title='Not relevant'/></Construction>"},
        {"C2", "<Construction><WorkItem ID='W2' Trade='Plumber' Title='Fit gully'/></Construction>"},
        {"C3", "<Construction><WorkItem ID='W3' Trade='Plumber' Title='Run pipes'/><WorkItem ID='W4' Trade='Bricklayer' Title='Box in'/></Construction>"}}

    Friend Function NewFile(ByVal strExt As String) As String
        ' A GUID in the name gives every call its own file.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "sd" & Guid.NewGuid().ToString("N") & strExt)
        ' The compound file is created empty and disposed at once, which releases it before
        ' clsFileAccessor opens the same path.
        RootStorage.Create(strFile, OpenMcdf.Version.V3, StorageModeFlags.None).Dispose()
        Return strFile
    End Function

    ''' <summary>A schedule with Schedules/default; with bContent its outline and constructions too.</summary>
    Friend Function MakeSchedule(ByVal bContent As Boolean) As String
        Dim strFile As String = NewFile(".sdl")
        Using fa As New clsFileAccessor(strFile)
            ' An empty parent path creates the storage at the root. Every store or stream call in
            ' this module is followed by CleanUp before the next call.
            fa.StoreCreate("", "Schedules")
            fa.CleanUp()
            fa.StoreCreate("Schedules", "default")
            fa.CleanUp()
            If bContent Then
                fa.StoreCreate("Schedules/default", "ConstructionStore")
                fa.CleanUp()
                ' The outline stream sits beside ConstructionStore inside Schedules/default.
                fa.StreamSave("Schedules/default", "SchedulePropertiesXML", OUTLINE)
                fa.CleanUp()
                For Each kv In CONSTRUCTIONS
                    fa.StreamSave("Schedules/default/ConstructionStore", kv.Key, kv.Value)
                    fa.CleanUp()
                Next
            End If
        End Using
        Return strFile
    End Function

    ''' <summary>
    ''' Only A10 is checked, so only A10 is printable, and A20 has no clauses in either stream.
    ''' </summary>
    Friend Const PRELIM_SUMMARY As String =
        "<Prelims><SectionHeading key='A10' title='Project particulars' chk='1'/>" &
        "<SectionHeading key='A20' title='Contract' chk='0'/></Prelims>"

    ''' <summary>
    ''' c1 is an unchecked heading, c2 is the one checked clause and c3 is an unchecked plain
    ''' clause.
    ''' </summary>
    Friend Const PRELIM_DEFAULT As String =
        "<Prelims><SectionHeading key='A10' title='Project particulars' chk='1'>" &
        "<Clause id='c1' title='Heading one' heading='1' disabled='0' chk='0'/>" &
        "<Clause id='c2' title='Site address' chk='1' disabled='0'/>" &
        "<Clause id='c3' title='Not chosen' chk='0' disabled='0'/>" &
        "</SectionHeading></Prelims>"

    Friend Function MakePrelims(ByVal bContent As Boolean) As String
        Dim strFile As String = NewFile(".pre")
        Using fa As New clsFileAccessor(strFile)
            fa.StoreCreate("", "Prelims")
            fa.CleanUp()
            If bContent Then
                ' Both streams live directly in the Prelims storage; without bContent the storage
                ' stays empty.
                fa.StreamSave("Prelims", "summaryStream", PRELIM_SUMMARY)
                fa.CleanUp()
                fa.StreamSave("Prelims", "default", PRELIM_DEFAULT)
                fa.CleanUp()
            End If
        End Using
        Return strFile
    End Function

End Module
