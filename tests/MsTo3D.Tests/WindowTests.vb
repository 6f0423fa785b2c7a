Imports ArcMap
Imports ESRI.ArcGIS.Desktop.AddIns.ExtensionState

Public Class WindowTests
    <Fact>
    Public Sub ExtensionStateEnablesTheButtonAndTheLayerList()
        Host.Load("workspace w remote 15", "layer ZM w polyline ZM projected Meter Meter")
        Dim button As ESRI.ArcGIS.Desktop.AddIns.Button = Host.App.Buttons(MsTo3D.My.ThisAddIn.IDs.Ms3DBtn)
        ' HostUpdate recomputes Enabled from the extension's current state.
        button.HostUpdate()
        Assert.True(button.Enabled)
        ' Only the ZM layer qualifies, and the message label stays hidden while the extension is
        ' enabled.
        Dim layers As ComboBox = Host.Find("cboLayers")
        Assert.Equal({"ZM"}, layers.Items.Cast(Of String)())
        Assert.False(Host.Find("label1").Visible)

        ' Disabling the extension disables the button, empties the layer list and shows the
        ' disabled message in label1.
        Host.Extension.HostSetState(Disabled)
        button.HostUpdate()
        Assert.False(button.Enabled)
        Assert.Empty(layers.Items)
        Assert.True(Host.Find("label1").Visible)
        Assert.Equal("Extension has been disabled", Host.Find("label1").Text)
    End Sub

    <Fact>
    Public Sub LayerListKeepsWritableMeasuredLinesAndFollowsTheFocusMap()
        ' Two maps are loaded. Apart from ZM, each layer in the first map lacks something: Geo is
        ' geographic, M has no Z, Point is not a polyline, ReadOnly lives in workspace r, and
        ' Plain has no M.
        Host.Load("workspace w remote 15", "workspace r remote 7", "map First",
                  "layer ZM w polyline ZM projected Meter Meter", "layer Geo w polyline ZM geographic Degree",
                  "layer M w polyline M unknown", "layer Point w point ZM projected Meter Meter",
                  "layer ReadOnly r polyline ZM projected Meter Meter", "layer Plain w polyline Z projected Meter Meter",
                  "map Second", "layer Other w polyline M unknown")
        Dim layers As ComboBox = Host.Find("cboLayers")
        ' In 3D mode only projected polyline layers with both Z and M appear, and the label says
        ' so.
        Assert.Equal({"ZM"}, layers.Items.Cast(Of String)())
        Assert.Equal("Z and M Enabled Projected Layers", Host.Find("lblLayers").Text)

        ' In 2D mode any M-aware polyline qualifies, whether geographic or of unknown reference.
        ' ReadOnly, Plain and Point still stay out.
        Host.Find("rb2D").Checked = True
        Assert.Equal({"ZM", "Geo", "M"}, layers.Items.Cast(Of String)())
        Assert.Equal("M Enabled Layers", Host.Find("lblLayers").Text)

        ' Layers added to the focus map are appended to the list without any further action.
        Host.App.AddData({"workspace a remote 15", "layer Added a polyline M unknown"})
        Assert.Equal({"ZM", "Geo", "M", "Added"}, layers.Items.Cast(Of String)())

        Dim first As ESRI.ArcGIS.Carto.Map = Host.App.MxDocument.FocusMap
        ' Switching the focus map refills the list from the new map alone.
        Host.App.SetFocusMap(Host.App.MxDocument.Maps(1))
        Assert.Equal({"Other"}, layers.Items.Cast(Of String)())
        ' The hand-added item survives because adding a layer to the map that is no longer focused
        ' does not rebuild the list.
        layers.Items.Add("unchanged")
        first.AddLayer(Host.Layer("Other"))
        Assert.Equal({"Other", "unchanged"}, layers.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ProjectedLayerFillsLinearUnitsAndTheirFactor()
        ' A layer projected in feet puts Foot in From units and Meter in To units. The factor is
        ' 0.3048, compared to 10 decimal places.
        Host.Load("workspace w remote 15", "layer Feet w polyline ZM projected Foot Meter")
        Assert.Equal("Foot", Host.Find("tbxFromUnits").Text)
        Assert.Equal("Meter", Host.Find("cboTo").Text)
        Dim factor As String = Host.Find("tbxFactor").Text
        Assert.Equal(0.3048, CDbl(factor), 10)

        Dim units As ComboBox = Host.Find("cboTo")
        ' Picking Foot and then Meter again must recompute exactly the same factor text, so the
        ' round trip leaves no drift.
        units.SelectedIndex = units.FindStringExact("Foot")
        units.SelectedIndex = units.FindStringExact("Meter")
        Assert.Equal(factor, Host.Find("tbxFactor").Text)
        ' btnUseFactor copies the factor text into the multiplier box unchanged.
        Host.Find("btnUseFactor").PerformClick()
        Assert.Equal(factor, Host.Find("tbxMultiply").Text)
    End Sub

    <Fact>
    Public Sub GeographicLayerFillsAngularUnits()
        Host.Load("workspace w remote 15", "layer Geo w polyline M geographic Degree", "layer Feet w polyline M projected Foot Meter")
        ' 2D mode lets the geographic layer into the list. Selecting index 1 and then 0 forces a
        ' selection change back to Geo after the projected Feet layer.
        Host.Find("rb2D").Checked = True
        Host.Find("cboLayers").SelectedIndex = 1
        Host.Find("cboLayers").SelectedIndex = 0
        ' Degree to Degree gives a factor of exactly 1.
        Assert.Equal({"Degree", "Degree", "1"}, {Host.Find("tbxFromUnits").Text, Host.Find("cboTo").Text, Host.Find("tbxFactor").Text})

        Dim units As ComboBox = Host.Find("cboTo")
        ' For an angular layer the To list holds no linear units and no duplicates, even after the
        ' projected layer filled it earlier.
        Assert.DoesNotContain("Foot", units.Items.Cast(Of String)())
        Assert.Equal(units.Items.Cast(Of String)().Distinct(), units.Items.Cast(Of String)())
        units.SelectedIndex = units.FindStringExact("Radian")
        ' Degree to Radian gives pi / 180, about 0.01745.
        Assert.Equal(Math.PI / 180, CDbl(Host.Find("tbxFactor").Text), 10)
    End Sub

    <Fact>
    Public Sub FieldChecksResetBadNumbersAndFlagUnlistedNames()
        Host.Load("workspace w remote 15", "layer ZM w polyline ZM projected Meter Meter")
        Dim window As Ms3DDockWin = CType(Ms3DExt.GetMs3DWindow(), DockWindow).Child
        ' An empty, zero or non-numeric multiplier is reset to 1 when the window validates its
        ' controls.
        For Each text As String In {"", "0", "x"}
            Host.Find("tbxMultiply").Text = text
            window.ValidateChildren()
            Assert.Equal("1", Host.Find("tbxMultiply").Text)
        Next

        ' A non-numeric offset falls back to 0; zero itself is an allowed offset, unlike the
        ' multiplier.
        Host.Find("tbxOffset").Text = "x"
        window.ValidateChildren()
        Assert.Equal("0", Host.Find("tbxOffset").Text)

        ' A layer name or unit not found in its list is flagged through ErrorProvider1 with its
        ' own message.
        Host.Find("cboLayers").Text = "Nowhere"
        window.ValidateChildren()
        Assert.Equal("Invalid Layer Name", window.ErrorProvider1.GetError(Host.Find("cboLayers")))
        Host.Find("cboTo").Text = "Furlong"
        window.ValidateChildren()
        Assert.Equal("To Units Not Listed", window.ErrorProvider1.GetError(Host.Find("cboTo")))
    End Sub
End Class
