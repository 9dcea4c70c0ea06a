' Stands in for VSUserControlHostLib, the component that hosts a .NET user control inside a Visual
' Studio tool window. Only what the add-in calls is here.
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace VSUserControlHostLib
    Public Interface IVSUserControlHostCtl
        ''' <summary>Creates the type from the assembly, docks it inside the host and returns it.</summary>
        Function HostUserControl(ByVal assemblyPath As String, ByVal typeName As String) As Object
    End Interface
End Namespace

''' <summary>The host control, made by its ProgId when the IDE creates a tool window.</summary>
<ProgId("VSUserControlHost.VSUserControlHostCtl")>
Public Class VSUserControlHostCtl
    Inherits UserControl
    Implements VSUserControlHostLib.IVSUserControlHostCtl

    Public Function HostUserControl(ByVal assemblyPath As String, ByVal typeName As String) As Object Implements VSUserControlHostLib.IVSUserControlHostCtl.HostUserControl
        Dim hosted As Control = CType(Activator.CreateInstance(Assembly.LoadFrom(assemblyPath).GetType(typeName, True)), Control)
        hosted.Dock = DockStyle.Fill
        Controls.Add(hosted)
        Return hosted
    End Function
End Class
