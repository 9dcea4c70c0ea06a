Imports System.Reflection
Imports FirebirdSql.Data.FirebirdClient
Imports FirebirdSql.Data.Isql
Imports ICSharpCode.SharpZipLib.Zip.Compression.Streams

''' <summary>
''' The stand-in IDE with the add-in loaded and, unless asked otherwise, the Code Library open; it
''' makes databases from src/CodeLibrary.sql in a temporary folder and answers the add-in's dialogs.
''' </summary>
Public Class Session
    Implements IDisposable

    Public ReadOnly Ide As IDE.Ide
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ' The titles of the dialogs that were answered, and of those that nothing was queued for.
    Public ReadOnly Answered As New List(Of String)
    Public ReadOnly Unexpected As New List(Of String)
    Private ReadOnly answers As New Queue(Of Action(Of Form))
    Private answering As Form
    Private WithEvents ticker As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal openLibrary As Boolean = True, Optional ByVal keepSettings As Boolean = False)
        Directory.CreateDirectory(Folder)
        If Not keepSettings Then
            Try
                DeleteSetting(CodeLibFBVS.gVariables.AppName)
            Catch ex As ArgumentException
            End Try
        End If
        Ide = New IDE.Ide()
        Ide.Show()
        ticker.Start()
        If openLibrary Then Ide.Standard.Items(0).PerformClick()
    End Sub

    Public ReadOnly Property Library() As CodeLibFBVS.CodeLibFBVS
        Get
            Return CodeLibFBVS.gVariables._CodeLibFBVS
        End Get
    End Property

    Public ReadOnly Property Viewer() As CodeLibFBVS.CodeLibViewer
        Get
            Return Library._CodeLibViewer
        End Get
    End Property

    Public ReadOnly Property SearchList() As ListView
        Get
            Return Library._CodeLibSearch.lvSearch
        End Get
    End Property

    ''' <summary>The node of an item of an open database, by its ID.</summary>
    Public Function Node(ByVal database As String, ByVal ID As Integer) As TreeNode
        Return CType(CType(CodeLibFBVS.gVariables.collTabPages(database), CodeLibFBVS.ChildPage).collNodes(CStr(ID)), TreeNode)
    End Function

    ''' <summary>
    ''' A library with the items Strings (1) holding Reverse (2, with two files, a missing linked
    ''' one, and Trim as its dependency) and Trim (3), a deleted item (5), and Secret (4), locked with "pw".
    ''' Strings and Secret were added in 2023 and 2024, the others today.
    ''' </summary>
    Public Function MakeDatabase(ByVal name As String) As String
        Dim file As String = Path.Combine(Folder, name)
        Dim connection As String = "DataSource=localhost;User=SYSDBA;Password=masterkey;Database=" & file
        FbConnection.CreateDatabase(connection)
        Using cn As New FbConnection(connection)
            cn.Open()
            Dim script As New FbScript(IO.File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CodeLibrary.sql")))
            script.Parse()
            Dim batch As New FbBatchExecution(cn)
            batch.AppendSqlStatements(script)
            batch.Execute()
            Dim item As String = "INSERT INTO CodeItems (ID, ParentID, Description, bChild, Notes, NotesText, Code, ""Password"") VALUES (@ID, @ParentID, @Description, @bChild, @Notes, @NotesText, @Code, @Password)"
            Run(cn, item, 1, 0, "Strings", 0, Deflate("{\rtf1 Text helpers\par}"), "Text helpers", "", "")
            Run(cn, item, 2, 1, "Reverse", 1, Deflate("{\rtf1 Reverses a string in " & name & "\par}"), "Reverses a string in " & name, "Dim s As String = StrReverse(text)" & vbLf & "Return s", "")
            Run(cn, item, 3, 1, "Trim", 1, "", "", "Return text.Trim()", "")
            Run(cn, item, 4, 0, "Secret", 1, "", "", "Return key", CodeLibFBVS.gVariables.Encrypt("pw", CodeLibFBVS.gVariables.EncryptionKey))
            Run(cn, "UPDATE CodeItems SET DateAdded = @DateAdded WHERE ID = @ID", New Date(2023, 11, 20), 1)
            Run(cn, "UPDATE CodeItems SET DateAdded = @DateAdded WHERE ID = @ID", New Date(2024, 3, 1), 4)
            Dim files As String = "INSERT INTO CodeFiles (ID, CodeID, FileName, DateModified, FileSize, ""File"") VALUES (@ID, 2, @FileName, @DateModified, @FileSize, @File)"
            Run(cn, files, 1, "notes.txt", New Date(2020, 1, 2), 12345, System.Text.Encoding.ASCII.GetBytes("stored file"))
            IO.File.WriteAllText(Path.Combine(Folder, "linked.txt"), "linked file")
            Run(cn, files, 3, Path.Combine(Folder, "gone.txt"), New Date(2019, 1, 2), 0, Nothing)
            Run(cn, files, 2, Path.Combine(Folder, "linked.txt"), New Date(2021, 1, 2), 11, Nothing)
            Run(cn, item, 5, 1, "Old reverse", 1, "", "", "", "")
            Run(cn, "UPDATE CodeItems SET bDelete = 1 WHERE ID = @ID", 5)
            Run(cn, "INSERT INTO CodeDependencies (CodeID, DependencyID) VALUES (@CodeID, @DependencyID)", 2, 3)
        End Using
        Return file
    End Function

    ''' <summary>Makes the libraries and opens them, in that order.</summary>
    Public Sub OpenDatabases(ByVal ParamArray names As String())
        For Each name As String In names
            Library.NewMDBConnect(MakeDatabase(name), True)
        Next
    End Sub

    Private Shared Sub Run(ByVal cn As FbConnection, ByVal sql As String, ByVal ParamArray values As Object())
        Using cmd As New FbCommand(sql, cn)
            Dim names = System.Text.RegularExpressions.Regex.Matches(sql, "@\w+")
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.Add(names(i).Value, If(values(i), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Notes as the add-in keeps them: deflated, then Base64.</summary>
    Private Shared Function Deflate(ByVal text As String) As String
        Dim buffer As New MemoryStream
        Using zip As New DeflaterOutputStream(buffer)
            Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(text)
            zip.Write(bytes, 0, bytes.Length)
        End Using
        Return Convert.ToBase64String(buffer.ToArray())
    End Function

    ''' <summary>Searches the open databases as a user does: the keyword in the combo, then Search.</summary>
    Public Sub Search(ByVal keyword As String)
        Library.cbSearch.Text = keyword
        Fire(Library.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(Library.tbbSearch))
    End Sub

    ''' <summary>Chooses files in the open dialog that shows, as a user types their names and presses Open.</summary>
    Public Shared Sub ChooseFiles(ByVal dialog As FileDialog, ByVal ParamArray files As String())
        Dim field As Func(Of String, Object) = Function(name) GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
        CType(field("fileNameComboBox"), ComboBox).Text = String.Join(" ", files.Select(Function(f) """" & f & """"))
        CType(field("openSaveButton"), Button).PerformClick()
    End Sub

    ''' <summary>Queues answers for the next modal dialogs, in the order they show.</summary>
    Public Sub Answer(ByVal ParamArray steps As Action(Of Form)())
        For Each [step] In steps
            answers.Enqueue([step])
        Next
    End Sub

    Public Shared Function Press(ByVal result As DialogResult) As Action(Of Form)
        ' A common dialog shows the same form again, still holding its last result.
        Return Sub(dialog)
                   dialog.DialogResult = DialogResult.None
                   dialog.DialogResult = result
               End Sub
    End Function

    Private Sub ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ticker.Tick
        Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso f IsNot answering)
        If dialog Is Nothing Then Return
        ' A dialog is answered once, until it hides.
        answering = dialog
        AddHandler dialog.VisibleChanged, AddressOf Hidden
        If answers.Count = 0 Then
            Unexpected.Add(dialog.Text)
            dialog.DialogResult = DialogResult.Cancel
        Else
            Answered.Add(dialog.Text)
            answers.Dequeue()(dialog)
        End If
    End Sub

    Private Sub Hidden(ByVal sender As Object, ByVal e As EventArgs)
        If CType(sender, Form).Visible Then Return
        RemoveHandler CType(sender, Form).VisibleChanged, AddressOf Hidden
        answering = Nothing
    End Sub

    ''' <summary>Raises a control's event as a user's action would, through its protected On method.</summary>
    Public Shared Sub Fire(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Ide.IsDisposed Then Ide.Close()
        For Each left As Form In Application.OpenForms.Cast(Of Form)().ToList()
            left.Close()
        Next
        ticker.Dispose()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
