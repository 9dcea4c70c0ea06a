Partial Class CodeLibViewer
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
  Friend WithEvents miNotesCopy As System.Windows.Forms.MenuItem
  Friend WithEvents miNotesSelectAll As System.Windows.Forms.MenuItem
  Friend WithEvents cmCode As System.Windows.Forms.ContextMenu
  Friend WithEvents miCodeCopy As System.Windows.Forms.MenuItem
  Friend WithEvents miCodeSelectAll As System.Windows.Forms.MenuItem
  Friend WithEvents miInsert As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
  Friend WithEvents cmFile As System.Windows.Forms.ContextMenu
  Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
  Friend WithEvents tbContent As System.Windows.Forms.TabControl
  Friend WithEvents tpNotes As System.Windows.Forms.TabPage
  Friend WithEvents rtbNotes As System.Windows.Forms.RichTextBox
  Friend WithEvents tpFiles As System.Windows.Forms.TabPage
  Friend WithEvents lvFile As System.Windows.Forms.ListView
  Friend WithEvents tpCode As System.Windows.Forms.TabPage
  Friend WithEvents tacCode As ICSharpCode.TextEditor.TextEditorControl
  Friend WithEvents tpDependencies As System.Windows.Forms.TabPage
  Friend WithEvents lvDependencies As System.Windows.Forms.ListView
  Friend WithEvents tpChildParent As System.Windows.Forms.TabPage
  Friend WithEvents lvChildParent As System.Windows.Forms.ListView
  Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
  Friend WithEvents miView As System.Windows.Forms.MenuItem
  Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
  Friend WithEvents cmNotes As System.Windows.Forms.ContextMenu
  Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
  Friend WithEvents tbRoot As System.Windows.Forms.TabControl
  Friend WithEvents miExport As System.Windows.Forms.MenuItem

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.tbContent = New System.Windows.Forms.TabControl
    Me.cmFile = New System.Windows.Forms.ContextMenu
    Me.miExport = New System.Windows.Forms.MenuItem
    Me.miView = New System.Windows.Forms.MenuItem
    Me.tpNotes = New System.Windows.Forms.TabPage
    Me.rtbNotes = New System.Windows.Forms.RichTextBox
    Me.cmNotes = New System.Windows.Forms.ContextMenu
    Me.miNotesCopy = New System.Windows.Forms.MenuItem
    Me.miNotesSelectAll = New System.Windows.Forms.MenuItem
    Me.tpCode = New System.Windows.Forms.TabPage
    Me.tacCode = New ICSharpCode.TextEditor.TextEditorControl
    Me.cmCode = New System.Windows.Forms.ContextMenu
    Me.miInsert = New System.Windows.Forms.MenuItem
    Me.MenuItem1 = New System.Windows.Forms.MenuItem
    Me.miCodeCopy = New System.Windows.Forms.MenuItem
    Me.miCodeSelectAll = New System.Windows.Forms.MenuItem
    Me.tpFiles = New System.Windows.Forms.TabPage
    Me.lvFile = New System.Windows.Forms.ListView
    Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
    Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
    Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
    Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
    Me.tpDependencies = New System.Windows.Forms.TabPage
    Me.lvDependencies = New System.Windows.Forms.ListView
    Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
    Me.tpChildParent = New System.Windows.Forms.TabPage
    Me.lvChildParent = New System.Windows.Forms.ListView
    Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
    Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
    Me.tbRoot = New System.Windows.Forms.TabControl
    Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
    Me.tbContent.SuspendLayout()
    Me.tpNotes.SuspendLayout()
    Me.tpCode.SuspendLayout()
    Me.tpFiles.SuspendLayout()
    Me.tpDependencies.SuspendLayout()
    Me.tpChildParent.SuspendLayout()
    Me.SuspendLayout()
    '
    'tbContent
    '
    Me.tbContent.Alignment = System.Windows.Forms.TabAlignment.Bottom
    Me.tbContent.Controls.Add(Me.tpNotes)
    Me.tbContent.Controls.Add(Me.tpCode)
    Me.tbContent.Controls.Add(Me.tpFiles)
    Me.tbContent.Controls.Add(Me.tpDependencies)
    Me.tbContent.Controls.Add(Me.tpChildParent)
    Me.tbContent.Dock = System.Windows.Forms.DockStyle.Fill
    Me.tbContent.Location = New System.Drawing.Point(0, 0)
    Me.tbContent.Name = "tbContent"
    Me.tbContent.SelectedIndex = 0
    Me.tbContent.Size = New System.Drawing.Size(588, 510)
    Me.tbContent.TabIndex = 1
    '
    'cmFile
    '
    Me.cmFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miExport, Me.miView})
    '
    'miExport
    '
    Me.miExport.Index = 0
    Me.miExport.Text = "&Export"
    '
    'miView
    '
    Me.miView.Index = 1
    Me.miView.Text = "&View"
    '
    'tpNotes
    '
    Me.tpNotes.Controls.Add(Me.rtbNotes)
    Me.tpNotes.ImageIndex = 15
    Me.tpNotes.Location = New System.Drawing.Point(4, 4)
    Me.tpNotes.Name = "tpNotes"
    Me.tpNotes.Size = New System.Drawing.Size(580, 484)
    Me.tpNotes.TabIndex = 0
    Me.tpNotes.Text = "Notes"
    '
    'rtbNotes
    '
    Me.rtbNotes.ContextMenu = Me.cmNotes
    Me.rtbNotes.Dock = System.Windows.Forms.DockStyle.Fill
    Me.rtbNotes.Location = New System.Drawing.Point(0, 0)
    Me.rtbNotes.Name = "rtbNotes"
    Me.rtbNotes.ReadOnly = True
    Me.rtbNotes.Size = New System.Drawing.Size(580, 484)
    Me.rtbNotes.TabIndex = 0
    Me.rtbNotes.HideSelection = False
    Me.rtbNotes.Text = ""
    '
    'cmNotes
    '
    Me.cmNotes.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miNotesCopy, Me.miNotesSelectAll})
    '
    'miNotesCopy
    '
    Me.miNotesCopy.Index = 0
    Me.miNotesCopy.Text = "Cop&y"
    '
    'miNotesSelectAll
    '
    Me.miNotesSelectAll.Index = 1
    Me.miNotesSelectAll.Text = "Select A&ll"
    '
    'tpCode
    '
    Me.tpCode.Controls.Add(Me.tacCode)
    Me.tpCode.ImageIndex = 10
    Me.tpCode.Location = New System.Drawing.Point(4, 4)
    Me.tpCode.Name = "tpCode"
    Me.tpCode.Size = New System.Drawing.Size(580, 484)
    Me.tpCode.TabIndex = 1
    Me.tpCode.Text = "Code"
    Me.tpCode.Visible = False
    '
    'tacCode
    '
    Me.tacCode.ContextMenu = Me.cmCode
    Me.tacCode.Dock = System.Windows.Forms.DockStyle.Fill
    Me.tacCode.Location = New System.Drawing.Point(0, 0)
    Me.tacCode.Name = "tacCode"
    Me.tacCode.Document.ReadOnly = True
    Me.tacCode.Size = New System.Drawing.Size(580, 484)
    Me.tacCode.TabIndex = 0
    Me.tacCode.Text = ""
    '
    'cmCode
    '
    Me.cmCode.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miInsert, Me.MenuItem1, Me.miCodeCopy, Me.miCodeSelectAll})
    '
    'miInsert
    '
    Me.miInsert.Index = 0
    Me.miInsert.Text = "Insert In Project"
    '
    'MenuItem1
    '
    Me.MenuItem1.Index = 1
    Me.MenuItem1.Text = "-"
    '
    'miCodeCopy
    '
    Me.miCodeCopy.Index = 2
    Me.miCodeCopy.Text = "Cop&y"
    '
    'miCodeSelectAll
    '
    Me.miCodeSelectAll.Index = 3
    Me.miCodeSelectAll.Text = "Select A&ll"
    '
    'tpFiles
    '
    Me.tpFiles.Controls.Add(Me.lvFile)
    Me.tpFiles.ImageIndex = 11
    Me.tpFiles.Location = New System.Drawing.Point(4, 4)
    Me.tpFiles.Name = "tpFiles"
    Me.tpFiles.Size = New System.Drawing.Size(580, 484)
    Me.tpFiles.TabIndex = 2
    Me.tpFiles.Text = "Files"
    Me.tpFiles.Visible = False
    '
    'lvFile
    '
    Me.lvFile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lvFile.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
    Me.lvFile.ContextMenu = Me.cmFile
    Me.lvFile.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lvFile.FullRowSelect = True
    Me.lvFile.GridLines = True
    Me.lvFile.Location = New System.Drawing.Point(0, 0)
    Me.lvFile.Name = "lvFile"
    Me.lvFile.Size = New System.Drawing.Size(580, 484)
    Me.lvFile.TabIndex = 0
    Me.lvFile.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader1
    '
    Me.ColumnHeader1.Text = "Filename"
    Me.ColumnHeader1.Width = 200
    '
    'ColumnHeader2
    '
    Me.ColumnHeader2.Text = "Modified"
    Me.ColumnHeader2.Width = 150
    '
    'ColumnHeader3
    '
    Me.ColumnHeader3.Text = "Date Added"
    Me.ColumnHeader3.Width = 150
    '
    'ColumnHeader4
    '
    Me.ColumnHeader4.Text = "Size"
    '
    'tpDependencies
    '
    Me.tpDependencies.Controls.Add(Me.lvDependencies)
    Me.tpDependencies.ImageIndex = 16
    Me.tpDependencies.Location = New System.Drawing.Point(4, 4)
    Me.tpDependencies.Name = "tpDependencies"
    Me.tpDependencies.Size = New System.Drawing.Size(580, 484)
    Me.tpDependencies.TabIndex = 4
    Me.tpDependencies.Text = "Dependencies"
    Me.tpDependencies.Visible = False
    '
    'lvDependencies
    '
    Me.lvDependencies.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5})
    Me.lvDependencies.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lvDependencies.FullRowSelect = True
    Me.lvDependencies.GridLines = True
    Me.lvDependencies.Location = New System.Drawing.Point(0, 0)
    Me.lvDependencies.Name = "lvDependencies"
    Me.lvDependencies.Size = New System.Drawing.Size(580, 484)
    Me.lvDependencies.TabIndex = 0
    Me.lvDependencies.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader5
    '
    Me.ColumnHeader5.Text = "Node"
    Me.ColumnHeader5.Width = 425
    '
    'tpChildParent
    '
    Me.tpChildParent.Controls.Add(Me.lvChildParent)
    Me.tpChildParent.ImageIndex = 7
    Me.tpChildParent.Location = New System.Drawing.Point(4, 4)
    Me.tpChildParent.Name = "tpChildParent"
    Me.tpChildParent.Size = New System.Drawing.Size(580, 484)
    Me.tpChildParent.TabIndex = 5
    Me.tpChildParent.Text = "Child Nodes"
    Me.tpChildParent.Visible = False
    '
    'lvChildParent
    '
    Me.lvChildParent.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6, Me.ColumnHeader7})
    Me.lvChildParent.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lvChildParent.FullRowSelect = True
    Me.lvChildParent.GridLines = True
    Me.lvChildParent.Location = New System.Drawing.Point(0, 0)
    Me.lvChildParent.Name = "lvChildParent"
    Me.lvChildParent.Size = New System.Drawing.Size(580, 484)
    Me.lvChildParent.TabIndex = 0
    Me.lvChildParent.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader6
    '
    Me.ColumnHeader6.Text = "Node"
    Me.ColumnHeader6.Width = 275
    '
    'ColumnHeader7
    '
    Me.ColumnHeader7.Text = "Date Added"
    Me.ColumnHeader7.Width = 150
    '
    'tbRoot
    '
    Me.tbRoot.Dock = System.Windows.Forms.DockStyle.Fill
    Me.tbRoot.Location = New System.Drawing.Point(0, 0)
    Me.tbRoot.Name = "tbRoot"
    Me.tbRoot.SelectedIndex = 0
    Me.tbRoot.Size = New System.Drawing.Size(588, 510)
    Me.tbRoot.TabIndex = 3
    '
    'CodeLibViewer
    '
    Me.Controls.Add(Me.tbContent)
    Me.Controls.Add(Me.tbRoot)
    Me.Name = "CodeLibViewer"
    Me.Size = New System.Drawing.Size(588, 510)
    Me.tbContent.ResumeLayout(False)
    Me.tpNotes.ResumeLayout(False)
    Me.tpCode.ResumeLayout(False)
    Me.tpFiles.ResumeLayout(False)
    Me.tpDependencies.ResumeLayout(False)
    Me.tpChildParent.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
