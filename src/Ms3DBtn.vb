Imports System.Windows.Forms
Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.Framework
Public Class Ms3DBtn
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button
    Public Sub New()

    End Sub

    Protected Overrides Sub OnClick()

        'get the dockable window reference
        Dim dw As IDockableWindow = Ms3DExt.GetMs3DWindow()
        ' With no window to toggle, the click does nothing.
        If dw Is Nothing Then Return
        'show / hide the window
        dw.Show(Not dw.IsVisible())
    End Sub

    ''' <summary>
    ''' Enabled is recomputed on every update, so the button follows the extension's state.
    ''' </summary>
    Protected Overrides Sub OnUpdate()
        'disable UI if necessary
        Enabled = Ms3DExt.IsExtensionEnabled()
    End Sub
End Class
