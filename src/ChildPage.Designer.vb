Imports System.Windows.Forms
Partial Class ChildPage

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lvRoot As System.Windows.Forms.ListView

    'TabPage overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip()
        Me.lvRoot = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'lvRoot
        '
        With Me.lvRoot
            .Dock = System.Windows.Forms.DockStyle.Fill
            .Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            .FullRowSelect = True
            .GridLines = True
            .Location = New System.Drawing.Point(0, 26)
            .MultiSelect = False
            .Name = "lvRoot"
            .Size = New System.Drawing.Size(848, 369)
            .HideSelection = False
            .Sorting = System.Windows.Forms.SortOrder.Ascending
            .TabIndex = 1
            .Tag = "lvRoot"
            .View = System.Windows.Forms.View.Details
            .Columns.Add("Node", 330, HorizontalAlignment.Left)
            .Columns.Add("Class", 90, HorizontalAlignment.Left)
            .Columns.Add("Date Added", 140, HorizontalAlignment.Left)
        End With
        Me.lvRootItemSorter = New ListViewItemComparer(0, System.Windows.Forms.SortOrder.None, ListViewItemComparer.ComparerMode.String)
        Dim _comparerModeArray(2) As ListViewItemComparer.ComparerMode
        _comparerModeArray(0) = ListViewItemComparer.ComparerMode.String
        _comparerModeArray(1) = ListViewItemComparer.ComparerMode.String
        _comparerModeArray(2) = ListViewItemComparer.ComparerMode.DateTime
        lvRootItemSorter.ComparerModes = _comparerModeArray
        Me.lvRoot.ListViewItemSorter = lvRootItemSorter
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvRoot})

        Me.Size = New System.Drawing.Size(292, 266)
        Me.ResumeLayout(False)

    End Sub

End Class
