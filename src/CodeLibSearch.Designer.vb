Partial Class CodeLibSearch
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lvSearch As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvSearch = New System.Windows.Forms.ListView
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lvSearch
        '
        Me.lvSearch.Location = New System.Drawing.Point(0, 0)
        Me.lvSearch.Name = "lvSearch"
        Me.lvSearch.Font = New System.Drawing.Font("Tahoma", CType(8.25!, System.Single), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvSearch.Size = New System.Drawing.Size(462, 120)
        Me.lvSearch.TabIndex = 1
        Me.lvSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvSearch.FullRowSelect = True
        Me.lvSearch.GridLines = True
        Me.lvSearch.View = System.Windows.Forms.View.Details
        Me.ColumnHeader8.Text = "Node"
        Me.ColumnHeader8.Width = 228
        Me.ColumnHeader9.Text = "Database"
        Me.ColumnHeader10.Text = "Date Added"
        Me.ColumnHeader10.Width = 150
        Me.Controls.Add(Me.lvSearch)
        Me.Name = "ctlSearch"
        Me.lvSearch.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10})
        Me.Size = New System.Drawing.Size(462, 120)
        Me.ResumeLayout(False)

    End Sub

End Class
