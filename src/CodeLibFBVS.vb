' Drives a code library kept in Firebird database files as a COM-visible user control. Its tree
' holds each opened database, with the items nested by parent, while two hosted controls in Visual
' Studio tool windows show the selected item and the search hits. Opening a file adds a ChildPage
' tab, a tree node and list rows, and selecting a node loads that item's notes, code, files,
' dependencies and children. The current database is held in gVariables.curTabPage, strMDB and
' mdbPath, and every query goes through the shared gVariables.FbComm and FbReader.
' loadAddInControls must run first, because it creates the hosted controls and collTabPages that
' the other members use.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports FirebirdSql.Data.FirebirdClient
Imports ICSharpCode.SharpZipLib.Zip.Compression.Streams
Imports ICSharpCode.TextEditor
Imports ICSharpCode.TextEditor.Document

<ProgId("CodeLibFBVS.CodeLibFBVS"), _
Guid("27C67C70-A619-44bc-A983-889A60B43903"), _
ClassInterface(ClassInterfaceType.AutoDual)> _
Partial Public Class CodeLibFBVS
    Inherits System.Windows.Forms.UserControl

#Region " -- Class Variables --- "
    ''' <summary>
    ''' Both hosted controls are assigned by loadAddInControls, not by the designer; their events
    ''' reach the handlers below through WithEvents.
    ''' </summary>
    Friend WithEvents _CodeLibSearch As CodeLibSearch
    Friend WithEvents _CodeLibViewer As CodeLibViewer
    Private tnParent As TreeNode
    Private tnNew As TreeNode
    ''' <summary>
    ''' Item ID and database name of the item that OnMouseSelect last loaded into the viewer; the
    ''' starting values let the first item selected always load.
    ''' </summary>
    Private PrevNodeTag As Integer = -1
    Private PrevNodeDB As String = ""
    Private sqlStr As String
    ''' <summary>
    ''' Tab index that tbRoot_SelectedIndexChanged last acted on; -1 makes its next call treat the
    ''' selected tab as a change.
    ''' </summary>
    Private tbRootSelectedIndex As Integer = -1
    ''' <summary>
    ''' Shared by all instances; reads the ToolBarImages resources embedded in this assembly.
    ''' </summary>
    Shared rmToolBarItems As New System.Resources.ResourceManager("CodeLibFBVS.ToolBarImages", System.Reflection.Assembly.GetExecutingAssembly())
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Places the search box 2 pixels right of the search button, and makes it a child of the
        ' toolbar so that it sits inside the toolbar.
        Me.cbSearch.Left = Me.tbbSearch.Rectangle.Left + Me.tbbSearch.Rectangle.Width + 2
        Me.ToolBar1.Controls.Add(Me.cbSearch)
    End Sub

#Region " -- Add-In Dockable Window Initialization -- "
    ''' <summary>
    ''' Both blocks follow the same steps: CreateToolWindow hands back the host control through
    ''' oObj, and HostUserControl loads the named class from this assembly's file and returns the
    ''' new control. The steps that follow need these controls, so they run in order: the image
    ''' list, then a cleared tree and search list, then the reopened databases.
    ''' </summary>
    Public Sub loadAddInControls()
        Try
            Dim _AddInCtrl As VSUserControlHostLib.IVSUserControlHostCtl
            Dim oObj As Object = Nothing
            Dim oWindows As EnvDTE.Windows = gVariables.applicationObject.Windows
            gVariables.ViewerWindow = oWindows.CreateToolWindow( _
            gVariables.addInInstance, "VSUserControlHost.VSUserControlHostCtl", _
            gVariables.ViewerCaption, _
            "{A58243F2-33C2-4722-8587-D4AC4FD16236}", oObj)
            ' The window is visible while the user control is hosted and hidden afterwards, until
            ' ShowCommon or a search shows it. A failure once the control is hosted is swallowed;
            ' a hosting failure goes on to the caller, which shows it.
            gVariables.ViewerWindow.Visible = True
            _AddInCtrl = oObj
            oObj = _AddInCtrl.HostUserControl(Assembly.GetExecutingAssembly().Location, "CodeLibFBVS.CodeLibViewer")
            Me._CodeLibViewer = oObj
            ' tbRoot belongs to the hosted viewer, so its handler can only be attached by hand,
            ' once the viewer exists.
            AddHandler Me._CodeLibViewer.tbRoot.SelectedIndexChanged, AddressOf tbRoot_SelectedIndexChanged
            Call EditorSettings(Me._CodeLibViewer.tacCode)
            Call tvInitialize()
            gVariables.ViewerWindow.Visible = False
        Catch err As Exception
            If Me._CodeLibViewer Is Nothing Then Throw
        End Try
        Try
            Dim _AddInCtrl As VSUserControlHostLib.IVSUserControlHostCtl
            Dim oObj As Object = Nothing
            Dim oWindows As EnvDTE.Windows = gVariables.applicationObject.Windows
            gVariables.SearchWindow = oWindows.CreateToolWindow( _
            gVariables.addInInstance, "VSUserControlHost.VSUserControlHostCtl", _
             gVariables.SearchCaption, _
            "{073E2A8A-DF0C-4f92-AE40-50B4497DC6EC}", oObj)
            gVariables.SearchWindow.Visible = True
            _AddInCtrl = oObj
            oObj = _AddInCtrl.HostUserControl(Assembly.GetExecutingAssembly().Location, "CodeLibFBVS.CodeLibSearch")
            Me._CodeLibSearch = oObj
            gVariables.SearchWindow.Visible = False
        Catch err As Exception
            If Me._CodeLibSearch Is Nothing Then Throw
        End Try
        ' Keyed by page name (the database file name). LoadState reopens databases into it, so it
        ' must exist before that call.
        gVariables.collTabPages = New Microsoft.VisualBasic.Collection
        Call LoadToolBarImages()
        Call LoadGlobalDBs()
        Call LoadState()
    End Sub
#End Region

#Region " -- Shared Subroutines --- "
    ''' <summary>
    ''' The name is a button's Tag; ResourceManager returns Nothing when no resource has that name.
    ''' </summary>
    Public Shared Function GetImage(ByVal imageName As String) As Bitmap
        Return rmToolBarItems.GetObject(imageName)
    End Function
    ''' <summary>
    ''' Copies the editor options stored under the application's Settings section onto a
    ''' TextEditorControl, using the default shown when no value is stored. A stored value that
    ''' can't convert to its type throws. OptionsChanged at the end makes the control apply the new
    ''' properties.
    ''' </summary>
    Friend Shared Sub EditorSettings(ByVal caller As TextEditorControl)
        Dim ntp As ITextEditorProperties = caller.TextEditorProperties

        ntp.AllowCaretBeyondEOL = CType(GetSetting(gVariables.AppName, "Settings", "AllowCaretBeyondEOL", "True"), Boolean)
        ntp.AutoInsertCurlyBracket = CType(GetSetting(gVariables.AppName, "Settings", "AutoInsertCurlyBracket", "True"), Boolean)
        ntp.ConvertTabsToSpaces = CType(GetSetting(gVariables.AppName, "Settings", "ConvertTabsToSpaces", "False"), Boolean)
        ntp.EnableFolding = CType(GetSetting(gVariables.AppName, "Settings", "Folding", "True"), Boolean)
        ' The stored text is the Font's own string form, which Font_Parse reads back into a name
        ' and a size.
        ntp.Font = Font_Parse(GetSetting(gVariables.AppName, "Settings", "TextFont", "[Font: Name=Courier New, Size=10, Units=3, GdiCharSet=1, GdiVerticalFont=False]"))
        ntp.HideMouseCursor = CType(GetSetting(gVariables.AppName, "Settings", "HideMouseCursor", "True"), Boolean)
        ' The option is stored as the enumeration's number and cast back here.
        ntp.IndentStyle = CType(GetSetting(gVariables.AppName, "Settings", "IndentStyle", "2"), ICSharpCode.TextEditor.Document.IndentStyle)
        ntp.ShowEOLMarker = CType(GetSetting(gVariables.AppName, "Settings", "EOL", "False"), Boolean)
        ntp.ShowHorizontalRuler = CType(GetSetting(gVariables.AppName, "Settings", "HorizontalRuler", "False"), Boolean)
        ntp.ShowInvalidLines = CType(GetSetting(gVariables.AppName, "Settings", "InvalidLine", "False"), Boolean)

        ntp.ShowLineNumbers = CType(GetSetting(gVariables.AppName, "Settings", "LineNumber", "True"), Boolean)
        ntp.ShowMatchingBracket = CType(GetSetting(gVariables.AppName, "Settings", "ShowMatchingBracket", "True"), Boolean)
        ntp.ShowSpaces = CType(GetSetting(gVariables.AppName, "Settings", "Space", "False"), Boolean)
        ntp.ShowTabs = CType(GetSetting(gVariables.AppName, "Settings", "Tab", "False"), Boolean)
        ntp.ShowVerticalRuler = CType(GetSetting(gVariables.AppName, "Settings", "ColumnRuler", "False"), Boolean)

        ntp.TabIndent = CType(GetSetting(gVariables.AppName, "Settings", "TabIndent", "4"), Integer)
        ntp.UseAntiAliasedFont = CType(GetSetting(gVariables.AppName, "Settings", "AntiAlias", "False"), Boolean)

        ntp.VerticalRulerRow = CType(GetSetting(gVariables.AppName, "Settings", "ColumnRulerRow", "80"), Integer)

        ' Drag-and-drop belongs to the text area, not to ITextEditorProperties, so it is set
        ' directly.
        caller.ActiveTextAreaControl.TextArea.AllowDrop = CType(GetSetting(gVariables.AppName, "Settings", "AllowDrop", "True"), Boolean)
        caller.OptionsChanged()
    End Sub
    ''' <summary>
    ''' Splitting on both ',' and '=' puts the name at index 1 and the size at index 3. For the
    ''' default "[Font: Name=Courier New, Size=10, ...]" the parts are "[Font: Name", "Courier New",
    ''' " Size", "10", ..., which gives Courier New at 10. A fractional size is rounded to a whole
    ''' number, and a name containing ',' or '=' shifts the indexes.
    ''' </summary>
    Shared Function Font_Parse(ByVal sFont As String) As Font
        Dim font_parts As String() = sFont.Split(New Char(1) {","c, "="c})
        Return New Font(font_parts(1), Convert.ToSingle(CType(font_parts(3), Integer)))
    End Function
