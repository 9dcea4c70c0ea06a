Option Strict Off
Option Explicit On 

Imports Microsoft.VisualStudio.CommandBars
Imports EnvDTE
Imports System.Windows.Forms

<ProgId("CodeLibFBVS.Connect"), System.Runtime.InteropServices.Guid("3C05D9BA-8B68-406d-84AF-871EBF8E8012")> _
Public Class Connect
    Implements EnvDTE.IDTCommandTarget
    Implements Extensibility.IDTExtensibility2

    '/// The constructor for the Connect object.
    Sub New()

        MyBase.New()

    End Sub

    '/// Implementation of OnConnection method of the IDTExtensibility2 interface.
    '/// Gets called when the Add-in is opened by the user.
    '/// Put startup code in here.
    '/// application - automation pointer to the IDE

    '/// connectMode - informs the connect object how the add-in is
    '///     being connected, options for this parm are in ext_ConnectMode object

    '/// addInInst - points to this add-in. Contains the name of the add-in
    '///     and metadata passed in when installing the add-in.

    '/// custom - an array of custom options defined by the 
    '///     programmer in the Designer object in Dsdmo.dll

    Public Sub OnConnection(ByVal application As Object, _
                ByVal connectMode As Extensibility.ext_ConnectMode, _
                ByVal addInInst As Object, _
                ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        gVariables.applicationObject = CType(application, _DTE)

        gVariables.addInInstance = CType(addInInst, AddIn)
        ' Only startup and after-startup connections go on to build the button. Every other
        ' connect mode returns here with just applicationObject and addInInstance set.
        If connectMode <> Extensibility.ext_ConnectMode.ext_cm_AfterStartup Then
            Select Case connectMode

                Case Extensibility.ext_ConnectMode.ext_cm_Startup

                Case Else
                    Exit Sub

            End Select
        End If

        Dim objarr(-1) As Object

        Dim objCmds As Commands = gVariables.applicationObject.Commands()
        Dim objBars As CommandBars = CType(gVariables.applicationObject.CommandBars, CommandBars)
        Dim objBar As CommandBar

        ' Any failure below is swallowed, so the add-in still loads, only without its toolbar
        ' button.
        Try

            objBar = DirectCast(objBars("Standard"), CommandBar)

            ' Passing the current control count to AddControl puts the new button at the end of
            ' the Standard bar.
            Dim i As Integer = objBar.Controls.Count
            ' The search is by the Tag set further down. A button that already exists means setup
            ' ran before, so the command is not added a second time.
            Dim tmp As CommandBarButton = DirectCast(objBar.FindControl(, , "CodeLibFBVS", , ), CommandBarButton)

            If tmp Is Nothing Then
                Dim cmdNN As EnvDTE.Command

                ' The full name becomes "CodeLibFBVS.Connect.CodeLibFBVS", the string that
                ' QueryStatus, Exec and OnDisconnection compare against. objarr is empty, so no
                ' context GUIDs are passed.
                cmdNN = objCmds.AddNamedCommand(gVariables.addInInstance, "CodeLibFBVS", _
                 "CodeLibFBVS", "Executes the command for Code Library", _
                 True, 0, objarr, CInt(vsCommandStatus.vsCommandStatusSupported + vsCommandStatus.vsCommandStatusEnabled))

                ' The icon is drawn onto a 16x16 canvas cleared to the control colour, so areas
                ' the embedded image leaves uncovered match the toolbar.
                Dim bmp As Bitmap = New Bitmap(16, 16)
                Dim gra As Graphics = Drawing.Graphics.FromImage(bmp)

                gra.Clear(System.Drawing.SystemColors.Control)
                ' The resource is looked up next to Connect's type. If it is missing, the
                ' exception lands in the empty Catch after the command is registered but before
                ' any button exists.
                Using icon As New Bitmap(Me.GetType, "CodeLib.bmp")
                    gra.DrawImage(icon, 0, 0)
                End Using
                gra.Dispose()


                Dim but As CommandBarButton = CType(cmdNN.AddControl(objBar, i), CommandBarButton)
                but.Style = MsoButtonStyle.msoButtonIcon
                but.Picture = ImageConverter.GetIPictureDispFromPicture(bmp)
                but.Tag = "CodeLibFBVS"
                bmp.Dispose()
            End If

        Catch ex As Exception
        End Try

    End Sub

    '/// Implementation of OnDisconnection method of the IDTExtensibility2 interface.
    '/// Gets called when the Add-in object is unloaded. This will occur
    '/// when Visual Studio is closed, the user chooses to unload this
    '/// Add-in from the Add-in Manager, or the user chooses to cancel the
    '/// Installing of this Add-in when they are initially presented with
    '/// the option to accept or reject the notice.
    '/// Put cleanup code in here.

    '/// disconnectMode - specifies how the Add-in is being unloaded.
    '///     the options are specified in the ext_DisconnectMode object.

    '/// custom - an array of custom options defined by the 
    '///     programmer in the Designer object Dsdmo.dll
    Public Sub OnDisconnection(ByVal disconnectMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection

        Select Case disconnectMode

            Case Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, Extensibility.ext_DisconnectMode.ext_dm_UserClosed
                If Not ViewerWindow Is Nothing Then ViewerWindow.Close(vsSaveChanges.vsSaveChangesYes)
                If Not SearchWindow Is Nothing Then SearchWindow.Close(vsSaveChanges.vsSaveChangesYes)
                If Not ContentsWindow Is Nothing Then ContentsWindow.Close(vsSaveChanges.vsSaveChangesYes)

                Try
                    Dim objCmds As Commands = gVariables.applicationObject.Commands
                    Dim CmdName As String = "CodeLibFBVS.Connect.CodeLibFBVS"
                    Dim cmd As EnvDTE.Command = objCmds.Item(CmdName, 1)
                    If Not cmd Is Nothing Then
                        Try
                            ' Deleting the command on shutdown or user close means the next
                            ' OnConnection can register the name again with AddNamedCommand.
                            cmd.Delete()
                        Catch ex As Exception
                        End Try
                        cmd = Nothing
                    End If

                    If Not _CodeLibFBVS Is Nothing Then
                        Try
                            _CodeLibFBVS.Dispose()
                        Catch ex As Exception
                        End Try
                        _CodeLibFBVS = Nothing
                    End If

                Catch ex As Exception
                Finally
                    ' This runs even when the cleanup above threw.
                    GC.Collect()
                End Try

            Case Else

        End Select

        ' The window references are cleared for every disconnect mode, including those that skip
        ' the Close calls.
        ViewerWindow = Nothing
        SearchWindow = Nothing
        ContentsWindow = Nothing
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    End Sub

    '/// Implementation of OnBeginShutdown method of the IDTExtensibility2 interface.
    '/// Gets called when the Visual Studio object is Unloaded.
    '/// Put code to clean up in here.
    '/// <param name="custom"></param>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        If Not ViewerWindow Is Nothing Then ViewerWindow.Close(vsSaveChanges.vsSaveChangesYes)
        If Not SearchWindow Is Nothing Then SearchWindow.Close(vsSaveChanges.vsSaveChangesYes)
        If Not ContentsWindow Is Nothing Then ContentsWindow.Close(vsSaveChanges.vsSaveChangesYes)
        ViewerWindow = Nothing
        SearchWindow = Nothing
        ContentsWindow = Nothing

    End Sub

    '/// Implements the QueryStatus method of the IDTCommandTarget interface.
    '/// This is called when the command's availability is updated
    '/// <param name="commandName">The command to update</param>
    '/// <param name="neededText">The information that is needed for this command</param>
    '/// <param name="status">The current state of the command</param>
    '/// <param name="commandText">Text requested by the neededText parameter</param>
    Sub QueryStatus(ByVal commandName As String, ByVal neededText As EnvDTE.vsCommandStatusTextWanted, ByRef status As EnvDTE.vsCommandStatus, ByRef commandText As Object) Implements EnvDTE.IDTCommandTarget.QueryStatus
        ' Status is only filled in when no text is requested.
        If neededText = vsCommandStatusTextWanted.vsCommandStatusTextWantedNone Then
            If commandName = "CodeLibFBVS.Connect.CodeLibFBVS" Then
                status = vsCommandStatus.vsCommandStatusEnabled
            End If
            ' Supported is added for every command name asked about. Enabled is set only for this
            ' add-in's command.
            status = status Or vsCommandStatus.vsCommandStatusSupported
        End If
    End Sub

    '/// Implements the Exec method of the IDTCommandTarget interface.
    '/// This is called when the command is invoked.
    '/// <param name="commandName">The command to execute</param>
    '/// <param name="executeOption">Describes how the Add-in should be displayed</param>
    '/// <param name="varIn">Object holding information to be passed IN to the Add-in</param>
    '/// <param name="varOut">Object returning information that can be passed 
    '/// back to the calling function</param>
    '/// <param name="handled">Informs the caller if this function handled the call or not</param>
    '/// <remarks></remarks>

    Public Sub Exec(ByVal commandName As String, ByVal executeOption As EnvDTE.vsCommandExecOption, ByRef varIn As Object, ByRef varOut As Object, ByRef handled As Boolean) Implements EnvDTE.IDTCommandTarget.Exec
        ' Stays False for any other option or command name, so the IDE treats the call as
        ' unhandled.
        handled = False
        If executeOption = vsCommandExecOption.vsCommandExecOptionDoDefault Then
            If commandName = "CodeLibFBVS.Connect.CodeLibFBVS" Then
                ' An existing tool window is shown again instead of a second one being created.
                If Not ContentsWindow Is Nothing Then
                    ContentsWindow.Visible = True
                Else
                    Dim _CodeLibFBVSX As Object = Nothing
                    Dim retried As Boolean = False
                    While True
                        Try
                            Dim h As VSUserControlHostLib.IVSUserControlHostCtl

                            Try
                                ' CreateToolWindow returns the hosting control through the ByRef
                                ' _CodeLibFBVSX argument.
                                gVariables.ContentsWindow = gVariables.applicationObject.Windows.CreateToolWindow(gVariables.addInInstance, "VSUserControlHost.VSUserControlHostCtl", gVariables.ContentsCaption, "{27C67C70-A619-44bc-A983-889A60B43903}", _CodeLibFBVSX)
                            Catch ex As Exception
                                ' On failure the host DLL is registered silently with regsvr32 and
                                ' creation is tried once more. A second failure falls to the outer
                                ' Catch. The tool comes from the system folder and the DLL from the
                                ' add-in's own folder, never from the working directory.
                                Dim proc As System.Diagnostics.Process = New System.Diagnostics.Process()
                                proc.StartInfo.FileName = System.IO.Path.Combine(Environment.SystemDirectory, "regsvr32.exe")
                                proc.StartInfo.Arguments = "/s """ & System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location), "VSUserControlHost.dll") & """"
                                proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                                proc.Start()
                                proc.WaitForExit()
                                proc.Dispose()
                                gVariables.ContentsWindow = gVariables.applicationObject.Windows.CreateToolWindow(gVariables.addInInstance, "VSUserControlHost.VSUserControlHostCtl", gVariables.ContentsCaption, "{27C67C70-A619-44bc-A983-889A60B43903}", _CodeLibFBVSX)
                            End Try
                            gVariables.ContentsWindow.Visible = True

                            h = CType(_CodeLibFBVSX, VSUserControlHostLib.IVSUserControlHostCtl)
                            ' The host loads the type "CodeLibFBVS.CodeLibFBVS" from this
                            ' assembly's file. The result replaces the host reference held in
                            ' _CodeLibFBVSX.
                            _CodeLibFBVSX = h.HostUserControl(System.Reflection.Assembly.GetExecutingAssembly.Location, "CodeLibFBVS.CodeLibFBVS")
                            gVariables._CodeLibFBVS = DirectCast(_CodeLibFBVSX, CodeLibFBVS)
                            gVariables.ContentsWindow.Visible = True
                            gVariables._CodeLibFBVS.loadAddInControls()

                        Catch nix As NotImplementedException
                            ' A NotImplementedException gets exactly one full retry. A second one
                            ' is shown to the user.
                            If Not retried Then
                                retried = True
                                Continue While
                            End If
                            'Display a MessageBox to the user
                            MessageBox.Show(nix.ToString)
                            handled = False
                            Return

                        Catch ex As Exception
                            MessageBox.Show(ex.ToString)
                            handled = False
                            Return
                        End Try
                        ' The loop repeats only through Continue While, so a pass that succeeds
                        ' leaves it here.
                        Exit While
                    End While
                End If
                ' Also reached when an existing window was just made visible.
                handled = True
                Return
            End If
        End If
    End Sub

    ' Attaches My bit to the right part of the window
    Public Shared Sub ControlWindow(ByVal Win As Window, ByVal app As _DTE)
        ' Docks Win into the main window's linked windows unless it auto-hides. If there are no
        ' linked windows, nothing happens.
        Dim DockingView As EnvDTE.LinkedWindows
        Dim toolWin As EnvDTE.Window
        toolWin = app.MainWindow
        DockingView = toolWin.LinkedWindows

        If DockingView IsNot Nothing Then
            If Not Win.AutoHides Then
                DockingView.Add(Win)
            End If
        End If

    End Sub

End Class
