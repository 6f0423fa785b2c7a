Imports ArcMap
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Public Class StartupTests
    <Fact>
    Public Sub StartupObjectKeepsTheHostsHooks()
        Dim startup = Host.App.StartupObject
        Assert.Same(Host.App, MsTo3D.My.ArcMap.Application)
        Try
            Dim second As New MsTo3D.My.Internal.AddInStartupObject
            Assert.False(second.HostInitialize("second hook"))
            second.HostInitialize("second hook")
            Assert.Same(Host.App, MsTo3D.My.Internal.AddInStartupObject.GetHook(Of IMxApplication)())
            Assert.Same(Host.App, MsTo3D.My.Internal.AddInStartupObject.GetHook(Of Object)())
            Assert.Equal("second hook", MsTo3D.My.Internal.AddInStartupObject.GetHook(Of String)())
            startup.HostShutdown()
            Assert.Null(MsTo3D.My.Internal.AddInStartupObject.GetHook(Of IMxApplication)())
        Finally
            Host.App.StartupObject = New MsTo3D.My.Internal.AddInStartupObject
            Host.App.StartupObject.HostInitialize(Host.App)
        End Try
    End Sub
End Class
