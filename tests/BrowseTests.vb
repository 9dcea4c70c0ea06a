Imports CodeLibFBVS

' Jobs 4 to 7, 10 and 11, and the session saved and restored (jobs 2 and 3): databases opened,
' closed and browsed.
<Collection("IDE")>
Public Class BrowseTests
    ''' <summary>
    ''' Captions of one level of nodes in tree order, so a level can be compared with an array in
    ''' one assertion.
    ''' </summary>
    Private Shared Function Texts(ByVal nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>
    ''' Finds a database's ChildPage in the shared Collection by its page name, which is the file's
    ''' name; a name that is not open makes the Collection lookup throw.
    ''' </summary>
    Private Shared Function Page(ByVal name As String) As ChildPage
        Return CType(gVariables.collTabPages(name), ChildPage)
    End Function

    ''' <summary>
    ''' Opens two files at once through the toolbar's Open button with the file dialog answered,
    ''' then expects one root holding a node per file, categories and items nested under each, one
    ''' viewer tab per file, and the last file opened as the current database.
    ''' </summary>
    <Fact>
    Public Sub OpeningDatabasesNestsTheirItemsAndListsThemOnATabEach()
        Using s As New Session()
            Dim one As String = s.MakeDatabase("one.GDB"), two As String = s.MakeDatabase("two.GDB")
            s.Answer(Sub(dialog) Session.ChooseFiles(s.Library.OpenFileDialog1, one, two))
            Session.Fire(s.Library.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(s.Library.tbbOpen))
            Dim root As TreeNode = s.Library.tvCodeItems.Nodes(0)
            Assert.Equal({"one.GDB", "two.GDB"}, Texts(root.Nodes))
            ' The first database's level holds its categories in alphabetical order, and the
            ' second of them, Strings, holds the two items checked next.
            Assert.Equal({"Secret", "Strings"}, Texts(root.Nodes(0).Nodes))
            Assert.Equal({"Reverse", "Trim"}, Texts(root.Nodes(0).Nodes(1).Nodes))
            Assert.Equal({"one.GDB", "two.GDB"}, s.Viewer.tbRoot.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
            ' In the database's list, an item's row carries its category in subitem 1 and a date
            ' in subitem 2 that the test expects to be today's.
            Dim reverse As ListViewItem = Page("one.GDB").lvRoot.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Reverse")
            Assert.Equal("Strings", reverse.SubItems(1).Text)
            Assert.Equal(Date.Today, CDate(reverse.SubItems(2).Text).Date)
            Assert.Equal(4, Page("one.GDB").lvRoot.Items.Count)
            ' strMDB follows the last file opened, two.GDB, not the first.
            Assert.Equal("two.GDB", gVariables.strMDB)
            ' A file that is open already is not opened again.
            s.Library.NewMDBConnect(one, True)
            Assert.Equal(2, gVariables.collTabPages.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Close drops the database that the selected node belongs to and CloseAll drops every
    ''' remaining one; after each step the tree, the viewer's tabs, collTabPages, curTabPage and
    ''' strMDB must agree.
    ''' </summary>
    <Fact>
    Public Sub ClosingRemovesTheCurrentDatabaseAndCloseAllTheRest()
        Using s As New Session()
            s.OpenDatabases("one.GDB", "two.GDB", "three.GDB")
            ' An item of the closed database is selected each time: the selection goes to the root.
            s.Library.tvCodeItems.SelectedNode = s.Node("two.GDB", 2)
            Session.Fire(s.Library.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(s.Library.tbbClose))
            Assert.Equal({"one.GDB", "three.GDB"}, Texts(s.Library.tvCodeItems.Nodes(0).Nodes))
            Assert.Same(s.Library.tvCodeItems.Nodes(0), s.Library.tvCodeItems.SelectedNode)
            Assert.True(s.Viewer.tbRoot.Visible)
            Assert.Equal(2, s.Viewer.tbRoot.TabCount)
            ' curTabPage must be the tab that the viewer now shows, not the closed database's
            ' page.
            Assert.Same(s.Viewer.tbRoot.SelectedTab, gVariables.curTabPage)
            Assert.True(gVariables.curTabPage.Visible)
            s.Library.miClose.PerformClick()
            Assert.Equal(1, gVariables.collTabPages.Count)
            ' A VB Collection is indexed from 1, so this is the one page left, and strMDB must
            ' name it.
            Assert.Equal(gVariables.strMDB, CType(gVariables.collTabPages(1), ChildPage).Text)
            ' Selecting a node inside the remaining database makes it the one that the menu's
            ' Close removes, which leaves the root with no children.
            s.Library.tvCodeItems.SelectedNode = s.Node(gVariables.strMDB, 3)
            s.Library.miClose.PerformClick()
            Assert.Empty(s.Library.tvCodeItems.Nodes(0).Nodes)
            ' Opening files again after all were closed must still work; CloseAll with an item
            ' selected then empties collTabPages, the root and the tabs and sets strMDB back to an
            ' empty string.
            s.OpenDatabases("four.GDB", "five.GDB")
            s.Library.tvCodeItems.SelectedNode = s.Node("five.GDB", 2)
            s.Library.miCloseAll.PerformClick()
            Assert.Equal(0, gVariables.collTabPages.Count)
            Assert.Empty(s.Library.tvCodeItems.Nodes(0).Nodes)
            Assert.Equal(0, s.Viewer.tbRoot.TabCount)
            Assert.Equal("", gVariables.strMDB)
        End Using
    End Sub

    ''' <summary>
    ''' TabIndent is saved before the session starts and the session is made with
    ''' keepSettings:=True, so the value is expected to reach the editor's properties when the
    ''' viewer starts.
    ''' </summary>
    <Fact>
    Public Sub SelectingANodeShowsItsContentsAndADatabaseNodeItsList()
        SaveSetting(gVariables.AppName, "Settings", "TabIndent", "8")
        Using s As New Session(keepSettings:=True)
            Assert.Equal(8, s.Viewer.tacCode.TextEditorProperties.TabIndent)
            s.OpenDatabases("one.GDB", "two.GDB")
            s.Library.tvCodeItems.SelectedNode = s.Node("one.GDB", 2)
            Assert.True(s.Viewer.tbContent.Visible)
            Assert.False(s.Viewer.tbRoot.Visible)
            Assert.Equal("Reverses a string in one.GDB", s.Viewer.rtbNotes.Text.Trim())
            Assert.Equal("Dim s As String = StrReverse(text)" & vbLf & "Return s", s.Viewer.tacCode.Text)
            Dim files = s.Viewer.lvFile.Items.Cast(Of ListViewItem)().ToArray()
            ' The first file is listed by its name alone while the other two are listed by full
            ' path, so the test builds those two from the session's folder.
            Assert.Equal({"notes.txt", Path.Combine(s.Folder, "gone.txt"), Path.Combine(s.Folder, "linked.txt")}, files.Select(Function(f) f.Text))
            Assert.Equal(New Date(2020, 1, 2), CDate(files(0).SubItems(1).Text))
            ' The size column is expected in FormatNumber's form with group separators, such as
            ' 12,345, which ListViewItemComparer's Integer mode parses back with AllowThousands.
            Assert.Equal(FormatNumber(12345, 0), files(0).SubItems(3).Text)
            ' The second file's size is blank, which the comparer's Integer mode would count as 0.
            Assert.Equal("", files(1).SubItems(3).Text)
            Assert.Equal("Trim", s.Viewer.lvDependencies.Items.Cast(Of ListViewItem)().Single().Text)
            Assert.Empty(s.Viewer.lvChildParent.Items)
            ' Selecting a category node is expected to fill lvChildParent with its items; they are
            ' sorted before comparing, so the list's own order is not tested.
            s.Library.tvCodeItems.SelectedNode = s.Node("one.GDB", 1)
            Assert.Equal({"Reverse", "Trim"}, s.Viewer.lvChildParent.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(t) t))
            ' Spaces and line feeds around the notes are trimmed and the category's text is
            ' removed, so the notes may hold that text and nothing else.
            Assert.Equal("", s.Viewer.rtbNotes.Text.Trim(" "c, vbLf(0)).Replace("Text helpers", ""))
            ' The parent of the category node is the database node, which brings back the tabbed
            ' list and makes that file the current database.
            s.Library.tvCodeItems.SelectedNode = s.Node("one.GDB", 1).Parent
            Assert.True(s.Viewer.tbRoot.Visible)
            Assert.Equal("one.GDB", s.Viewer.tbRoot.SelectedTab.Text)
            Assert.Equal("one.GDB", gVariables.strMDB)
        End Using
    End Sub

    ''' <summary>
    ''' Cancelling the password dialog or giving a wrong password leaves the protected node
    ''' unselected; the right password opens it, and it stays open for the rest of the session.
    ''' </summary>
    <Fact>
    Public Sub APasswordNodeOpensOnlyWithItsPassword()
        Using s As New Session()
            s.OpenDatabases("one.GDB")
            Dim secret As TreeNode = s.Node("one.GDB", 4)
            ' Builds a dialog answer that types the given password into frmPassword and presses
            ' its OK button.
            Dim typePassword As Func(Of String, Action(Of Form)) = Function(password) Sub(dialog)
                                                                                          CType(dialog, frmPassword).tbNew.Text = password
                                                                                          CType(dialog, frmPassword).btnOK.PerformClick()
                                                                                      End Sub
            s.Answer(Session.Press(DialogResult.Cancel))
            s.Library.tvCodeItems.SelectedNode = secret
            Assert.NotSame(secret, s.Library.tvCodeItems.SelectedNode)
            ' Two answers are queued for the wrong password: one for the password dialog and OK
            ' for the box that follows it.
            s.Answer(typePassword("wrong"), Session.Press(DialogResult.OK))
            s.Library.tvCodeItems.SelectedNode = secret
            Assert.NotSame(secret, s.Library.tvCodeItems.SelectedNode)
            ' One dialog came from the cancel and two from the wrong password, all with the same
            ' caption.
            Assert.Equal({"Node Password Protection", "Node Password Protection", "Node Password Protection"}, s.Answered)
            s.Answer(typePassword("pw"))
            s.Library.tvCodeItems.SelectedNode = secret
            Assert.Same(secret, s.Library.tvCodeItems.SelectedNode)
            Assert.Equal("Return key", s.Viewer.tacCode.Text)
            ' Unlocked for the session: no password is asked again.
            s.Library.tvCodeItems.SelectedNode = s.Node("one.GDB", 1)
            s.Library.tvCodeItems.SelectedNode = secret
            Assert.Same(secret, s.Library.tvCodeItems.SelectedNode)
            ' The right password raised one more dialog, making four, and selecting the node again
            ' raised none.
            Assert.Equal(4, s.Answered.Count)
            Assert.Empty(s.Unexpected)
        End Using
    End Sub

    ''' <summary>
    ''' Choosing a viewer tab makes its database current, and double-clicking a row in the
    ''' database's list or in lvDependencies selects that item's node in the tree.
    ''' </summary>
    <Fact>
    Public Sub ItemListsAndTabsLeadToTheirNodesAndDatabases()
        Using s As New Session()
            s.OpenDatabases("one.GDB", "two.GDB")
            s.Viewer.tbRoot.SelectedIndex = 0
            Assert.Equal("one.GDB", gVariables.strMDB)
            Assert.Same(Page("one.GDB"), gVariables.curTabPage)
            Dim list As ListView = Page("one.GDB").lvRoot
            list.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Reverse").Selected = True
            Session.Fire(list, "OnDoubleClick", EventArgs.Empty)
            Assert.Same(s.Node("one.GDB", 2), s.Library.tvCodeItems.SelectedNode)
            ' The dependencies list is on its own tab, so that tab is selected first; Reverse's
            ' only dependency is Trim, so the double-click leads to Trim's node and shows its
            ' code.
            s.Viewer.tbContent.SelectedTab = s.Viewer.tpDependencies
            s.Viewer.lvDependencies.Items(0).Selected = True
            Session.Fire(s.Viewer.lvDependencies, "OnDoubleClick", EventArgs.Empty)
            Assert.Same(s.Node("one.GDB", 3), s.Library.tvCodeItems.SelectedNode)
            Assert.Equal("Return text.Trim()", s.Viewer.tacCode.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Three sessions share the saved settings: with SaveState on, the first close is expected to
    ''' store the open files and the selected node, and the second start restores both; with
    ''' SaveState off, the third start reopens the files but selects no node.
    ''' </summary>
    <Fact>
    Public Sub TheNextStartReopensTheDatabasesAndTheSavedNode()
        Dim folder As String
        Using s As New Session()
            folder = s.Folder
            s.OpenDatabases("one.GDB", "two.GDB")
            SaveSetting(gVariables.AppName, "Settings", "SaveState", "True")
            s.Library.tvCodeItems.SelectedNode = s.Node("one.GDB", 3)
            ' Closing the IDE makes the add-in's OnBeginShutdown and OnDisconnection calls, where
            ' the session's state is expected to be saved.
            s.Ide.Close()
            Using again As New Session(keepSettings:=True)
                Assert.Equal({"one.GDB", "two.GDB"}, Texts(again.Library.tvCodeItems.Nodes(0).Nodes))
                Assert.Same(again.Node("one.GDB", 3), again.Library.tvCodeItems.SelectedNode)
                Assert.Equal("Return text.Trim()", again.Viewer.tacCode.Text)
                ' SaveState is turned off before this session closes, so the third start is
                ' expected to restore the files but no selection.
                SaveSetting(gVariables.AppName, "Settings", "SaveState", "False")
            End Using
            Using third As New Session(keepSettings:=True)
                Assert.Equal({"one.GDB", "two.GDB"}, Texts(third.Library.tvCodeItems.Nodes(0).Nodes))
                Assert.Null(third.Library.tvCodeItems.SelectedNode)
            End Using
        End Using
    End Sub
End Class
