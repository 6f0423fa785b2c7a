' Stand-in for ArcObjects' Carto library (maps and layers); ArcGIS can't be had here.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto

    Public Interface ILayer
        Property Name As String
    End Interface

    <Runtime.InteropServices.Guid("40A9E885-5533-11d0-98BE-00805F7CED21")>
    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
    End Interface

    Public Interface IFeatureSelection
        Property SelectionSet As ISelectionSet
    End Interface

    Public Interface IFeatureLayerDefinition
        Property DefinitionExpression As String
    End Interface

    Public Class FeatureLayer
        Implements IFeatureLayer, IFeatureSelection, IFeatureLayerDefinition
        Public Property Name As String Implements ILayer.Name
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
        Public Property SelectionSet As ISelectionSet Implements IFeatureSelection.SelectionSet
        Public Property DefinitionExpression As String = "" Implements IFeatureLayerDefinition.DefinitionExpression
    End Class

    Public Interface IEnumLayer
        Sub Reset()
        Function [Next]() As ILayer
    End Interface

    Public Interface IMap
        ReadOnly Property LayerCount As Integer
        ReadOnly Property Layers(ByVal uid As UID, Optional ByVal recursive As Boolean = False) As IEnumLayer
    End Interface

    Public Interface IActiveViewEvents_Event
        Event ContentsChanged()
        Event ItemAdded(ByVal Item As Object)
        Event FocusMapChanged()
    End Interface

    ''' <summary>A data frame. Adding a layer raises ItemAdded and ContentsChanged.</summary>
    Public Class Map
        Implements IMap, IActiveViewEvents_Event
        Private ReadOnly m_layers As New List(Of ILayer)

        Public Property Name As String
        Public Event ContentsChanged() Implements IActiveViewEvents_Event.ContentsChanged
        Public Event ItemAdded(ByVal Item As Object) Implements IActiveViewEvents_Event.ItemAdded
        Public Event FocusMapChanged() Implements IActiveViewEvents_Event.FocusMapChanged

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property

        ''' <summary>The layers that implement the interface whose GUID is the uid's value; all when uid is Nothing.</summary>
        Public ReadOnly Property Layers(ByVal uid As UID, Optional ByVal recursive As Boolean = False) As IEnumLayer Implements IMap.Layers
            Get
                Dim found As New SetClass
                For Each layer As ILayer In m_layers
                    ' The recursive argument is ignored and only the map's own top-level list is
                    ' searched. In ArcMap, passing True also walks into the layers inside group
                    ' layers.
                    If uid Is Nothing OrElse layer.GetType().GetInterfaces().Any(Function(t) t.GUID = New Guid(uid.Value)) Then found.Add(layer)
                Next
                Return New EnumLayer(found)
            End Get
        End Property

        Public Sub AddLayer(ByVal layer As ILayer)
            m_layers.Add(layer)
            RaiseEvent ItemAdded(layer)
            RaiseEvent ContentsChanged()
        End Sub

        ''' <summary>Called by the host on the map that had the focus when the focus moves to another.</summary>
        Public Sub RaiseFocusMapChanged()
            RaiseEvent FocusMapChanged()
        End Sub
    End Class

    Friend Class EnumLayer
        Implements IEnumLayer
        Private ReadOnly m_layers As ISet

        Public Sub New(ByVal layers As ISet)
            m_layers = layers
        End Sub

        Public Sub Reset() Implements IEnumLayer.Reset
            m_layers.Reset()
        End Sub

        Public Function [Next]() As ILayer Implements IEnumLayer.Next
            Return m_layers.Next()
        End Function
    End Class
End Namespace
