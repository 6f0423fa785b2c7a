' Stands in for ArcMap's application object: loads the add-in named by a Config.esriaddinx, hands
' itself to the add-in as its hook, and answers the add-in's calls.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

Public Class ArcMapApplication
    Implements IApplication, IMxApplication, IDockableWindowManager, IStatusBar

    Public ReadOnly MainWindow As MainWindow
    Public ReadOnly MxDocument As New MxDocument
    Public ReadOnly Editor As New ESRI.ArcGIS.Editor.EditorClass
    Public StartupObject As AddInEntryPoint
    Public ReadOnly Extensions As New Dictionary(Of String, Extension)
    Public ReadOnly Buttons As New Dictionary(Of String, ESRI.ArcGIS.Desktop.AddIns.Button)
    Private ReadOnly m_windowTypes As New Dictionary(Of String, Type)
    Private ReadOnly m_windows As New Dictionary(Of String, DockWindow)
    Private ReadOnly m_messages As New Dictionary(Of Integer, String)

    Public Sub New()
        MainWindow = New MainWindow(Me)
        AddHandler Editor.Changed, AddressOf MainWindow.ShowFocusMap
    End Sub

    ''' <summary>Reads Config.esriaddinx beside the add-in's library, initializes its startup object
    ''' with this application, creates its extensions and registers its buttons and windows.</summary>
    Public Sub LoadAddIn(ByVal libraryPath As String)
        Dim ns As XNamespace = "http://schemas.esri.com/Desktop/AddIns"
        Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(libraryPath))
        Dim config As XDocument = XDocument.Load(Path.Combine(folder, "Config.esriaddinx"))
        For Each addIn As XElement In config.Root.Elements(ns + "AddIn")
            Dim library As Assembly = Assembly.LoadFrom(Path.Combine(folder, addIn.@library))
            Dim startup As Type = library.GetTypes().First(Function(t) t.IsDefined(GetType(StartupObjectAttribute), False))
            StartupObject = Activator.CreateInstance(startup)
            StartupObject.HostInitialize(Me)
            For Each item As XElement In addIn.Element(ns + "ArcMap").Descendants()
                Dim type As Type = library.GetType(addIn.@namespace & "." & item.@class)
                Select Case item.Name.LocalName
                    Case "Extension"
                        Dim extension As Extension = Activator.CreateInstance(type)
                        Extensions(item.@id) = extension
                        extension.HostStartup()
                        MainWindow.AddExtension(item.@productName, extension)
                    Case "Button"
                        Buttons(item.@id) = Activator.CreateInstance(type)
                        MainWindow.AddButton(item.@caption, Buttons(item.@id))
                    Case "DockableWindow"
                        m_windowTypes(item.@id) = type
                End Select
            Next
        Next
    End Sub

    ''' <summary>Replaces the document's maps with those of the data file's lines; the data-frame box
    ''' then chooses the first, which gets the focus.</summary>
    Public Sub LoadData(ByVal lines As IEnumerable(Of String))
        MxDocument.Maps.Clear()
        MxDocument.Maps.AddRange(DataFile.Read(lines))
        MainWindow.ShowMaps()
    End Sub

    ''' <summary>The layers of another data file join the focus map, each raising ItemAdded.</summary>
    Public Sub AddData(ByVal lines As IEnumerable(Of String))
        Dim layers As IEnumLayer = DataFile.Read(lines)(0).Layers(Nothing, True)
        Dim layer As ILayer = layers.Next()
        Do Until layer Is Nothing
            MxDocument.FocusMap.AddLayer(layer)
            layer = layers.Next()
        Loop
        MainWindow.ShowFocusMap()
    End Sub

    Public Sub SetFocusMap(ByVal map As Map)
        Dim previous As Map = MxDocument.FocusMap
        MxDocument.FocusMap = map
        MainWindow.ShowFocusMap()
        If previous IsNot Nothing AndAlso previous IsNot map Then previous.RaiseFocusMapChanged()
    End Sub

    ''' <summary>As ArcMap closes: OnShutdown on each extension, then Shutdown on the startup object.</summary>
    Public Sub Shutdown()
        For Each extension As Extension In Extensions.Values
            extension.HostShutdown()
        Next
        If StartupObject IsNot Nothing Then StartupObject.HostShutdown()
    End Sub

    Public ReadOnly Property Document As IDocument Implements IApplication.Document
        Get
            Return MxDocument
        End Get
    End Property

    Public Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As Object Implements IApplication.FindExtensionByCLSID
        If extensionCLSID.Value = "esriEditor.Editor" Then Return Editor
        If Extensions.ContainsKey(extensionCLSID.Value) Then Return Extensions(extensionCLSID.Value)
        Return Nothing
    End Function

    Public ReadOnly Property hWnd As Integer Implements IApplication.hWnd
        Get
            Return MainWindow.Handle.ToInt32()
        End Get
    End Property

    Public ReadOnly Property StatusBar As IStatusBar Implements IApplication.StatusBar
        Get
            Return Me
        End Get
    End Property

    Public Property Message(ByVal pane As Integer) As String Implements IStatusBar.Message
        Get
            Return If(m_messages.ContainsKey(pane), m_messages(pane), "")
        End Get
        Set(ByVal value As String)
            m_messages(pane) = value
            ' Only pane 0 is displayed, in the status strip. Other panes are only kept for the
            ' getter, while ArcMap's status bar also displays further panes.
            If pane = 0 Then MainWindow.Status.Text = value
        End Set
    End Property

    ''' <summary>Creates the window on its first request and docks it, hidden, at the left of the main window.</summary>
    Public Function GetDockableWindow(ByVal dockWindowID As UID) As IDockableWindow Implements IDockableWindowManager.GetDockableWindow
        If Not m_windows.ContainsKey(dockWindowID.Value) Then
            If Not m_windowTypes.ContainsKey(dockWindowID.Value) Then Return Nothing
            Dim window As DockableWindow = Activator.CreateInstance(m_windowTypes(dockWindowID.Value))
            window.Hook = Me
            m_windows(dockWindowID.Value) = New DockWindow(Control.FromHandle(window.HostCreateChild()))
            ' Every window docks at the left and starts hidden, whatever initial dock position and
            ' visibility Config.esriaddinx gives it. ArcMap follows those settings.
            MainWindow.Dock(m_windows(dockWindowID.Value).Child)
        End If
        Return m_windows(dockWindowID.Value)
    End Function
End Class

Public Class MxDocument
    Implements IMxDocument
    Public ReadOnly Maps As New List(Of Map)
    Public Property FocusMap As Map

    Private ReadOnly Property IMxDocument_FocusMap As IMap Implements IMxDocument.FocusMap
        Get
            Return FocusMap
        End Get
    End Property
End Class

Public Class DockWindow
    Implements IDockableWindow
    Public ReadOnly Child As Control
    Private m_visible As Boolean

    Public Sub New(ByVal child As Control)
        Me.Child = child
        child.Visible = False
    End Sub

    Public Sub Show(ByVal show As Boolean) Implements IDockableWindow.Show
        m_visible = show
        Child.Visible = show
    End Sub

    Public Function IsVisible() As Boolean Implements IDockableWindow.IsVisible
        Return m_visible
    End Function
End Class
