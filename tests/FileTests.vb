Imports CodeLibFBVS

' Jobs 12 and 13: the item's files exported and viewed, and a missing linked file removed.
<Collection("IDE")>
Public Class FileTests
    ''' <summary>
    ''' Linked files are listed by full path and stored ones by bare name, so the comparison uses
    ''' the file name only; Single throws unless exactly one row matches.
    ''' </summary>
    Private Shared Function Named(ByVal files As ListView, ByVal name As String) As ListViewItem
        Return files.Items.Cast(Of ListViewItem)().Single(Function(f) Path.GetFileName(f.Text) = name)
    End Function

    ''' <summary>
    ''' Item 2 holds three files: notes.txt stored in the database, linked.txt linked and present in
    ''' Folder, and gone.txt linked but missing. Only the files named here end up selected.
    ''' </summary>
    Private Shared Function ShowFiles(ByVal s As Session, ByVal ParamArray names As String()) As ListView
        s.OpenDatabases("one.GDB")
        s.Library.tvCodeItems.SelectedNode = s.Node("one.GDB", 2)
        s.Viewer.tbContent.SelectedTab = s.Viewer.tpFiles
        For Each file As ListViewItem In s.Viewer.lvFile.Items
            file.Selected = names.Contains(Path.GetFileName(file.Text))
        Next
        Return s.Viewer.lvFile
    End Function

    Private Shared Function StoredFiles(ByVal s As Session) As Integer
        ' The CodeFiles row count is read through the page's own connection; it starts at 3.
        Using cmd As New FirebirdSql.Data.FirebirdClient.FbCommand("SELECT COUNT(*) FROM CodeFiles", CType(gVariables.collTabPages("one.GDB"), ChildPage).FbConn)
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub ExportWritesTheSelectedFilesAndAsksBeforeReplacing()
        Using s As New Session()
            Dim target As String = Directory.CreateDirectory(Path.Combine(s.Folder, "export")).FullName
            ' The export starts from this folder, and the single OK queued below accepts the first
            ' dialog Export shows.
            SaveSetting(gVariables.AppName, "Settings", "LastExtractPath", target)
            Dim files As ListView = ShowFiles(s, "notes.txt", "linked.txt")
            files.Focus()
            s.Answer(Session.Press(DialogResult.OK))
            s.Viewer.miExport.PerformClick()
            ' The stored file comes from its database bytes, while the linked one is copied from
            ' Folder.
            Assert.Equal("stored file", File.ReadAllText(Path.Combine(target, "notes.txt")))
            Assert.Equal("linked file", File.ReadAllText(Path.Combine(target, "linked.txt")))
            File.WriteAllText(Path.Combine(target, "notes.txt"), "changed")
            File.WriteAllText(Path.Combine(target, "linked.txt"), "changed")
            ' Replace the first file in the list, keep the second.
            Dim shown As String() = s.Viewer.lvFile.SelectedItems.Cast(Of ListViewItem)().Select(Function(f) Path.Combine(target, Path.GetFileName(f.Text))).ToArray()
            s.Answer(Session.Press(DialogResult.OK), Session.Press(DialogResult.Yes), Session.Press(DialogResult.No))
            s.Viewer.miExport.PerformClick()
            Assert.NotEqual("changed", File.ReadAllText(shown(0)))
            Assert.Equal("changed", File.ReadAllText(shown(1)))
            ' The list has the focus back after the dialogs, so a double-click views a stored file.
            Dim extracted As String = Path.Combine(Path.GetTempPath(), "ZipTemp", "notes.txt")
            ' The earlier copy is deleted so that the read below proves a fresh extraction.
            If File.Exists(extracted) Then File.Delete(extracted)
            Named(files, "notes.txt").Focused = True
            Session.Fire(files, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal("stored file", File.ReadAllText(extracted))
            ' Four answers in all: the first export's OK, then OK, Yes and No for the second.
            Assert.Equal(4, s.Answered.Count)
            Assert.Empty(s.Unexpected)
        End Using
    End Sub

    <Fact>
    Public Sub ExportOffersToRemoveAMissingLinkedFile()
        Using s As New Session()
            SaveSetting(gVariables.AppName, "Settings", "LastExtractPath", s.Folder)
            Dim files As ListView = ShowFiles(s, "gone.txt")
            ' OK accepts the export, and Yes agrees to remove the missing gone.txt.
            s.Answer(Session.Press(DialogResult.OK), Session.Press(DialogResult.Yes))
            s.Viewer.miExport.PerformClick()
            Assert.Equal({"linked.txt", "notes.txt"}, files.Items.Cast(Of ListViewItem)().Select(Function(f) Path.GetFileName(f.Text)).OrderBy(Function(n) n))
            ' The database row is deleted as well, so the count drops from 3 to 2.
            Assert.Equal(2, StoredFiles(s))
            Assert.False(File.Exists(Path.Combine(s.Folder, "gone.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub ViewExtractsAStoredFileToTheTempFolder()
        Using s As New Session()
            Dim files As ListView = ShowFiles(s, "notes.txt")
            files.Focus()
            Named(files, "notes.txt").Focused = True
            s.Viewer.miView.PerformClick()
            Dim extracted As String = Path.Combine(Path.GetTempPath(), "ZipTemp", "notes.txt")
            Assert.Equal("stored file", File.ReadAllText(extracted))
            ' A double-click on a file views it too.
            File.Delete(extracted)
            Session.Fire(files, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal("stored file", File.ReadAllText(extracted))
            Assert.Empty(s.Unexpected)
        End Using
    End Sub

    <Fact>
    Public Sub ViewOfAMissingLinkedFileKeepsItUnlessTheUserSaysRemove()
        Using s As New Session()
            Dim files As ListView = ShowFiles(s, "gone.txt")
            files.Focus()
            Named(files, "gone.txt").Focused = True
            ' No keeps the entry, so all three files stay; the later Yes removes both the row and
            ' the database record.
            s.Answer(Session.Press(DialogResult.No))
            s.Viewer.miView.PerformClick()
            Assert.Equal(3, files.Items.Count)
            s.Answer(Session.Press(DialogResult.Yes))
            s.Viewer.miView.PerformClick()
            Assert.Equal(2, files.Items.Count)
            Assert.Equal(2, StoredFiles(s))
        End Using
    End Sub
End Class
