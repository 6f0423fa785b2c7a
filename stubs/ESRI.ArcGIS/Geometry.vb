' Stand-in for ArcObjects' Geometry library (points, polylines, spatial references, units); ArcGIS can't be had here.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>
    ''' Imitates the Geometry interfaces. Polyline keeps vertices per part and exposes each
    ''' consecutive pair as a Line that reads and writes the part's list directly, cloning points
    ''' both ways. SpatialReferenceEnvironmentClass hands out unit objects built from fixed tables.
    ''' </summary>
    Public Enum esriGeometryType
        esriGeometryPoint = 1
        esriGeometryPolyline = 3
    End Enum

    Public Interface IGeometry
        Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Property Z As Double
        Property M As Double
    End Interface

    Public Class Point
        Implements IPoint, ICloneable
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
        Public Property X As Double Implements IPoint.X
        Public Property Y As Double Implements IPoint.Y
        Public Property Z As Double = Double.NaN Implements IPoint.Z
        Public Property M As Double = Double.NaN Implements IPoint.M

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    Public Interface ISegment
        Property FromPoint As IPoint
        Property ToPoint As IPoint
        ReadOnly Property Length As Double
    End Interface

    Public Interface IPolyline
        Inherits IGeometry
    End Interface

    Public Interface ISegmentCollection
        ReadOnly Property SegmentCount As Integer
        ReadOnly Property Segment(ByVal index As Integer) As ISegment
        Sub SegmentsChanged()
    End Interface

    ''' <summary>Each part keeps its own vertices, so a gap between parts is a real distance.</summary>
    Public Class Polyline
        Implements IPolyline, ISegmentCollection, ICloneable
        Public ReadOnly Parts As New List(Of List(Of IPoint))
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference

        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Return Parts.Sum(Function(p) Math.Max(p.Count - 1, 0))
            End Get
        End Property

        ''' <summary>The polyline's own segment: setting its end points changes the polyline's vertices.</summary>
        Public ReadOnly Property Segment(ByVal index As Integer) As ISegment Implements ISegmentCollection.Segment
            Get
                For Each part As List(Of IPoint) In Parts
                    If index < part.Count - 1 Then Return New Line(part, index)
                    index -= Math.Max(part.Count - 1, 0)
                Next
                Throw New ArgumentOutOfRangeException(NameOf(index))
            End Get
        End Property

        ''' <summary>
        ''' Does nothing here, since Line setters already write straight into Parts; ArcObjects uses
        ''' this call to make the polyline refresh what it derives from its segments.
        ''' </summary>
        Public Sub SegmentsChanged() Implements ISegmentCollection.SegmentsChanged
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As New Polyline With {.SpatialReference = SpatialReference}
            For Each part As List(Of IPoint) In Parts
                copy.Parts.Add(part.Select(Function(p) CType(CType(p, ICloneable).Clone(), IPoint)).ToList())
            Next
            Return copy
        End Function
    End Class

    Friend Class Line
        Implements ISegment
        Private ReadOnly m_part As List(Of IPoint)
        Private ReadOnly m_index As Integer

        Public Sub New(ByVal part As List(Of IPoint), ByVal index As Integer)
            m_part = part
            m_index = index
        End Sub

        Public Property FromPoint As IPoint Implements ISegment.FromPoint
            Get
                Return CType(m_part(m_index), ICloneable).Clone()
            End Get
            Set(ByVal value As IPoint)
                m_part(m_index) = CType(value, ICloneable).Clone()
            End Set
        End Property

        Public Property ToPoint As IPoint Implements ISegment.ToPoint
            Get
                Return CType(m_part(m_index + 1), ICloneable).Clone()
            End Get
            Set(ByVal value As IPoint)
                m_part(m_index + 1) = CType(value, ICloneable).Clone()
            End Set
        End Property

        ''' <summary>Planar length, from X and Y.</summary>
        Public ReadOnly Property Length As Double Implements ISegment.Length
            Get
                Return Math.Sqrt((m_part(m_index + 1).X - m_part(m_index).X) ^ 2 + (m_part(m_index + 1).Y - m_part(m_index).Y) ^ 2)
            End Get
        End Property
    End Class

    Public Interface ISpatialReference
    End Interface

    Public Interface ILinearUnit
        ReadOnly Property Name As String
        ReadOnly Property MetersPerUnit As Double
    End Interface

    Public Interface IAngularUnit
        ReadOnly Property Name As String
        ReadOnly Property RadiansPerUnit As Double
    End Interface

    Public Interface IProjectedCoordinateSystem5
        Inherits ISpatialReference
        ReadOnly Property CoordinateUnit As ILinearUnit
        ReadOnly Property ZCoordinateUnit As ILinearUnit
    End Interface

    Public Interface IGeographicCoordinateSystem2
        Inherits ISpatialReference
        ReadOnly Property CoordinateUnit As IAngularUnit
    End Interface

    Public Class ProjectedCoordinateSystem
        Implements IProjectedCoordinateSystem5
        Public Property CoordinateUnit As ILinearUnit Implements IProjectedCoordinateSystem5.CoordinateUnit
        Public Property ZCoordinateUnit As ILinearUnit Implements IProjectedCoordinateSystem5.ZCoordinateUnit
    End Class

    Public Class GeographicCoordinateSystem
        Implements IGeographicCoordinateSystem2
        Public Property CoordinateUnit As IAngularUnit Implements IGeographicCoordinateSystem2.CoordinateUnit
    End Class

    Public Class UnknownCoordinateSystem
        Implements ISpatialReference
    End Class

    Public Class LinearUnit
        Implements ILinearUnit
        Public Property Name As String Implements ILinearUnit.Name
        Public Property MetersPerUnit As Double Implements ILinearUnit.MetersPerUnit
    End Class

    Public Class AngularUnit
        Implements IAngularUnit
        Public Property Name As String Implements IAngularUnit.Name
        Public Property RadiansPerUnit As Double Implements IAngularUnit.RadiansPerUnit
    End Class

    Public Interface ISpatialReferenceFactory3
        Function CreatePredefinedLinearUnits() As ISet
        Function CreatePredefinedAngularUnits() As ISet
    End Interface

    ''' <summary>One table of common units with their true sizes, in meters or radians.</summary>
    Public Class SpatialReferenceEnvironmentClass
        Implements ISpatialReferenceFactory3

        ''' <summary>
        ''' Only these twelve linear and five angular units exist in this stub, while ArcObjects
        ''' predefines many more.
        ''' </summary>
        Private Shared ReadOnly s_linear As New Dictionary(Of String, Double) From {
            {"Meter", 1}, {"Foot", 0.3048}, {"Foot_US", 1200 / 3937}, {"Kilometer", 1000}, {"Centimeter", 0.01},
            {"Millimeter", 0.001}, {"Decimeter", 0.1}, {"Inch", 0.0254}, {"Yard", 0.9144}, {"Mile_US", 1609.344},
            {"Nautical_Mile", 1852}, {"Chain", 20.1168}}
        Private Shared ReadOnly s_angular As New Dictionary(Of String, Double) From {
            {"Degree", Math.PI / 180}, {"Radian", 1}, {"Grad", Math.PI / 200}, {"Minute", Math.PI / 10800}, {"Second", Math.PI / 648000}}

        Public Function CreatePredefinedLinearUnits() As ISet Implements ISpatialReferenceFactory3.CreatePredefinedLinearUnits
            Dim units As New SetClass
            For Each unit In s_linear
                units.Add(New LinearUnit With {.Name = unit.Key, .MetersPerUnit = unit.Value})
            Next
            Return units
        End Function

        Public Function CreatePredefinedAngularUnits() As ISet Implements ISpatialReferenceFactory3.CreatePredefinedAngularUnits
            Dim units As New SetClass
            For Each unit In s_angular
                units.Add(New AngularUnit With {.Name = unit.Key, .RadiansPerUnit = unit.Value})
            Next
            Return units
        End Function
    End Class
End Namespace
