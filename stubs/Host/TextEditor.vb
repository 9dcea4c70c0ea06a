' Stands in for ICSharpCode.TextEditor, the code editor on the viewer's Code tab. It is a Windows
' Forms text box with the members that the add-in calls: the text, its read-only state, the caret
' and the selection are the box's own.
Imports ICSharpCode.TextEditor.Document

Namespace ICSharpCode.TextEditor
    Public Structure TextLocation
        Public Line As Integer
        Public Column As Integer
    End Structure

    Public Class TextEditorControl
        Inherits UserControl
        Public ReadOnly ActiveTextAreaControl As New TextAreaControl
        Public ReadOnly TextEditorProperties As New ITextEditorProperties

        Public Sub New()
            Controls.Add(ActiveTextAreaControl.TextArea)
        End Sub

        Public Overrides Property Text() As String
            Get
                Return ActiveTextAreaControl.TextArea.Text
            End Get
            Set(ByVal value As String)
                ActiveTextAreaControl.TextArea.Text = value
            End Set
        End Property

        Public ReadOnly Property Document() As DefaultDocument
            Get
                Return ActiveTextAreaControl.Document
            End Get
        End Property

        ' Of the properties, the font is applied; the others are kept.
        Public Sub OptionsChanged()
            ActiveTextAreaControl.TextArea.Font = TextEditorProperties.Font
        End Sub

        Public Sub BeginUpdate()
            SuspendLayout()
        End Sub

        Public Sub EndUpdate()
            ResumeLayout()
        End Sub

        Protected Overrides Sub OnContextMenuChanged(ByVal e As EventArgs)
            ActiveTextAreaControl.TextArea.ContextMenu = ContextMenu
            MyBase.OnContextMenuChanged(e)
        End Sub
    End Class

    Public Class TextArea
        Inherits TextBox
        Public ReadOnly SelectionManager As SelectionManager

        Public Sub New()
            Multiline = True
            WordWrap = False
            ScrollBars = ScrollBars.Both
            HideSelection = False
            Dock = DockStyle.Fill
            SelectionManager = New SelectionManager(Me)
        End Sub
    End Class

    Public Class TextAreaControl
        Public ReadOnly TextArea As New TextArea
        Public ReadOnly Document As New DefaultDocument(TextArea)
        Public ReadOnly Caret As New Caret(Document)

        Public ReadOnly Property SelectionManager() As SelectionManager
            Get
                Return TextArea.SelectionManager
            End Get
        End Property
    End Class

    ''' <summary>The caret stands at the end of the selection.</summary>
    Public Class Caret
        Private ReadOnly document As DefaultDocument

        Public Sub New(ByVal document As DefaultDocument)
            Me.document = document
        End Sub

        Public ReadOnly Property Offset() As Integer
            Get
                Return document.Area.SelectionStart + document.Area.SelectionLength
            End Get
        End Property

        Public Property Position() As TextLocation
            Get
                Return document.OffsetToPosition(Offset)
            End Get
            Set(ByVal value As TextLocation)
                document.Area.Select(document.PositionToOffset(value), 0)
            End Set
        End Property
    End Class

    Public Class SelectionManager
        Private ReadOnly area As TextArea

        Public Sub New(ByVal area As TextArea)
            Me.area = area
        End Sub

        Public ReadOnly Property SelectedText() As String
            Get
                Return area.SelectedText
            End Get
        End Property

        Public ReadOnly Property HasSomethingSelected() As Boolean
            Get
                Return area.SelectionLength > 0
            End Get
        End Property

        ' The box holds one selection.
        Public ReadOnly Property SelectionCollection() As List(Of DefaultSelection)
            Get
                Dim document As New DefaultDocument(area)
                ' Unlike ICSharpCode.TextEditor, whose collection is empty when nothing is
                ' selected, this stub always returns one selection, of length 0 at the caret when
                ' nothing is selected, so a caller cannot tell from its count whether anything is
                ' selected.
                Return New List(Of DefaultSelection) From {New DefaultSelection(document, document.OffsetToPosition(area.SelectionStart), document.OffsetToPosition(area.SelectionStart + area.SelectionLength))}
            End Get
        End Property

        Public Sub ClearSelection()
            area.Select(area.SelectionStart + area.SelectionLength, 0)
        End Sub

        Public Sub SetSelection(ByVal selection As DefaultSelection)
            area.Select(selection.Offset, selection.Length)
        End Sub

        Public Sub RemoveSelectedText()
            Dim start As Integer = area.SelectionStart
            area.Text = area.Text.Remove(start, area.SelectionLength)
            area.Select(start, 0)
        End Sub
    End Class

    Public Class TextAreaClipboardHandler
        Private ReadOnly area As TextArea

        Public Sub New(ByVal area As TextArea)
            Me.area = area
        End Sub

        Public Sub Copy(ByVal sender As Object, ByVal e As EventArgs)
            area.Copy()
        End Sub

        Public Sub SelectAll(ByVal sender As Object, ByVal e As EventArgs)
            area.SelectAll()
        End Sub
    End Class
End Namespace

Namespace ICSharpCode.TextEditor.Document
    Public Enum IndentStyle
        None
        Auto
        Smart
    End Enum

    ''' <summary>
    ''' In ICSharpCode.TextEditor this is an interface; here it is a plain class with public fields
    ''' that only keeps what is set, and apart from Font, applied through OptionsChanged, none of
    ''' them changes how the box behaves.
    ''' </summary>
    Public Class ITextEditorProperties
        Public AllowCaretBeyondEOL, AutoInsertCurlyBracket, ConvertTabsToSpaces, EnableFolding As Boolean
        Public HideMouseCursor, ShowEOLMarker, ShowHorizontalRuler, ShowInvalidLines As Boolean
        Public ShowLineNumbers, ShowMatchingBracket, ShowSpaces, ShowTabs, ShowVerticalRuler As Boolean
        Public UseAntiAliasedFont As Boolean
        Public TabIndent, VerticalRulerRow As Integer
        Public IndentStyle As IndentStyle
        Public Font As Font = New Font("Courier New", 10)
    End Class

    ''' <summary>The text of the editor's box, with offsets and line/column positions in it.</summary>
    Public Class DefaultDocument
        Friend ReadOnly Area As TextBox

        Public Sub New(ByVal area As TextBox)
            Me.Area = area
        End Sub

        Public Property [ReadOnly]() As Boolean
            Get
                Return Area.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                Area.ReadOnly = value
            End Set
        End Property

        Public ReadOnly Property TextContent() As String
            Get
                Return Area.Text
            End Get
        End Property

        Public ReadOnly Property TextLength() As Integer
            Get
                Return Area.TextLength
            End Get
        End Property

        Public Function OffsetToPosition(ByVal offset As Integer) As TextLocation
            Dim before As String = Area.Text.Substring(0, offset)
            Return New TextLocation With {.Line = before.Split(CChar(vbLf)).Length - 1, .Column = offset - before.LastIndexOf(vbLf) - 1}
        End Function

        Friend Function PositionToOffset(ByVal position As TextLocation) As Integer
            Dim offset As Integer = 0
            For i As Integer = 1 To position.Line
                offset = Area.Text.IndexOf(vbLf, offset) + 1
            Next
            Return offset + position.Column
        End Function

        Public Sub Insert(ByVal offset As Integer, ByVal text As String)
            Area.Text = Area.Text.Insert(offset, text)
        End Sub
    End Class

    Public Class DefaultSelection
        Public ReadOnly Offset, Length As Integer

        Public Sub New(ByVal document As DefaultDocument, ByVal startPosition As TextLocation, ByVal endPosition As TextLocation)
            Offset = document.PositionToOffset(startPosition)
            Length = document.PositionToOffset(endPosition) - Offset
        End Sub
    End Class
End Namespace
