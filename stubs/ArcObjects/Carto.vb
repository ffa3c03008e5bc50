' Stand-in for the ArcObjects Carto types PatchAnalyst and PatchGrid call: the map, its layers and
' standalone tables. Nothing is drawn; a layer is its data and its name.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ArcObjectsStandIn

Namespace ESRI.ArcGIS.Carto
    ''' <summary>
    ''' The XOR result, value 4 in ArcObjects, is left out here, so only these four ways of
    ''' combining a selection exist.
    ''' </summary>
    Public Enum esriSelectionResultEnum
        esriSelectionResultNew = 0
        esriSelectionResultAdd = 1
        esriSelectionResultSubtract = 2
        esriSelectionResultAnd = 3
    End Enum

    Public Interface ILayer
        Property Name() As String
        Property Visible() As Boolean
    End Interface

    Public Interface IEnumLayer
        Function [Next]() As ILayer
        Sub Reset()
    End Interface

    Public Interface IActiveView
        Sub Refresh()
    End Interface

    Public Interface IMap
        ReadOnly Property LayerCount() As Integer
        ReadOnly Property Layer(ByVal index As Integer) As ILayer
        ReadOnly Property Layers(ByVal uid As UID, ByVal recursive As Boolean) As IEnumLayer
        Sub AddLayer(ByVal layer As ILayer)
        Property MapUnits() As esriUnits
        Property DistanceUnits() As esriUnits
        ReadOnly Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    Public Interface IStandaloneTable
        Property Table() As ITable
        ReadOnly Property Name() As String
    End Interface

    Public Interface IStandaloneTableCollection
        Sub AddStandaloneTable(ByVal table As IStandaloneTable)
        ReadOnly Property StandaloneTableCount() As Integer
        ReadOnly Property StandaloneTable(ByVal index As Integer) As IStandaloneTable
    End Interface

    ''' <summary>The focus map: its layers and standalone tables, in the order they were added.</summary>
    Public Class Map
        Implements IMap, IStandaloneTableCollection, IActiveView
        Private ReadOnly m_layers As New List(Of ILayer)
        Private ReadOnly m_tables As New List(Of IStandaloneTable)
        Public Event ItemAdded(ByVal Item As Object)
        Public Event ItemDeleted(ByVal Item As Object)

        Public ReadOnly Property LayerCount() As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property
        Public ReadOnly Property Layer(ByVal index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_layers(index)
            End Get
        End Property
        ''' <summary>
        ''' Both arguments are ignored and every top-level layer comes back, while in ArcObjects a
        ''' UID limits the layers to those implementing that interface and recursive also walks into
        ''' group layers.
        ''' </summary>
        Public ReadOnly Property Layers(ByVal uid As UID, ByVal recursive As Boolean) As IEnumLayer Implements IMap.Layers
            Get
                Return New LayerEnumerator(m_layers.ToArray())
            End Get
        End Property
        Public Sub AddLayer(ByVal layer As ILayer) Implements IMap.AddLayer
            m_layers.Insert(0, layer)
            RaiseEvent ItemAdded(layer)
        End Sub
        Public Sub DeleteLayer(ByVal layer As ILayer)
            m_layers.Remove(layer)
            RaiseEvent ItemDeleted(layer)
        End Sub
        Public Property MapUnits() As esriUnits Implements IMap.MapUnits
        Public Property DistanceUnits() As esriUnits Implements IMap.DistanceUnits
        ''' <summary>
        ''' Each call returns a new unknown coordinate system, while ArcObjects gives the map's own
        ''' spatial reference.
        ''' </summary>
        Public ReadOnly Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference Implements IMap.SpatialReference
            Get
                Return New ESRI.ArcGIS.Geometry.UnknownCoordinateSystem
            End Get
        End Property
        Public Sub AddStandaloneTable(ByVal table As IStandaloneTable) Implements IStandaloneTableCollection.AddStandaloneTable
            m_tables.Add(table)
            RaiseEvent ItemAdded(table)
        End Sub
        Public ReadOnly Property StandaloneTableCount() As Integer Implements IStandaloneTableCollection.StandaloneTableCount
            Get
                Return m_tables.Count
            End Get
        End Property
        Public ReadOnly Property StandaloneTable(ByVal index As Integer) As IStandaloneTable Implements IStandaloneTableCollection.StandaloneTable
            Get
                Return m_tables(index)
            End Get
        End Property
        ''' <summary>
        ''' Nothing is redrawn, while in ArcMap this repaints the view.
        ''' </summary>
        Public Sub Refresh() Implements IActiveView.Refresh
        End Sub

        Private Class LayerEnumerator
            Implements IEnumLayer
            Private ReadOnly m_items As ILayer()
            Private m_next As Integer
            Sub New(ByVal items As ILayer())
                m_items = items
            End Sub
            Public Function [Next]() As ILayer Implements IEnumLayer.Next
                If m_next >= m_items.Length Then Return Nothing
                m_next += 1
                Return m_items(m_next - 1)
            End Function
            Public Sub Reset() Implements IEnumLayer.Reset
                m_next = 0
            End Sub
        End Class
    End Class

    Public Class StandaloneTable
        Implements IStandaloneTable
        Public Property Table() As ITable Implements IStandaloneTable.Table
        Public ReadOnly Property Name() As String Implements IStandaloneTable.Name
            Get
                Return DirectCast(Table, IDataset).Name
            End Get
        End Property
    End Class
    Public Class StandaloneTableClass
        Inherits StandaloneTable
    End Class

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass() As IFeatureClass
        Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
    End Interface

    Public Interface IFeatureSelection
        Property SelectionSet() As ISelectionSet
        Sub SelectFeatures(ByVal filter As IQueryFilter, ByVal method As esriSelectionResultEnum, ByVal justOne As Boolean)
    End Interface

    Public Interface ITableFields
        ReadOnly Property FieldCount() As Integer
        ReadOnly Property Field(ByVal index As Integer) As IField
        Function FindField(ByVal name As String) As Integer
    End Interface

    Public Interface IDataLayer
        ReadOnly Property DataSourceName() As Object
    End Interface

    Public Interface IDisplayRelationshipClass
        Sub DisplayRelationshipClass(ByVal relClass As IRelationshipClass, ByVal joinType As esriJoinType)
    End Interface

    Public Interface IGeoFeatureLayer
        ReadOnly Property DisplayFeatureClass() As IFeatureClass
    End Interface

    ''' <summary>A layer over a feature class, with its own selection.</summary>
    Public Class FeatureLayer
        Implements IFeatureLayer, IFeatureSelection, ITableFields, ITable, IDataset, IDataLayer, IGeoFeatureLayer, IDisplayRelationshipClass
        Private m_featureClass As StandInTable
        Private m_selection As ISelectionSet
        Private m_join As StandInRelationship

        Public Property Name() As String Implements ILayer.Name
        Public Property Visible() As Boolean = True Implements ILayer.Visible

        Public Property FeatureClass() As IFeatureClass Implements IFeatureLayer.FeatureClass
            Get
                Return m_featureClass
            End Get
            Set(ByVal value As IFeatureClass)
                m_featureClass = DirectCast(value, StandInTable)
                m_selection = New StandInSelectionSet(m_featureClass, New List(Of Integer))
                If Name Is Nothing Then Name = m_featureClass.Name
            End Set
        End Property
        ''' <summary>The feature class with the joined table's fields, when a join is shown (every feature kept: a left outer join).</summary>
        Public ReadOnly Property DisplayFeatureClass() As IFeatureClass Implements IGeoFeatureLayer.DisplayFeatureClass
            Get
                Return If(m_join Is Nothing, m_featureClass, m_join.Joined())
            End Get
        End Property
        ''' <summary>
        ''' The join type is ignored and a left outer join is always shown, while in ArcObjects
        ''' esriLeftInnerJoin keeps only the features that have a match.
        ''' </summary>
        Public Sub DisplayRelationshipClass(ByVal relClass As IRelationshipClass, ByVal joinType As esriJoinType) Implements IDisplayRelationshipClass.DisplayRelationshipClass
            m_join = relClass
        End Sub
        Public Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor Implements IFeatureLayer.Search
            Return m_featureClass.Search(filter, Recycling)
        End Function

        Public Property SelectionSet() As ISelectionSet Implements IFeatureSelection.SelectionSet
            Get
                Return m_selection
            End Get
            Set(ByVal value As ISelectionSet)
                m_selection = value
            End Set
        End Property
        Public Sub SelectFeatures(ByVal filter As IQueryFilter, ByVal method As esriSelectionResultEnum, ByVal justOne As Boolean) Implements IFeatureSelection.SelectFeatures
            Dim found As List(Of Integer) = m_featureClass.SelectOIDs(filter)
            Dim current As List(Of Integer) = DirectCast(m_selection, StandInSelectionSet).OIDs
            Select Case method
                Case esriSelectionResultEnum.esriSelectionResultAdd
                    found = current.Union(found).ToList()
                Case esriSelectionResultEnum.esriSelectionResultSubtract
                    found = current.Except(found).ToList()
                Case esriSelectionResultEnum.esriSelectionResultAnd
                    found = current.Intersect(found).ToList()
            End Select
            ' justOne is applied after combining with the current selection, and Union puts the
            ' current OIDs first, so with Add a feature that was already selected can be kept
            ' instead of one just found; in ArcObjects the single feature is taken from the query
            ' itself.
            If justOne AndAlso found.Count > 1 Then found.RemoveRange(1, found.Count - 1)
            m_selection = New StandInSelectionSet(m_featureClass, found)
        End Sub

        ''' <summary>
        ''' These field members read the feature class alone, so the fields of a joined table are
        ''' not seen through the layer, unlike ArcObjects, whose layer fields include the joined
        ''' ones.
        ''' </summary>
        Public ReadOnly Property FieldCount() As Integer Implements ITableFields.FieldCount
            Get
                Return m_featureClass.Fields.FieldCount
            End Get
        End Property
        Public ReadOnly Property Field(ByVal index As Integer) As IField Implements ITableFields.Field
            Get
                Return m_featureClass.Fields.Field(index)
            End Get
        End Property
        Public Function FindField(ByVal name As String) As Integer Implements ITableFields.FindField, ITable.FindField
            Return m_featureClass.FindField(name)
        End Function

        Public ReadOnly Property Fields() As IFields Implements ITable.Fields
            Get
                Return m_featureClass.Fields
            End Get
        End Property
        Public Sub AddField(ByVal field As IField) Implements ITable.AddField
            m_featureClass.AddField(field)
        End Sub
        Public Sub DeleteField(ByVal field As IField) Implements ITable.DeleteField
            m_featureClass.DeleteField(field)
        End Sub
        Public Function CreateRow() As IRow Implements ITable.CreateRow
            Return m_featureClass.CreateRow()
        End Function
        Public Function GetRow(ByVal OID As Integer) As IRow Implements ITable.GetRow
            Return m_featureClass.GetRow(OID)
        End Function
        Public Function RowCount(ByVal filter As IQueryFilter) As Integer Implements ITable.RowCount
            Return m_featureClass.RowCount(filter)
        End Function
        Public Function SearchRows(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Search
            Return m_featureClass.Search(filter, Recycling)
        End Function

        Public ReadOnly Property DatasetName() As String Implements IDataset.Name
            Get
                Return m_featureClass.Name
            End Get
        End Property
        Public ReadOnly Property BrowseName() As String Implements IDataset.BrowseName
            Get
                Return m_featureClass.Name
            End Get
        End Property
        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return m_featureClass.Workspace
            End Get
        End Property
        Public ReadOnly Property FullName() As Object Implements IDataset.FullName, IDataLayer.DataSourceName
            Get
                Return m_featureClass.FullName
            End Get
        End Property
        Public ReadOnly Property CanCopy() As Boolean Implements IDataset.CanCopy
            Get
                Return m_featureClass.CanCopy
            End Get
        End Property
        Public ReadOnly Property CanDelete() As Boolean Implements IDataset.CanDelete
            Get
                Return m_featureClass.CanCopy
            End Get
        End Property
        Public Function Copy(ByVal copyName As String, ByVal copyWorkspace As IWorkspace) As IDataset Implements IDataset.Copy
            Return m_featureClass.Copy(copyName, copyWorkspace)
        End Function
        Public Sub Delete() Implements IDataset.Delete
            m_featureClass.Delete()
        End Sub
        Public Sub Rename(ByVal name As String) Implements IDataset.Rename
            m_featureClass.Rename(name)
        End Sub
    End Class

End Namespace
