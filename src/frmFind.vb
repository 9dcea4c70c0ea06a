Public Class frmFind
    Dim rtbNotes As System.Windows.Forms.RichTextBox
    Dim tacCode As ICSharpCode.TextEditor.TextEditorControl
    Public Mode As String
    Public bReadOnly As Boolean

    Public Sub New(ByVal r As System.Windows.Forms.RichTextBox)
        MyBase.New()
        ' Only the target passed here is set; Mode must be "Notes" for this constructor, because
        ' any other value makes the dialog use tacCode.
        rtbNotes = r
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        btnFind_EnabledReplace(Nothing, Nothing)
    End Sub
    Public Sub New(ByVal r As ICSharpCode.TextEditor.TextEditorControl)
        MyBase.New()
        tacCode = r
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        btnFind_EnabledReplace(Nothing, Nothing)
    End Sub

    Private Sub frmFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bReadOnly = True Then
            Me.Text = "Find"
            ' Hiding the replace panel also shrinks the form by that panel's height, so no blank
            ' space is left.
            Me.Height = Me.Height - Panel3.Height
            Panel3.Visible = False
        Else
            Me.Text = "Find / Replace"
        End If
        ' Mode must be set before the form loads. The current selection is copied into txtFind so
        ' it can be searched for at once.
        If Mode = "Notes" Then
            txtFind.Text = Me.rtbNotes.SelectedText
            chkMatchCase.Visible = True
            chkMatchWord.Visible = True
        Else
            txtFind.Text = tacCode.ActiveTextAreaControl.SelectionManager.SelectedText
            chkMatchCase.Visible = True
            chkMatchWord.Visible = True
        End If
    End Sub

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Dim sFind As String = txtFind.Text
        ' This check also guards the search routines, which loop forever or throw when given an
        ' empty string.
        If sFind = "" Then
            MessageBox.Show("You must type in the text you want to find.", "Find?", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        btnReplace.Enabled = False
        btnReplaceAll.Enabled = False
        btnFind.Enabled = False

        If Mode = "Notes" Then
            SearchRichTextBox(rtbNotes, txtFind.Text, chkMatchCase.Checked, chkMatchWord.Checked, "Find")
        Else
            SearchRichTextBox(tacCode, txtFind.Text, chkMatchCase.Checked, chkMatchWord.Checked, "Find")
        End If
        btnFind.Enabled = True
        btnReplace.Enabled = True
        btnReplaceAll.Enabled = True
    End Sub

    Private Sub btnReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplace.Click
        Dim sFind As String = txtFind.Text

        If sFind = "" Then
            MessageBox.Show("You must type in the text you want to find.", "Find?", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        btnReplace.Enabled = False
        btnReplaceAll.Enabled = False
        btnFind.Enabled = False

        If Mode = "Notes" Then
            SearchRichTextBox(rtbNotes, txtFind.Text, chkMatchCase.Checked, chkMatchWord.Checked, "Replace")
        Else
            SearchRichTextBox(tacCode, txtFind.Text, chkMatchCase.Checked, chkMatchWord.Checked, "Replace")
        End If

        btnFind.Enabled = True
        btnReplace.Enabled = True
        btnReplaceAll.Enabled = True
    End Sub

    Private Sub btnReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplaceAll.Click
        Dim sFind As String = txtFind.Text
        If sFind = "" Then
            MessageBox.Show("You must type in the text you want to find.", "Find?", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        btnReplace.Enabled = False
        btnReplaceAll.Enabled = False
        btnFind.Enabled = False

        If Mode = "Notes" Then
            ReplaceRichTextBox(rtbNotes, txtFind.Text, txtReplace.Text, chkMatchCase.Checked, chkMatchWord.Checked)
        Else
            ReplaceRichTextBox(tacCode, txtFind.Text, txtReplace.Text, chkMatchCase.Checked, chkMatchWord.Checked)
        End If

        btnFind.Enabled = True
        btnReplace.Enabled = True
        btnReplaceAll.Enabled = True
    End Sub

    ''' <summary>
    ''' The constructors also call this with Nothing to set the starting button state from the empty
    ''' find box.
    ''' </summary>
    Private Sub btnFind_EnabledReplace(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFind.TextChanged
        If txtFind.Text = "" Then
            btnFind.Enabled = False
            btnReplace.Enabled = False
            btnReplaceAll.Enabled = False
        Else
            btnFind.Enabled = True
            btnReplace.Enabled = True
            btnReplaceAll.Enabled = True
        End If
    End Sub

    Private Sub btnClose_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#Region "Old Find/replace routines"
    Private Sub SearchRichTextBox(ByVal r As System.Windows.Forms.RichTextBox, ByVal sSearchString As String, ByVal bMatchCase As Boolean, ByVal bMatchWholeWord As Boolean, ByVal sMode As String)
        ' Ensure that there is text in the search string.
        If sSearchString Is Nothing Then Exit Sub
        ' Holds search results.
        Dim iSearchLocation As Integer
        ' Holds the search options.
        Dim searchOptions As System.Windows.Forms.RichTextBoxFinds = System.Windows.Forms.RichTextBoxFinds.None

        ' Depending on use case, change search options.
        If bMatchCase And bMatchWholeWord Then
            searchOptions = System.Windows.Forms.RichTextBoxFinds.MatchCase Or System.Windows.Forms.RichTextBoxFinds.WholeWord
        ElseIf bMatchCase Then
            searchOptions = System.Windows.Forms.RichTextBoxFinds.MatchCase
        ElseIf bMatchWholeWord Then
            searchOptions = System.Windows.Forms.RichTextBoxFinds.WholeWord
        Else
            searchOptions = RichTextBoxFinds.None
        End If

        If sMode = "Replace" Then
            ' Replace starts at the selection start so that a match which is already selected is
            ' found again and then replaced.
            iSearchLocation = r.Find(sSearchString, rtbNotes.SelectionStart, searchOptions)
        Else
            Try
                ' Perform search starting one character after the current selection start
                iSearchLocation = r.Find(sSearchString, rtbNotes.SelectionStart + 1, searchOptions)
            Catch exc As Exception
                iSearchLocation = -1
            End Try
        End If
        ' Check for no search results 
        If iSearchLocation = -1 Then
            ' Search from start of the text incase we were located
            ' in the center of the text on our original search.
            iSearchLocation = r.Find(sSearchString, 0, searchOptions)
            If iSearchLocation = -1 Then
                MessageBox.Show("The specified text was not found.", "Find", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        '   If searchLocation = -1, then no results were found.
        If iSearchLocation <> -1 Then
            ' The match is selected, so that it shows and the next search starts after it.
            r.Select(iSearchLocation, sSearchString.Length)
            ' If results were found, replace the selected match.
            If sMode = "Replace" Then
                ' Setting SelectedText replaces exactly the selected match, including one found
                ' after wrapping.
                r.SelectedText = txtReplace.Text
            End If
        End If
    End Sub
    Private Sub SearchRichTextBox(ByRef r As ICSharpCode.TextEditor.TextEditorControl, ByVal sSearchString As String, ByVal bMatchCase As Boolean, ByVal bMatchWholeWord As Boolean, ByVal sMode As String)
        Dim m As System.Text.RegularExpressions.Match
        Dim iSearchLocation As Integer
        Dim reg As System.Text.RegularExpressions.Regex
        ' Only ASCII letters and digits count as word characters, so an underscore or an accented
        ' letter next to the match still counts as a word boundary.
        reg = New System.Text.RegularExpressions.Regex("[A-Za-z0-9]", System.Text.RegularExpressions.RegexOptions.Compiled)

        If sSearchString Is Nothing Then Exit Sub
        ' Replace starts at the selection start, so that a highlighted match is the one replaced.
        If sMode = "Replace" AndAlso r.ActiveTextAreaControl.SelectionManager.HasSomethingSelected Then
            r.ActiveTextAreaControl.Caret.Position = r.Document.OffsetToPosition(r.ActiveTextAreaControl.SelectionManager.SelectionCollection(0).Offset)
        End If
        ' Set once the search has wrapped to the start of the text.
        Dim bWrapped As Boolean = False

        ' This loop only leaves through Exit Sub. Each pass moves the caret to the end of the
        ' match it rejected, so the next search starts past it. That relies on a non-empty search
        ' string, which the callers check; with an empty one IndexOf would return the caret offset
        ' every time and the caret would never advance.
        Do
            ' Search onwards from the caret.
            If bMatchCase Then
                iSearchLocation = r.Document.TextContent.IndexOf(sSearchString, tacCode.ActiveTextAreaControl.Caret.Offset)
            Else
                iSearchLocation = r.Document.TextContent.ToUpper().IndexOf(sSearchString.ToUpper(), tacCode.ActiveTextAreaControl.Caret.Offset)
            End If

            If iSearchLocation = -1 Then
                ' Nothing after the caret, so search from the start of the text.
                If bMatchCase Then
                    iSearchLocation = r.Document.TextContent.IndexOf(sSearchString, 0)
                Else
                    iSearchLocation = r.Document.TextContent.ToUpper().IndexOf(sSearchString.ToUpper(), 0)
                End If
                ' Clamping keeps offsets inside the document. A result of -1 becomes 0, so the
                ' caret still moves to the offset equal to the search length before the not-found
                ' message is shown.
                Dim iSTART As Integer = Math.Min(r.Document.TextLength, Math.Max(0, iSearchLocation))
                Dim iEND As Integer = Math.Min(r.Document.TextLength, iSTART + sSearchString.Length)
                ' The caret is placed at iEND. The after-match check reads the character at the
                ' caret, and the next pass searches onward from here.
                r.ActiveTextAreaControl.Caret.Position = r.Document.OffsetToPosition(iEND)
                If bMatchWholeWord Then
                    ' The character before the match must not be alphanumeric.
                    If iSTART > 0 Then
                        m = reg.Match(r.Document.TextContent.Substring(iSTART - 1, 1))
                        If m.Success Then iSearchLocation = -1
                    End If
                    ' The character after the match must not be alphanumeric.
                    If iSearchLocation <> -1 Then
                        If iEND < r.Document.TextLength Then
                            Try
                                m = reg.Match(r.Document.TextContent.Substring(tacCode.ActiveTextAreaControl.Caret.Offset, 1))
                                If m.Success Then iSearchLocation = -1
                            Catch exc As Exception
                                iSearchLocation = -1
                            End Try
                        End If
                    End If
                End If

                ' A first match that is not a whole word: search on from its end, once round.
                If iSearchLocation = -1 AndAlso bMatchWholeWord AndAlso Not bWrapped Then
                    bWrapped = True
                    Continue Do
                End If
                If iSearchLocation = -1 Then
                    MessageBox.Show("The specified text was not found.", "Find", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    r.ActiveTextAreaControl.TextArea.SelectionManager.ClearSelection()
                    r.ActiveTextAreaControl.TextArea.SelectionManager.SetSelection(New ICSharpCode.TextEditor.Document.DefaultSelection(r.Document, r.Document.OffsetToPosition(iSTART), r.Document.OffsetToPosition(iEND)))
                    r.Refresh()
                    If sMode = "Replace" Then
                        r.ActiveTextAreaControl.SelectionManager.RemoveSelectedText()
                        ' Removing the selection leaves iSTART at the gap, so the replacement goes
                        ' in where the match began. The caret moves past it, so the next search
                        ' does not find the replacement.
                        r.Document.Insert(iSTART, txtReplace.Text)
                        r.ActiveTextAreaControl.Caret.Position = r.ActiveTextAreaControl.Document.OffsetToPosition(iSTART + txtReplace.Text.Length)
                    End If
                End If
                Exit Sub
            Else
                Dim iSTART As Integer = Math.Min(r.Document.TextLength, Math.Max(0, iSearchLocation))
                Dim iEND As Integer = Math.Min(r.Document.TextLength, iSTART + sSearchString.Length)
                r.ActiveTextAreaControl.Caret.Position = r.Document.OffsetToPosition(iEND)
                If bMatchWholeWord Then
                    ' The character before the match must not be alphanumeric.
                    If iSTART > 0 Then
                        m = reg.Match(r.Document.TextContent.Substring(iSTART - 1, 1))
                        If m.Success Then iSearchLocation = -1
                    End If
                    ' The character after the match must not be alphanumeric.
                    If iSearchLocation <> -1 Then
                        If iEND < r.Document.TextLength Then
                            m = reg.Match(r.Document.TextContent.Substring(tacCode.ActiveTextAreaControl.Caret.Offset, 1))
                            If m.Success Then iSearchLocation = -1
                        End If
                    End If
                End If

                ' Not a whole word: search again from the new caret position.
                If iSearchLocation <> -1 Then
                    r.ActiveTextAreaControl.TextArea.SelectionManager.ClearSelection()
                    r.ActiveTextAreaControl.TextArea.SelectionManager.SetSelection(New ICSharpCode.TextEditor.Document.DefaultSelection(r.Document, r.Document.OffsetToPosition(iSTART), r.Document.OffsetToPosition(iEND)))
                    r.Refresh()
                    If sMode = "Replace" Then
                        ' BeginUpdate and EndUpdate wrap the remove and the insert so the editor
                        ' repaints once.
                        r.BeginUpdate()
                        r.ActiveTextAreaControl.SelectionManager.RemoveSelectedText()
                        r.Document.Insert(iSTART, txtReplace.Text)
                        r.ActiveTextAreaControl.Caret.Position = r.ActiveTextAreaControl.Document.OffsetToPosition(iSTART + txtReplace.Text.Length)
                        r.EndUpdate()
                    End If
                    Exit Sub
                End If
            End If
        Loop
    End Sub
    Private Sub ReplaceRichTextBox(ByRef r As System.Windows.Forms.RichTextBox, ByVal sSearchKey As String, ByVal sReplaceKey As String, ByVal bMatchCase As Boolean, ByVal bMatchWholeWord As Boolean)
        ' Searching data structures
        Dim i As Integer
        Dim j As Integer

        If sSearchKey Is Nothing Then Exit Sub

        Dim searchOptions As System.Windows.Forms.RichTextBoxFinds

        i = 0
        j = 0

        ' Depending on how the decision structure is laid out, change search options.
        If bMatchCase And bMatchWholeWord Then
            searchOptions = System.Windows.Forms.RichTextBoxFinds.MatchCase Or System.Windows.Forms.RichTextBoxFinds.WholeWord
        ElseIf bMatchCase Then
            searchOptions = System.Windows.Forms.RichTextBoxFinds.MatchCase
        ElseIf bMatchWholeWord Then
            searchOptions = System.Windows.Forms.RichTextBoxFinds.WholeWord
        Else
            searchOptions = System.Windows.Forms.RichTextBoxFinds.None
        End If

        ' Replace All always starts from the top, whatever the current selection is.
        rtbNotes.SelectionStart = 0

        Do
            ' Each Find selects its match, and the next search starts from the selection left by
            ' the previous replacement.
            j = r.Find(sSearchKey, rtbNotes.SelectionStart, searchOptions)

            If j > -1 Then
                ' Stop once the search wraps back before the last replacement.
                If j >= i Then
                    i = j
                    r.SelectedText = sReplaceKey
                Else
                    i = -1
                End If
            Else
                Exit Do
            End If
        Loop While i > -1

    End Sub
    Private Sub ReplaceRichTextBox(ByRef r As ICSharpCode.TextEditor.TextEditorControl, ByVal sSearchKey As String, ByVal sReplaceKey As String, ByVal bMatchCase As Boolean, ByVal bMatchWholeWord As Boolean)
        ' Every occurrence is replaced in one step, with the same case and whole-word rules as
        ' Find. The callers rule out an empty key.
        Dim sPattern As String = System.Text.RegularExpressions.Regex.Escape(sSearchKey)
        If bMatchWholeWord Then sPattern = "(?<![A-Za-z0-9])" & sPattern & "(?![A-Za-z0-9])"
        r.Text = System.Text.RegularExpressions.Regex.Replace(r.Text, sPattern, sReplaceKey.Replace("$", "$$"), If(bMatchCase, System.Text.RegularExpressions.RegexOptions.None, System.Text.RegularExpressions.RegexOptions.IgnoreCase))
    End Sub
#End Region


    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' 256 and 260 are WM_KEYDOWN and WM_SYSKEYDOWN, so F3 repeats the search whether or not
        ' Alt is held. It calls btnFind_Click even when btnFind is disabled, so that handler's own
        ' empty-text check is what stops an empty search.
        If msg.Msg = 256 OrElse msg.Msg = 260 Then
            Select Case keyData
                Case Keys.F3
                    btnFind_Click(Me, Nothing)
                    Return True
            End Select
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class
