' Hosts a dockable window for choosing a layer and passing it, with a multiplier, an offset and
' several options, to Ms3DExt.AddM3DToLayer, plus a calculator that finds a conversion factor
' between coordinate units. The constructor copies the designer controls into shared fields, so
' shared members called without an instance can fill the layer list (AddLayerItem), empty it
' (Clear) and show or hide the controls (SetEnabled). Each layer is stored twice: as a name in
' cboLayers and as an object in s_layers. Selecting or validating a name walks s_layers to set
' s_layer, which btnApply_Click later hands on. Choosing a layer also reloads s_unitSet with
' linear or angular units, depending on the layer's coordinate system, and fills the From, To and
' factor boxes. cboTo_SelectedIndexChanged recomputes the factor from s_unitSet, and btnUseFactor
' copies it into the multiplier.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Public Class Ms3DDockWin
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Layer objects added through AddLayerItem, matched against combo text by layer name; Clear
    ''' replaces it with a new empty set.
    ''' </summary>
    Private Shared s_layers As ISet = New SetClass()
    ''' <summary>
    ''' The layer that the current combo text names, or Nothing when no name matches; btnApply_Click
    ''' does nothing while it is Nothing.
    ''' </summary>
    Private Shared s_layer As ILayer = Nothing

    ''' <summary>
    ''' Shared copies of the window's controls, set once by the constructor, so that shared members
    ''' can reach them; while they are Nothing, those members treat the window as not built.
    ''' </summary>
    Shared s_label As Label
    Shared s_rb3D As RadioButton
    Shared s_rb2D As RadioButton
    Shared s_panel As Panel
    Shared s_lblLayers As Label
    Shared s_cboLayers As ComboBox

    Shared s_gbxMultiply As GroupBox
    Shared s_tbxMultiply As TextBox
    Shared s_btnUseFactor As Button

    Shared s_lblOffset As Label
    Shared s_tbxOffset As TextBox

    Shared s_cbxIgnoreGaps As CheckBox
    Shared s_cbxSelected As CheckBox

    Shared s_lblCalculatorHeading As Label
    Shared s_lblFrom As Label
    Shared s_tbxFrom As TextBox
    Shared s_lblTo As Label
    Shared s_cboTo As ComboBox
    Shared s_cbxWDir As CheckBox
    Shared s_lblFactor As Label
    Shared s_tbxFactor As TextBox
    Shared s_btnApply As Button

    ''' <summary>
    ''' Last value given to SetEnabled, stored even when the window does not exist yet.
    ''' </summary>
    Shared s_enabled As Boolean
    ''' <summary>
    ''' Units last loaded by ToLinearUnits or ToAngularUnits, in the same order as the entries of
    ''' cboTo; the factor lookup searches this set by name.
    ''' </summary>
    Shared s_unitSet As ISet


    ''' <summary>
    ''' The shared fields are assigned before the unit list is filled and before
    ''' Ms3DExt.IsExtensionEnabled is called, so shared members used from then on see the live
    ''' controls. The To list starts with linear units.
    ''' </summary>
    Public Sub New(ByVal hook As Object)
        InitializeComponent()

        '
        ' Parameters
        '
        Me.HookObject = hook ' ArcMap.Application

        s_label = label1
        s_rb3D = rb3D
        s_rb2D = rb2D
        s_panel = Panel1
        s_lblLayers = lblLayers
        s_cboLayers = cboLayers

        s_gbxMultiply = gbxMultiply
        s_tbxMultiply = tbxMultiply
        s_btnUseFactor = btnUseFactor
        s_lblOffset = lblOffset
        s_tbxOffset = tbxOffset
        s_cbxIgnoreGaps = cbxIgnoreGaps
        s_cbxSelected = cbxSelected
        s_lblCalculatorHeading = lblUnitCalulator
        s_lblFrom = lblFromUnits
        s_tbxFrom = tbxFromUnits
        s_lblTo = lblToUnits
        s_cboTo = cboTo
        s_cbxWDir = cbxWDir
        s_lblFactor = lblFactor
        s_tbxFactor = tbxFactor
        s_btnApply = btnApply

        ToLinearUnits()

        Ms3DExt.IsExtensionEnabled()
    End Sub


    ''' <summary>
    ''' True once a window has been built, judged by whether its layer combo has been stored.
    ''' </summary>
    Friend Shared ReadOnly Property Exists() As Boolean
        Get
            If s_cboLayers Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' When no window exists this reports True, so the 3D mode is the default; otherwise it follows
    ''' the rb3D button.
    ''' </summary>
    Friend Shared ReadOnly Property M3D() As Boolean
        Get
            If s_rb3D Is Nothing Then
                Return True
            End If
            Return s_rb3D.Checked
        End Get
    End Property

    ''' <summary>
    ''' Does nothing before the window exists. Clearing cboTo leaves s_unitSet as it was; the To
    ''' list is filled again when the next layer is selected.
    ''' </summary>
    Friend Shared Sub Clear()
        If s_cboLayers Is Nothing Then
        Else
            s_cboLayers.Items.Clear()
            s_cboLayers.Text = ""
            s_layer = Nothing
            s_layers = Nothing
            s_layers = New SetClass
            s_cboTo.Items.Clear()
        End If
    End Sub


    Private Sub ToLinearUnits()
        'Linear Units Calculator
        cboTo.Items.Clear()
        ' The unit set is rebuilt on every call, and it is read by position, so cboTo entries and
        ' s_unitSet stay in the same order.
        Dim pSRF3 As ISpatialReferenceFactory3 = New SpatialReferenceEnvironmentClass()
        s_unitSet = pSRF3.CreatePredefinedLinearUnits
        s_unitSet.Reset()
        Dim i As Long
        Dim pUnit As ILinearUnit = Nothing

        ' With an empty set, Count - 1 is -1 and the loop body never runs.
        For i = 0 To s_unitSet.Count - 1
            pUnit = TryCast(s_unitSet.Next, ILinearUnit)
            cboTo.Items.Add(pUnit.Name)
        Next
    End Sub


    ''' <summary>
    ''' Same as ToLinearUnits but for angular units; it is used for layers whose data is in a
    ''' geographic coordinate system.
    ''' </summary>
    Private Sub ToAngularUnits()
        'Angular Units Calculator
        cboTo.Items.Clear()
        Dim pSRF3 As ISpatialReferenceFactory3 = New SpatialReferenceEnvironmentClass()
        s_unitSet = pSRF3.CreatePredefinedAngularUnits
        s_unitSet.Reset()
        Dim i As Long
        Dim pUnit As IAngularUnit = Nothing

        For i = 0 To s_unitSet.Count - 1
            pUnit = TryCast(s_unitSet.Next, IAngularUnit)
            cboTo.Items.Add(pUnit.Name)
        Next
    End Sub


    ''' <summary>
    ''' Each name is added to the combo and its layer to s_layers. Later lookups match by name only,
    ''' so when two layers share a name, the one met first in the set wins.
    ''' </summary>
    Friend Shared Sub AddLayerItem(ByVal layerName As String, ByVal pLayer As IFeatureLayer)
        If s_cboLayers Is Nothing Then Exit Sub
        s_cboLayers.Items.Add(layerName)
        s_layers.Add(pLayer)
        ' When nothing is shown yet, as after Clear, the new layer becomes current and the combo
        ' text is set from the first list entry.
        If s_cboLayers.Text = "" Then
            s_layer = pLayer
            s_cboLayers.Text = CStr(s_cboLayers.Items(0))
        End If
    End Sub

    ''' <summary>
    ''' Ms3DExt.IsExtensionEnabled is called before the window check, so it runs even when no window
    ''' exists. Disabling also calls Clear, so re-enabling starts with empty lists; enabling shows
    ''' the controls but does not refill them.
    ''' </summary>
    Friend Shared Sub SetEnabled(ByVal enabled As Boolean)
        Ms3DExt.IsExtensionEnabled()
        s_enabled = enabled
        If s_cboLayers Is Nothing Then Exit Sub
        If enabled Then
            s_label.Visible = False
            s_rb3D.Visible = True
            s_rb2D.Visible = True
            s_panel.Visible = True
            s_lblLayers.Visible = True
            s_cboLayers.Visible = True

            s_gbxMultiply.Visible = True
            s_tbxMultiply.Visible = True
            s_btnUseFactor.Visible = True
            s_lblOffset.Visible = True
            s_tbxOffset.Visible = True

            s_cbxIgnoreGaps.Visible = True
            s_cbxSelected.Visible = True

            s_lblCalculatorHeading.Visible = True
            s_lblFrom.Visible = True
            s_tbxFrom.Visible = True
            s_lblTo.Visible = True
            s_cboTo.Visible = True
            s_cbxWDir.Visible = True
            s_lblFactor.Visible = True
            s_tbxFactor.Visible = True
            s_btnApply.Visible = True
        Else
            Ms3DDockWin.Clear()
            s_label.Visible = True
            s_rb3D.Visible = False
            s_rb2D.Visible = False
            s_panel.Visible = False
            s_lblLayers.Visible = False
            s_cboLayers.Visible = False

            s_gbxMultiply.Visible = False
            s_tbxMultiply.Visible = False
            s_btnUseFactor.Visible = False
            s_lblOffset.Visible = False
            s_tbxOffset.Visible = False

            s_cbxIgnoreGaps.Visible = False
            s_cbxSelected.Visible = False

            s_lblCalculatorHeading.Visible = False
            s_lblFrom.Visible = False
            s_tbxFrom.Visible = False
            s_lblTo.Visible = False
            s_cboTo.Visible = False
            s_cbxWDir.Visible = False
            s_lblFactor.Visible = False
            s_tbxFactor.Visible = False
            s_btnApply.Visible = False
        End If
    End Sub
    ''' <summary>
    '''class to define dockable window UI
    ''' </summary>
    Public Class AddinImpl
        Inherits ESRI.ArcGIS.Desktop.AddIns.DockableWindow

        ''' <summary>
        ''' The single window that this dockable window creates; it is kept so Dispose can release
        ''' it.
        ''' </summary>
        Private m_windowUI As Ms3DDockWin

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The window is built on demand from the add-in hook, and its handle becomes the dockable
        ''' window's content.
        ''' </summary>
        Protected Overrides Function OnCreateChild() As IntPtr
            m_windowUI = New Ms3DDockWin(Me.Hook)
            Return m_windowUI.Handle
        End Function

        ''' <summary>
        ''' The child control is disposed first, then the base dockable window.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal Param As Boolean)
            If Not m_windowUI Is Nothing Then
                m_windowUI.Dispose(Param)
            End If

            MyBase.Dispose(Param)
        End Sub
    End Class

    Private privateHook As Object
    Private Property HookObject() As Object
        Get
            Return privateHook
        End Get
        Set(ByVal value As Object)
            privateHook = value
        End Set
    End Property

#Region "Add Button"
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Input that is missing or cannot be parsed falls back to the neutral values: multiplier 1
        ' and offset 0.
        Dim multiply As Double = 1
        Dim offset As Double = 0
        ' Only the multiplier field is tested here; the offset box is assigned in the same
        ' constructor, so it exists whenever the multiplier box does.
        If Ms3DDockWin.s_tbxMultiply IsNot Nothing Then
            Dim mOK As Boolean = Double.TryParse(Ms3DDockWin.s_tbxMultiply.Text, multiply)
            Dim oOK As Boolean = Double.TryParse(Ms3DDockWin.s_tbxOffset.Text, offset)
            If Not mOK Then multiply = 1
            If Not oOK Then offset = 0
        End If

        ' Blank combo text, whether empty or a lone space, counts as no layer chosen.
        If (s_cboLayers Is Nothing OrElse s_cboLayers.Text <= " ") Then Exit Sub
        If s_layer Is Nothing Then Exit Sub
        ' Every option passed on is read from the shared controls at click time, including the
        ' 3D/2D choice from rb3D.
        Ms3DExt.AddM3DToLayer(s_layer, s_cbxSelected.Checked, multiply, offset, s_cbxIgnoreGaps.Checked, s_cbxWDir.Checked, s_rb3D.Checked)
    End Sub
#End Region


#Region "Layer Name Dropdown"
    Private Sub cboLayers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLayers.SelectedIndexChanged
        Dim iCount As Long = 0
        ' The set's cursor is reset before the walk, because Next continues from wherever an
        ' earlier walk stopped.
        s_layers.Reset()
        s_layer = Nothing
        Dim layer As ILayer = Nothing
        For iCount = 0 To s_layers.Count - 1 Step 1
            layer = s_layers.Next
            If layer.Name = (cboLayers.Text) Then
                s_layer = layer
                Exit For
            End If
        Next

        If s_layer Is Nothing Then Exit Sub
        ' Only feature layers have a feature class, and so a spatial reference to read units from;
        ' any other layer leaves the unit boxes unchanged.
        Dim featureLayer As IFeatureLayer = TryCast(s_layer, ESRI.ArcGIS.Carto.IFeatureLayer)
        If featureLayer Is Nothing Then Exit Sub
        Dim fc As IFeatureClass = featureLayer.FeatureClass
        Dim ds As IGeoDataset = TryCast(fc, IGeoDataset)
        Dim pRefs As ISpatialReference = ds.SpatialReference
        Dim factor As Double

        ' A projected system loads linear units; a geographic one loads angular units. Any other
        ' kind of spatial reference leaves the calculator untouched.
        If TypeOf pRefs Is IProjectedCoordinateSystem5 Then
            Dim pProjectedCoordinateSystem As IProjectedCoordinateSystem5 = TryCast(pRefs, IProjectedCoordinateSystem5)
            ToLinearUnits()
            Dim xyUnit As ILinearUnit = pProjectedCoordinateSystem.CoordinateUnit
            Dim zUnit As ILinearUnit = pProjectedCoordinateSystem.ZCoordinateUnit

            If xyUnit Is Nothing Then
                'Units Are Undefined
                MsgBox("X/Y Units are not defined")
                Exit Sub
            Else
                tbxFromUnits.Text = xyUnit.Name
                ' A Z unit that is missing but accepted falls back to the X/Y unit. In that case
                ' factor equals xyUnit.MetersPerUnit and the result below is 1.
                factor = 1
            End If

            If zUnit Is Nothing Then
                ' In 3D mode the user must accept using the X/Y units for Z, and answering No
                ' leaves the boxes partly filled. In 2D mode the fallback is silent.
                If rb3D.Checked Then
                    Dim result As MsgBoxResult = MsgBoxResult.No
                    result = MsgBox("Z Units Are Undefined.  Use X/Y Units?", MsgBoxStyle.YesNo, "Undefined Z Units")
                    If result = vbNo Then
                        Exit Sub
                    End If

                    factor = xyUnit.MetersPerUnit
                Else
                    factor = xyUnit.MetersPerUnit
                End If
            Else
                factor = zUnit.MetersPerUnit
            End If

            ' The To unit shows the Z unit when there is one, otherwise the X/Y unit, to match the
            ' factor worked out above.
            If zUnit Is Nothing Then
                cboTo.Text = xyUnit.Name
            Else
                cboTo.Text = zUnit.Name
            End If
            ' The factor converts X/Y units into Z units. Example: X/Y in feet (0.3048 m) and Z in
            ' meters (1 m) gives 0.3048 / 1 = 0.3048. Without a Z unit it is 1.
            Dim f As Double = xyUnit.MetersPerUnit / factor
            tbxFactor.Text = f.ToString()

        ElseIf TypeOf pRefs Is IGeographicCoordinateSystem2 Then
            Dim pGeographicCoordinateSystem As IGeographicCoordinateSystem2 = TryCast(pRefs, IGeographicCoordinateSystem2)
            ToAngularUnits()
            Dim xyUnit As IAngularUnit = pGeographicCoordinateSystem.CoordinateUnit

            If xyUnit Is Nothing Then
                'Units Are Undefined
                MsgBox("X/Y Units are not defined")
                Exit Sub
            Else
                tbxFromUnits.Text = xyUnit.Name
                cboTo.Text = xyUnit.Name
                ' For geographic data the From and To units are the same angular unit, so the
                ' factor is 1.
                tbxFactor.Text = "1"
            End If

        End If


    End Sub
#End Region
#Region "Unit Calculator"

#Region "CboTo"


    Private Sub cboTo_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTo.Validated
        ErrorProvider1.SetError(Me.cboTo, "")
    End Sub

    ''' <summary>
    ''' Empty text is allowed, and cboTo_SelectedIndexChanged fills it from the From unit. Any other
    ''' text must match a list entry; cancelling keeps the focus on the box and shows the error.
    ''' </summary>
    Private Sub cboTo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cboTo.Validating
        If (cboTo.FindStringExact((cboTo.Text)) <= -1 And cboTo.Text <> "") Then
            e.Cancel = True
            Dim errorMsg As String = "To Units Not Listed"
            Me.ErrorProvider1.SetError(Me.cboTo, errorMsg)
        End If
    End Sub


    ''' <summary>
    ''' The factor is from-unit size divided by to-unit size, in meters or radians per unit. For
    ''' example, Foot (0.3048) to Meter (1) gives 0.3048, Meter to Foot gives about 3.2808, and
    ''' Degree (about 0.017453 rad) to Radian gives about 0.017453.
    ''' </summary>
    Private Sub cboTo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTo.SelectedIndexChanged
        ' Without a From unit there is nothing to convert, so the factor is reset to 1.
        If tbxFromUnits.Text = "" Then
            tbxFactor.Text = "1"
            Exit Sub
        End If

        Dim from As Double
        Dim i As Long = 0
        Dim unit As Object = New Object
        Dim unit_f As ILinearUnit = Nothing
        Dim unit_t As ILinearUnit = Nothing
        Dim unita_f As IAngularUnit = Nothing
        Dim unita_t As IAngularUnit = Nothing

        ' The From unit is looked up only when its name appears in the current list. Otherwise
        ' from stays 0, and any factor computed below is 0.
        If cboTo.FindStringExact(tbxFromUnits.Text) > -1 Then
            s_unitSet.Reset()
            For i = 0 To s_unitSet.Count - 1
                unit = s_unitSet.Next
                unit_f = TryCast(unit, ILinearUnit)
                unita_f = TryCast(unit, IAngularUnit)
                ' Each unit is tried as linear first and then as angular, so the same loop serves
                ' whichever set was loaded last.
                If Not unit_f Is Nothing Then
                    If unit_f.Name <> tbxFromUnits.Text Then Continue For
                    from = unit_f.MetersPerUnit
                    Exit For
                ElseIf Not unita_f Is Nothing Then
                    If unita_f.Name <> tbxFromUnits.Text Then Continue For
                    from = unita_f.RadiansPerUnit
                    Exit For
                End If
            Next
        End If

        ' An empty To choice means the From unit itself, which gives a factor of 1.
        If cboTo.Text = "" Then
            cboTo.Text = tbxFromUnits.Text
        End If
        If cboTo.FindStringExact(cboTo.Text) > -1 Then
            s_unitSet.Reset()
            For i = 0 To s_unitSet.Count - 1
                unit = s_unitSet.Next
                unit_t = TryCast(unit, ILinearUnit)
                unita_t = TryCast(unit, IAngularUnit)
                If Not unit_t Is Nothing Then
                    If unit_t.Name <> cboTo.Text Then Continue For
                    tbxFactor.Text = CStr(from / unit_t.MetersPerUnit)
                    Exit For
                ElseIf Not unita_t Is Nothing Then
                    If unita_t.Name <> cboTo.Text Then Continue For
                    tbxFactor.Text = CStr(from / unita_t.RadiansPerUnit)
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region
#Region "TbxMultiple"

    Private Sub tbxMultiple_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxMultiply.Validated
        ErrorProvider1.SetError(Me.tbxMultiply, "")
    End Sub

    ''' <summary>
    ''' The entry is never cancelled; empty text, text that is not a number and zero are each
    ''' replaced with 1, so the multiplier can never be zero.
    ''' </summary>
    Private Sub tbxMultiple_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbxMultiply.Validating
        Dim errorMsg As String = "Invalid Multiplier Number!"
        Dim result As Double = 0
        If tbxMultiply.Text = "" Then
            tbxMultiply.Text = "1"
        End If
        If Not Double.TryParse(tbxMultiply.Text, result) Then
            tbxMultiply.Text = "1"
        Else
            If result = 0 Then
                tbxMultiply.Text = "1"
            End If
        End If
    End Sub

