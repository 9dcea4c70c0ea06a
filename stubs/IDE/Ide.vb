' Stands in for Visual Studio, the host that loads the add-in. It is no IDE: a main window with a
' toolbar named "Standard", a status bar, one open document and the tool windows docked beside it,
' which their close boxes hide. It creates the add-in's Connect by its ProgId, calls it as the host
' does, and answers the automation calls that the add-in makes, and no others, through Automation.
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports EnvDTE
Imports Extensibility
Imports Microsoft.VisualStudio.CommandBars

Public Class Ide
    Inherits Form
    Public Const AddInProgId As String = "CodeLibFBVS.Connect"
    Public ReadOnly Standard As New ToolStrip With {.Text = "Standard"}
    Public ReadOnly Status As New ToolStripStatusLabel
    ' The open document; Nothing when none is open.
    Public Document As New TextBox With {.Multiline = True, .Dock = DockStyle.Fill}
    Public ReadOnly Docked As New Panel With {.Dock = DockStyle.Right, .Width = 600}
    Public ReadOnly Commands As New List(Of NamedCommand)
    Public ReadOnly ToolWindows As New List(Of ToolWindow)
    Public ReadOnly Dte As _DTE
    Public ReadOnly AddIn As Object

    Public Sub New()
        Text = "IDE"
        StartPosition = FormStartPosition.Manual
        Bounds = New Drawing.Rectangle(0, 0, 1200, 960)
        Dim statusBar As New StatusStrip
        statusBar.Items.Add(Status)
        Controls.AddRange(New Control() {Document, Docked, Standard, statusBar})
        Dte = Automation.Of(Of _DTE)(New DteAnswers(Me))
        AddIn = CreateObject(AddInProgId)
        Dim custom As Array = New Object() {}
        CType(AddIn, IDTExtensibility2).OnConnection(Dte, ext_ConnectMode.ext_cm_Startup, Automation.Of(Of EnvDTE.AddIn)(New Object), custom)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        Dim custom As Array = New Object() {}
        CType(AddIn, IDTExtensibility2).OnBeginShutdown(custom)
        CType(AddIn, IDTExtensibility2).OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
        MyBase.OnFormClosed(e)
    End Sub

    <STAThread>
    Public Shared Sub Main()
        Application.Run(New Ide)
    End Sub
End Class

''' <summary>Hands each call on an interop interface to the member of that name on a plain object.</summary>
Public Class Automation
    Inherits RealProxy
    Private ReadOnly answers As Object

    Private Sub New(ByVal type As Type, ByVal answers As Object)
        MyBase.New(type)
        Me.answers = answers
    End Sub

    Public Shared Function [Of](Of T)(ByVal answers As Object) As T
        Return CType(New Automation(GetType(T), answers).GetTransparentProxy(), T)
    End Function

    Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
        Dim message As IMethodCallMessage = CType(msg, IMethodCallMessage)
        Dim args As Object() = message.Args
        Dim member = answers.GetType().GetMethods().FirstOrDefault(Function(m) m.Name = message.MethodName AndAlso m.GetParameters().Length = args.Length)
        If member Is Nothing Then Return New ReturnMessage(New NotImplementedException(message.MethodName), message)
        Try
            Return New ReturnMessage(member.Invoke(answers, args), args, args.Length, message.LogicalCallContext, message)
        Catch ex As Reflection.TargetInvocationException
            Return New ReturnMessage(ex.InnerException, message)
        End Try
    End Function
End Class

''' <summary>Answers for _DTE and the objects reached from it: Commands, the command bars, Windows and StatusBar.</summary>
Public Class DteAnswers
    Private ReadOnly ide As Ide

    Public Sub New(ByVal ide As Ide)
        Me.ide = ide
    End Sub

    Public Function get_Commands() As Commands
        Return Automation.Of(Of Commands)(Me)
    End Function

    Public Function get_CommandBars() As Object
        Return Automation.Of(Of CommandBars)(Me)
    End Function

    Public Function get_Windows() As Windows
        Return Automation.Of(Of Windows)(Me)
    End Function

    Public Function get_StatusBar() As StatusBar
        Return Automation.Of(Of StatusBar)(Me)
    End Function

    Public Function get_ActiveDocument() As EnvDTE.Document
        If ide.Document Is Nothing Then Return Nothing
        Return Automation.Of(Of EnvDTE.Document)(New DocumentAnswers(ide.Document))
    End Function

    ' Commands
    Public Function AddNamedCommand(ByVal addIn As AddIn, ByVal name As String, ByVal buttonText As String, ByVal tooltip As String, ByVal msoButton As Boolean, ByVal bitmap As Integer, ByRef contextUIGUIDs As Object(), ByVal disabledFlags As Integer) As Command
        Dim cmd As New NamedCommand(ide, Ide.AddInProgId & "." & name, tooltip)
        ide.Commands.Add(cmd)
        Return Automation.Of(Of Command)(cmd)
    End Function

    Public Function Item(ByVal index As Object, ByVal ID As Integer) As Command
        Dim cmd As NamedCommand = ide.Commands.FirstOrDefault(Function(c) c.Name = CStr(index))
        If cmd Is Nothing Then Return Nothing
        Return Automation.Of(Of Command)(cmd)
    End Function

    ' CommandBars, and the one bar there is
    Public Function get_Item(ByVal index As Object) As CommandBar
        If CStr(index) <> ide.Standard.Text Then Throw New ArgumentException(CStr(index))
        Return Automation.Of(Of CommandBar)(Me)
    End Function

    Public Function get_Controls() As CommandBarControls
        Return Automation.Of(Of CommandBarControls)(Me)
    End Function

    Public Function get_Count() As Integer
        Return ide.Standard.Items.Count
    End Function

    Public Function FindControl(Optional ByVal type As Object = Nothing, Optional ByVal id As Object = Nothing, Optional ByVal tag As Object = Nothing, Optional ByVal visible As Object = Nothing, Optional ByVal recursive As Object = Nothing) As CommandBarControl
        Dim found As ToolStripItem = ide.Standard.Items.Cast(Of ToolStripItem)().FirstOrDefault(Function(b) Equals(b.Tag, tag))
        If found Is Nothing Then Return Nothing
        Return Automation.Of(Of CommandBarButton)(found)
    End Function

    ' Windows
    Public Function CreateToolWindow(ByVal addIn As AddIn, ByVal progID As String, ByVal caption As String, ByVal guidPosition As String, ByRef docObj As Object) As Window
        Dim window As New ToolWindow(CType(CreateObject(progID), Control), caption)
        ' Inside the main window beside the document, one under the other.
        window.TopLevel = False
        window.Dock = DockStyle.Top
        ide.Docked.Controls.Add(window)
        window.BringToFront()
        ide.ToolWindows.Add(window)
        docObj = window.Host
        Return Automation.Of(Of Window)(window)
    End Function

    ' StatusBar
    Public Sub Progress(ByVal inProgress As Boolean, ByVal label As String, ByVal amountCompleted As Integer, ByVal total As Integer)
        ide.Status.Text = If(inProgress, label & " " & amountCompleted & "/" & total, "")
    End Sub
