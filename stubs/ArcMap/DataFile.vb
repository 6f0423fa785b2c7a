' Stands in for ArcMap's data: reads the host stand-in's plain-text data file into workspaces,
' maps (data frames) and layers of the ArcObjects stand-in.
Imports System.Globalization
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Public Module DataFile

    ''' <summary>The maps that the lines describe, in order. Layers before any map line go into a map named Layers.</summary>
    Public Function Read(ByVal lines As IEnumerable(Of String)) As List(Of Map)
        Dim maps As New List(Of Map)
        Dim workspaces As New Dictionary(Of String, Workspace)
        Dim layer As FeatureLayer = Nothing
        For Each line As String In lines
            Dim text As String = line.Split("#"c)(0).Trim()
            If text = "" Then Continue For
            Dim t As String() = text.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            Select Case t(0)
                Case "workspace"
                    Dim ws As New Workspace
                    If t(2) = "remote" Then
                        ws.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace
                        ws.Privileges = CInt(t(3))
                    Else
                        ws.Type = esriWorkspaceType.esriLocalDatabaseWorkspace
                        ws.PathName = t(3)
                        ws.ViewOnly = t.Contains("viewonly")
                        ws.Updateable = Not t.Contains("noupdate")
                    End If
                    workspaces(t(1)) = ws
                Case "map"
                    maps.Add(New Map With {.Name = text.Substring(4).Trim()})
                Case "layer"
                    If maps.Count = 0 Then maps.Add(New Map With {.Name = "Layers"})
                    layer = ReadLayer(text, t, workspaces)
                    maps(maps.Count - 1).AddLayer(layer)
                Case "feature"
                    ReadFeature(t, text, layer)
                Case Else
                    Throw New FormatException("Unknown record: " & line)
            End Select
        Next
        Return maps
    End Function

    Private Function ReadLayer(ByVal text As String, ByVal t As String(), ByVal workspaces As Dictionary(Of String, Workspace)) As FeatureLayer
        Dim shapeType As esriGeometryType = If(t(3) = "point", esriGeometryType.esriGeometryPoint, esriGeometryType.esriGeometryPolyline)
        Dim fc As New FeatureClass(workspaces(t(2)), shapeType, t(4).Contains("M"), t(4).Contains("Z"))
        Dim i As Integer = 6
        Select Case t(5)
            Case "projected"
                Dim pcs As New ProjectedCoordinateSystem With {.CoordinateUnit = FindUnit(New SpatialReferenceEnvironmentClass().CreatePredefinedLinearUnits(), t(6))}
                If t.Length > 7 AndAlso t(7) <> "versioned" AndAlso t(7) <> "where" Then
                    pcs.ZCoordinateUnit = FindUnit(New SpatialReferenceEnvironmentClass().CreatePredefinedLinearUnits(), t(7))
                    i = 7
                End If
                fc.SpatialReference = pcs
                i += 1
            Case "geographic"
                fc.SpatialReference = New GeographicCoordinateSystem With {.CoordinateUnit = FindUnit(New SpatialReferenceEnvironmentClass().CreatePredefinedAngularUnits(), t(6))}
                i = 7
            Case Else
                fc.SpatialReference = New UnknownCoordinateSystem
        End Select
        ' A layer in a local workspace can be marked versioned here. ArcGIS allows registering as
        ' versioned only in an enterprise geodatabase, not in a file or personal geodatabase.
        fc.IsRegisteredAsVersioned = t.Skip(i).FirstOrDefault() = "versioned"
        Dim layer As New FeatureLayer With {.Name = t(1), .FeatureClass = fc, .SelectionSet = New SelectionSet(fc)}
        Dim where As Integer = text.IndexOf(" where ")
        ' The definition expression is only stored. Describe and the feature class still list
        ' every row, while ArcMap leaves features that fail a layer's definition query out of its
        ' display and its selection.
        If where >= 0 Then layer.DefinitionExpression = text.Substring(where + 7).Trim()
        Return layer
    End Function

    ''' <summary>A unit of the stand-in's predefined table by its name; Nothing for "-".</summary>
    Private Function FindUnit(ByVal units As ISet, ByVal name As String) As Object
        If name = "-" Then Return Nothing
        units.Reset()
        Dim unit As Object = units.Next()
        Do Until unit Is Nothing
            If unit.Name = name Then Return unit
            unit = units.Next()
        Loop
        Throw New FormatException("Unknown unit: " & name)
    End Function

    Private Sub ReadFeature(ByVal t As String(), ByVal text As String, ByVal layer As FeatureLayer)
        Dim fc As FeatureClass = layer.FeatureClass
        Dim oid As Integer = CInt(t(1))
        Dim selected As Boolean = t(2) = "selected"
        If selected Then CType(layer.SelectionSet, SelectionSet).OIDs.Add(oid)
        Dim coordinates As String = String.Join(" ", t.Skip(If(selected, 3, 2)))
        Dim line As New Polyline With {.SpatialReference = fc.SpatialReference}
        For Each part As String In coordinates.Split("|"c)
            Dim vertices As New List(Of IPoint)
            For Each vertex As String In part.Split(","c)
                Dim v As Double() = vertex.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Double.Parse(s, CultureInfo.InvariantCulture)).ToArray()
                vertices.Add(New Point With {.X = v(0), .Y = v(1), .Z = v(2), .M = v(3), .SpatialReference = fc.SpatialReference})
            Next
            line.Parts.Add(vertices)
        Next
        Dim shape As Object = line
        If fc.ShapeType = esriGeometryType.esriGeometryPoint Then shape = line.Parts(0)(0)
        fc.Table.Rows.Add(oid, shape)
    End Sub

    ''' <summary>The map's layers and features: OID, * when selected, each part's vertices as x y z m.</summary>
    Public Function Describe(ByVal map As IMap) As String
        Dim text As New System.Text.StringBuilder
        Dim layers As IEnumLayer = map.Layers(Nothing, True)
        Dim layer As IFeatureLayer = layers.Next()
        Do Until layer Is Nothing
            text.AppendLine("layer " & layer.Name)
            Dim selection As SelectionSet = CType(layer, IFeatureSelection).SelectionSet
            For Each row As DataRow In CType(layer.FeatureClass, FeatureClass).Table.Rows
                Dim parts As List(Of List(Of IPoint)) = If(TypeOf row("SHAPE") Is Polyline, row("SHAPE").Parts, New List(Of List(Of IPoint)) From {New List(Of IPoint) From {row("SHAPE")}})
                text.AppendLine(String.Format(CultureInfo.InvariantCulture, "  {0}{1} {2}", row("OBJECTID"), If(selection.OIDs.Contains(row("OBJECTID")), " *", ""),
                    String.Join(" | ", parts.Select(Function(p) String.Join(", ", p.Select(Function(v) String.Format(CultureInfo.InvariantCulture, "{0} {1} {2} {3}", v.X, v.Y, v.Z, v.M)))))))
            Next
            layer = layers.Next()
        Loop
        Return text.ToString()
    End Function
End Module