#End Region
#Region "TbxOffset"
    Private Sub tbxOffset_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxOffset.Validated
        ErrorProvider1.SetError(Me.tbxOffset, "")
    End Sub

    ''' <summary>
    ''' Empty or unparsable text becomes 0 without cancelling; unlike the multiplier, 0 is a valid
    ''' offset.
    ''' </summary>
    Private Sub tbxOffset_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbxOffset.Validating
        Dim errorMsg As String = "Invalid Offset Number!"
        Dim result As Double = 0
        If tbxOffset.Text = "" Then
            tbxOffset.Text = "0"
        End If
        If Not Double.TryParse(tbxOffset.Text, result) Then
            tbxOffset.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Copies the computed conversion factor into the multiplier; an empty factor is ignored, and
    ''' tbxFactor_TextChanged keeps the button disabled in that case.
    ''' </summary>
    Private Sub btnUseFactor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUseFactor.Click
        If tbxFactor.Text <> "" Then
            tbxMultiply.Text = tbxFactor.Text
        End If
    End Sub

#End Region
#End Region


#Region "CboLayers"
    Private Sub tbxFactor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxFactor.TextChanged
        If tbxFactor.Text = "" Then
            btnUseFactor.Enabled = False
        Else
            btnUseFactor.Enabled = True
        End If
    End Sub

    Private Sub cboLayers_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLayers.Validated
        ErrorProvider1.SetError(Me.cboLayers, "")
    End Sub

    ''' <summary>
    ''' Repeats the name lookup from cboLayers_SelectedIndexChanged, so text typed without choosing
    ''' from the list still sets s_layer.
    ''' </summary>
    Private Sub cboLayers_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cboLayers.Validating
        Dim iCount As Long = 0
        s_layers.Reset()
        s_layer = Nothing
        Dim layer As ILayer = Nothing
        For iCount = 0 To s_layers.Count - 1 Step 1
            layer = s_layers.Next
            If layer.Name = (cboLayers.Text) Then
                s_layer = layer
                Exit For
            End If
        Next

        ' Text is rejected only while the list has entries; with an empty list any text passes.
        ' Selecting all of the text lets the user overwrite it at once.
        If s_layer Is Nothing And cboLayers.Items.Count > 0 Then
            e.Cancel = True
            Me.cboLayers.Select(0, Me.cboLayers.Text.Length)
            Dim errorMsg As String = "Invalid Layer Name"
            Me.ErrorProvider1.SetError(Me.cboLayers, errorMsg)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Runs both when rb2D gains its check and when it loses it. Either way the label changes and
    ''' the layer list is cleared and rebuilt by Ms3DExt.UpdateMs3DLayerList, so a layer chosen in
    ''' one mode never carries over to the other.
    ''' </summary>
    Private Sub rb2D_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb2D.CheckedChanged
        If rb2D.Checked = True Then

            lblLayers.Text = ("M Enabled Layers")
            Clear()
            Ms3DExt.UpdateMs3DLayerList()
        Else
            lblLayers.Text = ("Z and M Enabled Projected Layers")
            Clear()
            Ms3DExt.UpdateMs3DLayerList()
        End If

    End Sub


End Class