End Class

''' <summary>A named command; AddControl puts its button on the Standard bar.</summary>
Public Class NamedCommand
    Private ReadOnly ide As Ide
    Public ReadOnly Name As String
    Private ReadOnly tooltip As String
    Public Button As CommandButton

    Public Sub New(ByVal ide As Ide, ByVal name As String, ByVal tooltip As String)
        Me.ide = ide
        Me.Name = name
        Me.tooltip = tooltip
    End Sub

    Public Function AddControl(ByVal owner As Object, ByVal position As Integer) As Object
        Button = New CommandButton With {.Text = Name.Substring(Name.LastIndexOf("."c) + 1), .ToolTipText = tooltip}
        Dim status As vsCommandStatus = vsCommandStatus.vsCommandStatusUnsupported
        CType(ide.AddIn, IDTCommandTarget).QueryStatus(Name, vsCommandStatusTextWanted.vsCommandStatusTextWantedNone, status, Nothing)
        Button.Enabled = (status And vsCommandStatus.vsCommandStatusEnabled) <> 0
        AddHandler Button.Click, Sub() CType(ide.AddIn, IDTCommandTarget).Exec(Name, vsCommandExecOption.vsCommandExecOptionDoDefault, Nothing, Nothing, False)
        ide.Standard.Items.Insert(position, Button)
        Return Automation.Of(Of CommandBarButton)(Button)
    End Function

    Public Sub Delete()
        ide.Commands.Remove(Me)
        If Button IsNot Nothing Then ide.Standard.Items.Remove(Button)
    End Sub
End Class

''' <summary>A command's button on the toolbar, answering for CommandBarButton.</summary>
Public Class CommandButton
    Inherits ToolStripButton
    Public Property Style() As MsoButtonStyle
End Class

''' <summary>A tool window that holds a control made by its ProgId, answering for Window.</summary>
Public Class ToolWindow
    Inherits Form
    Public ReadOnly Host As Control

    Public Sub New(ByVal host As Control, ByVal caption As String)
        Me.Host = host
        host.Dock = DockStyle.Fill
        Controls.Add(host)
        Text = caption
        Size = New Drawing.Size(600, 300)
    End Sub

    Public Property Caption() As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
            ' Mono draws a docked window's title bar itself and redraws it on a size change, not on new text.
            OnSizeChanged(EventArgs.Empty)
        End Set
    End Property

    ' The user's close hides the window until the add-in shows it again.
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        e.Cancel = True
        Hide()
    End Sub

    ' The add-in's close disposes the window; the hosted control is left to the add-in, which
    ' disposes it.
    Public Overloads Sub Close(ByVal saveChanges As Object)
        Controls.Remove(Host)
        Dispose()
    End Sub
End Class

''' <summary>
''' The open document, answering for Document, its ProjectItem, TextDocument, its selection's
''' active point and the EditPoint made there.
''' </summary>
Public Class DocumentAnswers
    Private ReadOnly box As TextBox

    Public Sub New(ByVal box As TextBox)
        Me.box = box
    End Sub

    Public Function get_ProjectItem() As ProjectItem
        Return Automation.Of(Of ProjectItem)(Me)
    End Function

    Public Function get_Document() As EnvDTE.Document
        Return Automation.Of(Of EnvDTE.Document)(Me)
    End Function

    Public Function [Object](ByVal type As String) As Object
        Return Automation.Of(Of TextDocument)(Me)
    End Function

    Public Function get_Selection() As TextSelection
        Return Automation.Of(Of TextSelection)(Me)
    End Function

    Public Function get_ActivePoint() As VirtualPoint
        Return Automation.Of(Of VirtualPoint)(Me)
    End Function

    Public Function CreateEditPoint(ByVal point As TextPoint) As EditPoint
        Return Automation.Of(Of EditPoint)(Me)
    End Function

    ' At the document's caret.
    Public Sub Insert(ByVal text As String)
        Dim caret As Integer = box.SelectionStart
        box.Text = box.Text.Insert(caret, text)
        box.Select(caret + text.Length, 0)
    End Sub
End Class
