' Stand-in for the ArcObjects Geodatabase, Geometry, DataSourcesFile and GeoDatabaseUI types that
' PatchAnalyst and PatchGrid call. The classes here are the ones the code creates with New; the
' objects behind tables and feature classes are in StandIn.vb.
Imports ArcObjectsStandIn

Namespace ESRI.ArcGIS.Geodatabase
    ''' <summary>
    ''' Defines the geodatabase, geometry and shapefile-workspace types as plain interfaces, enums
    ''' and property-bag classes. The few classes with logic build field lists searched by
    ''' case-insensitive name or alias, record the two classes and keys of an in-memory
    ''' relationship, and open or create folders as FolderWorkspace objects.
    ''' </summary>
    Public Enum esriFieldType
        esriFieldTypeSmallInteger = 0
        esriFieldTypeInteger = 1
        esriFieldTypeSingle = 2
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
    End Enum
    Public Enum esriFeatureType
        esriFTSimple = 1
    End Enum
    Public Enum esriSelectionType
        esriSelectionTypeIDSet = 0
    End Enum
    Public Enum esriSelectionOption
        esriSelectionOptionNormal = 0
    End Enum
    Public Enum esriDatasetType
        esriDTAny = 1
    End Enum
    Public Enum esriRelCardinality
        esriRelCardinalityManyToMany = 3
    End Enum
    Public Enum esriJoinType
        esriLeftOuterJoin = 0
    End Enum
    Public Enum esriSchemaLock
        esriSharedSchemaLock = 1
        esriExclusiveSchemaLock = 2
    End Enum

    Public Interface IField
        ReadOnly Property Name() As String
        ReadOnly Property AliasName() As String
        ReadOnly Property Type() As esriFieldType
        ReadOnly Property Length() As Integer
        ReadOnly Property Precision() As Integer
        ReadOnly Property Scale() As Integer
        ReadOnly Property Required() As Boolean
    End Interface

    Public Interface IFieldEdit
        Inherits IField
        Shadows WriteOnly Property Name() As String
        Shadows WriteOnly Property AliasName() As String
        Shadows WriteOnly Property Type() As esriFieldType
        Shadows WriteOnly Property Length() As Integer
        Shadows WriteOnly Property Precision() As Integer
        Shadows WriteOnly Property Scale() As Integer
        Shadows WriteOnly Property Required() As Boolean
        WriteOnly Property GeometryDef() As IGeometryDef
    End Interface

    ''' <summary>A field definition: name, type, width (Length for text, Precision and Scale for numbers).</summary>
    Public Class Field
        Implements IField, IFieldEdit
        Private m_aliasName As String
        Public Property Name() As String Implements IField.Name, IFieldEdit.Name
        Public Property AliasName() As String Implements IField.AliasName, IFieldEdit.AliasName
            Get
                Return If(m_aliasName, Name)
            End Get
            Set(ByVal value As String)
                m_aliasName = value
            End Set
        End Property
        Public Property Type() As esriFieldType Implements IField.Type, IFieldEdit.Type
        Public Property Length() As Integer Implements IField.Length, IFieldEdit.Length
        Public Property Precision() As Integer Implements IField.Precision, IFieldEdit.Precision
        Public Property Scale() As Integer Implements IField.Scale, IFieldEdit.Scale
        Public Property Required() As Boolean Implements IField.Required, IFieldEdit.Required
        Public Property GeometryDef() As IGeometryDef Implements IFieldEdit.GeometryDef

        Friend Function Clone() As Field
            Return DirectCast(MemberwiseClone(), Field)
        End Function
    End Class

    Public Interface IFields
        ReadOnly Property FieldCount() As Integer
        ReadOnly Property Field(ByVal index As Integer) As IField
        Function FindField(ByVal name As String) As Integer
        Function FindFieldByAliasName(ByVal name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        Sub AddField(ByVal field As IField)
    End Interface

    Public Class Fields
        Implements IFields, IFieldsEdit
        Friend ReadOnly List As New List(Of Field)
        Public ReadOnly Property FieldCount() As Integer Implements IFields.FieldCount
            Get
                Return List.Count
            End Get
        End Property
        Public ReadOnly Property Field(ByVal index As Integer) As IField Implements IFields.Field
            Get
                Return List(index)
            End Get
        End Property
        Public Function FindField(ByVal name As String) As Integer Implements IFields.FindField
            Return List.FindIndex(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function FindFieldByAliasName(ByVal name As String) As Integer Implements IFields.FindFieldByAliasName
            Return List.FindIndex(Function(f) String.Equals(f.AliasName, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Sub AddField(ByVal field As IField) Implements IFieldsEdit.AddField
            ' This stub accepts only its own Field class, and any other IField fails the
            ' DirectCast with an InvalidCastException. ArcObjects accepts any object implementing
            ' IField.
            List.Add(DirectCast(field, Field))
        End Sub
    End Class

    Public Interface IGeometryDef
    End Interface
    Public Interface IGeometryDefEdit
        WriteOnly Property GeometryType() As ESRI.ArcGIS.Geometry.esriGeometryType
        WriteOnly Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface
    Public Class GeometryDef
        Implements IGeometryDef, IGeometryDefEdit
        Public Property GeometryType() As ESRI.ArcGIS.Geometry.esriGeometryType Implements IGeometryDefEdit.GeometryType
        Public Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference Implements IGeometryDefEdit.SpatialReference
    End Class

    Public Interface IQueryFilter
        Property WhereClause() As String
    End Interface
    Public Class QueryFilter
        Implements IQueryFilter
        Public Property WhereClause() As String Implements IQueryFilter.WhereClause
    End Class

    Public Interface IRow
        Property Value(ByVal index As Integer) As Object
        ReadOnly Property Fields() As IFields
        ReadOnly Property OID() As Integer
        Sub Store()
    End Interface

    Public Interface IFeature
        Inherits IRow
        ReadOnly Property Shape() As ESRI.ArcGIS.Geometry.IGeometry
        ReadOnly Property ShapeCopy() As ESRI.ArcGIS.Geometry.IGeometry
    End Interface

    Public Interface IFeatureBuffer
        Property Shape() As ESRI.ArcGIS.Geometry.IGeometry
        Property Value(ByVal index As Integer) As Object
    End Interface

    Public Interface ICursor
        Function NextRow() As IRow
        Function FindField(ByVal name As String) As Integer
        ReadOnly Property Fields() As IFields
        Sub UpdateRow(ByVal row As IRow)
        Sub Flush()
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
        Sub UpdateFeature(ByVal feature As IFeature)
        Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object
        Sub Flush()
        Function FindField(ByVal name As String) As Integer
        ReadOnly Property Fields() As IFields
    End Interface

    Public Interface ITable
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal name As String) As Integer
        Sub AddField(ByVal field As IField)
        Sub DeleteField(ByVal field As IField)
        Function CreateRow() As IRow
        Function GetRow(ByVal OID As Integer) As IRow
        Function RowCount(ByVal filter As IQueryFilter) As Integer
        Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
    End Interface

    Public Interface IObjectClass
        ReadOnly Property AliasName() As String
    End Interface

    Public Interface IFeatureClass
        Inherits IObjectClass
        Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
        Function Update(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
        Function Insert(ByVal useBuffering As Boolean) As IFeatureCursor
        Function CreateFeatureBuffer() As IFeatureBuffer
        Function FindField(ByVal name As String) As Integer
        Sub AddField(ByVal field As IField)
        Sub DeleteField(ByVal field As IField)
        ReadOnly Property Fields() As IFields
        Function FeatureCount(ByVal filter As IQueryFilter) As Integer
        Function [Select](ByVal filter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet
        ReadOnly Property ShapeType() As ESRI.ArcGIS.Geometry.esriGeometryType
        ReadOnly Property FeatureType() As esriFeatureType
        ReadOnly Property ShapeFieldName() As String
    End Interface

    Public Interface ISelectionSet
        ReadOnly Property Count() As Integer
        Sub Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor)
    End Interface

    Public Interface ISelectionSet2
        Inherits ISelectionSet
        Sub Update(ByVal filter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor)
    End Interface

    Public Interface IWorkspace
        ReadOnly Property PathName() As String
        ReadOnly Property Datasets(ByVal datasetType As esriDatasetType) As IEnumDataset
    End Interface

    Public Interface IDataset
        ReadOnly Property Name() As String
        ReadOnly Property BrowseName() As String
        ReadOnly Property Workspace() As IWorkspace
        ReadOnly Property FullName() As Object
        ReadOnly Property CanCopy() As Boolean
        ReadOnly Property CanDelete() As Boolean
        Function Copy(ByVal copyName As String, ByVal copyWorkspace As IWorkspace) As IDataset
        Sub Delete()
        Sub Rename(ByVal name As String)
    End Interface

    Public Interface IEnumDataset
        Function [Next]() As IDataset
    End Interface

    Public Interface IWorkspaceFactory
        Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
        Function IsWorkspace(ByVal fileName As String) As Boolean
        Function Create(ByVal parentDirectory As String, ByVal name As String, ByVal connectionProperties As Object, ByVal hWnd As Integer) As Object
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenTable(ByVal name As String) As ITable
        Function OpenFeatureClass(ByVal name As String) As IFeatureClass
        Function CreateTable(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal ConfigKeyword As String) As ITable
        Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass
    End Interface

    Public Interface IGeoDataset
    End Interface
    Public Interface IRaster
    End Interface
    Public Interface IRasterDataset
        Inherits IDataset
        Function CreateDefaultRaster() As IRaster
    End Interface

    Public Interface IDatasetName
        Property Name() As String
        Property WorkspaceName() As IWorkspaceName
    End Interface
    Public Interface IWorkspaceName
        Property PathName() As String
        Property WorkspaceFactoryProgID() As String
    End Interface
    Public Class WorkspaceName
        Implements IWorkspaceName
        Public Property PathName() As String Implements IWorkspaceName.PathName
        Public Property WorkspaceFactoryProgID() As String Implements IWorkspaceName.WorkspaceFactoryProgID
    End Class
    Public Interface IFeatureClassName
        Property FeatureType() As esriFeatureType
        Property ShapeType() As ESRI.ArcGIS.Geometry.esriGeometryType
        Property ShapeFieldName() As String
    End Interface
    Public Class FeatureClassName
        Implements IFeatureClassName, IDatasetName
        Public Property Name() As String Implements IDatasetName.Name
        Public Property WorkspaceName() As IWorkspaceName Implements IDatasetName.WorkspaceName
        Public Property FeatureType() As esriFeatureType Implements IFeatureClassName.FeatureType
        Public Property ShapeType() As ESRI.ArcGIS.Geometry.esriGeometryType Implements IFeatureClassName.ShapeType
        Public Property ShapeFieldName() As String Implements IFeatureClassName.ShapeFieldName
    End Class

    Public Interface IRelationshipClass
    End Interface
    Public Interface IMemoryRelationshipClassFactory
        Function Open(ByVal name As String, ByVal originClass As IObjectClass, ByVal originPrimaryKey As String, ByVal destinationClass As ITable, ByVal originForeignKey As String, ByVal forwardLabel As String, ByVal backwardLabel As String, ByVal cardinality As esriRelCardinality) As IRelationshipClass
    End Interface
    Public Class MemoryRelationshipClassFactory
        Implements IMemoryRelationshipClassFactory
        Public Function Open(ByVal name As String, ByVal originClass As IObjectClass, ByVal originPrimaryKey As String, ByVal destinationClass As ITable, ByVal originForeignKey As String, ByVal forwardLabel As String, ByVal backwardLabel As String, ByVal cardinality As esriRelCardinality) As IRelationshipClass Implements IMemoryRelationshipClassFactory.Open
            ' Only the two classes and their key fields are kept. The name, forward and backward
            ' labels and cardinality are ignored here, whereas ArcObjects builds the relationship
            ' class from all of them.
            Return New StandInRelationship With {.Origin = originClass, .OriginKey = originPrimaryKey, .Destination = destinationClass, .DestinationKey = originForeignKey}
        End Function
    End Class

    Public Interface ISchemaLock
        Sub ChangeSchemaLock(ByVal schemaLock As esriSchemaLock)
    End Interface

    Public Interface IGPDataType
        Function CreateValue(ByVal text As String) As Object
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Geometry
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
    End Enum

    Public Interface IGeometry
        WriteOnly Property SpatialReference() As ISpatialReference
        Sub SnapToSpatialReference()
    End Interface
    Public Interface ITopologicalOperator2
        WriteOnly Property IsKnownSimple() As Boolean
        Sub Simplify()
        Function Buffer(ByVal distance As Double) As IGeometry
    End Interface
    Public Interface IPolygon
        ReadOnly Property ExteriorRingCount() As Integer
    End Interface
    Public Interface IPolygon4
        ReadOnly Property ConnectedComponentBag() As IGeometryBag
    End Interface
    Public Interface IGeometryBag
    End Interface
    Public Interface IEnumGeometry
        Function [Next]() As IGeometry
    End Interface
    Public Interface IArea
        ReadOnly Property Area() As Double
        ReadOnly Property Centroid() As IPoint
    End Interface
    Public Interface ICurve
        ReadOnly Property Length() As Double
    End Interface
    Public Interface IPoint
        ReadOnly Property X() As Double
        ReadOnly Property Y() As Double
    End Interface
    Public Interface ISpatialReference
    End Interface
    Public Interface IEnvelope
    End Interface
    Public Class UnknownCoordinateSystem
        Implements ISpatialReference
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesFile
    ''' <summary>Opens a folder as a shapefile workspace: shapefiles and dBASE tables in it.</summary>
    Public Class ShapefileWorkspaceFactory
        Implements ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As ESRI.ArcGIS.Geodatabase.IWorkspace Implements ESRI.ArcGIS.Geodatabase.IWorkspaceFactory.OpenFromFile
            If Not IO.Directory.Exists(fileName) Then Throw New System.Runtime.InteropServices.COMException("Workspace not found: " & fileName)
            Return New FolderWorkspace(fileName)
        End Function
        Public Function IsWorkspace(ByVal fileName As String) As Boolean Implements ESRI.ArcGIS.Geodatabase.IWorkspaceFactory.IsWorkspace
            Return IO.Directory.Exists(fileName)
        End Function
        Public Function Create(ByVal parentDirectory As String, ByVal name As String, ByVal connectionProperties As Object, ByVal hWnd As Integer) As Object Implements ESRI.ArcGIS.Geodatabase.IWorkspaceFactory.Create
            IO.Directory.CreateDirectory(IO.Path.Combine(parentDirectory, name))
            ' Returns the opened workspace itself, whereas ArcObjects' IWorkspaceFactory.Create
            ' returns an IWorkspaceName that still has to be opened. connectionProperties and hWnd
            ' are ignored.
            Return New FolderWorkspace(IO.Path.Combine(parentDirectory, name))
        End Function
    End Class
    Public Class ShapefileWorkspaceFactoryClass
        Inherits ShapefileWorkspaceFactory
    End Class
    ''' <summary>
    ''' This behaves exactly as the shapefile factory here and opens any existing folder. In
    ''' ArcObjects this factory opens ArcInfo coverage workspaces instead.
    ''' </summary>
    Public Class ArcInfoWorkspaceFactoryClass
        Inherits ShapefileWorkspaceFactory
    End Class
End Namespace
