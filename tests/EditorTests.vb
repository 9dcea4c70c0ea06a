Imports CodeLibFBVS
Imports ICSharpCode.TextEditor

' Jobs 14 to 16: Copy and Select All, Insert In Project, and Find in the notes and the code.
<Collection("IDE")>
Public Class EditorTests
    ''' <summary>
    ''' Matches, character for character, the Code that Session.MakeDatabase stores for item 2
    ''' (Reverse). The first line is 34 characters, plus the line feed, plus "Return s", so
    ''' Code.Length is 43 and Code.Length - 1 = 42 is the final "s".
    ''' </summary>
    Private Const Code As String = "Dim s As String = StrReverse(text)" & vbLf & "Return s"

    ''' <summary>
    ''' Opens one.GDB and selects item 2, whose notes read "Reverses a string in one.GDB" and whose
    ''' code is Code; the caller must dispose the session.
    ''' </summary>
    Private Shared Function ShowReverse() As Session
        Dim s As New Session()
        s.OpenDatabases("one.GDB")
        s.Library.tvCodeItems.SelectedNode = s.Node("one.GDB", 2)
        Return s
    End Function

    ''' <summary>Ctrl+F in the editor, then the text to find and the options.</summary>
    Private Shared Function OpenFind(ByVal editor As Control, ByVal text As String, Optional ByVal matchCase As Boolean = False, Optional ByVal wholeWord As Boolean = False) As frmFind
        ' The Ctrl+F goes through the control's protected OnKeyDown, as a real key press would,
        ' and the newest frmFind is taken as the last one in OpenForms.
        Session.Fire(editor, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.F))
        Dim find As frmFind = Application.OpenForms.OfType(Of frmFind)().Last()
        find.txtFind.Text = text
        find.chkMatchCase.Checked = matchCase
        find.chkMatchWord.Checked = wholeWord
        Return find
    End Function

    <Fact>
    Public Sub CopyAndSelectAllTakeTheWholeNotesAndCode()
        Using s As Session = ShowReverse()
            ' The notes tab is the one shown at first, so its menu is used before the code tab is
            ' selected.
            s.Viewer.miNotesSelectAll.PerformClick()
            Assert.Equal(s.Viewer.rtbNotes.Text, s.Viewer.rtbNotes.SelectedText)
            s.Viewer.miNotesCopy.PerformClick()
            Assert.Equal(s.Viewer.rtbNotes.Text, Clipboard.GetText())
            s.Viewer.tbContent.SelectedTab = s.Viewer.tpCode
            s.Viewer.miCodeSelectAll.PerformClick()
            Assert.Equal(Code, s.Viewer.tacCode.ActiveTextAreaControl.SelectionManager.SelectedText)
            s.Viewer.miCodeCopy.PerformClick()
            Assert.Equal(Code, Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub InsertPutsTheCodeAtTheDocumentsCaretWhenThereIsCodeAndADocument()
        Using s As Session = ShowReverse()
            ' "Sub Main()" is 10 characters and the line feed is the 11th, so offset 11 is the
            ' start of "End Sub"; Code is inserted there with no line break after it, as the
            ' expected text shows.
            s.Ide.Document.Text = "Sub Main()" & vbLf & "End Sub"
            s.Ide.Document.Select(11, 0)
            ' miInsert.Enabled is only recomputed when the menu pops up, so the popup is fired
            ' before every check.
            Session.Fire(s.Viewer.cmCode, "OnPopup", EventArgs.Empty)
            Assert.True(s.Viewer.miInsert.Enabled)
            s.Viewer.miInsert.PerformClick()
            Assert.Equal("Sub Main()" & vbLf & Code & "End Sub", s.Ide.Document.Text)
            Dim document As TextBox = s.Ide.Document
            ' The document is kept and restored afterwards, so that the last case fails only
            ' because Strings (item 1) has empty code.
            s.Ide.Document = Nothing
            Session.Fire(s.Viewer.cmCode, "OnPopup", EventArgs.Empty)
            Assert.False(s.Viewer.miInsert.Enabled)
            s.Ide.Document = document
            s.Library.tvCodeItems.SelectedNode = s.Node("one.GDB", 1)
            Session.Fire(s.Viewer.cmCode, "OnPopup", EventArgs.Empty)
            Assert.False(s.Viewer.miInsert.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FindOpensReadOnlyAndFindsInTheCodeAndTheNotes()
        Using s As Session = ShowReverse()
            Dim find As frmFind = OpenFind(s.Viewer.tacCode.ActiveTextAreaControl.TextArea, "return")
            Assert.Equal("Find", find.Text)
            ' The test counts a hidden Panel3 as the form opening read-only.
            Assert.False(find.Panel3.Visible)
            find.btnFind.PerformClick()
            Assert.Equal("Return", s.Viewer.tacCode.ActiveTextAreaControl.SelectionManager.SelectedText)
            find = OpenFind(s.Viewer.rtbNotes, "in")
            find.btnFind.PerformClick()
            Assert.Equal("in", s.Viewer.rtbNotes.SelectedText)
            ' Case is ignored and whole word is off, so the first "in" is the one inside "string"
            ' at 14; the next click finds the word "in" at 18.
            Assert.Equal(14, s.Viewer.rtbNotes.SelectionStart)
            find.btnFind.PerformClick()
            Assert.Equal(18, s.Viewer.rtbNotes.SelectionStart)
            ' A second Ctrl+F still leaves a single find form open.
            Assert.Equal(1, Application.OpenForms.OfType(Of frmFind)().Count())
            ' A missing text says so; an empty one is refused, also by F3.
            s.Answer(Session.Press(DialogResult.OK), Session.Press(DialogResult.OK))
            find.txtFind.Text = "zzz"
            find.btnFind.PerformClick()
            find.txtFind.Text = ""
            Assert.False(find.btnFind.Enabled)
            ' 256 is WM_KEYDOWN. ProcessCmdKey is protected, so it is invoked through reflection,
            ' which lets F3 reach the form even though btnFind is disabled.
            Dim f3 As New Message With {.Msg = 256}
            GetType(frmFind).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(find, New Object() {f3, Keys.F3})
            Assert.Equal({"Find", "Find?"}, s.Answered)
        End Using
    End Sub

    <Fact>
    Public Sub FindNextHoldsMatchCaseAndWholeWordAndWrapsAround()
        Using s As Session = ShowReverse()
            Dim area As TextAreaControl = s.Viewer.tacCode.ActiveTextAreaControl
            ' Starting at offset 0 makes the earliest whole-word "s" (offset 4, the variable) the
            ' first hit; the third click wraps back to it.
            area.Caret.Position = New TextLocation()
            Dim find As frmFind = OpenFind(area.TextArea, "s", wholeWord:=True)
            Dim found As New List(Of Integer)
            For i As Integer = 1 To 3
                find.btnFind.PerformClick()
                found.Add(area.TextArea.SelectionStart)
            Next
            Assert.Equal({4, Code.Length - 1, 4}, found)
            find.chkMatchCase.Checked = True
            find.txtFind.Text = "S"
            ' With match case and whole word both on, no standalone "S" exists, so exactly one
            ' "Find" message is expected.
            s.Answer(Session.Press(DialogResult.OK))
            find.btnFind.PerformClick()
            Assert.Equal({"Find"}, s.Answered)
            find.chkMatchWord.Checked = False
            find.btnFind.PerformClick()
            Assert.Equal("S", area.SelectionManager.SelectedText)
            ' 18 is where StrReverse begins.
            Assert.Equal(18, area.TextArea.SelectionStart)
            ' Wrapping round, a whole word is found past a first match inside a longer word.
            s.Viewer.tacCode.Text = "subtotal = total + 1"
            ' The text is 20 characters long, so column 20 is its end and the search has to wrap.
            ' The first "total" (offset 3) lies inside "subtotal"; the whole word is at 11.
            area.Caret.Position = New TextLocation With {.Column = 20}
            find = OpenFind(area.TextArea, "total", wholeWord:=True)
            find.btnFind.PerformClick()
            Assert.Equal(11, area.TextArea.SelectionStart)
            ' The notes: a whole word, and the case, must match too.
            find = OpenFind(s.Viewer.rtbNotes, "Rev", wholeWord:=True)
            s.Answer(Session.Press(DialogResult.OK), Session.Press(DialogResult.OK))
            find.btnFind.PerformClick()
            find.txtFind.Text = "STRING"
            find.chkMatchWord.Checked = False
            find.chkMatchCase.Checked = True
            find.btnFind.PerformClick()
            Assert.Equal({"Find", "Find", "Find"}, s.Answered)
        End Using
    End Sub
End Class
