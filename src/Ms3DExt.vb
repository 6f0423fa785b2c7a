' Runs an ArcMap add-in extension that finds polyline layers able to hold measures, lists them in
' a dockable window, and rewrites their vertex M values from cumulative lengths. OnSetState
' records the state and then runs Initialize or Uninitialize. The shared entry points reach the
' single instance held in s_extension, and load the extension through GetExtension while that
' field is still empty. UpdateMs3DDockWin, getMyLayerByName and CheckForMs3DLayer judge layers
' alike: a polyline that is not a route event source and has M, plus Z and a projected coordinate
' system when Ms3DDockWin.M3D is set, and write access from CanWriteTo except in the name lookup.
' AddM3DToLayer validates the layer, then editFeatures prepares an edit session, converts units
' and stores every remeasured feature inside one undoable edit operation.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF
Imports System.Security.AccessControl
Imports System.Security.Principal

Partial Public Class Ms3DExt
    Inherits ESRI.ArcGIS.Desktop.AddIns.Extension

    ''' <summary>
    ''' Map whose layers UpdateMs3DDockWin and getMyLayerByName scan; AvEvent_ItemAdded refreshes it
    ''' from the focus map before rebuilding the list.
    ''' </summary>
    Private m_map As IMap
    ''' <summary>
    ''' Result of the last CheckForMs3DLayer run, read through HasSelectableLayer; only the
    ''' content-changed and item-added handlers recompute it.
    ''' </summary>
    Private m_hasSelectableLayer As Boolean
    ''' <summary>
    ''' Editor extension, looked up once in editFeatures and reused by later calls; that method's
    ''' Finally block also reads it.
    ''' </summary>
    Private m_Editor As IEditor3

    ''' <summary>
    ''' Dockable window cached by GetMs3DWindow after its first lookup, so later calls skip the
    ''' DockableWindowManager.
    ''' </summary>
    Private Shared s_dockWindow As IDockableWindow = Nothing
    ''' <summary>
    ''' Instance reached by every shared member; while it is Nothing the shared functions return
    ''' Nothing or False instead of acting.
    ''' </summary>
    Private Shared s_extension As Ms3DExt = Nothing

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The requested state is stored before Initialize or Uninitialize run, so code they reach
    ''' through IsExtensionEnabled already sees the new value; the base class result is what gets
    ''' returned.
    ''' </summary>
    Protected Overrides Function OnSetState(ByVal newState As ESRI.ArcGIS.Desktop.AddIns.ExtensionState) As Boolean

        State = newState

        If newState = ESRI.ArcGIS.Desktop.AddIns.ExtensionState.Enabled Then
            Initialize()
        Else
            Uninitialize()
        End If

        Return MyBase.OnSetState(newState)
    End Function

    ''' <summary>
    ''' Reports the value last stored by OnSetState.
    ''' </summary>
    Protected Overrides Function OnGetState() As ESRI.ArcGIS.Desktop.AddIns.ExtensionState
        Return State
    End Function

    ''' <summary>
    ''' Lets other parts of the add-in rebuild the dock window's layer list; it does nothing until
    ''' an instance is held in s_extension.
    ''' </summary>
    Public Shared Sub UpdateMs3DLayerList()
        If s_extension Is Nothing Then Return
        s_extension.UpdateMs3DDockWin()
    End Sub

    ''' <summary>
    ''' Decides whether the dataset's workspace can be edited. Remote database workspaces are judged
    ''' by SQL privileges alone, other workspaces by the folder's access rules for the current
    ''' Windows user together with the workspace's access properties. A Nothing dataset or workspace
    ''' gives False.
    ''' </summary>
    Public Function CanWriteTo(ByVal pDataset As IDataset) As Boolean
        If pDataset Is Nothing Then Return False
        Dim pWS As IWorkspace = pDataset.Workspace
        If pWS Is Nothing Then Return False

        ' Remote database workspaces skip the folder and access-property checks entirely.
        If pWS.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
            ' The FullName is used as a feature class name and then as its SQL privilege view
            ' through implicit interface conversion.
            Dim pFCName As IFeatureClassName = pDataset.FullName
            Dim pPriv As ISQLPrivilege = pFCName
            ' Writable only when every bit of the mask 15 is present in the privileges; any
            ' missing bit falls through to False.
            If (pPriv.SQLPrivileges And 15) = 15 Then
                Return True
            End If
        Else
            ' For file-based workspaces the workspace path is treated as a directory whose access
            ' control list is read.
            Dim sPath As String = pWS.PathName
            Dim dir As System.IO.DirectoryInfo = FileIO.FileSystem.GetDirectoryInfo(sPath)

            ' Get the current Windows user.
            Dim currentUser As WindowsIdentity = WindowsIdentity.GetCurrent()
            ' Both explicit and inherited rules are read as SIDs, so they can be compared with the
            ' current user's SID and the SIDs of the user's groups.
            Dim rules As AuthorizationRuleCollection = dir.GetAccessControl().GetAccessRules(True, True, GetType(SecurityIdentifier))

            ' Flags gathered over all matching rules; one matching rule is enough to set a flag,
            ' and no later rule clears it.
            Dim allowWrite As Boolean = False
            Dim denyWrite As Boolean = False
            Dim allowAll As Boolean = False
            Dim denyAll As Boolean = False
            Dim rule As FileSystemAccessRule
            For i As Integer = 0 To rules.Count - 1
                rule = rules.Item(i)
                ' Find the entries of the current user and of the user's groups.
                If currentUser.User.Equals(rule.IdentityReference) OrElse currentUser.Groups.Contains(rule.IdentityReference) Then

                    ' Check Access control
                    If rule.AccessControlType.Equals(AccessControlType.Deny) Then
                        ' The user access has been denied to something.
                        If (rule.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write Then
                            ' FileSystemRights.Write is the combined set of write rights, so a
                            ' deny rule that lists only some of them, such as WriteData alone,
                            ' does not set denyWrite.
                            denyWrite = True
                        End If
                        If (rule.FileSystemRights And FileSystemRights.Read) = FileSystemRights.Read Then
                            denyAll = True
                        End If
                    Else
                        ' Every listed right must appear in this one allow rule; rights spread
                        ' over several rules do not add up. For example, a rule granting Modify
                        ' contains them all and sets allowWrite, while a rule granting only
                        ' WriteData does not.
                        If (rule.FileSystemRights And (FileSystemRights.ReadData Or _
                                                       FileSystemRights.WriteData Or _
                                                       FileSystemRights.AppendData Or _
                                                       FileSystemRights.ReadExtendedAttributes Or _
                                                       FileSystemRights.WriteExtendedAttributes Or _
                                                       FileSystemRights.ReadAttributes Or _
                                                       FileSystemRights.WriteAttributes Or _
                                                       FileSystemRights.ReadPermissions)) = (FileSystemRights.ReadData Or _
                                                                                         FileSystemRights.WriteData Or _
                                                                                         FileSystemRights.AppendData Or _
                                                                                         FileSystemRights.ReadExtendedAttributes Or _
                                                                                         FileSystemRights.WriteExtendedAttributes Or _
                                                                                         FileSystemRights.ReadAttributes Or _
                                                                                         FileSystemRights.WriteAttributes Or _
                                                                                         FileSystemRights.ReadPermissions) Then
                            ' The user can both read and write to this location
                            allowWrite = True
                        End If
                    End If
                End If
            Next i

            ' Workspace access properties are read next; a workspace without this interface raises
            ' ArgumentException to the caller instead of returning False.
            Dim pWSPs As IWorkspaceProperties = TryCast(pWS, IWorkspaceProperties)

            If pWSPs Is Nothing Then
                Throw New System.ArgumentException("Workspace does not implement IWorkspaceProperties.")
            End If
            Dim pWSP As IWorkspaceProperty = pWSPs.Property(esriWorkspacePropertyGroupType.esriWorkspaceAccessProperties, esriWorkspaceAccessPropertiesType.esriWorkspaceAccessViewOnly)
            Dim IsViewOnly As Boolean = False
            ' An unsupported property keeps its default, so an unsupported view-only flag counts
            ' as editable, but an unsupported update-data flag counts as not updateable and blocks
            ' writing.
            If pWSP.IsSupported Then IsViewOnly = CBool(pWSP.PropertyValue)

            pWSP = pWSPs.Property(esriWorkspacePropertyGroupType.esriWorkspaceAccessProperties, esriWorkspaceAccessPropertiesType.esriWorkspaceAccessUpdateData)
            Dim IsUpdateable As Boolean = False
            If pWSP.IsSupported Then IsUpdateable = CBool(pWSP.PropertyValue)

            ' Writable only when an allow rule for the user or one of the user's groups exists, no deny
            ' rule covers Write, and the workspace is updateable and not view-only.
            If allowWrite And Not denyWrite And Not IsViewOnly And IsUpdateable Then
                Return True
            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the dock window's list from m_map: it copies the extension state to the window,
    ''' clears the list, then adds each qualifying layer in enumeration order. Any exception, for
    ''' example while m_map is still Nothing, ends the scan and leaves only the items added so far.
    ''' </summary>
    Private Sub UpdateMs3DDockWin()
        If Ms3DDockWin.Exists = False Then Return
        Dim pFLayer As IFeatureLayer
        Dim uid As UID = New UIDClass
        ' The enumeration is filtered by this UID; the loop still checks each layer's type before
        ' using it.
        uid.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"

        Ms3DDockWin.SetEnabled(Ms3DExt.IsExtensionEnabled)
        Ms3DDockWin.Clear()

        Try
            ' Recursive enumeration, so layers nested inside group layers are considered too.
            Dim enumLayer As IEnumLayer = m_map.Layers(uid, True)
            enumLayer.Reset()

            Dim pLayer As ILayer = enumLayer.Next
            Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pField As ESRI.ArcGIS.Geodatabase.IField
            Dim intFieldIndex As Integer = -1
            Dim pGeomDef As IGeometryDef
            Dim hasM As Boolean = False
            Dim hasZ As Boolean = False
            pField = Nothing : pGeomDef = Nothing

            ' Each layer goes through a chain of checks; failing any one of them just moves on to
            ' the next layer.
            Do Until (pLayer Is Nothing)
                If TypeOf (pLayer) Is IFeatureLayer Then
                    pFLayer = TryCast(pLayer, IFeatureLayer)
                    If pFLayer Is Nothing = False Then
                        pFC = pFLayer.FeatureClass
                        If pFC Is Nothing = False Then
                            ' Route event layers and layers of any other shape type are skipped
                            ' without further checks.
                            If (Not TypeOf pFC Is IRouteEventSource) AndAlso pFC.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
                                intFieldIndex = pFC.Fields.FindField(pFC.ShapeFieldName)
                                ' A shape field name that is not found gives -1, and the layer is
                                ' skipped.
                                If intFieldIndex > -1 Then
                                    pField = pFC.Fields.Field(intFieldIndex)
                                    pGeomDef = pField.GeometryDef
                                    hasM = pGeomDef.HasM
                                    hasZ = pGeomDef.HasZ
                                    ' In M3D mode a layer needs M, Z and a projected coordinate
                                    ' system; otherwise M alone is enough. Either way CanWriteTo
                                    ' must pass, so layers that cannot be edited never appear in
                                    ' the list.
                                    If Ms3DDockWin.M3D Then
                                        If hasM And hasZ Then
                                            Dim pGeoDS As IGeoDataset = TryCast(pFC, IGeoDataset)
                                            Dim pRefs As ISpatialReference = pGeoDS.SpatialReference
                                            ' A geographic or unknown coordinate system fails this
                                            ' test; editFeatures likewise refuses 3D work on
                                            ' unprojected data.
                                            If TypeOf pRefs Is IProjectedCoordinateSystem5 Then
                                                Dim pDS As IDataset = TryCast(pFC, IDataset)
                                                If (CanWriteTo(pDS)) Then
                                                    ' The layer name is what the window shows;
                                                    ' getMyLayerByName later finds the layer again from
                                                    ' this name.
                                                    Ms3DDockWin.AddLayerItem(pFLayer.Name, pFLayer)
                                                End If
                                            End If
                                        End If
                                    Else
                                        If hasM Then
                                            Dim pDS As IDataset = TryCast(pFC, IDataset)
                                            If (CanWriteTo(pDS)) Then
                                                Ms3DDockWin.AddLayerItem(pFLayer.Name, pFLayer)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                pLayer = enumLayer.Next
            Loop

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shared lookup for names taken from the dock window; it loads the extension on demand and
    ''' returns Nothing when no instance is available.
    ''' </summary>
    Friend Shared Function GetLayerByName(ByVal strname As String) As ILayer
        If s_extension Is Nothing Then GetExtension()
        If s_extension Is Nothing Then Return Nothing
        Return s_extension.getMyLayerByName(strname)
    End Function

    ''' <summary>
    ''' Returns the first layer, in recursive enumeration order, whose name equals strName and whose
    ''' geometry passes the same M, Z and projection tests as the list. Write access is not checked
    ''' again here. With duplicate names the earliest match wins; no match or any exception gives
    ''' Nothing.
    ''' </summary>
    Private Function getMyLayerByName(ByVal strName As String) As ILayer
        ' Returns Nothing when the dock window does not exist, even if the map holds a matching
        ' layer.
        If Ms3DDockWin.Exists = False Then Return Nothing
        Dim pFLayer As IFeatureLayer
        Dim uid As UID = New UIDClass
        uid.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"

        Try
            Dim enumLayer As IEnumLayer = m_map.Layers(uid, True)
            enumLayer.Reset()

            Dim pLayer As ILayer = enumLayer.Next
            Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pField As ESRI.ArcGIS.Geodatabase.IField
            Dim intFieldIndex As Integer = -1
            Dim pGeomDef As IGeometryDef
            Dim hasM As Boolean = False
            Dim hasZ As Boolean = False
            pField = Nothing : pGeomDef = Nothing

            Do Until (pLayer Is Nothing)
                If TypeOf (pLayer) Is IFeatureLayer Then
                    pFLayer = TryCast(pLayer, IFeatureLayer)
                    If pFLayer Is Nothing = False Then
                        pFC = pFLayer.FeatureClass
                        If pFC Is Nothing = False Then
                            If (Not TypeOf pFC Is IRouteEventSource) AndAlso pFC.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
                                intFieldIndex = pFC.Fields.FindField(pFC.ShapeFieldName)
                                If intFieldIndex > -1 Then
                                    pField = pFC.Fields.Field(intFieldIndex)
                                    pGeomDef = pField.GeometryDef
                                    hasM = pGeomDef.HasM
                                    hasZ = pGeomDef.HasZ
                                    If Ms3DDockWin.M3D Then
                                        If hasM And hasZ Then
                                            Dim pGeoDS As IGeoDataset = TryCast(pFC, IGeoDataset)
                                            Dim pRefs As ISpatialReference = pGeoDS.SpatialReference
                                            If TypeOf pRefs Is IProjectedCoordinateSystem5 Then
                                                Dim pDS As IDataset = TryCast(pFC, IDataset)
                                                ' The name test comes after the geometry tests, so a
                                                ' layer with the right name but the wrong geometry
                                                ' is passed over and a later layer with the same
                                                ' name can still match.
                                                If pLayer.Name = strName Then
                                                    Return pLayer
                                                End If
                                            End If
                                        End If
                                    Else
                                        If hasM Then
                                            Dim pDS As IDataset = TryCast(pFC, IDataset)
                                            If pLayer.Name = strName Then
                                                Return pLayer
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                pLayer = enumLayer.Next
            Loop
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Answers whether the focus map holds at least one layer the tool could remeasure, reading the
    ''' focus map directly rather than m_map. An empty map gives False at once.
    ''' </summary>
    Private Function CheckForMs3DLayer() As Boolean
        Dim pMap As IMap = My.ArcMap.Document.FocusMap
        If pMap.LayerCount = 0 Then Return False

        Dim pFLayer As IFeatureLayer
        Dim uid As UID = New UIDClass
        uid.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"

        Dim enumLayer As IEnumLayer
        enumLayer = pMap.Layers(uid, True)
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        ' Each item is cast with TryCast, so the loop ends at the first enumerated item that is
        ' not an IFeatureLayer as well as at the end of the enumeration.
        pFLayer = TryCast(enumLayer.Next, IFeatureLayer)

        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        Dim intFieldIndex As Integer = -1
        Dim pGeomDef As IGeometryDef
        Dim hasM As Boolean = False
        Dim hasZ As Boolean = False
        pField = Nothing : pGeomDef = Nothing

        Do Until (pFLayer Is Nothing)
            pFC = pFLayer.FeatureClass
            If pFC Is Nothing = False Then
                If (Not TypeOf pFC Is IRouteEventSource) AndAlso pFC.ShapeType = esriGeometryType.esriGeometryPolyline Then
                    intFieldIndex = pFC.Fields.FindField(pFC.ShapeFieldName)
                    If intFieldIndex > -1 Then
                        pField = pFC.Fields.Field(intFieldIndex)
                        pGeomDef = pField.GeometryDef
                        hasM = pGeomDef.HasM
                        hasZ = pGeomDef.HasZ
                        ' Returns True on the first qualifying layer, with the same rules as the
                        ' dock window's list: outside M3D mode a layer needs only M.
                        If Ms3DDockWin.M3D Then
                            If hasM And hasZ Then
                                Dim pGeoDS As IGeoDataset = TryCast(pFC, IGeoDataset)
                                Dim pRefs As ISpatialReference = pGeoDS.SpatialReference
                                If TypeOf pRefs Is IProjectedCoordinateSystem5 Then
                                    Dim pDS As IDataset = TryCast(pFC, IDataset)
                                    ' CanWriteTo runs only after the geometry tests pass; an
                                    ' ArgumentException from it is not caught here and leaves this
                                    ' function.
                                    If (CanWriteTo(pDS)) Then
                                        Return True
                                    End If
                                End If
                            End If
                        Else
                            If hasM Then
                                Dim pDS As IDataset = TryCast(pFC, IDataset)
                                If (CanWriteTo(pDS)) Then
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            pFLayer = TryCast(enumLayer.Next, IFeatureLayer)
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Keeps the cached flag current when the map's contents change; the list itself is not rebuilt
    ''' here.
    ''' </summary>
    Private Sub avEvent_ContentsChanged()
        m_hasSelectableLayer = CheckForMs3DLayer()
    End Sub

    ''' <summary>
    ''' m_map is refreshed first because UpdateMs3DDockWin reads it; the selectable-layer flag is
    ''' recomputed afterwards.
    ''' </summary>
    Private Sub AvEvent_ItemAdded(ByVal Item As Object)
        m_map = My.ArcMap.Document.FocusMap
        UpdateMs3DDockWin()
        m_hasSelectableLayer = CheckForMs3DLayer()
    End Sub

    Private Sub AVEvents_FocusMapChanged()
        ' Reinitialize avEvt, m_map, and version.
        Initialize()
    End Sub

    ''' <summary>
    ''' Returns the cached dock window; on the first call it looks the window up by its add-in ID
    ''' and fills its layer list at once through the shared instance.
    ''' </summary>
    Friend Shared Function GetMs3DWindow() As IDockableWindow
        If s_extension Is Nothing Then GetExtension()

        If (s_dockWindow Is Nothing) Then
            ' Get the Dockable Window using the UID that matches the Config.xml.
            Dim uid As New UIDClass
            ' The ID comes from the add-in's generated IDs, so it matches the window declared in
            ' the add-in configuration.
            uid.Value = My.ThisAddIn.IDs.Ms3DDockWin
            s_dockWindow = My.ArcMap.DockableWindowManager.GetDockableWindow(uid)
            s_extension.UpdateMs3DDockWin()
        End If

        Return s_dockWindow
    End Function

    ''' <summary>
    ''' Returns False when no instance can be obtained, since Exit Function leaves the Boolean
    ''' result at its default.
    ''' </summary>
    Friend Shared Function IsExtensionEnabled() As Boolean

        If s_extension Is Nothing Then GetExtension()
        If s_extension Is Nothing Then Exit Function

        If s_extension.State = ESRI.ArcGIS.Desktop.AddIns.ExtensionState.Enabled Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Returns the flag cached by the last CheckForMs3DLayer run, or False when no instance can be
    ''' obtained.
    ''' </summary>
    Friend Shared Function HasSelectableLayer() As Boolean

        If s_extension Is Nothing Then GetExtension()
        If s_extension Is Nothing Then Exit Function

        Return s_extension.m_hasSelectableLayer
    End Function

    ''' <summary>
    ''' Asks ArcMap for the extension by its add-in ID when no instance is held, then returns
    ''' s_extension, which may still be Nothing.
    ''' </summary>
    Private Shared Function GetExtension() As Ms3DExt
        If s_extension Is Nothing Then
            'the extension is not yet created ...
            'get the ExtensionGUID for ArcMap
            Dim id As UID = New UIDClass()
            id.Value = My.ThisAddIn.IDs.Ms3DExt
            'get the extension
            ' Note: this will create instance of Ms3DExt since the extension is registered with
            'ArcMap. Instance will call constructor and OnStartup event will fire.
            My.ArcMap.Application.FindExtensionByCLSID(id)
        End If
        Return s_extension
    End Function


    ''' <summary>Adds M values (distances) and 3D (m and z) values to the selected features.</summary>
    ''' <param name="pLayer">The feature layer to add measures too</param>
    ''' <param name="Selected_Only">Do not act on unselected features</param>
    ''' <param name="Measure_Factor">Adjust lengths by this multiplier</param>
    ''' <param name="Measure_Offset">Starting Measure value</param>
    ''' <param name="Ignore_Gaps">Ignore gaps between line sements in calculations and assign each
    ''' interupted segment the same M value for its start vertex</param>
    ''' <param name="With_Dir">Calculate measures starting at the start and working toward 
    ''' the end, else start at the end and work toward the start</param>
    ''' <param name="b3D">Take Z values into account for calculating three  
    ''' dimensional distances and measures</param>
    ''' <remarks>Fuction begins editing session if none exists.  
    ''' If pFLayer is not selected and Selected_only = True then the layer is also selected. 
    ''' Existing Features that are not selected are unchanged 
    ''' if Selected_only = True, there are no selcted features then calculations are
    ''' performed on all features in the datasource even though they may not be visible.
    ''' New Features take on values of their segments in the lower left hand corner
    ''' </remarks>
    Friend Shared Sub AddM3DToLayer(ByVal pLayer As ILayer, _
                                   Optional ByVal Selected_Only As Boolean = True, _
                                   Optional ByVal Measure_Factor As Double = 1, _
                                   Optional ByVal Measure_Offset As Double = 0, _
                                   Optional ByVal Ignore_Gaps As Boolean = True, _
                                   Optional ByVal With_Dir As Boolean = True, _
                                   Optional ByVal b3D As Boolean = True)
        ' Checks run in a fixed order, and the first failure shows a message and returns: not a
        ' feature layer, disconnected source, route event layer, not a polyline, no M, and, when
        ' b3D is set, no Z. Any exception is shown as text rather than rethrown.
        Try

            ' A Nothing layer also fails this TypeOf test, so it gets the same message.
            If Not TypeOf pLayer Is IFeatureLayer Then
                MsgBox("No Feature Layer Selected!")
                Exit Sub
            End If
            Dim pFLayer As IFeatureLayer = TryCast(pLayer, IFeatureLayer)
            Dim pFC As IFeatureClass = pFLayer.FeatureClass

            If pFC Is Nothing Then
                MsgBox("Feature Layer Source is Disconnected!")
                Exit Sub
            ElseIf TypeOf pFC Is IRouteEventSource Then
                MsgBox("Active Layer is a Route Event layer!")
                Exit Sub
            ElseIf pFC.ShapeType <> esriGeometryType.esriGeometryPolyline Then
                MsgBox("Active Layer is not a Polyline layer!")
                Exit Sub
            End If

            Dim pShpFldIdx As Integer = pFC.Fields.FindField(pFC.ShapeFieldName)
            Dim pField As IField = pFC.Fields.Field(pShpFldIdx)
            Dim pGDef As IGeometryDef = pField.GeometryDef
            Dim hasM As Boolean = pGDef.HasM
            Dim HasZ As Boolean = pGDef.HasZ
            ' M is always required; Z is required only for b3D. For example, an M-only layer
            ' passes with b3D False but stops at the Z check with b3D True.
            If Not hasM Then
                If b3D Then
                    If Not HasZ Then
                        MsgBox("Active Polyline layer is not Z or M enabled!")
                        Exit Sub
                    Else
                        MsgBox("Active Polyline layer is not M enable")
                        Exit Sub
                    End If
                Else
                    MsgBox("Active Polyline layer is not M enable")
                    Exit Sub
                End If
            ElseIf b3D Then
                If Not HasZ Then
                    MsgBox("Active Polyline layer is not Z enabled")
                    Exit Sub
                End If
            End If

            ' The work runs on the shared instance, so the editor reference cached in m_Editor is
            ' reused across calls.
            s_extension.editFeatures(pFLayer, pFC, Selected_Only, _
                                Measure_Factor, Measure_Offset, _
                                Ignore_Gaps, With_Dir, b3D)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>Adds M values (distances) and 3D (m and z) values to the selected features.</summary>
    ''' <param name="pFLayer">The feature layer to add measures too</param>
    ''' <param name="pFC">The feature class to add measures to</param>
    ''' <param name="Selected_Only">Do not act on unselected features</param>
    ''' <param name="Measure_Factor">Adjust lengths by this multiplier</param>
    ''' <param name="Measure_Offset">Starting Measure value</param>
    ''' <param name="Ignore_Gaps">Ignore gaps between line sements in calculations and assign each
    ''' interupted segment the same M value for its start vertex</param>
    ''' <param name="With_Dir">Calculate measures starting at the start and working toward 
    ''' the end, else start at the end and work toward the start</param>
    ''' <param name="b3D">Take Z values into account for calculating three  
    ''' dimensional distances and measures</param>
    ''' <remarks>Fuction begins editing session if none exists.  
    ''' If pFLayer is not selected and Selected_only = True then the layer is also selected. 
    ''' Existing Features that are not selected are unchanged 
    ''' if Selected_only = True, there are no selcted features then calculations are
    ''' performed on all features in the datasource even though they may not be visible.
    ''' New Features take on values of their segments in the lower left hand corner
    ''' </remarks>
    Private Sub editFeatures(ByVal pFLayer As IFeatureLayer, ByVal pFC As IFeatureClass, _
                              Optional ByVal Selected_Only As Boolean = True, _
                              Optional ByVal Measure_Factor As Double = 1, _
                              Optional ByVal Measure_Offset As Double = 0, _
                              Optional ByVal Ignore_Gaps As Boolean = True, _
                              Optional ByVal With_Dir As Boolean = True, _
                              Optional ByVal b3D As Boolean = True)
        ' Declared outside the Try so that the Finally block can hide the dialog on every exit
        ' path.
        Dim pProgDlg As IProgressDialog2 = Nothing
        Try
            ' First get the editor object if not already referenced
            If m_Editor Is Nothing Then
                Dim UID As New UIDClass
                UID.Value = "esriEditor.Editor"
                ' The editor is cached after the first successful lookup; a failed lookup leaves
                ' the field Nothing, and the next call tries again.
                m_Editor = TryCast(My.ArcMap.Application.FindExtensionByCLSID(UID), IEditor3)
            End If

            If m_Editor Is Nothing Then
                MsgBox("Could not gain access to the ArcMap Editor", MsgBoxStyle.Exclamation, "Editor Set Up Error")
                Exit Sub
            End If

            Dim datasource As IDataset = pFC

            ' Check whether the user is editing a workspace that matches the target layer
            Dim pWorkSpace As IWorkspace = datasource.Workspace
            ' For remote database workspaces, the editor's multiuser mode must agree with whether
            ' the feature class is registered as versioned. A mismatch in either direction shows
            ' guidance and stops before any selection or edit is made.
            If pWorkSpace.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                'case where the editor set up favors editing versioned data and the layer is not versioned
                ' stop the operation
                Dim pEditor_Geo As IEditProperties3 = m_Editor
                Dim pEdtMultUsr As esriMultiuserEditSessionMode = pEditor_Geo.MultiuserEditSessionMode
                Dim pVerObj As IVersionedObject3 = pFC
                If pEdtMultUsr = esriMultiuserEditSessionMode.esriMESMVersioned And Not pVerObj.IsRegisteredAsVersioned Then
                    MsgBox("The Editor Option is set for Versioned editing, but the Layer is Non-Versioned" + vbCrLf _
                          + "Please uncheck the option to" + vbCrLf _
                          + "'Edit a version of the database with the ability to undo and redo'" + vbCrLf _
                          + "found in the Editor Options on the Versioning tab to setting", _
                          MsgBoxStyle.Exclamation, "Mismatched Editor Version Option")
                    pEditor_Geo = Nothing : pVerObj = Nothing : datasource = Nothing : pWorkSpace = Nothing
                    Exit Sub
                ElseIf pEdtMultUsr = esriMultiuserEditSessionMode.esriMESMNonVersioned And pVerObj.IsRegisteredAsVersioned Then
                    MsgBox("The Editor Option is set for Non-Versioned editing, but the Layer is Versioned" + vbCrLf _
                          + "Please check the option to" + vbCrLf _
                          + "'Edit a version of the database with the ability to undo and redo'" + vbCrLf _
                          + "found in the Editor Options on the Versioning tab to setting", _
                          MsgBoxStyle.Exclamation, "Mismatched Editor Version Option")
                    pEditor_Geo = Nothing : pVerObj = Nothing : datasource = Nothing : pWorkSpace = Nothing
                    Exit Sub
                End If
            End If

            ' The layer's definition query becomes the filter, so the all-features path selects
            ' only features that the layer itself shows.
            Dim pQF As IQueryFilter = New QueryFilter
            Dim pLyrDef As IFeatureLayerDefinition = pFLayer
            pQF.WhereClause = pLyrDef.DefinitionExpression

            ' The layer's selection interface supplies the existing selection and, after a session
            ' switch, receives the target set again.
            Dim pFSel As IFeatureSelection = pFLayer
            Dim pSSet As ISelectionSet2
            ' Selected_Only uses the layer's current selection and stops when it is empty;
            ' otherwise a new hybrid selection over the filtered feature class is made. Either way
            ' an empty set ends the run before editing starts.
            If Selected_Only Then
                pSSet = pFSel.SelectionSet
                If pSSet.Count < 1 Then
                    MsgBox("No Route Features Selected")
                    Exit Sub
                End If
            Else
                pSSet = pFC.Select(pQF, _
                                   esriSelectionType.esriSelectionTypeHybrid, _
                                   esriSelectionOption.esriSelectionOptionNormal, _
                                   pWorkSpace)
                If pSSet.Count < 1 Then
                    MsgBox("No Route Features Were Found In The Target Layer")
                    Exit Sub
                End If
            End If

            ' Check to make sure that we are editing on the target layer's workspace
            If m_Editor.EditState() = esriEditState.esriStateNotEditing Then
                ' With no session open, editing starts on the target workspace directly.
                m_Editor.StartEditing(pWorkSpace)
            ElseIf m_Editor.EditWorkspace IsNot pWorkSpace Then
                ' A session on another workspace is replaced only with the user's consent;
                ' answering No, or Cancel on the save prompt, leaves that session untouched and
                ' returns.
                Dim switchSession As MsgBoxResult = MsgBox("You are editing a workspace that does not include the target Layer!" + vbCrLf _
                                               + "Only your Traget Features will remain selected if you stop this edit session" + vbCrLf _
                                               + "Would you like to stop this edit session and begin a new one on the feature workspace?", _
                                               MsgBoxStyle.YesNo, _
                                               "Editing Another Workspace!")
                If switchSession = MsgBoxResult.Yes Then
                    If m_Editor.HasEdits Then
                        Dim pResp As MsgBoxResult = MsgBox("There are unsaved edits!" + vbCrLf _
                               + "Would you like to save the current edits before beginning a new edit session?" + vbCrLf _
                               + "Press Yes to save edits and start a new edit session." + vbCrLf _
                               + "Press No to not save edits and start a new edit session." + vbCrLf _
                               + "Press Cancel to leave your current edit session unchanged.", _
                                               MsgBoxStyle.YesNoCancel, "Save Pending Edits?")
                        If pResp = MsgBoxResult.Yes Then
                            ' Yes saves and No discards the old session's pending edits before a
                            ' new session starts below.
                            m_Editor.StopEditing(True)
                        ElseIf pResp = MsgBoxResult.No Then
                            m_Editor.StopEditing(False)
                        Else
                            Exit Sub
                        End If
                    Else
                        m_Editor.StopEditing(False)
                    End If
                Else
                    Exit Sub
                End If
                ' The saved set is assigned back to the layer's selection so the target features
                ' stay selected when the new session begins, as the prompt above tells the user.
                pFSel.SelectionSet = pSSet
                m_Editor.StartEditing(pWorkSpace)
            End If

            Dim geoDatasets As IGeoDataset = pFC

            'Find the spatial reference for the data and conversions between
            'the X/Y Coordinate Units, Z coordinate Units and Meters
            Dim X_Y_Factor As Double = 0
            Dim Z_Factor As Double = 0
            ' For projected data both unit factors are in meters per unit, so their ratio below
            ' has no unit.
            Dim pRefs As ISpatialReference = geoDatasets.SpatialReference
            ' Unprojected data is refused for 3D runs. For 2D runs on geographic data, X_Y_Factor
            ' holds radians per unit and Z_Factor is 0; neither affects the lengths, because
            ' Shape_Adjust_Factor is set to 0 below.
            If Not TypeOf pRefs Is IProjectedCoordinateSystem5 Then
                If b3D Then
                    MsgBox("Spatial Reference Is Not A Projected Coordinate System!" + vbCrLf + _
                     "Measures Of 3D Lengths Currently Must Be Projected", vbExclamation, _
                     "Data Is Not Projected")
                    Exit Sub
                End If
                Dim pGeogCoord As IGeographicCoordinateSystem2 = TryCast(pRefs, IGeographicCoordinateSystem2)
                Dim pAngUnit As IAngularUnit = pGeogCoord.CoordinateUnit
                If pAngUnit Is Nothing Then
                    MsgBox("X/Y Units are not defined")
                    Exit Sub
                Else
                    ' Geographic units are angular, so this factor is radians per unit rather than
                    ' meters.
                    X_Y_Factor = pAngUnit.RadiansPerUnit()
                    Z_Factor = 0
                End If
            Else
                Dim pProjCoord As IProjectedCoordinateSystem5 = TryCast(pRefs, IProjectedCoordinateSystem5)
                Dim xy_LenUnit As ILinearUnit = pProjCoord.CoordinateUnit
                Dim z_LenUnit As ILinearUnit = pProjCoord.ZCoordinateUnit
                If xy_LenUnit Is Nothing Then
                    MsgBox("X/Y Units are not defined")
                    Exit Sub
                Else
                    X_Y_Factor = xy_LenUnit.MetersPerUnit()
                    ' Without a Z unit, a 3D run asks whether to treat Z as X/Y units; a 2D run
                    ' takes that choice silently, since Z is not used.
                    If z_LenUnit Is Nothing Then
                        If b3D Then
                            Dim doit As MsgBoxResult = MsgBoxResult.No
                            doit = MsgBox("Z Units Are Undefined.  Use X/Y Units?", MsgBoxStyle.YesNo, "Undefined Z Units")
                            If doit = MsgBoxResult.No Then
                                Exit Sub
                            Else
                                Z_Factor = xy_LenUnit.MetersPerUnit
                            End If
                        Else
                            Z_Factor = xy_LenUnit.MetersPerUnit
                        End If
                    Else
                        Z_Factor = z_LenUnit.MetersPerUnit
                    End If
                End If
            End If

            ' Scales Z differences into X/Y units before they are combined with planar distances.
            ' Example: X/Y in feet (0.3048 meters per unit) and Z in meters (1) give 1 / 0.3048 ≈
            ' 3.2808, so a 2 meter rise counts as about 6.56 feet.
            Dim Shape_Adjust_Factor As Double = Z_Factor / X_Y_Factor
            ' 2D runs zero the factor so that any Z term contributes nothing.
            If Not b3D Then Shape_Adjust_Factor = 0

            ' The releaser frees the cursor's COM object when the Using block ends, including on
            ' an early Exit Sub.
            Using pCoMgr As New ESRI.ArcGIS.ADF.ComReleaser
                Dim pFCursor As IFeatureCursor = Nothing
                ' A non-recycling cursor returns a separate feature object each time, so each one
                ' can be changed and stored while the cursor moves on.
                pSSet.Search(Nothing, False, pFCursor)
                pCoMgr.ManageLifetime(pFCursor)

                Dim pFeature As IFeature = pFCursor.NextFeature
                ' An empty cursor ends the run before any edit operation is opened.
                If pFeature Is Nothing Then
                    MsgBox("No Route Features Selected!")
                    Exit Sub
                End If

                ' Flag for when feature geometry changed
                m_Editor.EnableUndoRedo(True)
                ' Every feature of this run is stored inside this one operation, so the whole
                ' remeasure undoes as one step, and it is aborted as one on cancel or error.
                m_Editor.StartOperation()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                ' Set up a progress bar
                Dim TrkCancel As ITrackCancel = New CancelTracker
                Dim pStepProgress As IStepProgressor
                Dim pProgDlgFact As IProgressDialogFactory = New ProgressDialogFactory
                Dim hWnd As Integer = My.ArcMap.Application.hWnd
                pStepProgress = pProgDlgFact.Create(TrkCancel, hWnd)
                With pStepProgress
                    ' The range runs from 1 to the number of features in the set, one step per
                    ' feature.
                    .MinRange = 1 ' Number of operations being tracked
                    .MaxRange = pSSet.Count
                    .StepValue = 1
                    .Message = "Remeasure Progress: 0% - 0 Features"
                End With
                pProgDlg = pStepProgress
                With pProgDlg
                    .CancelEnabled = True
                    If Selected_Only Then
                        .Description = "Remeasuring " & pSSet.Count.ToString & " selected features."
                        ' On remote databases, the large-set warning appears only above 1000
                        ' selected features; the all-features path warns regardless of count.
                        If pWorkSpace.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace And pSSet.Count > 1000 Then
                            .Description = .Description + vbCrLf & "WARNING - Editing large numbers of features in an SDE workspace" + vbCrLf + _
                            "may result in difficulties reconciling the edits and/or version conflicts." + vbCrLf + _
                            "It is recommended that you make sure all versions have been reconciled and posted prior to completing this operation"
                        End If
                    Else
                        .Description = "Remeasuring all " & pSSet.Count.ToString & " features."
                        If pWorkSpace.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                            .Description = .Description + vbCrLf & "WARNING - Editing all features in an SDE workspace" + vbCrLf + _
                           "may result in difficulties reconciling the edits and/or version conflicts." + vbCrLf + _
                           "It is recommended that you make sure all versions have been reconciled and posted prior to completing this operation"
                        End If
                    End If
                    .Title = "Remeasuring..."
                    .Animation() = esriProgressAnimationTypes.esriDownloadFile
                End With
                ' Stays True unless the user cancels; below, it decides whether the operation is
                ' stopped and named.
                Dim [continue] As Boolean = True

                ' Remeasure Features
                Dim pStatusBar As IStatusBar = My.ArcMap.Application.StatusBar
                Dim pPoly As IPolyline = Nothing
                Dim featCount As Long = 0
                Dim pSegColl As ISegmentCollection = Nothing
                Dim fcSegCount As Long = 0

                Dim i As Long = 0
                Dim featMeasure As Double = 0
                Dim pPnt As IPoint = Nothing

                ' Each feature is measured on its own: featMeasure restarts at Measure_Offset and
                ' accumulates segment by segment, and an M value is written to both ends of every
                ' segment.
                Do Until pFeature Is Nothing
                    pPoly = New Polyline
                    pPoly = pFeature.Shape
                    ' The feature class's spatial reference is assigned to the geometry before its
                    ' segments are edited.
                    pPoly.SpatialReference = pRefs
                    ' The segment collection is the same geometry as pPoly, so segment edits
                    ' change the shape that is written back below.
                    pSegColl = pPoly
                    fcSegCount = pSegColl.SegmentCount
                    featMeasure = Measure_Offset
                    ' begin measurements from the from end
                    If With_Dir Then
                        For i = 0 To fcSegCount - 1
                            Dim pSeg As ISegment = pSegColl.Segment(i)
                            pPnt = New Point
                            pPnt.SpatialReference = pRefs
                            pPnt = pSeg.FromPoint()
                            ' The first segment's start always takes the starting measure; a later
                            ' start takes the running measure when gaps are ignored, which equals
                            ' the previous segment's end M.
                            If i = 0 Then
                                pPnt.M = featMeasure
                            ElseIf Ignore_Gaps Then
                                pPnt.M = featMeasure
                            Else
                                ' The gap is the straight distance from the previous segment's end
                                ' to this segment's start, with Z scaled by Shape_Adjust_Factor,
                                ' times Measure_Factor, and it is added to the running measure.
                                If b3D Then
                                    featMeasure = Math.Sqrt(((pSegColl.Segment(i - 1).ToPoint.X - pSeg.FromPoint.X) ^ 2) + _
                                                             ((pSegColl.Segment(i - 1).ToPoint.Y - pSeg.FromPoint.Y) ^ 2) + _
                                                             ((pSegColl.Segment(i - 1).ToPoint.Z - pSeg.FromPoint.Z) * Shape_Adjust_Factor) ^ 2) * _
                                                             Measure_Factor + featMeasure
                                Else
                                    featMeasure = Math.Sqrt(((pSegColl.Segment(i - 1).ToPoint.X - pSeg.FromPoint.X) ^ 2) + _
                                                            ((pSegColl.Segment(i - 1).ToPoint.Y - pSeg.FromPoint.Y) ^ 2)) * Measure_Factor + featMeasure
                                End If
                                pPnt.M = featMeasure
                            End If
                            pSeg.FromPoint = pPnt
                            ' SegmentsChanged must follow any edit to segments obtained from the
                            ' collection, so that the collection reflects the new endpoint.
                            pSegColl.SegmentsChanged()
                            pPnt = Nothing
                            ' Re-measure the ToPoint
                            If b3D Then
                                featMeasure = Math.Sqrt((pSeg.Length ^ 2) + _
                                             ((pSeg.FromPoint.Z - pSeg.ToPoint.Z) * Shape_Adjust_Factor) ^ 2) * _
                                             Measure_Factor + featMeasure
                            Else
                                featMeasure = pSeg.Length * Measure_Factor + featMeasure
                            End If

                            pPnt = New Point
                            pPnt.SpatialReference = pRefs
                            pPnt = pSeg.ToPoint()
                            pPnt.M = featMeasure
                            pSeg.ToPoint = pPnt
                            pSegColl.SegmentsChanged()
                            pPnt = Nothing
                        Next
                    Else
                        ' Reverse direction mirrors the forward loop: the last segment's end gets
                        ' the offset, and measures grow toward the first segment's start. With the
                        ' same 3 and 4 example, segment 1 ends at M 0 and starts at 4, and segment
                        ' 0 ends at 4 and starts at 7.
                        For i = fcSegCount - 1 To 0 Step -1
                            Dim pSeg As ISegment = pSegColl.Segment(i)
                            pPnt = New Point
                            pPnt.SpatialReference = pRefs
                            pPnt = pSeg.ToPoint()
                            ' The last segment's end always takes the starting measure; with gaps
                            ' ignored, a later end takes the running measure, which equals the
                            ' following segment's start M.
                            If i = (fcSegCount - 1) Then
                                pPnt.M = featMeasure
                            ElseIf Ignore_Gaps Then
                                pPnt.M = featMeasure
                            Else
                                If b3D Then
                                    featMeasure = Math.Sqrt(((pSegColl.Segment(i + 1).FromPoint.X - pSeg.ToPoint.X) ^ 2) + _
                                                             ((pSegColl.Segment(i + 1).FromPoint.Y - pSeg.ToPoint.Y) ^ 2) + _
                                                             ((pSegColl.Segment(i + 1).FromPoint.Z - pSeg.ToPoint.Z) * Shape_Adjust_Factor) ^ 2) * _
                                                             Measure_Factor + featMeasure
                                Else
                                    featMeasure = Math.Sqrt(((pSegColl.Segment(i + 1).FromPoint.X - pSeg.ToPoint.X) ^ 2) + _
                                                            ((pSegColl.Segment(i + 1).FromPoint.Y - pSeg.ToPoint.Y) ^ 2)) * Measure_Factor + featMeasure
                                End If
                                pPnt.M = featMeasure
                            End If
                            pSeg.ToPoint = pPnt
                            pSegColl.SegmentsChanged()
                            pPnt = Nothing
                            ' Re-measure the FromPoint
                            If b3D Then
                                featMeasure = Math.Sqrt((pSeg.Length ^ 2) + _
                                             ((pSeg.FromPoint.Z - pSeg.ToPoint.Z) * Shape_Adjust_Factor) ^ 2) * _
                                             Measure_Factor + featMeasure
                            Else
                                featMeasure = pSeg.Length * Measure_Factor + featMeasure
                            End If

                            pPnt = New Point
                            pPnt.SpatialReference = pRefs
                            pPnt = pSeg.FromPoint
                            pPnt.M = featMeasure
                            pSeg.FromPoint = pPnt
                            pSegColl.SegmentsChanged()
                            pPnt = Nothing
                        Next
                    End If
                    ' The edited collection is the feature's polyline; Store writes it inside the
                    ' open edit operation.
                    pFeature.Shape = pSegColl
                    pFeature.Store()
                    pFeature = pFCursor.NextFeature
                    pPoly = Nothing
                    featCount = featCount + 1
                    ' Refreshes the progress text about once every hundredth of the set. For
                    ' example, 250 features give Math.Round(2.5) = 2 under banker's rounding, so
                    ' the text updates every second feature.
                    If featCount Mod Math.Round(pSSet.Count / 100, 0) = 0 Then
                        pStepProgress.Message = "Remeasure Progress: " & Math.Round((featCount * 100) / pSSet.Count, 0) _
                            & "% - " & featCount.ToString & " Features"
                    End If
                    ' The status bar count updates after every feature.
                    pStatusBar.Message(0) = featCount.ToString & " " + "Polylines Remeasured."
                    ' Cancel aborts the edit operation, which rolls back every feature stored so
                    ' far in this run, not just the current one; there is then no operation to stop.
                    [continue] = TrkCancel.Continue
                    If Not [continue] Then
                        m_Editor.AbortOperation()
                        Exit Do
                    End If
                Loop

                ' The dialog is hidden and cleared here, so the Finally block does not hide it a
                ' second time.
                TrkCancel = Nothing : pStepProgress = Nothing
                pProgDlg.HideDialog() : pProgDlg = Nothing

                '' update the edit operation name to measure or m3d
                Dim OpName As String = "D Lengths Remeasure"
                If b3D Then
                    OpName = "3" & OpName
                Else
                    OpName = "2" & OpName
                End If
                ' A cancelled run has already aborted its operation, so stopping it is skipped.
                If [continue] Then m_Editor.StopOperation(OpName)
            End Using '' end of comreleaser

        Catch COMex As System.Runtime.InteropServices.COMException
            ' Two error codes get their own handling: the first is ignored as a time-out, and the
            ' second is shown under an invalid-SQL title and keeps the edit session. Any other COM
            ' error ends the edit session without saving, which discards all of that session's
            ' pending edits, including those made before this run.
            Select Case COMex.ErrorCode
                Case -2147220114
                    ' time out.  do nothing
                Case -2147467259
                    MsgBox("Error Code = " & COMex.ErrorCode.ToString & vbCrLf & COMex.Message, _
                          MsgBoxStyle.Exclamation, "Invalid SQL Statement")
                Case Else
                    MsgBox("Error Code = " & COMex.ErrorCode.ToString & vbCrLf & COMex.Message, _
                          MsgBoxStyle.Exclamation, "Error Encountered")
                    If m_Editor.EditState() = esriEditState.esriStateEditing Then m_Editor.StopEditing(False)
            End Select
            Exit Sub
        Catch ex As Exception
            ' Other exceptions are shown; the Finally block still restores the cursor and aborts
            ' any open operation, so nothing of this run is kept.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Encountered")
            Exit Sub
        Finally
            ' Runs on every exit, including the early Exit Sub paths and after errors.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Try
                If pProgDlg IsNot Nothing Then pProgDlg.HideDialog()
                Dim pWorkspaceEdit As IWorkspaceEdit2 = m_Editor.EditWorkspace
                If pWorkspaceEdit IsNot Nothing Then
                    ' An operation still open here means the run reached neither StopOperation nor
                    ' AbortOperation, so it is rolled back; after a normal finish or a cancel,
                    ' nothing is open and this step is skipped.
                    If pWorkspaceEdit.IsInEditOperation Then
                        m_Editor.AbortOperation()
                    End If
                End If
                ' Undo and redo stay enabled afterwards, and any failure in this cleanup is
                ' ignored so that it cannot replace the outcome already reported.
                m_Editor.EnableUndoRedo(True)
            Catch ex As Exception

            End Try

        End Try
    End Sub

End Class
