Imports System.Windows.Forms
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.SqlClient
Partial Public Class ChildPage
    Inherits TabPage

    'hashtable of id's used to access nodes in treeView
    Dim _curNodeKeys As New Collection
    Public arrNodePass As New ArrayList
    Private _mdbPath As String
    Private _syntax As String
    Private _frmMain As CodeLibFBVS
    Private lvRootWidth As Integer

#Region " Windows Form Designer generated code "

    Public Sub New(ByRef sender As CodeLibFBVS)
        MyBase.New()
        _frmMain = sender
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub ResizeColumns(ByVal sender As Object, _
ByVal e As EventArgs) Handles lvRoot.Resize
        Select Case CStr(CType(sender, ListView).Tag)
            Case "lvRoot"
                If lvRootWidth <> lvRoot.Width Then
                    ' Resize can fire before all three columns exist. The stored width is updated
                    ' only once they do, so a later resize still applies.
                    If lvRoot.Columns.Count = 3 Then
                        lvRootWidth = lvRoot.Width
                        Dim IntWidth As Integer
                        ' Column 0 takes the width left after 251 pixels for the other columns,
                        ' but never less than its designed 330; at the designed width of 848 it
                        ' becomes 597.
                        IntWidth = lvRootWidth - 251
                        If IntWidth < 330 Then IntWidth = 330
                        lvRoot.Columns(0).Width = IntWidth
                    End If
                End If

        End Select
    End Sub

    Private Sub SelectNode(ByVal sender As Object, _
    ByVal e As EventArgs) Handles lvRoot.DoubleClick
        'Navigate to corresponding node in treeView
        'and insert into rtb
        If DirectCast(sender, ListView).SelectedItems.Count = 0 Then Exit Sub
        ' Each item's Tag is a key into curNodeKeys, so every listed entry needs a matching key
        ' there.
        _frmMain.tvCodeItems.SelectedNode = _curNodeKeys.Item(CStr(DirectCast(sender, ListView).SelectedItems(0).Tag))
    End Sub

    Private Sub lvKeyUP(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvRoot.KeyUp
        Select Case e.KeyCode
            Case Windows.Forms.Keys.Enter
                ' Enter selects a node only while the list has focus.
                If lvRoot.Focused = False Then Exit Sub
                SelectNode(sender, Nothing)
        End Select 'ListView lvRoot


    End Sub

#End Region

    ''' <summary>
    ''' dbPath must be set before this is called, since it forms part of the connection string.
    ''' </summary>
    Public Sub OpenConnection()
        _FbConn = New FirebirdSql.Data.FirebirdClient.FbConnection(gVariables.strProvider & dbPath & gVariables.htPassword.Item(gVariables.strMDB).ToString)
        _FbConn.Open()
    End Sub
    Dim _FbConn As FirebirdSql.Data.FirebirdClient.FbConnection
    Public lvRootItemSorter As ListViewItemComparer
    ReadOnly Property FbConn() As FirebirdSql.Data.FirebirdClient.FbConnection
        Get
            Return Me._FbConn
        End Get
    End Property
    Public Sub CloseConnection()
        'Property to store connection
        'control connection from this class. aid Code editing
        'when sharing sConnection
        If Not _FbConn Is Nothing Then
            _FbConn.Close()
            ' Close alone leaves the connection pooled; ClearPool also drops the pooled
            ' connections.
            FbConnection.ClearPool(_FbConn)
        End If
    End Sub
    Property collNodes() As Collection
        Get
            Return Me._curNodeKeys
        End Get
        Set(ByVal Value As Collection)
            Me._curNodeKeys = Value
        End Set

    End Property
    Property dbPath() As String
        Get
            Return Me._mdbPath
        End Get
        Set(ByVal Value As String)
            Me._mdbPath = Value
        End Set
    End Property
    Private Sub lvRoot_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvRoot.VisibleChanged
        ' Mono leaves the column headers under the items of a list laid out while hidden; sorted
        ' again once it shows, the list is laid out anew with its headers on top.
        If lvRoot.Visible Then lvRoot.Sort()
    End Sub
    Private Sub lvRoot_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvRoot.ColumnClick
        Me.Cursor = Cursors.WaitCursor
        lvRootItemSorter.SortColumn = e.Column
        lvRoot.Sort()
        Me.Cursor = Cursors.Default
    End Sub

End Class
