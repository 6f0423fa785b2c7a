Imports ESRI.ArcGIS.Carto

Partial Public Class Ms3DExt

    Private avEvt As IActiveViewEvents_Event

    ''' <summary>
    ''' ArcMap creates the extension and calls this once; the extension then answers for
    ''' GetExtension and the Shared members that use s_extension.
    ''' </summary>
    Protected Overrides Sub OnStartup()
        s_extension = Me
        Initialize()
    End Sub

    Protected Overrides Sub OnShutdown()
        Uninitialize()
        s_extension = Nothing
    End Sub

    ''' <summary>
    ''' Follows the current focus map: the handlers move from the previous map to this one, and the
    ''' layer list is rebuilt. Nothing happens until the extension exists and is enabled.
    ''' </summary>
    Private Sub Initialize()
        If s_extension Is Nothing OrElse State <> ESRI.ArcGIS.Desktop.AddIns.ExtensionState.Enabled Then Return

        DetachEvents()
        m_map = My.ArcMap.Document.FocusMap
        avEvt = TryCast(m_map, IActiveViewEvents_Event)
        AddHandler avEvt.ItemAdded, AddressOf AvEvent_ItemAdded
        AddHandler avEvt.ContentsChanged, AddressOf avEvent_ContentsChanged
        AddHandler avEvt.FocusMapChanged, AddressOf AVEvents_FocusMapChanged

        UpdateMs3DDockWin()
        m_hasSelectableLayer = CheckForMs3DLayer()
    End Sub

    ''' <summary>
    ''' With the map let go, UpdateMs3DDockWin finds no layers to list and only brings the window to
    ''' its disabled state through SetEnabled(IsExtensionEnabled()).
    ''' </summary>
    Private Sub Uninitialize()
        DetachEvents()
        avEvt = Nothing
        m_map = Nothing
        UpdateMs3DDockWin()
    End Sub

    Private Sub DetachEvents()
        If avEvt Is Nothing Then Return
        RemoveHandler avEvt.ItemAdded, AddressOf AvEvent_ItemAdded
        RemoveHandler avEvt.ContentsChanged, AddressOf avEvent_ContentsChanged
        RemoveHandler avEvt.FocusMapChanged, AddressOf AVEvents_FocusMapChanged
    End Sub
End Class
