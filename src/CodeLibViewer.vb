Imports System.IO
Imports FirebirdSql.Data.FirebirdClient
Imports ICSharpCode.TextEditor

<System.Runtime.InteropServices.ProgId("CodeLibFBVS.CodeLibViewer"), _
 System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), _
 System.Runtime.InteropServices.Guid("A58243F2-33C2-4722-8587-D4AC4FD16236")> _
Partial Public Class CodeLibViewer

  Public Event lvDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

  Private lvFileItemSorter As ListViewItemComparer
  Private lvFilePrevSortColumn As Integer

  Private frmFind As frmFind

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call.
    Me.tbContent.ImageList = gVariables.imgList

    ' Ctrl+F in the code editor is handled by TextEditorKeyListener.
    AddHandler Me.tacCode.ActiveTextAreaControl.TextArea.KeyDown, New KeyEventHandler(AddressOf TextEditorKeyListener)
    Me.lvFileItemSorter = New ListViewItemComparer(0, SortOrder.None, ListViewItemComparer.ComparerMode.String)
    ' There is one mode per lvFile column: Filename, Modified, Date Added, Size. This must stay in
    ' step with the columns in the designer.
    Dim ls As ListViewItemComparer.ComparerMode() = New ListViewItemComparer.ComparerMode(3) {}
    ls(0) = ListViewItemComparer.ComparerMode.String
    ls(1) = ListViewItemComparer.ComparerMode.DateTime
    ls(2) = ListViewItemComparer.ComparerMode.DateTime
    ls(3) = ListViewItemComparer.ComparerMode.Integer
    Me.lvFileItemSorter.ComparerModes = ls
    Me.lvFile.ListViewItemSorter = Me.lvFileItemSorter
  End Sub

  Private Sub lv_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvDependencies.DoubleClick, lvFile.DoubleClick
    ' The original sender is passed on so the host can tell lvFile from lvDependencies.
    RaiseEvent lvDoubleClick(sender, e)
  End Sub

  Private Sub lv_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvFile.VisibleChanged, lvDependencies.VisibleChanged, lvChildParent.VisibleChanged
    ' Mono leaves the column headers under the items of a list filled while hidden; an update
    ' ended once it shows lays the list out anew, headers on top.
    With CType(sender, ListView)
      If .Visible Then
        .BeginUpdate()
        .EndUpdate()
      End If
    End With
  End Sub

