Imports CodeLibFBVS

' Jobs 8 and 9: searching all open databases and going to a hit.
<Collection("IDE")>
Public Class SearchTests
    <Fact>
    Public Sub SearchListsTheHitsOfEveryDatabaseAndKeepsTheKeyword()
        Using s As New Session()
            s.OpenDatabases("one.GDB", "two.GDB")
            s.Search("REVERSE")
            ' Rows are sorted before comparing, so the order of hits across the two databases does
            ' not matter.
            Dim hits = s.SearchList.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text).OrderBy(Function(h) h)
            Assert.Equal({"Reverse|one.GDB", "Reverse|two.GDB"}, hits)
            ' Only Strings and Secret get fixed dates in MakeDatabase, so Reverse shows today.
            Assert.Equal(Date.Today, CDate(s.SearchList.Items(0).SubItems(2).Text).Date)
            ' ToolWindows(2) is the search window; its title carries the keyword and the hit
            ' count.
            Assert.Equal("Code Library Search for REVERSE - 2 found", s.Ide.ToolWindows(2).Text)
            Assert.True(s.Ide.ToolWindows(2).Visible)
            Assert.Equal("", s.Ide.Status.Text)
            ' Found in the notes and in the code, each new keyword put once at the top of the combo.
            s.Search("helpers")
            Assert.Equal({"Strings", "Strings"}, s.SearchList.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
            s.Search("text.Trim")
            s.Search("REVERSE")
            ' Newest keyword first; searching REVERSE again neither adds it twice nor moves it.
            Assert.Equal({"text.Trim", "helpers", "REVERSE"}, s.Library.cbSearch.Items.Cast(Of String)())
            ' An empty keyword does nothing.
            s.Search("  ")
            ' The hits of the previous REVERSE search stay.
            Assert.Equal(2, s.SearchList.Items.Count)
            Assert.Equal(3, s.Library.cbSearch.Items.Count)
            ' Closing a database takes its hits away.
            s.Library.NewMDBConnect("one.GDB", False)
            Assert.Equal("two.GDB", s.SearchList.Items.Cast(Of ListViewItem)().Single().SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub GoingToAHitSelectsItsNodeInItsDatabase()
        Using s As New Session()
            s.OpenDatabases("one.GDB", "two.GDB")
            ' The lowercase keyword still finds "text.Trim()" in item 3, once per database.
            s.Search("text.trim")
            Dim hit As ListViewItem = s.SearchList.Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(1).Text = "one.GDB")
            s.SearchList.Focus()
            hit.Focused = True
            Session.Fire(s.SearchList, "OnDoubleClick", EventArgs.Empty)
            ' Going to the hit also makes its database the current one, in both the variable and
            ' the root tab.
            Assert.Same(s.Node("one.GDB", 3), s.Library.tvCodeItems.SelectedNode)
            Assert.Equal("one.GDB", gVariables.strMDB)
            Assert.Equal("one.GDB", s.Viewer.tbRoot.SelectedTab.Text)
        End Using
    End Sub
End Class
