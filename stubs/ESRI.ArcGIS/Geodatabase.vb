' Stand-in for ArcObjects' Geodatabase library (workspaces, feature classes, selections); ArcGIS can't be had here.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>
    ''' Imitates the Geodatabase interfaces with in-memory data. A Workspace holds FeatureClasses,
    ''' and each feature class is backed by a DataTable whose rows carry an OBJECTID and a SHAPE
    ''' object. Select turns a where clause into a SelectionSet of OIDs. Its Search then yields a
    ''' FeatureCursor of Features that edit clones of the row shapes until Store writes them back.
    ''' Workspace access answers and SQL privileges are plain settable values.
    ''' </summary>
    Public Enum esriWorkspaceType
        esriFileSystemWorkspace = 0
        esriLocalDatabaseWorkspace = 1
        esriRemoteDatabaseWorkspace = 2
    End Enum

    Public Enum esriWorkspacePropertyGroupType
        esriWorkspaceAccessProperties = 1
    End Enum

    Public Enum esriWorkspaceAccessPropertiesType
        esriWorkspaceAccessViewOnly = 1
        esriWorkspaceAccessUpdateData = 2
    End Enum

    Public Enum esriSelectionType
        esriSelectionTypeHybrid = 3
    End Enum

    Public Enum esriSelectionOption
        esriSelectionOptionNormal = 1
    End Enum

    Public Interface IWorkspace
        ReadOnly Property Type As esriWorkspaceType
        ReadOnly Property PathName As String
    End Interface

    Public Interface IWorkspaceEdit2
        ReadOnly Property IsInEditOperation As Boolean
    End Interface

    Public Interface IWorkspaceProperty
        ReadOnly Property IsSupported As Boolean
        ReadOnly Property PropertyValue As Object
    End Interface

    Public Interface IWorkspaceProperties
        ReadOnly Property [Property](ByVal propertyGroup As esriWorkspacePropertyGroupType, ByVal propertyType As Integer) As IWorkspaceProperty
    End Interface

    Public Class WorkspaceProperty
        Implements IWorkspaceProperty
        Public Property IsSupported As Boolean Implements IWorkspaceProperty.IsSupported
        Public Property PropertyValue As Object Implements IWorkspaceProperty.PropertyValue
    End Class

    ''' <summary>A workspace and the feature classes in it. Privileges are the SQL privilege bits granted.</summary>
    Public Class Workspace
        Implements IWorkspace, IWorkspaceEdit2, IWorkspaceProperties
        Public ReadOnly FeatureClasses As New List(Of FeatureClass)
        Public Property Type As esriWorkspaceType Implements IWorkspace.Type
        Public Property PathName As String Implements IWorkspace.PathName
        Public Property IsInEditOperation As Boolean Implements IWorkspaceEdit2.IsInEditOperation
        Public Property Privileges As Integer
        Public Property ViewOnly As Boolean
        Public Property Updateable As Boolean = True

        ''' <summary>
        ''' Only propertyType picks the answer and propertyGroup is ignored, unlike ArcObjects,
        ''' where the group chooses which set of properties is being asked about.
        ''' </summary>
        Public ReadOnly Property [Property](ByVal propertyGroup As esriWorkspacePropertyGroupType, ByVal propertyType As Integer) As IWorkspaceProperty Implements IWorkspaceProperties.Property
            Get
                Select Case propertyType
                    Case esriWorkspaceAccessPropertiesType.esriWorkspaceAccessViewOnly
                        Return New WorkspaceProperty With {.IsSupported = True, .PropertyValue = ViewOnly}
                    Case esriWorkspaceAccessPropertiesType.esriWorkspaceAccessUpdateData
                        Return New WorkspaceProperty With {.IsSupported = True, .PropertyValue = Updateable}
                End Select
                Return New WorkspaceProperty
            End Get
        End Property

        ''' <summary>A copy of every feature's shape, to be put back by PutBack.</summary>
        Public Function CopyShapes() As Dictionary(Of DataRow, Object)
            ' CopyShapes and PutBack have no ArcObjects counterpart. PutBack restores only the
            ' rows captured here and leaves rows added later as they are.
            Dim shapes As New Dictionary(Of DataRow, Object)
            For Each fc As FeatureClass In FeatureClasses
                For Each row As DataRow In fc.Table.Rows
                    shapes(row) = CType(row("SHAPE"), ICloneable).Clone()
                Next
            Next
            Return shapes
        End Function

        Public Sub PutBack(ByVal shapes As Dictionary(Of DataRow, Object))
            For Each shape In shapes
                shape.Key("SHAPE") = shape.Value
            Next
        End Sub
    End Class

    Public Interface ISQLPrivilege
        ReadOnly Property SQLPrivileges As Integer
    End Interface

    Public Interface IFeatureClassName
    End Interface

    Public Class FeatureClassName
        Implements IFeatureClassName, ISQLPrivilege
        Public Property SQLPrivileges As Integer Implements ISQLPrivilege.SQLPrivileges
    End Class

    Public Interface IDataset
        ReadOnly Property Workspace As IWorkspace
        ReadOnly Property FullName As Object
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IVersionedObject3
        ReadOnly Property IsRegisteredAsVersioned As Boolean
    End Interface

    Public Interface IGeometryDef
        ReadOnly Property HasM As Boolean
        ReadOnly Property HasZ As Boolean
    End Interface

    Public Class GeometryDef
        Implements IGeometryDef
        Public Property HasM As Boolean Implements IGeometryDef.HasM
        Public Property HasZ As Boolean Implements IGeometryDef.HasZ
    End Class

    Public Interface IField
        ReadOnly Property Name As String
        ReadOnly Property GeometryDef As IGeometryDef
    End Interface

    Public Class Field
        Implements IField
        Public Property Name As String Implements IField.Name
        Public Property GeometryDef As IGeometryDef Implements IField.GeometryDef
    End Class

    Public Interface IFields
        Function FindField(ByVal name As String) As Integer
        ReadOnly Property Field(ByVal index As Integer) As IField
    End Interface

    Public Class Fields
        Implements IFields
        Public ReadOnly Items As New List(Of IField)

        Public Function FindField(ByVal name As String) As Integer Implements IFields.FindField
            Return Items.FindIndex(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public ReadOnly Property Field(ByVal index As Integer) As IField Implements IFields.Field
            Get
                Return Items(index)
            End Get
        End Property
    End Class

    Public Interface IQueryFilter
        Property WhereClause As String
    End Interface

    Public Class QueryFilter
        Implements IQueryFilter
        Public Property WhereClause As String = "" Implements IQueryFilter.WhereClause
    End Class

    Public Interface IFeature
        Property Shape As IGeometry
        Sub Store()
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
    End Interface

    Public Interface ISelectionSet
        ReadOnly Property Count As Integer
        Sub Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean, ByRef cursor As IFeatureCursor)
    End Interface

    Public Interface ISelectionSet2
        Inherits ISelectionSet
    End Interface

    Public Interface IFeatureClass
        ReadOnly Property ShapeType As esriGeometryType
        ReadOnly Property ShapeFieldName As String
        ReadOnly Property Fields As IFields
        Function [Select](ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet
    End Interface

    ''' <summary>Features are rows of Table (OBJECTID and SHAPE); where clauses are evaluated by DataTable.Select.</summary>
    Public Class FeatureClass
        Implements IFeatureClass, IDataset, IGeoDataset, IVersionedObject3
        Public ReadOnly Table As New DataTable
        Private ReadOnly m_workspace As Workspace
        Private ReadOnly m_fields As New Fields

        Public Sub New(ByVal workspace As Workspace, ByVal shapeType As esriGeometryType, ByVal hasM As Boolean, ByVal hasZ As Boolean)
            m_workspace = workspace
            workspace.FeatureClasses.Add(Me)
            Me.ShapeType = shapeType
            Table.Columns.Add("OBJECTID", GetType(Integer))
            Table.Columns.Add("SHAPE", GetType(Object))
            m_fields.Items.Add(New Field With {.Name = "OBJECTID"})
            m_fields.Items.Add(New Field With {.Name = "SHAPE", .GeometryDef = New GeometryDef With {.HasM = hasM, .HasZ = hasZ}})
        End Sub

        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
        Public Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
        Public Property IsRegisteredAsVersioned As Boolean Implements IVersionedObject3.IsRegisteredAsVersioned

        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                ' The name is fixed in this stub, while ArcObjects reports the class's own shape
                ' field, whose name varies with the data source.
                Return "SHAPE"
            End Get
        End Property

        Public ReadOnly Property Fields As IFields Implements IFeatureClass.Fields
            Get
                Return m_fields
            End Get
        End Property

        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return m_workspace
            End Get
        End Property

        Public ReadOnly Property FullName As Object Implements IDataset.FullName
            Get
                Return New FeatureClassName With {.SQLPrivileges = m_workspace.Privileges}
            End Get
        End Property

        Public Function [Select](ByVal queryFilter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements IFeatureClass.Select
            ' selType, selOption and selectionContainer are ignored here, whereas ArcObjects uses
            ' them to decide how and where the selection is held.
            Dim selection As New SelectionSet(Me)
            For Each row As DataRow In Table.Select(If(queryFilter Is Nothing, "", queryFilter.WhereClause))
                selection.OIDs.Add(CInt(row("OBJECTID")))
            Next
            Return selection
        End Function
    End Class

    ''' <summary>The features of a class whose OBJECTIDs are in OIDs.</summary>
    Public Class SelectionSet
        Implements ISelectionSet2
        Public ReadOnly OIDs As New List(Of Integer)
        Private ReadOnly m_class As FeatureClass

        Public Sub New(ByVal featureClass As FeatureClass)
            m_class = featureClass
        End Sub

        Public ReadOnly Property Count As Integer Implements ISelectionSet.Count
            Get
                Return OIDs.Count
            End Get
        End Property

        Public Sub Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean, ByRef cursor As IFeatureCursor) Implements ISelectionSet.Search
            Dim rows As IEnumerable(Of DataRow) = m_class.Table.Select(If(queryFilter Is Nothing, "", queryFilter.WhereClause))
            ' recycling is ignored, so each NextFeature builds a new Feature; an ArcObjects
            ' recycling cursor hands back one feature object refilled on each call.
            cursor = New FeatureCursor(rows.Where(Function(r) OIDs.Contains(CInt(r("OBJECTID")))).GetEnumerator())
        End Sub
    End Class

    Friend Class FeatureCursor
        Implements IFeatureCursor
        Private ReadOnly m_rows As IEnumerator(Of DataRow)

        Public Sub New(ByVal rows As IEnumerator(Of DataRow))
            m_rows = rows
        End Sub

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            If Not m_rows.MoveNext() Then Return Nothing
            Return New Feature(m_rows.Current)
        End Function
    End Class

    ''' <summary>A feature works on a copy of its row's shape; Store writes the copy back.</summary>
    Friend Class Feature
        Implements IFeature
        Private ReadOnly m_row As DataRow

        Public Sub New(ByVal row As DataRow)
            m_row = row
            Shape = CType(row("SHAPE"), ICloneable).Clone()
        End Sub

        Public Property Shape As IGeometry Implements IFeature.Shape

        Public Sub Store() Implements IFeature.Store
            m_row("SHAPE") = CType(Shape, ICloneable).Clone()
        End Sub
    End Class
End Namespace
