Partial Class CodeLibFBVS
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                If Not Me._CodeLibViewer Is Nothing AndAlso Not gVariables.collTabPages Is Nothing Then
                    If CType(GetSetting(gVariables.AppName, "Settings", "SaveState", "False"), Boolean) = True Then
                        If Not Me.tvCodeItems.SelectedNode Is Nothing AndAlso Not Me.tvCodeItems.SelectedNode.Tag Is Nothing Then
                            SaveSetting(gVariables.AppName, "Settings", "StateFBID", Me.tvCodeItems.SelectedNode.Tag.ToString())
                            SaveSetting(gVariables.AppName, "Settings", "StateFBDB", Split(Me.tvCodeItems.SelectedNode.FullPath, "\")(1))
                        Else
                            SaveSetting(gVariables.AppName, "Settings", "StateFBID", "0")
                            SaveSetting(gVariables.AppName, "Settings", "StateFBDB", "")
                        End If
                    End If
                    Try
                        DeleteSetting(gVariables.AppName, "Settings\GDB")
                    Catch err As Exception
                    End Try
                    Dim i As Integer
                    For i = 0 To Me._CodeLibViewer.tbRoot.TabPages.Count - 1
                        SaveSetting(gVariables.AppName, "Settings\GDB", "Database" & i.ToString(), CType(gVariables.collTabPages(Me._CodeLibViewer.tbRoot.TabPages(i).Text), ChildPage).dbPath)
                        CType(gVariables.collTabPages(Me._CodeLibViewer.tbRoot.TabPages(i).Text), ChildPage).CloseConnection()
                    Next
                End If
                If Not gVariables.curTabPage Is Nothing Then
                    gVariables.curTabPage.Dispose()
                End If
                gVariables.collTabPages = Nothing
                If Not Me._CodeLibSearch Is Nothing Then
                    Me._CodeLibSearch.Dispose()
                End If
                If Not Me._CodeLibViewer Is Nothing Then
                    Me._CodeLibViewer.Dispose()
                End If
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents tvCodeItems As System.Windows.Forms.TreeView
    Friend WithEvents tbbOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSearch As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents miClose As System.Windows.Forms.MenuItem
    Friend WithEvents miCloseAll As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cbSearch As System.Windows.Forms.ComboBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmClose As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Public Shared WithEvents imageList2 As System.Windows.Forms.ImageList

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CodeLibFBVS))
        Me.tvCodeItems = New System.Windows.Forms.TreeView
        Me.imageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbbOpen = New System.Windows.Forms.ToolBarButton
        Me.tbbClose = New System.Windows.Forms.ToolBarButton
        Me.cmClose = New System.Windows.Forms.ContextMenu
        Me.miClose = New System.Windows.Forms.MenuItem
        Me.miCloseAll = New System.Windows.Forms.MenuItem
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbbSearch = New System.Windows.Forms.ToolBarButton
        Me.cbSearch = New System.Windows.Forms.ComboBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'tvCodeItems
        '
        Me.tvCodeItems.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvCodeItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvCodeItems.HideSelection = False
        Me.tvCodeItems.HotTracking = True
        Me.tvCodeItems.ImageIndex = 2
        Me.tvCodeItems.ImageList = Me.imageList2
        Me.tvCodeItems.ItemHeight = 18
        Me.tvCodeItems.Location = New System.Drawing.Point(0, 24)
        Me.tvCodeItems.Name = "tvCodeItems"
        Me.tvCodeItems.SelectedImageIndex = 2
        Me.tvCodeItems.ShowRootLines = False
        Me.tvCodeItems.Size = New System.Drawing.Size(300, 376)
        Me.tvCodeItems.Sorted = True
        Me.tvCodeItems.TabIndex = 1
        '
        'imageList2
        '
        Me.imageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.imageList2.ImageStream = CType(resources.GetObject("imageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.AutoSize = False
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbOpen, Me.tbbClose, Me.ToolBarButton1, Me.tbbSearch})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.imageList2
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(300, 24)
        Me.ToolBar1.TabIndex = 2
        '
        'tbbOpen
        '
        Me.tbbOpen.Tag = "tbbOpen"
        Me.tbbOpen.ToolTipText = "Open"
        '
        'tbbClose
        '
        Me.tbbClose.DropDownMenu = Me.cmClose
        Me.tbbClose.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbClose.Tag = "tbbClose"
        Me.tbbClose.ToolTipText = "Close"
        '
        'cmClose
        '
        Me.cmClose.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miClose, Me.miCloseAll})
        '
        'miClose
        '
        Me.miClose.Index = 0
        Me.miClose.Text = "Close"
        '
        'miCloseAll
        '
        Me.miCloseAll.Index = 1
        Me.miCloseAll.Text = "Close All"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbSearch
        '
        Me.tbbSearch.Tag = "tbbSearch"
        Me.tbbSearch.ToolTipText = "Search"
        '
        'cbSearch
        '
        Me.cbSearch.Location = New System.Drawing.Point(126, 0)
        Me.cbSearch.Name = "cbSearch"
        Me.cbSearch.Size = New System.Drawing.Size(100, 21)
        Me.cbSearch.TabIndex = 4
        '
        'CodeLibFBVS
        '
        Me.Controls.Add(Me.tvCodeItems)
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "CodeLibFBVS"
        Me.Size = New System.Drawing.Size(300, 400)
        Me.ResumeLayout(False)

    End Sub
End Class
