Imports ESRI.ArcGIS.Desktop.AddIns
Imports System.Collections.Generic
Imports System.ComponentModel

Namespace My.Internal
    ''' <summary>
    ''' ArcGIS Managed Add-in Framework needs the following class to exist, otherwise AddIn fails to load.
    ''' This class is used to store hooks supplied by ArcGIS in Initialize.
    ''' 
    ''' Add-in developer can use GetHook within their own add-in classes to access the first hook of type T
    ''' For example:
    ''' Dim hookHelper as IHookHelper = AddInStartupObject.GetHook(Of IHookHelper)()
    ''' </summary>
    <StartupObject(), DebuggerNonUserCode()> _
    Public Class AddInStartupObject
        Inherits ESRI.ArcGIS.Desktop.AddIns.AddInEntryPoint

        Private m_addinHooks As List(Of Object)
        Private Shared _sAddInHostManager As AddInStartupObject

        <EditorBrowsable(EditorBrowsableState.Advanced)> _
        Protected Overrides Function Initialize(ByVal hook As Object) As Boolean
            ' Only the first instance becomes the singleton and returns True; later instances add
            ' their hook to the first instance's list, skipping one already present, and return
            ' False.
            Dim createSingleton As Boolean = _sAddInHostManager Is Nothing
            If createSingleton Then
                _sAddInHostManager = Me
                m_addinHooks = New List(Of Object)
                m_addinHooks.Add(hook)
            ElseIf Not _sAddInHostManager.m_addinHooks.Contains(hook) Then
                _sAddInHostManager.m_addinHooks.Add(hook)
            End If
            Return createSingleton
        End Function

        <EditorBrowsable(EditorBrowsableState.Advanced)> _
        Protected Overrides Sub Shutdown()
            ' After this, GetHook returns Nothing until Initialize runs again.
            _sAddInHostManager = Nothing
            m_addinHooks = Nothing
        End Sub

        <EditorBrowsable(EditorBrowsableState.Advanced)> _
        Friend Shared Function GetHook(Of T As Class)() As T
            If _sAddInHostManager IsNot Nothing Then
                ' Returns the first hook of type T in registration order; one hook can answer for
                ' several interfaces.
                For Each o As Object In _sAddInHostManager.m_addinHooks
                    If TypeOf o Is T Then
                        Return DirectCast(o, T)
                    End If
                Next
            End If
            Return Nothing
        End Function

        Public Shared Function GetThis() As AddInStartupObject
            Return _sAddInHostManager
        End Function

    End Class
End Namespace
