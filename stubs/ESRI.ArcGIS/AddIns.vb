' Stand-in for the ArcGIS add-in framework (ESRI.ArcGIS.Desktop.AddIns); ArcMap can't be had here.
' The Host... members are what the host stand-in (stubs/ArcMap) calls in place of ArcMap.
Namespace ESRI.ArcGIS.Desktop.AddIns

    ''' <summary>Marks the class that the host calls Initialize on when it loads the add-in.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class StartupObjectAttribute
        Inherits Attribute
    End Class

    Public MustInherit Class AddInEntryPoint
        Protected Overridable Function Initialize(ByVal hook As Object) As Boolean
            Return True
        End Function

        Protected Overridable Sub Shutdown()
        End Sub

        Public Function HostInitialize(ByVal hook As Object) As Boolean
            Return Initialize(hook)
        End Function

        Public Sub HostShutdown()
            Shutdown()
        End Sub
    End Class

    Public MustInherit Class Button
        Public Property Enabled As Boolean = True

        Protected Overridable Sub OnClick()
        End Sub

        Protected Overridable Sub OnUpdate()
        End Sub

        Public Sub HostClick()
            OnClick()
        End Sub

        Public Sub HostUpdate()
            OnUpdate()
        End Sub
    End Class

    Public Enum ExtensionState
        Disabled = 0
        Enabled = 1
    End Enum

    Public MustInherit Class Extension
        Public Property State As ExtensionState = ExtensionState.Disabled

        Protected Overridable Function OnSetState(ByVal newState As ExtensionState) As Boolean
            State = newState
            Return True
        End Function

        Protected Overridable Function OnGetState() As ExtensionState
            Return State
        End Function

        Protected Overridable Sub OnStartup()
        End Sub

        Protected Overridable Sub OnShutdown()
        End Sub

        Public Function HostSetState(ByVal newState As ExtensionState) As Boolean
            Return OnSetState(newState)
        End Function

        Public Sub HostStartup()
            OnStartup()
        End Sub

        Public Sub HostShutdown()
            OnShutdown()
        End Sub
    End Class

    Public MustInherit Class DockableWindow
        ''' <summary>The application, handed in by the host before OnCreateChild.</summary>
        Public Property Hook As Object

        Protected Overridable Function OnCreateChild() As IntPtr
            Return IntPtr.Zero
        End Function

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        End Sub

        Public Function HostCreateChild() As IntPtr
            Return OnCreateChild()
        End Function
    End Class
End Namespace
