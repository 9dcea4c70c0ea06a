Imports CodeLibFBVS

' Job 17: a click on a column header sorts the list by that column; a second click reverses it.
<Collection("IDE")>
Public Class SortTests
    ''' <summary>
    ''' Reads one column's text from every row, in display order.
    ''' </summary>
    Private Shared Function Column(ByVal list As ListView, ByVal index As Integer) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(index).Text).ToArray()
    End Function

    ''' <summary>
    ''' Joins every cell of each row, so a row that was refilled with empty cells would fail to
    ''' compare equal.
    ''' </summary>
    Private Shared Function Rows(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToArray()
    End Function

    <Fact>
    Public Sub AColumnClickSortsTheFilesTheHitsAndTheItems()
        Using s As New Session()
            s.OpenDatabases("one.GDB", "two.GDB")
            s.Library.tvCodeItems.SelectedNode = s.Node("two.GDB", 2)
            s.Viewer.tbContent.SelectedTab = s.Viewer.tpFiles
            Dim files As ListView = s.Viewer.lvFile
            ' Column 3 holds sizes: gone.txt's 0 shows as "", then 11, then 12345 as formatted;
            ' the first click sorts ascending.
            Session.Fire(files, "OnColumnClick", New ColumnClickEventArgs(3))
            Assert.Equal({"", "11", FormatNumber(12345, 0)}, Column(files, 3))
            Session.Fire(files, "OnColumnClick", New ColumnClickEventArgs(3))
            Assert.Equal({FormatNumber(12345, 0), "11", ""}, Column(files, 3))
            ' A list refilled while sorted ends in that order, with every column filled.
            Dim sorted As String() = Rows(files)
            ' Selecting another item and coming back refills the file list, which keeps its
            ' current sort.
            s.Library.tvCodeItems.SelectedNode = s.Node("two.GDB", 3)
            s.Library.tvCodeItems.SelectedNode = s.Node("two.GDB", 2)
            Assert.Equal(sorted, Rows(files))
            s.Search("e")
            Session.Fire(s.SearchList, "OnColumnClick", New ColumnClickEventArgs(1))
            ' Column 1 holds database names, so ascending puts one.GDB first and a second click
            ' puts two.GDB first.
            Assert.Equal(Column(s.SearchList, 1).OrderBy(Function(t) t), Column(s.SearchList, 1))
            Session.Fire(s.SearchList, "OnColumnClick", New ColumnClickEventArgs(1))
            Assert.Equal("two.GDB", s.SearchList.Items(0).SubItems(1).Text)
            Session.Fire(s.SearchList, "OnColumnClick", New ColumnClickEventArgs(2))
            Dim added As Date() = Column(s.SearchList, 2).Select(Function(t) CDate(t)).ToArray()
            Assert.Equal(added.OrderBy(Function(d) d), added)
            Session.Fire(s.SearchList, "OnColumnClick", New ColumnClickEventArgs(2))
            Assert.Equal(added.Reverse(), Column(s.SearchList, 2).Select(Function(t) CDate(t)))
            ' A new search keeps the last sort, date descending, and fills the database column of
            ' every hit.
            s.Search("e")
            Assert.Equal(8, s.SearchList.Items.Count)
            Assert.DoesNotContain("", Column(s.SearchList, 1))
            Assert.Equal(added.Reverse(), Column(s.SearchList, 2).Select(Function(t) CDate(t)))
            Dim items As ListView = CType(gVariables.collTabPages("two.GDB"), ChildPage).lvRoot
            Session.Fire(items, "OnColumnClick", New ColumnClickEventArgs(1))
            ' The item list of two.GDB sorts by its own column 1.
            Assert.Equal({"Strings", "Strings", "two.GDB", "two.GDB"}, Column(items, 1))
        End Using
    End Sub

    <Fact>
    Public Sub EachColumnComparesByItsModeAndTheSameColumnAgainReverses()
        ' Built on column 0 with no order; ComparerModes below gives each column its own kind of
        ' comparison.
        Dim sorter As New ListViewItemComparer(0, SortOrder.None, ListViewItemComparer.ComparerMode.String)
        sorter.ComparerModes = {ListViewItemComparer.ComparerMode.String, ListViewItemComparer.ComparerMode.DateTime, ListViewItemComparer.ComparerMode.Integer}
        Dim a As New ListViewItem({"apple", New Date(2021, 1, 2).ToString(), FormatNumber(12345, 0)})
        Dim b As New ListViewItem({"Banana", New Date(2020, 12, 31).ToString(), "999"})
        Dim c As New ListViewItem({"cherry", New Date(2022, 5, 1).ToString(), ""})
        ' Always sorts the same input, c, b, a, through sorter.Compare and returns the first
        ' column.
        Dim order = Function() New ListViewItem() {c, b, a}.OrderBy(Function(i) i, Comparer(Of ListViewItem).Create(AddressOf sorter.Compare)).Select(Function(i) i.Text).ToArray()
        sorter.SortColumn = 0
        ' Column 0 is the column the sorter was built with, so this counts as a second choice of
        ' it and the order is descending.
        Assert.Equal({"cherry", "Banana", "apple"}, order())
        sorter.SortColumn = 1
        ' Dates compare as dates: 2020-12-31, 2021-01-02, 2022-05-01.
        Assert.Equal({"Banana", "apple", "cherry"}, order())
        sorter.SortColumn = 2
        ' Integer mode puts "" lowest and reads "12,345" as 12345, above 999, whereas a string
        ' comparison would put "12,345" before "999".
        Assert.Equal({"cherry", "Banana", "apple"}, order())
        sorter.SortColumn = 2
        Assert.Equal({"apple", "Banana", "cherry"}, order())
        sorter.SortColumn = 0
        ' Ascending ignores case, so "Banana" falls between "apple" and "cherry".
        Assert.Equal({"apple", "Banana", "cherry"}, order())
    End Sub
End Class
