Imports CodeLibFBVS

' Jobs 1 to 3: the IDE loads the add-in, the Code Library opens, and everything is put away on unload.
<Collection("IDE")>
Public Class StartTests
    ''' <summary>
    ''' The full name under which the add-in's single command is registered.
    ''' </summary>
    Private Const CommandName As String = "CodeLibFBVS.Connect.CodeLibFBVS"

    <Fact>
    Public Sub LoadingRegistersTheCommandAndItsEnabledButton()
        ' openLibrary False leaves the button unclicked, so only loading is tested.
        Using s As New Session(openLibrary:=False)
            Assert.Equal(CommandName, s.Ide.Commands.Single().Name)
            Assert.True(s.Ide.Standard.Items.Cast(Of ToolStripItem)().Single().Enabled)
            Dim status As EnvDTE.vsCommandStatus
            ' A command that is not the add-in's still reports Supported.
            CType(s.Ide.AddIn, EnvDTE.IDTCommandTarget).QueryStatus("Other.Command", EnvDTE.vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, status, Nothing)
            Assert.Equal(EnvDTE.vsCommandStatus.vsCommandStatusSupported, status)
        End Using
    End Sub

    <Fact>
    Public Sub TheButtonOpensTheThreeWindowsOnceAndShowsThemAgain()
        Using s As New Session()
            ' The order of the three tool windows is fixed: library, viewer, search.
            Assert.Equal({GetType(CodeLibFBVS.CodeLibFBVS), GetType(CodeLibViewer), GetType(CodeLibSearch)}, s.Ide.ToolWindows.Select(Function(w) w.Host.Controls(0).GetType()))
            Assert.Equal({"Code Library", "Code Library Viewer", "Code Library Search"}, s.Ide.ToolWindows.Select(Function(w) w.Text))
            ' Closed by the user, the window is hidden until the button shows it.
            s.Ide.ToolWindows(0).Close()
            s.Ide.Standard.Items(0).PerformClick()
            Assert.Equal(3, s.Ide.ToolWindows.Count)
            Assert.True(s.Ide.ToolWindows(0).Visible)
            Assert.Equal("Code Library", s.Library.tvCodeItems.Nodes(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub UnloadingClosesTheWindowsDeletesTheCommandAndSavesTheSession()
        Using s As New Session()
            ' one.GDB is opened directly so its path is known for the check on Database0.
            Dim file As String = s.MakeDatabase("one.GDB")
            s.Library.NewMDBConnect(file, True)
            s.OpenDatabases("two.GDB")
            ' SaveState has to be "True" for unloading to write the open databases and the
            ' selection.
            SaveSetting(gVariables.AppName, "Settings", "SaveState", "True")
            s.Library.tvCodeItems.SelectedNode = s.Node("two.GDB", 2)
            ' Closed with its item selected, two.GDB leaves the root selected.
            Session.Fire(s.Library.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(s.Library.tbbClose))
            ' Closing the IDE unloads the add-in.
            s.Ide.Close()
            Assert.Empty(s.Ide.Commands)
            Assert.All(s.Ide.ToolWindows, Sub(w) Assert.True(w.IsDisposed))
            Assert.Null(gVariables.ContentsWindow)
            ' Only one.GDB is saved, because two.GDB was closed before unloading, which leaves
            ' Database1 unset.
            Assert.Equal(file, GetSetting(gVariables.AppName, "Settings\GDB", "Database0"))
            Assert.Equal("", GetSetting(gVariables.AppName, "Settings\GDB", "Database1"))
            Assert.Equal("0", GetSetting(gVariables.AppName, "Settings", "StateFBID"))
        End Using
    End Sub
End Class
