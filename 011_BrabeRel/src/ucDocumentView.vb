' Shows a specification's worksections as a list and reports which of them to print.
' PopulateDocumentView clears lvSections and adds one item per worksection that isn't an Excel
' table, tagging each with a clsItemDetails built from its group and section. GetSectionsToPrint
' later reads those tags back, for every item or only the checked ones, and
' GetSectionsToPrintCount counts that result, so both reflect whatever was last loaded. A
' double-click in the list is re-raised as the control's own DoubleClick, and a check-box change
' raises ItemClicked.
Imports System.Windows.Forms
Imports SpecData2

Partial Public Class ucDocumentView

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Raised from ItemCheck, which fires before the item's check state changes, so a handler
    ''' reading Checked still sees the old state.
    ''' </summary>
    Public Event ItemClicked()
    Private Sub lvSections_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSections.DoubleClick
        ' Forwards the list's double-click as the control's own DoubleClick event so host forms
        ' can handle it.
        Me.OnDoubleClick(e)
    End Sub

    Private Sub lvSections_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvSections.ItemCheck
        RaiseEvent ItemClicked()
    End Sub
    <CLSCompliant(False)> _
    Public Function PopulateDocumentView(ByVal objSpecification As SpecData2.Specification) As Boolean

        Dim bResult As Boolean = False
        ' A Nothing specification returns False without clearing, so earlier items stay listed.
        If objSpecification Is Nothing Then Exit Function 'Nothing to be shown

        Dim objGroup As SpecData2.Group
        Dim objItem As ListViewItem
        Dim objSection As SpecData2.Worksection
        Dim objItemDetail As clsItemDetails

        lvSections.Items.Clear()

        For Each objGroup In objSpecification.Groups
            If Not objGroup Is Nothing Then
                For Each objSection In objGroup.Worksections
                    If Not objSection Is Nothing Then
                        If objSection.IsExcelTable = False Then

                            objItem = New ListViewItem
                            objItemDetail = New clsItemDetails()

                            If objSection.XML = "" Then
                                objItemDetail.GroupKey = objGroup.Key
                            Else
                                objItemDetail.GroupKey = objGroup.Key

                            End If

                            objItemDetail.GroupTitle = objGroup.Title
                            objItemDetail.SectionKey = objSection.WorksectionKey
                            objItemDetail.SectionTitle = objSection.Title
                            objItemDetail.FractionComplete = objSection.FractionComplete
                            objItemDetail.IsComplete = objSection.IsSignedOff
                            objItemDetail.ItemType = clsItemDetails.ItemTypes.Section
                            ' GetSectionsToPrint casts this tag back, and skips any item whose tag
                            ' isn't set.
                            objItem.Tag = objItemDetail
                            objItem.ImageIndex = objItemDetail.ImageIndex
                            objItem.Text = objItemDetail.Text
                            lvSections.Items.Add(objItem)
                        End If
                    End If
                Next
            End If
        Next

        If lvSections.Items Is Nothing = False Then
            ' Selecting the first item gives the list a current item after every load that adds at
            ' least one.
            If lvSections.Items.Count > 0 Then lvSections.Items(0).Selected = True
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' True returns only items whose check box is ticked, not the highlighted ones, while False
    ''' returns every item. The result is a 1-based VB Collection, empty when the list has no items.
    ''' </summary>
    Public Function GetSectionsToPrint(Optional ByVal bGetSelectedSections As Boolean = False) As Collection
        Dim objItem As ListViewItem
        Dim objDetail As clsItemDetails

        GetSectionsToPrint = New Collection()

        If lvSections.Items Is Nothing = False Then


            'Loop through all items to print
            For Each objItem In lvSections.Items
                If Not objItem Is Nothing Then
                    If bGetSelectedSections = False Then
                        objDetail = CType(objItem.Tag, clsItemDetails)
                        If Not objDetail Is Nothing Then
                            GetSectionsToPrint.Add(objDetail)

                        End If
                    Else
                        If objItem.Checked = True Then
                            objDetail = CType(objItem.Tag, clsItemDetails)
                            If Not objDetail Is Nothing Then
                                GetSectionsToPrint.Add(objDetail)

                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Counts by building the full collection, so the number matches GetSectionsToPrint for the
    ''' same flag.
    ''' </summary>
    Public Function GetSectionsToPrintCount(Optional ByVal bGetSelectedSections As Boolean = False) As Integer
        Dim col As Collection
        GetSectionsToPrintCount = 0
        col = New Collection()
        'Get resulting collection
        col = GetSectionsToPrint(bGetSelectedSections)
        If Not col Is Nothing Then
            GetSectionsToPrintCount = col.Count
        End If

    End Function
End Class
