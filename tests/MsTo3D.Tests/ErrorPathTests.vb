Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Location

''' <summary>
''' Checks that AddM3DToLayer and the apply button reject unusable input. For each bad layer,
''' source, editor mode or empty selection, the test expects a given dialog message and unchanged
''' stored M values. A last test checks that a remote workspace counts as writable only with every
''' privilege bit the test sets. Host.Load builds each scene from data-file lines, while Dialogs
''' records and dismisses the message boxes raised in between.
''' </summary>
Public Class ErrorPathTests
    ''' <summary>
    ''' Feature 1 is marked selected here; the row for the empty-selection case below omits that
    ''' word. Host.Ms reading "0 0" afterwards shows the Ms were left untouched.
    ''' </summary>
    Private Const Feature As String = "feature 1 selected 0 0 0 0, 3 4 0 0"

    ''' <summary>
    ''' Each row breaks one requirement of an otherwise usable layer. The last row shows that with
    ''' lengths3D False, a layer lacking both Z and M reports only its missing M.
    ''' </summary>
    <Theory>
    <InlineData("polyline ZM geographic Degree", True, Feature, "Spatial Reference Is Not A Projected Coordinate System!")>
    <InlineData("polyline ZM projected Meter", True, Feature, "Z Units Are Undefined.  Use X/Y Units?")>
    <InlineData("polyline ZM projected -", True, Feature, "X/Y Units are not defined")>
    <InlineData("polyline ZM projected Meter Meter", True, "feature 1 0 0 0 0, 3 4 0 0", "No Route Features Selected")>
    <InlineData("point ZM projected Meter Meter", True, Feature, "Active Layer is not a Polyline layer!")>
    <InlineData("polyline - projected Meter Meter", True, Feature, "Active Polyline layer is not Z or M enabled!")>
    <InlineData("polyline Z projected Meter Meter", True, Feature, "Active Polyline layer is not M enable")>
    <InlineData("polyline M projected Meter Meter", True, Feature, "Active Polyline layer is not Z enabled")>
    <InlineData("polyline - projected Meter Meter", False, Feature, "Active Polyline layer is not M enable")>
    Public Sub UnusableLayerShowsItsMessageAndChangesNothing(ByVal layer As String, ByVal lengths3D As Boolean, ByVal feature As String, ByVal message As String)
        Using dialogs As New Dialogs
            Host.Load("workspace w remote 15", "layer L w " & layer & " versioned", feature)
            Ms3DExt.AddM3DToLayer(Host.Layer("L"), True, 1, 0, True, True, lengths3D)
            ' Dialogs got no answers, so a question such as the Z-units one is answered with its
            ' last button; only the last message shown is checked.
            Assert.StartsWith(message, dialogs.Messages.Last())
        End Using
        ' Point layers are skipped because Host.Ms casts the shape to a Polyline.
        If layer.StartsWith("polyline") Then Assert.Equal("0 0", Host.Ms("L", 1))
    End Sub

    <Fact>
    Public Sub LayerWithoutAUsableSourceShowsItsMessage()
        Host.Load("workspace w remote 15", "layer L w polyline ZM projected Meter Meter versioned", Feature)
        Using dialogs As New Dialogs
            Ms3DExt.AddM3DToLayer(Nothing)
            Ms3DExt.AddM3DToLayer(New FeatureLayer)
            Ms3DExt.AddM3DToLayer(New FeatureLayer With {.FeatureClass = New RouteEvents(New Workspace)})
            ' Each of the three calls must show exactly one message, in call order.
            Assert.Equal({"No Feature Layer Selected!", "Feature Layer Source is Disconnected!", "Active Layer is a Route Event layer!"}, dialogs.Messages)
        End Using
    End Sub

    <Theory>
    <InlineData(esriMultiuserEditSessionMode.esriMESMVersioned, "", "The Editor Option is set for Versioned editing, but the Layer is Non-Versioned")>
    <InlineData(esriMultiuserEditSessionMode.esriMESMNonVersioned, "versioned", "The Editor Option is set for Non-Versioned editing, but the Layer is Versioned")>
    Public Sub EditorVersioningMustMatchTheLayer(ByVal mode As esriMultiuserEditSessionMode, ByVal versioned As String, ByVal message As String)
        Host.Load("workspace w remote 15", "layer L w polyline ZM projected Meter Meter " & versioned, Feature)
        ' Host.Load resets the mode to versioned, so the mode is set only after loading.
        Host.App.Editor.MultiuserEditSessionMode = mode
        Using dialogs As New Dialogs
            Host.Find("btnApply").PerformClick()
            ' Single also fails if any other dialog appeared, and the asserts below require that
            ' no edit session was left open.
            Assert.StartsWith(message, dialogs.Messages.Single())
        End Using
        Assert.Equal("0 0", Host.Ms("L", 1))
        Assert.Equal(esriEditState.esriStateNotEditing, Host.App.Editor.EditState())
    End Sub

    <Fact>
    Public Sub CanWriteToARemoteWorkspaceNeedsAllFourPrivileges()
        ' Privileges 15 has four bits set and 7 has only three, which separates the two
        ' workspaces.
        Host.Load("workspace all remote 15", "workspace some remote 7", "layer All all polyline ZM unknown", "layer Some some polyline ZM unknown")
        Dim extension As Ms3DExt = Host.Extension
        Assert.True(extension.CanWriteTo(Host.Layer("All").FeatureClass))
        Assert.False(extension.CanWriteTo(Host.Layer("Some").FeatureClass))
    End Sub

    ''' <summary>A feature class of route events.</summary>
    Private Class RouteEvents
        Inherits FeatureClass
        Implements IRouteEventSource

        Public Sub New(ByVal workspace As Workspace)
            ' True for hasM and for hasZ gives it an M- and Z-aware shape field, like the loaded
            ' layer's.
            MyBase.New(workspace, esriGeometryType.esriGeometryPolyline, True, True)
        End Sub
    End Class
End Class
