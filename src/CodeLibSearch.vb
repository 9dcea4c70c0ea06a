' Hosts the search-results list and sets up per-column sorting when built. It forwards list
' double-clicks to its own lvDoubleClick event and treats Enter as a double-click. A column click
' re-sorts the list by that column.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.AutoDual), ProgId("CodeLibFBVS.CodeLibSearch"), Guid("073E2A8A-DF0C-4f92-AE40-50B4497DC6EC")> _
Public Class CodeLibSearch

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        lvSearchItemSorter = New ListViewItemComparer()
        ' Modes are matched to columns by index, so column 2 (Date Added) is compared as a
        ' DateTime, not as text.
        With lvSearchItemSorter
            ' One mode per column (Node, Database, Date Added), so dates sort as dates. A
            ' new column needs a matching entry here.
            .ComparerModes = New ListViewItemComparer.ComparerMode() {ListViewItemComparer.ComparerMode.String, _
                                                    ListViewItemComparer.ComparerMode.String, _
                                                    ListViewItemComparer.ComparerMode.DateTime}
        End With
        ' The comparer must be fully set up before it is assigned here, because the list then
        ' orders its items with it.
        lvSearch.ListViewItemSorter = lvSearchItemSorter

    End Sub

    Private lvSearchItemSorter As ListViewItemComparer
    Private lvBookmarksItemSorter As ListViewItemComparer

    Private lvSearchPrevSortColumn As Integer

    Public Event lvDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub lvSearch_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSearch.DoubleClick
        ' The original sender is passed on, so handlers receive the ListView itself.
        RaiseEvent lvDoubleClick(sender, e)

    End Sub

    Private Sub lvSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            If CType(sender, ListView).Focused Then
                ' This path passes Nothing as the event arguments, so lvDoubleClick handlers must
                ' not rely on e.
                If CType(sender, ListView).SelectedItems.Count > 0 Then lvSearch_DoubleClick(sender, Nothing)
            End If
        End If
    End Sub

    Private Sub lvSearch_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvSearch.ColumnClick
        Me.Cursor = Cursors.WaitCursor
        ' For example, clicking the third header sets column 2, so Sort compares items by date.
        lvSearchItemSorter.SortColumn = e.Column
        lvSearch.Sort()
        lvSearchPrevSortColumn = e.Column
        Me.Cursor = Cursors.Default
    End Sub


End Class