#Region " File View "
  ' *****************************************************
  ' * Export a file to a named location.            *
  '****************************************************
  Private Sub miExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miExport.Click
    If lvFile.SelectedItems.Count <> 0 Then
      Dim dlgResult As DialogResult
      ' The browser starts at the stored extract path, or at My Documents when none is stored.
      FolderBrowserDialog1.SelectedPath = GetSetting(gVariables.AppName, "Settings", "LastExtractPath", Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
      dlgResult = FolderBrowserDialog1.ShowDialog
      If dlgResult = DialogResult.OK Then
        ExtractFiles(FolderBrowserDialog1.SelectedPath, lvFile, "CodeFiles")
      End If
      ' The list takes the focus back from the dialogs, as on .NET; Mono without a window manager
      ' gives it to no control.
      lvFile.Focus()
    End If
  End Sub

  ' *****************************************************
  ' * Opens the selected file. Files kept in the db are *
  ' * extracted to the temp dir first.                  *
  '****************************************************
  Private Sub miView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miView.Click
    If lvFile.SelectedItems.Count <> 0 Then
      Dim diFile As DirectoryInfo
      Dim fiFile As FileInfo
      Dim dlgResult As DialogResult
      ' FocusedItem is used here, which may differ from the selection that ExtractFiles walks.
      If lvFile.Focused Then
        gVariables.fileLVI = lvFile.FocusedItem
        ' A full disk path is a linked file, which is opened in place. Otherwise
        ' the file is extracted from the database first.
        If Path.IsPathRooted(gVariables.fileLVI.SubItems(0).Text) Then
          fiFile = New FileInfo(gVariables.fileLVI.SubItems(0).Text)
          diFile = New DirectoryInfo(gVariables.fileLVI.SubItems(0).Text)
          ' The path may name a folder as well as a file, and Process.Start opens either.
          If fiFile.Exists OrElse diFile.Exists Then
            Try
              Process.Start(gVariables.fileLVI.SubItems(0).Text)
            Catch ex As System.Exception
              ' When the shell cannot open the path, for example because no program is associated,
              ' Notepad is used instead.
              Process.Start("notepad.exe", gVariables.fileLVI.SubItems(0).Text)
            End Try
          Else
            Dim msg As String = (gVariables.fileLVI.SubItems(0).Text & " is missing." & ControlChars.Cr & ControlChars.Lf & " Do you want to remove it from the file list?")
            Dim title As String = "Question!"
            Dim buttons As MessageBoxButtons = MessageBoxButtons.YesNo
            Dim icon As MessageBoxIcon = MessageBoxIcon.Question
            dlgResult = MessageBox.Show(msg, title, buttons, icon)
            If dlgResult = DialogResult.Yes Then
              gVariables.FbComm = New FbCommand("DELETE FROM CodeFiles WHERE ID=@ID", gVariables.curTabPage.FbConn)
              ' Tag must hold the integer CodeFiles ID of the row.
              gVariables.FbComm.Parameters.Add(New FbParameter("@ID", CInt(gVariables.fileLVI.Tag)))
              gVariables.FbComm.ExecuteNonQuery()
              gVariables.FbComm.Dispose()
              gVariables.fileLVI.Remove()
              gVariables.fileLVI = Nothing
            End If
          End If
        Else
          ' Extraction goes to a freshly emptied temp folder and every selected item is processed,
          ' not only the focused one.
          Dim alFiles As ArrayList = ExtractFiles(CreateTempDir("ZipTemp"), lvFile, "CodeFiles")
          For i As Integer = 0 To alFiles.Count - 1
            Try
              Process.Start(alFiles(i).ToString())
            Catch ex As System.Exception
              Process.Start("notepad.exe", alFiles(i).ToString())
            End Try
          Next i
        End If
        lvFile.Focus()
      End If
    End If
  End Sub

  ' *****************************************************
  ' * Removes a file from the db and the list.         *
  '****************************************************
  Private Sub RemoveFile(Optional ByVal index As Integer = 0)
    ' index is a position in SelectedItems, not in Items.
    gVariables.fileLVI = Nothing
    gVariables.FbComm = New FbCommand("DELETE FROM CodeFiles WHERE ID=@ID", gVariables.curTabPage.FbConn)
    gVariables.FbComm.Parameters.Add(New FbParameter("@ID", CInt(lvFile.SelectedItems(index).Tag)))
    gVariables.FbComm.ExecuteNonQuery()
    If Not gVariables.FbComm Is Nothing Then
      gVariables.FbComm.Dispose()
    End If
    ' Removing the item also removes it from SelectedItems, so later indexes shift down one.
    lvFile.SelectedItems(index).Remove()
  End Sub

#End Region

#Region " Utilities "
  ' *****************************************************
  ' *                                                   *
  ' * Creates or flushes the contents from the temp dir.*
  ' * Sets the current working directory to the temp    *
  ' * dir. This way we can extract files and run them as* 
  ' * we need to.                                       * 
  ' *                                                   * 
  ' -----------------------------------------------------
  ' * Sub Revisions:                                    *
  ' *  10/14/2006 Orig.                                 *
  ' *                                                   *
  ' *****************************************************/
  Public Shared Function CreateTempDir(Optional ByVal dirName As String = "ZipTemp") As String
    Dim tempDir As String

    Dim tempPath As String = Path.GetTempPath()
    ' GetTempPath ends in a separator, so the default call yields "<temp>\ZipTemp".
    tempDir = (tempPath & dirName)

    Try
      ' The whole folder is emptied on every call, so files extracted by an earlier View are lost.
      ' Errors are swallowed and the path is still returned.
      If (Directory.Exists(tempDir)) Then
        Directory.Delete(tempDir, True)
      End If
      Directory.CreateDirectory(tempDir)
    Catch ex As System.Exception
      ' Do nothing
    Finally
      If (Directory.Exists(tempDir)) Then
        ' This changes the working directory for the whole process, not just this control.
        Directory.SetCurrentDirectory(tempDir)
      End If
    End Try
    Return tempDir
  End Function

  ' ******************************************************
  ' *                                                    *
  ' *  Extracts the code / files from the recordset.     *
  ' -------------------------------------------------------
  ' * Sub Revisions:                                     *
  ' *  10/26/2006 Added the ability to override an       *
  ' *             existing file in the temp dir.         *
  ' *  10/25/2006 Tweaks to the control and auto select  *
  ' *             for ExtractTo if loading a single file *
  ' *             otherwise it is assumed we are loading *
  ' *             to the temp dir.                       *
  ' *  10/23/2006 Added code to pass back to the calling *
  ' *             function an arraylist of files that    *
  ' *             need to be launched.                   *
  '********************************************************************************************
  Private Function ExtractFiles(ByVal extractPath As String, ByRef lv As ListView, ByVal tableName As String) As ArrayList
    Dim targetFile As String = Nothing
    Dim fiFile As FileInfo
    Dim upper As Integer
    Dim dlgResult As DialogResult
    Dim alFiles As ArrayList = New ArrayList

    upper = lv.SelectedItems.Count - 1
    For i As Integer = 0 To upper
      ' A Visual Basic For loop reads its end value only once, so this check is what stops the
      ' loop after removals have shortened the selection.
      If i > upper Then
        Exit For
      End If
      dlgResult = DialogResult.Yes
      ' A full disk path such as "C:\dir\a.txt" marks a linked file. A bare
      ' name marks a file stored in the database.
      If Path.IsPathRooted(lv.SelectedItems(i).Text) Then
        fiFile = New FileInfo(lv.SelectedItems(i).Text)
        If fiFile.Exists Then
          ' targetFile is set only when the source exists, and the copy below runs only on that
          ' path.
          targetFile = extractPath & Path.DirectorySeparatorChar & Path.GetFileName(lv.SelectedItems(i).Text)
          fiFile = New FileInfo(targetFile)
          If fiFile.Exists Then
            dlgResult = MessageBox.Show(targetFile & " already exists." & ControlChars.Cr & ControlChars.Lf & " Do you want to replace it?", "Question!", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
          End If
        Else
          Dim msg As String = (lv.SelectedItems(i).Text & " is missing." & ControlChars.Cr & ControlChars.Lf & " Do you want to remove it from the file list?")
          dlgResult = MessageBox.Show(msg, "Question!", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
          If dlgResult = DialogResult.Yes Then
            RemoveFile(i)
            ' RemoveFile drops the item from SelectedItems and later items shift down one place,
            ' so the same index is visited again and the range shrinks by one.
            i -= 1
            upper -= 1
          End If
          ' A missing disk file is never copied, whether or not it was removed from the list.
          dlgResult = DialogResult.No
        End If
      Else
        fiFile = New FileInfo(extractPath & Path.DirectorySeparatorChar & lv.SelectedItems(i).Text)
        If fiFile.Exists Then
          dlgResult = MessageBox.Show(lv.SelectedItems(i).Text & " already exists." & ControlChars.Cr & ControlChars.Lf & " Do you want to replace it?", "Question!", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End If
      End If

      If dlgResult = DialogResult.Yes Then
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim itemText As String = lv.SelectedItems(i).Text
        If Path.IsPathRooted(itemText) Then
          Try
            ' Overwrite is allowed because the user confirmed it. Errors are shown and the loop
            ' goes on.
            File.Copy(lv.SelectedItems(i).Text, targetFile, True)
          Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          End Try
        Else
          ExtractFromDb(extractPath & Path.DirectorySeparatorChar & lv.SelectedItems(i).Text, CInt(lv.SelectedItems(i).Tag), tableName)
          ' Only database extracts are returned. Disk files are copied but never listed, so
          ' callers launch only extracted files.
          alFiles.Add(extractPath & Path.DirectorySeparatorChar & lv.SelectedItems(i).Text)
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
      End If
    Next
    GC.Collect()

    Return alFiles
  End Function

  ' *****************************************************
  ' *                                                   *
  ' * Pulls a file from the db. Also allows for a temp. *
  ' * extract point so we can open the file with the    *
  ' * appropriate handler.                              *
  ' -----------------------------------------------------
  ' * Sub Revisions:                                    *
  ' *  10/23/2006 Added a new param to allow us to      *
  ' *             extract the code to any directory.    *
  ' *  10/21/2006 Orig.                                 *
  ' *                                                   *
  ' *****************************************************/
  Private Sub ExtractFromDb(ByVal fileName As String, ByVal id As Integer, ByVal tableName As String)
    Dim fileData As Byte()
    Dim fs As FileStream

    ' The quoted identifier makes Firebird match the column name exactly as written.
    gVariables.FbComm = New FbCommand("SELECT ""File"" FROM " & tableName & " WHERE ID = @ID", _
                                       gVariables.curTabPage.FbConn)
    gVariables.FbComm.Parameters.Add(New FbParameter("@ID", id))
    Try
      gVariables.FbReader = gVariables.FbComm.ExecuteReader(CommandBehavior.SingleResult)

      With gVariables.FbReader
        ' When no row has this ID, no file is written.
        If .Read Then
          fileData = CType(gVariables.FbReader("File"), Byte())
          ' FileMode.Create overwrites an existing file, which matches the replace prompt in
          ' ExtractFiles.
          fs = New FileStream(fileName, FileMode.Create, FileAccess.Write)
          fs.Write(fileData, 0, fileData.Length)
          fs.Close()
        End If
      End With
    Finally
      ' The reader and the command are closed even when the read fails.
      If Not gVariables.FbReader Is Nothing Then
        gVariables.FbReader.Close()
      End If
      If Not gVariables.FbComm Is Nothing Then
        gVariables.FbComm.Dispose()
      End If
    End Try
    System.GC.Collect()
  End Sub
#End Region

#Region " List Views "
  ' *****************************************************
  ' * Called when the user pushes a key. This checks    *
  ' * to determine if it was the ENTER key. Fires off   *
  ' * the LVI function if it was this key.              *
  ' -----------------------------------------------------
  ' * Sub Revisions:                                    *
  ' *  10/29/2006 Orig.                                 *
  ' *****************************************************
  Private Sub lv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvDependencies.KeyDown
    If e.KeyCode = Keys.Enter Then
      If CType(sender, ListView).Focused Then
        ' e is passed as Nothing, so lvDoubleClick handlers must accept a null e.
        Call lv_DoubleClick(sender, Nothing)
      End If
    End If
  End Sub

#End Region

#Region " Notes Panel "
  ' *****************************************************
  ' * Handles copying the value of a selection to the   *
  ' * clipboard.                                        *
  '****************************************************
  Private Sub miNotesCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miNotesCopy.Click
    Me.rtbNotes.Copy()
  End Sub

  ' *****************************************************
  ' * Handles the Select All function.                  *
  '****************************************************
  Private Sub miNotesSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miNotesSelectAll.Click
    Me.rtbNotes.Select(0, Me.rtbNotes.TextLength)
  End Sub
#End Region

#Region " Code Panel "
  ' *****************************************************
  ' * Copy item from the code.  *
  '****************************************************
  Private Sub miCodeCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miCodeCopy.Click
    Try
      Dim disp As New TextAreaClipboardHandler(Me.tacCode.ActiveTextAreaControl.TextArea)
      disp.Copy(sender, e)
    Catch ex As ArgumentOutOfRangeException
      MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Try
  End Sub

  ' *****************************************************
  ' * Select all text in the code. *
  '****************************************************
  Private Sub miCodeSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miCodeSelectAll.Click
    Try
      Dim disp As New TextAreaClipboardHandler(Me.tacCode.ActiveTextAreaControl.TextArea)
      disp.SelectAll(sender, e)
    Catch ex As ArgumentOutOfRangeException
      MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Try
  End Sub

  ' *****************************************************
  ' *                                                   *
  ' * This function is handed a project item so we can  *
  ' * just call the open function to get a TextDocument.*
  ' * This function bypasses all the cruft and type     *
  ' * checks for the project item types. This saves us  *
  ' * from some steep code trees.  *
  ' -----------------------------------------------------
  ' * Sub Revisions:     *
  ' *  10/31/2006 Orig.                                 *
  ' *                                                   *
  ' *****************************************************/
  Public Function GetTextDocument(ByVal projItem As EnvDTE.ProjectItem, ByVal visible As Boolean) As EnvDTE.TextDocument
    Dim txtDoc As EnvDTE.TextDocument = Nothing

    Try
      txtDoc = projItem.Document.Object("TextDocument")
    Catch ex As System.Exception
      ' If the document is not open, the item is opened in this view and the lookup is retried. A
      ' second failure reaches the caller.
      projItem.Open("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}").Visible = visible
      txtDoc = projItem.Document.Object("TextDocument")
    End Try

    Return txtDoc
  End Function

  ' *****************************************************
  ' * Insert the current code into the active VS doc.   *
  ' * Open the object if it is not open.    *
  '****************************************************
  Private Sub miInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miInsert.Click
    If tacCode.Text.Trim().Length > 0 Then
      Dim dev As EnvDTE.Document = gVariables.applicationObject.ActiveDocument
      Dim DocIt As EnvDTE.TextDocument

      If Not (dev Is Nothing) Then
        DocIt = GetTextDocument(gVariables.applicationObject.ActiveDocument.ProjectItem, False)
        If Not (DocIt Is Nothing) Then
          Dim editPt As EnvDTE.EditPoint = Nothing
          Try
            ' The edit point sits at the active end of the selection. If it cannot be made,
            ' nothing is inserted.
            editPt = DocIt.CreateEditPoint(CType(DocIt.Selection.ActivePoint, EnvDTE.TextPoint))
          Catch ex As System.Exception
            editPt = Nothing
          End Try
          If Not (editPt Is Nothing) Then
            ' Text is trimmed on both ends, matching the blank check above.
            editPt.Insert(tacCode.Text.Trim)
          End If
        End If
      End If
    End If
  End Sub

  ' *****************************************************
  ' *  Enable or disable the "Insert code in proj"
  ' * option on the context menu.
  ' -----------------------------------------------------
  ' * Sub Revisions:
  ' *  10/26/2006 Added the ability to determine if there 
  ' *             is an active project.
  ' *  10/17/2006 Added code to disable the control if 
  ' *             the code blob is empty and dont allow
  ' *             any action on this control.
  ' *  10/15/2006 Orig.
  '****************************************************/
  Private Sub cmCode_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles cmCode.Popup
    ' This relies on miInsert being first in cmCode. Reordering the menu changes which item is
    ' toggled.
    Dim miFirst As MenuItem = CType(cmCode.MenuItems(0), MenuItem)
    Dim codeText As String
    Dim dev As EnvDTE.Document

    codeText = tacCode.Text()
    ' Insert is enabled only when the code is not blank and a document is active, the same tests
    ' miInsert_Click makes.
    If codeText.Trim.Length() > 0 Then

      dev = gVariables.applicationObject.ActiveDocument
      If Not (dev Is Nothing) Then
        miFirst.Enabled = True
      Else
        miFirst.Enabled = False
      End If
    Else
      miFirst.Enabled = False
    End If
  End Sub
#End Region

#Region " Event Handlers "
  Private Sub lvFile_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvFile.ColumnClick
    Me.Cursor = Cursors.WaitCursor
    ' The comparer reads SortColumn, so it must be set before Sort is called.
    Me.lvFileItemSorter.SortColumn = e.Column
    Me.lvFile.Sort()
    Me.lvFilePrevSortColumn = e.Column
    Me.Cursor = Cursors.Default
  End Sub

#End Region

#Region " Key Event Handlers "
  Private Sub TextEditorKeyListener(ByVal sender As Object, ByVal e As KeyEventArgs)
    ' Handle Ctrl+F
    If e.Control Then
      If e.KeyCode = Keys.F Then
        tacCode.Focus()
        ' if find window is present, close it and create new one
        If Not frmFind Is Nothing Then
          frmFind.Close()
        End If
        frmFind = New frmFind(tacCode)
        frmFind.Mode = "Code"
        ' Both editors are read-only in the designer, so find runs without replace.
        frmFind.bReadOnly = True
        frmFind.Show()
      End If
    End If
  End Sub

  Private Sub rtbNotes_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles rtbNotes.KeyDown
    ' Handle Ctrl+F
    If e.Control Then
      If e.KeyCode = Keys.F Then
        rtbNotes.Focus()
        ' if find window is present, close it and create new one
        If Not frmFind Is Nothing Then
          frmFind.Close()
        End If
        frmFind = New frmFind(rtbNotes)
        frmFind.Mode = "Notes"
        frmFind.bReadOnly = True
        frmFind.Show()
      End If
    End If
  End Sub

#End Region
End Class