#End Region

#Region " --- Startup Initialization --- "
    ''' <summary>
    ''' Resets the tree to the lone "Code Library" root. The root has no Tag, so the expand and
    ''' collapse handlers give it image 14. The handler also empties the current page list and the
    ''' search hits and clears strMDB. It leaves collTabPages alone.
    ''' </summary>
    Private Sub LoadGlobalDBs()
        With Me.tvCodeItems.Nodes
            .Clear()
            .AddRange(New TreeNode() {New TreeNode("Code Library", 14, 14)})
        End With
        If Not gVariables.curTabPage Is Nothing Then
            If Not gVariables.curTabPage.lvRoot Is Nothing Then
                gVariables.curTabPage.lvRoot.Items.Clear()
                gVariables.curTabPage.lvRoot.Invalidate()
            End If
        End If
        Me._CodeLibSearch.lvSearch.Items.Clear()
        Me._CodeLibSearch.lvSearch.Invalidate()
        gVariables.strMDB = ""
        Call OnMouseSelect()
    End Sub
    ''' <summary>
    ''' Reopens every database path listed under the GDB registry key. If SaveState is on, it also
    ''' reselects the node and database that were saved, then syncs the current page to the selected
    ''' tab.
    ''' </summary>
    Private Sub LoadState()
        Dim regkey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\VB and VBA Program Settings\" & gVariables.AppName & "\Settings\GDB", True)
        Dim value As String
        Dim keyvals As String()
        Dim cp As ChildPage
        If Not regkey Is Nothing Then
            keyvals = regkey.GetValueNames()
            For Each value In keyvals
                ' A path whose file no longer exists is dropped from the registry, so it is not
                ' tried again.
                If System.IO.File.Exists(regkey.GetValue(value, "").ToString) Then
                    Call AddToMRUList(regkey.GetValue(value, "").ToString, False)
                Else
                    regkey.DeleteValue(value, False)
                End If
            Next
            regkey.Close()
        End If 'regkey

        If CType(GetSetting(gVariables.AppName, "Settings", "SaveState", "False"), Boolean) = True Then
            Dim StateID, StateDB As String
            StateID = GetSetting(gVariables.AppName, "Settings", "StateFBID", "0")
            StateDB = GetSetting(gVariables.AppName, "Settings", "StateFBDB", "")
            ' StateFBDB is a page name and StateFBID a node key in that page's collNodes. Setting
            ' SelectedNode goes through BeforeSelect, which includes the password check, and then
            ' AfterSelect.
            If StateID <> "0" OrElse StateDB <> "" Then
                Try
                    cp = gVariables.curTabPage
                    ' A Collection lookup with a missing key throws; the Catch then restores the
                    ' page that was current before.
                    gVariables.curTabPage = CType(gVariables.collTabPages.Item(StateDB), ChildPage)
                    gVariables.mdbPath = gVariables.curTabPage.dbPath
                    gVariables.strMDB = gVariables.curTabPage.Text
                    Me.tvCodeItems.SelectedNode = CType(gVariables.curTabPage.collNodes.Item(StateID), TreeNode)
                Catch err As Exception
                    gVariables.curTabPage = cp
                    If Not cp Is Nothing Then
                        gVariables.mdbPath = gVariables.curTabPage.dbPath
                        gVariables.strMDB = gVariables.curTabPage.Text
                    End If
                    Me.tvCodeItems.Nodes(0).Expand()
                End Try
            Else
                Me.tvCodeItems.Nodes.Item(0).Expand()
                Me.tvCodeItems.SelectedNode = Me.tvCodeItems.Nodes(0)
            End If
            tnParent = Me.tvCodeItems.SelectedNode
            cp = Nothing
        Else
            Me.tvCodeItems.Nodes(0).Expand()
        End If
        ' Resetting the cached index makes the handler take the selected tab as a change and make
        ' it current; with no tabs it calls LoadGlobalDBs.
        Me.tbRootSelectedIndex = -1
        Call tbRoot_SelectedIndexChanged(Me, Nothing)

    End Sub
