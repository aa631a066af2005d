' Shows a checklist of every worksection in the specification's schedule groups, so the user can
' pick schedules to print or, in export mode, to export to Excel files. The constructor passes the
' specification and an earlier selection to InitializeCustom, which stores them and fills the
' list. FillWorksectionListView adds one item per worksection and asks IsSelected whether that
' item's keys appear in the stored selection. The select all and select none links set every
' item's check box.
Option Explicit On
Imports SpecData2
Imports MelreRix
Public Class frmPrintScheduleOptions

    <CLSCompliant(False)> Public Sub New(ByVal specification As SpecData2.Specification, ByVal bIsExport As Boolean, ByVal colSchedulesToPrint As Collection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeCustom(specification, bIsExport, colSchedulesToPrint)
    End Sub

#Region "Member Variables"
  
    Private m_objSpec As SpecData2.Specification
    Private m_bIsExport As Boolean
    Private m_colSchedulesToPrint As Collection
#End Region 'Member Variables

#Region "Initialisation"

  Private Sub InitializeCustom(ByVal specification As SpecData2.Specification, _
                                ByVal bIsExport As Boolean, _
                                ByVal colSchedulesToPrint As Collection)
      m_objSpec = specification
      ' Stored before the list is filled because IsSelected reads this collection to set each
      ' item's starting check state.
      m_colSchedulesToPrint = colSchedulesToPrint

        FillWorksectionListView()
        m_bIsExport = bIsExport
        If m_bIsExport Then
            Text = "Export Schedules to Excel (.xls) files"
            lblInfo.Text = "Please select the schedules you wish to export to Excel (.xls) files below."
        End If
        Me.Icon = modPublicValues.GetFormIcon()
  End Sub
#End Region 'Initialisation

  Public ReadOnly Property IsExport() As Boolean
        Get
            Return m_bIsExport
        End Get
    End Property

#Region "ListView Support"

    ''' <summary>
    ''' Adds items in specification order and tags each one with a clsItemDetails holding the group
    ''' and section keys and titles, so the choices can be read back from the tags.
    ''' </summary>
    Private Sub FillWorksectionListView()
        Dim index As Integer = 0

        ' Any exception ends the fill silently, which keeps the items added so far and skips the
        ' column resize.
        Try
            ' Loop through and insert all the schedule groups and sections.
            For Each grpGroup As Group In m_objSpec.Groups
                If grpGroup.IsScheduleGroup Then
                    For Each wsWorksection As Worksection In grpGroup.Worksections
                        Dim strGroupWorksection As String

                        Dim GroupKey As String = grpGroup.Key
                        ' The key is copied to a local first, so whatever this call does to its
                        ' argument changes only the shown text, while the tag keeps grpGroup.Key.
                        modPublicValues.GetScheduleDisplayKey(GroupKey)

                        strGroupWorksection = GroupKey & wsWorksection.WorksectionKey & " " & wsWorksection.Title
                        lvSchedules.Items.Add(strGroupWorksection)
                        ' Matched up to the index here but should be able to change.                
                        Dim item As clsItemDetails = New clsItemDetails
                        item.GroupKey = grpGroup.Key
                        item.GroupTitle = grpGroup.Title
                        item.SectionKey = wsWorksection.WorksectionKey
                        item.SectionTitle = wsWorksection.Title
                        item.IsSchedule = True
                        item.ItemType = clsItemDetails.ItemTypes.Section
                        ' index counts the items added here, so it points at the new item only if
                        ' the list was empty when filling began.
                        With lvSchedules.Items(index)
                            .Tag = item
                            .ImageIndex = 29
                            .Checked = IsSelected(item.GroupKey, item.SectionKey)
                        End With
                        index = index + 1
                    Next
                End If
            Next
            ' Size the column to the list view
            lvSchedules.Columns(0).Width = lvSchedules.Width
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when an entry matches both keys, so group A with section 10 matches only an
    ''' entry whose keys are A and 10. A Nothing collection gives False, and any entry that is
    ''' neither a clsItemDetails nor Nothing raises a cast error.
    ''' </summary>
    Private Function IsSelected(ByVal strGroupKey As String, ByVal strSectionKey As String) As Boolean
        Dim bSelected As Boolean = False
        If m_colSchedulesToPrint IsNot Nothing Then
            For Each item As clsItemDetails In m_colSchedulesToPrint
                If item IsNot Nothing Then
                    If item.GroupKey = strGroupKey And item.SectionKey = strSectionKey Then
                        bSelected = True
                        Exit For
                    End If
                End If
            Next
        End If
        Return bSelected
    End Function
#End Region  'ListView Support

#Region "Event Procedures"

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
 
    End Sub

    Private Sub SelectAll()
        If lvSchedules.Items IsNot Nothing Then
            For Each item As ListViewItem In lvSchedules.Items
                item.Checked = True
            Next
        End If
    End Sub

    Private Sub SelectNone()
        If lvSchedules.Items IsNot Nothing Then
            For Each item As ListViewItem In lvSchedules.Items
                item.Checked = False
            Next
        End If
    End Sub

#End Region 'Event Procedures
    Private Sub lblSelectAll_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblSelectAll.LinkClicked
        Me.SelectAll()
    End Sub

    Private Sub lblSelectNone_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblSelectNone.LinkClicked
        Me.SelectNone()
    End Sub
End Class
