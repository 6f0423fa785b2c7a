Imports ArcMap
Imports ESRI.ArcGIS.ArcMapUI

Public Class StartupTests
    <Fact>
    Public Sub StartupObjectKeepsTheHostsHooks()
        ' This is the startup object the host created and initialised with the application; a
        ' second one is registered alongside it below.
        Dim startup As ESRI.ArcGIS.Desktop.AddIns.AddInEntryPoint = Host.App.StartupObject
        Assert.Same(Host.App, MsTo3D.My.ArcMap.Application)
        Try
            Dim second As New MsTo3D.My.Internal.AddInStartupObject
            ' The second object returns False when given a string hook, yet the hook is still
            ' recorded. Lookup goes by type: IMxApplication and Object both give the application
            ' registered first, and String gives the string.
            Assert.False(second.HostInitialize("second hook"))
            second.HostInitialize("second hook")
            Assert.Same(Host.App, MsTo3D.My.Internal.AddInStartupObject.GetHook(Of IMxApplication)())
            Assert.Same(Host.App, MsTo3D.My.Internal.AddInStartupObject.GetHook(Of Object)())
            Assert.Equal("second hook", MsTo3D.My.Internal.AddInStartupObject.GetHook(Of String)())
            ' Shutting down the original startup object clears the hooks, so no application is
            ' found afterwards.
            startup.HostShutdown()
            Assert.Null(MsTo3D.My.Internal.AddInStartupObject.GetHook(Of IMxApplication)())
        Finally
            ' A fresh startup object holding the application hook is rebuilt whatever happened
            ' above, because later tests rely on it.
            Host.App.StartupObject = New MsTo3D.My.Internal.AddInStartupObject
            Host.App.StartupObject.HostInitialize(Host.App)
        End Try
    End Sub

    <Fact>
    Public Sub ButtonShowsAndHidesTheDockableWindow()
        Host.Load("workspace w remote 15", "layer ZM w polyline ZM projected Meter Meter")
        Dim button As ESRI.ArcGIS.Desktop.AddIns.Button = Host.App.Buttons(MsTo3D.My.ThisAddIn.IDs.Ms3DBtn)
        Dim window As DockWindow = Ms3DExt.GetMs3DWindow()
        ' The window is hidden first. The first click must then show both the window and its child
        ' control, and the second click must hide both.
        window.Show(False)
        button.HostClick()
        Assert.True(window.IsVisible() And window.Child.Visible)
        button.HostClick()
        Assert.False(window.IsVisible() Or window.Child.Visible)
    End Sub
End Class