#End Region

#Region " --- Toolbar --- "
    Private Sub LoadToolBarImages()
        ' Each button shows the ToolBarImages resource named by its Tag.
        For Each tbb As ToolBarButton In New ToolBarButton() {Me.tbbOpen, Me.tbbClose, Me.tbbSearch}
            imageList2.Images.Add(GetImage(CStr(tbb.Tag)))
            tbb.ImageIndex = imageList2.Images.Count - 1
        Next
    End Sub
    ''' <summary>
    ''' Selects the viewer's content tab from the TabPage setting unless a tab is given. Val yields
    ''' 0 for text that isn't a number.
    ''' </summary>
    Private Sub tvInitialize(Optional ByVal ActivateTab As String = "")
        If ActivateTab = "" Then
            ActivateTab = GetSetting(gVariables.AppName, "Settings", "TabPage", "0")
        End If
        Me._CodeLibViewer.tbContent.SelectedIndex = Val(ActivateTab)
    End Sub
#End Region

#Region " --- Menus --- "
    ''' <summary>
    ''' Closes the current database, the one named by strMDB.
    ''' </summary>
    Private Sub miClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miClose.Click
        Call NewMDBConnect(gVariables.strMDB, False)
    End Sub
    ''' <summary>
    ''' Makes the page behind a newly selected tab the current database, looking it up in
    ''' collTabPages by the tab's text. With no tab selected it resets the tree and lists.
    ''' </summary>
    Private Sub tbRoot_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me._CodeLibViewer.tbRoot.SelectedIndex <> -1 Then
            ' The cached index stops a repeat event for the same tab from switching pages again.
            If gVariables.curTabPage.lvRoot Is Nothing OrElse Me.tbRootSelectedIndex <> Me._CodeLibViewer.tbRoot.SelectedIndex Then
                Me.tbRootSelectedIndex = Me._CodeLibViewer.tbRoot.SelectedIndex
                Try
                    ' If the lookup fails, the exception is swallowed and curTabPage stays as it
                    ' was.
                    gVariables.curTabPage = CType(gVariables.collTabPages(Me._CodeLibViewer.tbRoot.TabPages.Item(tbRootSelectedIndex).Text), ChildPage)
                Catch IOExc As Exception
                End Try
                gVariables.strMDB = gVariables.curTabPage.Text
            End If
        Else
            Call LoadGlobalDBs()
        End If
    End Sub
#End Region

#Region " --- Code Library Panel --- "
    ''' <summary>
    ''' Shows the viewer window and one of its two panels: tbRoot for the database lists, tbContent
    ''' for a single item. "panelMain" only shows the window.
    ''' </summary>
    Private Sub ShowCommon(ByVal holder As String)
        If Not gVariables.ViewerWindow.Visible Then
            gVariables.ViewerWindow.Visible = True
        End If
        Select Case holder
            Case "panelMain"
            Case "tbRoot"
                Me._CodeLibViewer.tbContent.Visible = False
                Me._CodeLibViewer.tbRoot.Visible = True
            Case "tbContent"
                Me._CodeLibViewer.tbRoot.Visible = False
                Me._CodeLibViewer.tbContent.Visible = True
        End Select
    End Sub
#End Region

#Region " --- TREEVIEW --- "
    ''' <summary>
    ''' The root's FullPath has no separator and is let through. For any other node, the second path
    ''' segment is the database name, used to find its ChildPage. A node whose ID is in that page's
    ''' arrNodePass must pass the password dialog, or the selection is cancelled.
    ''' </summary>
    Private Sub tvCodeItems1_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvCodeItems.BeforeSelect
        If e.Node.FullPath.IndexOf("\") = -1 Then
        Else
            For Each cp As ChildPage In gVariables.collTabPages
                If cp.Text = Split(e.Node.FullPath, "\")(1) Then
                    If Not cp Is Nothing Then    '' Check if node password protected
                        If cp.arrNodePass.Count > 0 Then
                            ' Database nodes carry Tag 0, and arrNodePass holds only item IDs, so
                            ' only item nodes are ever asked for a password.
                            Dim nodePass As Integer = CType(e.Node.Tag, Integer)
                            If cp.arrNodePass.IndexOf(nodePass) > -1 Then
                                Dim pf As New frmPassword(frmPassword.Mode.CheckPass)
                                pf.Text = "Node Password Protection"
                                pf.lblMsg.Text = "Node '" & e.Node.Text & "' is password protected."
                                Dim dlgPass As DialogResult = pf.ShowDialog
                                Select Case dlgPass
                                    Case DialogResult.OK
                                        gVariables.FbComm = New FbCommand("SELECT Description FROM CodeItems WHERE ID=@ID AND ""Password""=@Password", cp.fbConn)
                                        gVariables.FbComm.Parameters.Add("@ID", nodePass)
                                        ' The typed password is trimmed and encrypted, then
                                        ' compared in the query; ExecuteScalar gives Nothing when
                                        ' no row has both that ID and that password.
                                        gVariables.FbComm.Parameters.Add("@Password", gVariables.Encrypt(pf.tbNew.Text.Trim, gVariables.EncryptionKey))
                                        If gVariables.FbComm.ExecuteScalar Is Nothing Then
                                            e.Cancel = True
                                            MessageBox.Show("'" & e.Node.Text & "' Password is incorrect.", "Node Password Protection", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Else
                                            ' Once unlocked, the node is not asked again until the
                                            ' database is reopened, when NewMDBConnect rebuilds
                                            ' arrNodePass.
                                            cp.arrNodePass.Remove(nodePass)
                                        End If
                                        gVariables.FbComm.Dispose()
                                    Case Else
                                        e.Cancel = True
                                End Select
                                pf.Dispose()
                            End If
                        End If
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Focus goes back to the tree after the viewer has been filled.
    ''' </summary>
    Private Sub tvCodeItems1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvCodeItems.AfterSelect
        Call OnMouseSelect()
        Me.tvCodeItems.Select()
    End Sub

    ''' <summary>
    ''' Shows the selected node: the root or a database node shows the database list, an item node
    ''' its notes, code, files, related items and child nodes.
    ''' </summary>
    Private Sub OnMouseSelect()
        Dim tn As TreeNode = Me.tvCodeItems.SelectedNode
        If tn Is Nothing Then Exit Sub
        ' The root has no parent and changes no page; every other node names its database in the
        ' second path segment.
        If Not tn.Parent Is Nothing Then
            ' The node's database becomes the current one, and its tab the selected one.
            Call SetCurrentPage(CType(gVariables.collTabPages(Split(tn.FullPath, "\")(1)), ChildPage))
            Me._CodeLibViewer.tbRoot.SelectedTab = gVariables.curTabPage
        End If
        ' The root (no Tag) and database nodes (Tag 0) show the database list instead of an item.
        If tn.Tag Is Nothing OrElse CType(tn.Tag, Integer) = 0 Then
            Call ShowCommon("tbRoot")
            Exit Sub
        End If
        Dim ID As Integer = CType(tn.Tag, Integer)
        ' The same node again keeps what is shown.
        If ID <> PrevNodeTag OrElse gVariables.strMDB <> PrevNodeDB Then
            ' Loads in order: notes and code, then attached files, then non-deleted dependencies,
            ' then the node's children. Each reader is closed before the next ReadItem, because
            ' all of them share gVariables.FbComm and FbReader.
            Call ClearContents()
            With ReadItem("SELECT Notes, Code FROM CodeItems WHERE ID = @ID", ID)
                If .Read Then
                    ' Notes are stored as Base64 of compressed RTF and decoded by StrFromBase64;
                    ' empty notes leave the box cleared.
                    If .Item("Notes").ToString() <> "" Then Me._CodeLibViewer.rtbNotes.Rtf = StrFromBase64(.Item("Notes").ToString())
                    Me._CodeLibViewer.tacCode.Text = .Item("Code").ToString()
                End If
            End With
            Call CloseReader()
            With ReadItem("SELECT ID, FileName, DateModified, DateAdded, FileSize FROM CodeFiles WHERE CodeID = @ID", ID)
                Do While .Read
                    ' AddFile's type and ext columns receive DateModified and DateAdded.
                    Call AddFile(.Item("FileName").ToString(), CType(.Item("ID"), Integer), .Item("DateModified").ToString(), .Item("DateAdded").ToString(), CType(.Item("FileSize"), Long))
                Loop
            End With
            ' Mono sorts as each file is added, before it has its columns; the files are sorted once all are in.
            Me._CodeLibViewer.lvFile.Sort()
            Call CloseReader()
            With ReadItem("SELECT c.ID, c.Description FROM CodeDependencies d JOIN CodeItems c ON c.ID = d.DependencyID WHERE d.CodeID = @ID AND c.bDelete = 0", ID)
                Do While .Read
                    Me._CodeLibViewer.lvDependencies.Items.Add(.Item("Description").ToString()).Tag = CType(.Item("ID"), Integer)
                Loop
            End With
            Call CloseReader()
            For Each child As TreeNode In tn.Nodes
                ' The child list comes from the tree, not the database, so it matches the nodes
                ' nested under the item when its database was opened.
                Call AddListViewViewer(child.Text, CType(child.Tag, Integer))
            Next
            ' Recorded only after a full load. Selecting ID 7 in one database and then ID 7 in
            ' another still reloads, because the database name differs.
            PrevNodeTag = ID
            PrevNodeDB = gVariables.strMDB
        End If
        Call ShowCommon("tbContent")
    End Sub

    ''' <summary>Runs a query of the current database on the item ID through gVariables.</summary>
    Private Function ReadItem(ByVal sql As String, ByVal ID As Integer) As FbDataReader
        gVariables.FbComm = New FbCommand(sql, gVariables.curTabPage.FbConn)
        gVariables.FbComm.Parameters.Add("@ID", ID)
        ' The reader is left open for the caller; CloseReader must run before another ReadItem
        ' replaces FbComm and FbReader.
        gVariables.FbReader = gVariables.FbComm.ExecuteReader()
        Return gVariables.FbReader
    End Function

    ''' <summary>
    ''' Closes the reader and disposes the command that ReadItem left in gVariables.
    ''' </summary>
    Private Sub CloseReader()
        gVariables.FbReader.Close()
        gVariables.FbComm.Dispose()
    End Sub

    ''' <summary>
    ''' Open-state images: 14 for the root, 1 for a database, 3 for an item with children, and 5 and
    ''' 6 for a leaf item, which LastNode being Nothing detects.
    ''' </summary>
    Private Sub tvCodeItems1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvCodeItems.AfterExpand
        If e.Node.Tag Is Nothing Then
            e.Node.ImageIndex = 14
            e.Node.SelectedImageIndex = 14
        Else
            If CType(e.Node.Tag, Integer) = 0 Then
                e.Node.ImageIndex = 1
                e.Node.SelectedImageIndex = 1
            Else
                If e.Node.LastNode Is Nothing Then
                    e.Node.ImageIndex = 5
                    e.Node.SelectedImageIndex = 6
                Else
                    e.Node.ImageIndex = 3
                    e.Node.SelectedImageIndex = 3
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closed-state images match AfterExpand, except that a database gets 0 and an item with
    ''' children gets 2.
    ''' </summary>
    Private Sub tvCodeItems1_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvCodeItems.AfterCollapse
        If e.Node.Tag Is Nothing Then
            e.Node.ImageIndex = 14
            e.Node.SelectedImageIndex = 14
        Else
            Select Case CType(e.Node.Tag, Integer)
                Case 0
                    e.Node.ImageIndex = 0
                    e.Node.SelectedImageIndex = 0
                Case Else
                    If e.Node.LastNode Is Nothing Then
                        e.Node.ImageIndex = 5
                        e.Node.SelectedImageIndex = 6
                    Else
                        e.Node.ImageIndex = 2
                        e.Node.SelectedImageIndex = 2
                    End If
            End Select
        End If
    End Sub

    Private Sub TreeView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvCodeItems.KeyUp
        Select Case e.KeyCode
            Case Keys.Up, Keys.Down, Keys.PageUp, Keys.PageDown
                Return
            Case Keys.Home, Keys.End
                ' Home and End are swallowed only while a search is running.
                If gVariables.isProcessing Then e.Handled = True
                Return
            Case Else
        End Select
    End Sub
#End Region

#Region " --- Restore Tree Structure for ListView --- "
    ''' <summary>
    ''' Adds one row to a page's item list: the node's text, its ID as Tag, its parent's text, then
    ''' the value passed as ID (NewMDBConnect passes DateAdded). bChild picks image 5; otherwise the
    ''' row is blue with image 2. tn.Parent must already be set.
    ''' </summary>
    Private Sub AddListviewSub(ByVal tab As ChildPage, ByVal tn As TreeNode, ByVal bChild As Boolean, ByVal ID As String)
        Dim lvi As ListViewItem
        Dim ListItems As ListView.ListViewItemCollection = tab.lvRoot.Items
        lvi = ListItems.Add(tn.Text)
        With lvi
            .Tag = tn.Tag
            If bChild = True Then
                .ImageIndex = 5
            Else
                .ForeColor = Color.RoyalBlue
                .ImageIndex = 2
            End If
            .SubItems.Add(tn.Parent.Text)
            .SubItems.Add(ID)
        End With
    End Sub

    ''' <summary>
    ''' As DoSearchAll calls it, the row text is the description, the first sub-item the database
    ''' name, the second the date added, the Tag the item ID, and bState picks image 5 or a blue row
    ''' with image 2. Double-click and LVDelete read these positions.
    ''' </summary>
    Private Sub AddListView(ByVal tabLV As ListView, ByVal ukey As String, ByVal codeText As String, ByVal ID As String, ByVal bChild As Integer, ByVal bState As Boolean)
        Dim MyItem As ListViewItem
        tabLV.BeginUpdate()
        MyItem = tabLV.Items.Add(ukey)
        With MyItem
            .Tag = bChild
            If bState Then
                .ImageIndex = 5
            Else
                .ForeColor = Color.RoyalBlue
                .ImageIndex = 2
            End If
            .SubItems.Add(codeText)
            With .SubItems
                .Add(ID)
            End With
        End With
        tabLV.EndUpdate()
    End Sub

    ''' <summary>
    ''' The row's Tag is the child's item ID, which CodeLibViewer1_DoubleClick uses to select that
    ''' node.
    ''' </summary>
    Private Sub AddListViewViewer(ByVal caller As String, ByVal ID As Integer)
        Dim LVI As ListViewItem = Me._CodeLibViewer.lvChildParent.Items.Add(caller)
        With LVI
            .Tag = ID
        End With
    End Sub

    ''' <summary>
    ''' Adds an attached file row to the viewer with its Tag set to the file's ID and its size
    ''' formatted with digit grouping (1234567 shows as 1,234,567). The row is also left in
    ''' gVariables.fileLVI.
    ''' </summary>
    Private Sub AddFile(ByVal caller As String, ByVal FileOrNoteID As Integer, ByVal type As String, ByVal ext As String, ByVal size As Long)
        With Me._CodeLibViewer.lvFile.Items
            gVariables.fileLVI = .Add(caller)
            With gVariables.fileLVI
                .SubItems.Add(type)
                .SubItems.Add(ext)
                ' A size of 0 leaves the size column empty and marks the row with image 17.
                If size > 0 Then
                    .SubItems.Add(FormatNumber(size, 0).ToString())
                Else
                    .SubItems.Add("")
                    .ImageIndex = 17
                End If
                .Tag = FileOrNoteID
            End With
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Removes every search hit whose first sub-item equals the given database name. The index
    ''' moves on only past rows that are kept, because a removal shifts the next row into the same
    ''' place. For hits A(db1), B(db2), C(db1), removing db1 takes A at 0, keeps B and moves to 1,
    ''' then takes C at 1.
    ''' </summary>
    Private Sub LVDelete(ByVal CodeID As String)
        Dim i As Integer = 0
        Dim lvCount As Integer
        For lvCount = 0 To _CodeLibSearch.lvSearch.Items.Count - 1
            If _CodeLibSearch.lvSearch.Items(i).SubItems(1).Text = CodeID Then
                _CodeLibSearch.lvSearch.Items(i).Remove()
            Else
                i += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the current page's list row for a node by removing the row with the same Tag and
    ''' adding it again from the node. It keeps the old third column and leaf image. Only the first
    ''' match is replaced.
    ''' </summary>
    Private Sub OnTreeView1Update(ByVal caller As TreeNode)
        Dim bOmitLeaf As Boolean
        gVariables.curTabPage.lvRoot.BeginUpdate()
        Dim i As Integer
        For i = 0 To gVariables.curTabPage.lvRoot.Items.Count - 1
            If gVariables.curTabPage.lvRoot.Items.Item(i).Tag.ToString() = caller.Tag.ToString() Then
                Dim CodeNoteID As String = gVariables.curTabPage.lvRoot.Items.Item(i).SubItems(2).Text
                If gVariables.curTabPage.lvRoot.Items.Item(i).ImageIndex = 5 Then bOmitLeaf = True
                gVariables.curTabPage.lvRoot.Items.Item(i).Remove()
                Call AddListviewSub(gVariables.curTabPage, caller, bOmitLeaf, CodeNoteID)
                Exit For
            End If
        Next
        gVariables.curTabPage.lvRoot.EndUpdate()

    End Sub

    ''' <summary>
    ''' Jumps to a search hit: it switches the current database to the hit's database if needed,
    ''' then selects the node keyed by the hit's ID. A missing node, such as one in a closed
    ''' database, is reported and nothing is selected.
    ''' </summary>
    Private Sub CodeLibSearch1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _CodeLibSearch.lvDoubleClick
        If CType(sender, ListView).Focused Then
            Dim lvi As ListViewItem = CType(sender, ListView).FocusedItem
            With lvi
                If .SubItems(1).Text <> gVariables.strMDB Then
                    gVariables.curTabPage = CType(gVariables.collTabPages.Item(.SubItems(1).Text), ChildPage)
                    gVariables.strMDB = gVariables.curTabPage.Text
                End If
                Try
                    tvCodeItems.SelectedNode = CType(gVariables.curTabPage.collNodes(CStr(.Tag)), TreeNode)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End With
        End If
    End Sub

    ''' <summary>
    ''' Any other list in the viewer holds item IDs of the current database in its Tags, and
    ''' selecting that node runs the normal selection path, including the password check.
    ''' </summary>
    Private Sub CodeLibViewer1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _CodeLibViewer.lvDoubleClick
        ' A file is opened as View opens it.
        If sender Is Me._CodeLibViewer.lvFile Then
            Me._CodeLibViewer.miView.PerformClick()
            Exit Sub
        End If
        Me.tvCodeItems.SelectedNode = CType(gVariables.curTabPage.collNodes(CStr(CType(sender, ListView).SelectedItems(0).Tag)), TreeNode)
    End Sub

    ''' <summary>
    ''' The same Tag strings also name each button's image resource in LoadToolBarImages.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case CType(e.Button.Tag, String)
            Case "tbbOpen"
                Call tbbOpen_Click(Me, Nothing)
            Case "tbbClose"
                Call tbbClose_Click(Me, Nothing)
            Case "tbbSearch"
                Call tbbSearch_Click()
        End Select
    End Sub

#Region " --- Open Database --- "
    ''' <summary>
    ''' Each chosen file is opened in turn; NewMDBConnect reports a failing file itself, and the
    ''' rest still open.
    ''' </summary>
    Private Sub tbbOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenFileDialog1.Filter = "Database (*.GDB)|*.GDB"
        OpenFileDialog1.FileName = ""
        Me.OpenFileDialog1.Multiselect = True
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim i As Integer
            For i = 0 To OpenFileDialog1.FileNames.Length - 1
                NewMDBConnect(OpenFileDialog1.FileNames(i), True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' With a file's path, opens that database: a tab in the viewer listing its items and a node
    ''' with the items nested under it. With a page name, or "" for the current one, closes it.
    ''' </summary>
    Public Sub NewMDBConnect(ByVal caller As String, ByVal bUser As Boolean)
        Dim cp As ChildPage
        ' Page names are file names, so a full path given to open a file never matches here and
        ' takes the opening path below.
        If caller = "" Then caller = gVariables.strMDB
        If gVariables.collTabPages.Contains(caller) Then
            cp = CType(gVariables.collTabPages(caller), ChildPage)
            cp.CloseConnection()
            ' The selection moves to the root first, so it never rests on a removed node.
            Me.tvCodeItems.SelectedNode = Me.tvCodeItems.Nodes(0)
            ' collNodes key "0" is the database node added when the database was opened.
            Me.tvCodeItems.Nodes(0).Nodes.Remove(CType(cp.collNodes("0"), TreeNode))
            gVariables.collTabPages.Remove(caller)
            gVariables.htPassword.Remove(caller)
            ' Removes the search hits of this database, since they would point into a closed page.
            Call LVDelete(caller)
            Me._CodeLibViewer.tbRoot.TabPages.Remove(cp)
            cp.Dispose()
            ' The tab that remains becomes the current database, its page shown.
            Call SetCurrentPage(CType(Me._CodeLibViewer.tbRoot.SelectedTab, ChildPage))
            If Not gVariables.curTabPage Is Nothing Then gVariables.curTabPage.Show()
            ' Syncs the cached index so the handler does not treat the tab that remains as a new
            ' switch.
            Me.tbRootSelectedIndex = Me._CodeLibViewer.tbRoot.SelectedIndex
            Exit Sub
        End If

        Dim pageName As String = Path.GetFileName(caller)
        ' A file with the same name as an open one is ignored, even from another folder.
        If gVariables.collTabPages.Contains(pageName) Then Exit Sub
        cp = New ChildPage(Me)
        cp.Text = pageName
        cp.dbPath = caller
        ' The page's htPassword entry and strMDB are set before OpenConnection; if the open fails,
        ' both are put back.
        gVariables.htPassword(pageName) = ";Password=masterkey"
        gVariables.strMDB = pageName
        Try
            cp.OpenConnection()
        Catch ex As Exception
            gVariables.htPassword.Remove(pageName)
            gVariables.strMDB = If(gVariables.curTabPage Is Nothing, "", gVariables.curTabPage.Text)
            MessageBox.Show(ex.Message, "[" & ex.Source & "] Error! :-(", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Call SetCurrentPage(cp)
        ' The page is registered only after its connection opened.
        gVariables.collTabPages.Add(cp, pageName)

        ' The database node gets Tag 0 and key "0", so items with ParentID 0 attach to it in the
        ' loop below.
        Dim dbNode As New TreeNode(pageName, 0, 0)
        dbNode.Tag = 0
        cp.collNodes.Add(dbNode, "0")
        Dim items As New ArrayList
        ' Rows are read first and nested afterwards, because a child may come back before its
        ' parent. Reading ID 9 with ParentID 4 before ID 4 still works, since both are keyed in
        ' collNodes before any is attached.
        gVariables.FbComm = New FbCommand("SELECT ID, ParentID, Description, bChild, DateAdded, ""Password"" FROM CodeItems WHERE bDelete = 0", cp.FbConn)
        gVariables.FbReader = gVariables.FbComm.ExecuteReader()
        With gVariables.FbReader
            Do While .Read
                Dim tn As New TreeNode(.Item("Description").ToString())
                tn.Tag = CType(.Item("ID"), Integer)
                cp.collNodes.Add(tn, CStr(tn.Tag))
                items.Add(New Object() {tn, CStr(.Item("ParentID")), CType(.Item("bChild"), Boolean), .Item("DateAdded").ToString()})
                ' Any item with a stored password is locked until BeforeSelect accepts its
                ' password.
                If .Item("Password").ToString() <> "" Then cp.arrNodePass.Add(tn.Tag)
            Loop
        End With
        Call CloseReader()
        ' Each item goes under its parent; a top item, or one whose parent is gone, under the database.
        For Each item As Object() In items
            If cp.collNodes.Contains(item(1)) Then
                CType(cp.collNodes(item(1)), TreeNode).Nodes.Add(CType(item(0), TreeNode))
            Else
                dbNode.Nodes.Add(CType(item(0), TreeNode))
            End If
        Next
        ' After nesting, a node with no children gets the leaf images. Every item, at any depth,
        ' also gets a row in the page's flat list.
        For Each item As Object() In items
            Dim tn As TreeNode = CType(item(0), TreeNode)
            If tn.Nodes.Count = 0 Then
                tn.ImageIndex = 5
                tn.SelectedImageIndex = 6
            End If
            Call AddListviewSub(cp, tn, CType(item(2), Boolean), CStr(item(3)))
        Next
        Me.tvCodeItems.Nodes(0).Nodes.Add(dbNode)
        ' Sorts all nodes of the tree alphabetically, databases and items alike.
        Me.tvCodeItems.Sort()
        Me.tvCodeItems.Nodes(0).Expand()
        Me._CodeLibViewer.tbRoot.TabPages.Add(cp)
        Me._CodeLibViewer.tbRoot.SelectedTab = cp
    End Sub

    ''' <summary>Makes a database, or none, the current one.</summary>
    Private Sub SetCurrentPage(ByVal cp As ChildPage)
        ' Keeps curTabPage, strMDB and mdbPath in step; Nothing clears the name and path.
        gVariables.curTabPage = cp
        gVariables.strMDB = If(cp Is Nothing, "", cp.Text)
        gVariables.mdbPath = If(cp Is Nothing, "", cp.dbPath)
    End Sub

    ''' <summary>Reopens a database of the last session.</summary>
    Private Sub AddToMRUList(ByVal dbFile As String, ByVal bUser As Boolean)
        Call NewMDBConnect(dbFile, bUser)
    End Sub
#End Region

#Region " --- Close Database --- "
    Private Sub tbbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' With no database open there is nothing to close.
        If gVariables.collTabPages.Count > 0 Then
            NewMDBConnect("", True)
        End If
    End Sub

    Private Sub miCloseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miCloseAll.Click
        ' The count is taken first because each close shrinks the collection, and each close makes
        ' the remaining selected tab current, so strMDB names the next one.
        Dim i As Integer = gVariables.collTabPages.Count
        For iCount As Integer = 0 To i - 1
            Call NewMDBConnect(gVariables.strMDB, False)
        Next
    End Sub
#End Region

#Region " --- Code Library Search --- "
    ''' <summary>
    ''' The isProcessing flag blocks a second search while one runs. The search gets a table of page
    ''' names to paths built from the open databases.
    ''' </summary>
    Private Sub tbbSearch_Click()
        If gVariables.isProcessing Then
        Else
            Dim ht As Hashtable
            ' Searching in Progress
            gVariables.isProcessing = True

            ht = New Hashtable
            For Each curTP As ChildPage In gVariables.collTabPages
                ht.Add(curTP.Text, curTP.dbPath)
            Next
            Call Me.DoSearchAll(Me.cbSearch.Text.Trim, ht)

            gVariables.isProcessing = False
        End If
    End Sub

    ''' <summary>
    ''' Escapes text for a LIKE pattern: quotes are doubled and '[', '%' and '_' are wrapped in
    ''' brackets. "50%_off" becomes "50[%][_]off". '[' is handled first, so the brackets added for
    ''' '%' and '_' are not escaped again.
    ''' </summary>
    Private Function KeywordFilter(ByVal chWord As String) As String
        Dim Fword As String = chWord
        Fword = Fword.Replace("'", "''")
        Fword = Fword.Replace("[", "[[]")
        Fword = Fword.Replace("%", "[%]")
        Fword = Fword.Replace("_", "[_]")
        Return Fword
    End Function

    ''' <summary>
    ''' Runs one query on every open database and fills the search list with the hits, showing
    ''' per-database progress in Visual Studio's status bar. An empty keyword or no databases
    ''' returns before anything changes.
    ''' </summary>
    Private Sub DoSearchAll(ByVal keyword As String, ByVal fbDBs As Hashtable)
        Dim fbCn As FbConnection
        Dim i As Integer

        If keyword = "" Then Exit Sub
        If fbDBs.Count < 1 Then Exit Sub   ' If no database is loaded do nothing

        Call gVariables.applicationObject.StatusBar.Progress(True, "Searching...", 0, 1)
        If gVariables.SearchWindow.Visible = False Then gVariables.SearchWindow.Visible = True
        Dim lItem As ComboBox.ObjectCollection = Me.cbSearch.Items
        ' The keyword goes to the top of the search box's history only if it is not already there.
        If lItem.IndexOf(keyword) = -1 Then
            lItem.Insert(0, keyword)
        End If

        i = 0
        sqlStr = "SELECT DISTINCT a.ID, a.Description, a.bChild, a.DateAdded FROM "

        sqlStr = sqlStr & "CodeItems a"
        ' CONTAINING is Firebird's case-insensitive substring test; each of the three placeholders
        ' is bound to the same keyword.
        Me.sqlStr = sqlStr & " WHERE a.bDelete = 0 AND (a.Description CONTAINING @Keyword1"
        Me.sqlStr = Me.sqlStr & " OR a.NotesText CONTAINING @Keyword2"
        Me.sqlStr = Me.sqlStr & " OR a.Code CONTAINING @Keyword3"
        Me.sqlStr = Me.sqlStr & ")"

        Me._CodeLibSearch.lvSearch.Items.Clear()
        Me._CodeLibSearch.lvSearch.Invalidate()
        Me._CodeLibSearch.lvSearch.BeginUpdate()

        ' Hashtable order is not the order the databases were opened in; the hits are sorted at
        ' the end anyway.
        Dim dd As IDictionaryEnumerator = fbDBs.GetEnumerator()
        Dim k As Integer = 1
        Do While dd.MoveNext()
            gVariables.applicationObject.StatusBar.Progress(True, CStr(dd.Key) & " Searching...", k, fbDBs.Count)
            k += 1
            ' The connection comes from the open page whose name matches the key; the path stored
            ' as the value is not read.
            For Each curTP As ChildPage In gVariables.collTabPages
                If curTP.Text = CType(dd.Key, String) Then
                    fbCn = curTP.fbConn
                    Exit For
                End If
            Next

            gVariables.FbComm = New FbCommand(sqlStr, fbCn)
            gVariables.FbComm.Parameters.Add("@Keyword1", keyword)
            gVariables.FbComm.Parameters.Add("@Keyword2", keyword)
            gVariables.FbComm.Parameters.Add("@Keyword3", keyword)
            Try
                gVariables.FbReader = gVariables.FbComm.ExecuteReader()
                Do While gVariables.FbReader.Read
                    Call AddListView(Me._CodeLibSearch.lvSearch, gVariables.FbReader("Description").ToString(), CStr(dd.Key), gVariables.FbReader("DateAdded").ToString(), CType(gVariables.FbReader("ID"), Integer), CType(gVariables.FbReader("bChild"), Boolean))
                    i += 1
                Loop
            Catch ex As Exception
                ' A failing database is reported and the search goes on with the next; Finally
                ' releases its reader and command.
                MessageBox.Show(ex.Message, "[" & ex.Source & "] Error! :-(", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If Not gVariables.FbReader Is Nothing Then gVariables.FbReader.Close()
                If Not gVariables.FbComm Is Nothing Then gVariables.FbComm.Dispose()
            End Try
        Loop
        ' The total counts hits across all databases. A caption over 50 characters is cut to its
        ' first 50 plus "...".
        gVariables.Caption = gVariables.SearchCaption & " for " & keyword & " - " & CStr(i) & " found"
        If gVariables.Caption.Length > 50 Then
            gVariables.Caption = gVariables.Caption.Substring(0, 50) & "..."
        End If
        gVariables.SearchWindow.Caption = gVariables.Caption
        ' Mono sorts as each hit is added, before it has its columns; the hits are sorted once all are in.
        Me._CodeLibSearch.lvSearch.Sort()
        Call Me._CodeLibSearch.lvSearch.EndUpdate()
        Call Me.cbSearch.Focus()
        Call gVariables.applicationObject.StatusBar.Progress(False, String.Empty, 0, 0)
    End Sub
#End Region

#Region " -- BASE256/64 to String Conversion or VICE VERSA --- "
    ''' <summary>
    ''' Reverses the note encoding: Base64 to bytes, inflates them with SharpZipLib, and reads the
    ''' result as ASCII, so any byte above 127 becomes '?'.
    ''' </summary>
    Public Shared Function StrFromBase64(ByVal fromString As String) As String
        Dim inputBytes() As Byte = Convert.FromBase64String(fromString)

        Dim inputZipStream As New InflaterInputStream(New MemoryStream(inputBytes))

        Dim outputStr As StringBuilder
        outputStr = New StringBuilder

        ' The buffer holds 100001 bytes; ASCII is one byte per character, so no character is ever
        ' split between reads.
        Dim outBuf(100000) As Byte, bytesRead As Integer

        Do
            bytesRead = inputZipStream.Read(outBuf, 0, outBuf.Length)
            If bytesRead > 0 Then
                outputStr.Append(System.Text.Encoding.ASCII.GetString(outBuf, 0, bytesRead))
            Else
                Exit Do
            End If
        Loop

        StrFromBase64 = outputStr.ToString()
    End Function
#End Region

#Region " -- CLEAR ATTACHMENT CONTENTS ON INIT --- "
    ''' <summary>
    ''' Empties every part of the viewer that shows an item, so a newly selected item never shows
    ''' leftovers of the one before.
    ''' </summary>
    Private Sub ClearContents()
        Me._CodeLibViewer.rtbNotes.Clear()
        Me._CodeLibViewer.tacCode.Text = ""
        Me._CodeLibViewer.lvFile.Items.Clear()
        Me._CodeLibViewer.lvFile.Invalidate()
        ' The last file row added is no longer shown, so the reference is dropped.
        gVariables.fileLVI = Nothing

        Me._CodeLibViewer.lvDependencies.Items.Clear()
        Me._CodeLibViewer.lvDependencies.Invalidate()
        Me._CodeLibViewer.lvChildParent.Items.Clear()
        Me._CodeLibViewer.lvChildParent.Invalidate()
    End Sub
#End Region
End Class
