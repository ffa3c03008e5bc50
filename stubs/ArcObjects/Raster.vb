' Stand-in for the ArcObjects raster types PatchGrid calls (Carto raster layers and renderers,
' DataSourcesRaster, GeoAnalyst, SpatialAnalyst, SpatialAnalystUI, Display). Rasters are ESRI ASCII
' grids (RasterGrids.vb); the operations are computed on them. A class still empty here belongs to
' a job that has not landed: a cast to its interface fails.
Imports ESRI.ArcGIS.Geodatabase
Imports ArcObjectsStandIn

Namespace ESRI.ArcGIS.Carto
    Public Interface IRasterLayer
        Inherits ILayer
        ReadOnly Property Raster() As IRaster
        ReadOnly Property FilePath() As String
        Sub CreateFromDataset(ByVal rasterDataset As IRasterDataset)
        Sub CreateFromRaster(ByVal raster As IRaster)
        ReadOnly Property DataFrameExtent() As ESRI.ArcGIS.Geometry.IEnvelope
        WriteOnly Property Renderer() As IRasterRenderer
    End Interface
    ''' <summary>A layer over a raster dataset; its fields are those of the raster's value attribute table.</summary>
    Public Class RasterLayer
        Implements IRasterLayer, ITableFields
        Private m_raster As StandInRaster
        Public Property Name() As String Implements ILayer.Name
        Public Property Visible() As Boolean = True Implements ILayer.Visible
        Public Property Renderer() As IRasterRenderer Implements IRasterLayer.Renderer

        Public Sub CreateFromDataset(ByVal rasterDataset As IRasterDataset) Implements IRasterLayer.CreateFromDataset
            m_raster = DirectCast(rasterDataset, StandInRaster)
            Name = m_raster.Name
        End Sub
        Public Sub CreateFromRaster(ByVal raster As IRaster) Implements IRasterLayer.CreateFromRaster
            CreateFromDataset(raster)
        End Sub
        Public ReadOnly Property Raster() As IRaster Implements IRasterLayer.Raster
            Get
                Return m_raster
            End Get
        End Property
        Public ReadOnly Property FilePath() As String Implements IRasterLayer.FilePath
            Get
                Return m_raster.Location
            End Get
        End Property
        Public ReadOnly Property DataFrameExtent() As ESRI.ArcGIS.Geometry.IEnvelope Implements IRasterLayer.DataFrameExtent
            Get
                Return m_raster.Extent
            End Get
        End Property
        Public ReadOnly Property FieldCount() As Integer Implements ITableFields.FieldCount
            Get
                Return If(m_raster.Vat Is Nothing, 0, m_raster.Vat.Fields.FieldCount)
            End Get
        End Property
        Public ReadOnly Property Field(ByVal index As Integer) As IField Implements ITableFields.Field
            Get
                Return m_raster.Vat.Fields.Field(index)
            End Get
        End Property
        Public Function FindField(ByVal name As String) As Integer Implements ITableFields.FindField
            Return If(m_raster.Vat Is Nothing, -1, m_raster.Vat.FindField(name))
        End Function
    End Class
    Public Interface IRasterRenderer
        WriteOnly Property Raster() As IRaster
        Sub Update()
    End Interface
    Public Interface IRasterUniqueValueRenderer
        WriteOnly Property HeadingCount() As Integer
        WriteOnly Property ClassCount(ByVal heading As Integer) As Integer
        WriteOnly Property Field() As String
        Sub AddValue(ByVal heading As Integer, ByVal [class] As Integer, ByVal value As Object)
        WriteOnly Property Label(ByVal heading As Integer, ByVal [class] As Integer) As String
        WriteOnly Property Symbol(ByVal heading As Integer, ByVal [class] As Integer) As Object
    End Interface
    ''' <summary>Records the classes and labels it is given; nothing is drawn.</summary>
    Public Class RasterUniqueValueRenderer
        Implements IRasterRenderer, IRasterUniqueValueRenderer
        Public ReadOnly Values As New Dictionary(Of Integer, Object)
        Public ReadOnly Labels As New Dictionary(Of Integer, String)
        Public Property Raster() As IRaster Implements IRasterRenderer.Raster
        Public Property HeadingCount() As Integer Implements IRasterUniqueValueRenderer.HeadingCount
        Public Property Field() As String Implements IRasterUniqueValueRenderer.Field
        ''' <summary>
        ''' Update has an empty body here, so nothing is recomputed; in ArcObjects it applies the
        ''' renderer's settings to its raster.
        ''' </summary>
        Public Sub Update() Implements IRasterRenderer.Update
        End Sub
        ''' <summary>
        ''' The class count set here is dropped, whereas ArcObjects keeps it for the heading.
        ''' </summary>
        Public WriteOnly Property ClassCount(ByVal heading As Integer) As Integer Implements IRasterUniqueValueRenderer.ClassCount
            Set(ByVal value As Integer)
            End Set
        End Property
        ''' <summary>
        ''' AddValue keys the value by class alone and ignores the heading, so a second value for
        ''' the same class replaces the first; in ArcObjects a class can hold several values.
        ''' </summary>
        Public Sub AddValue(ByVal heading As Integer, ByVal [class] As Integer, ByVal value As Object) Implements IRasterUniqueValueRenderer.AddValue
            Values([class]) = value
        End Sub
        Public WriteOnly Property Label(ByVal heading As Integer, ByVal [class] As Integer) As String Implements IRasterUniqueValueRenderer.Label
            Set(ByVal value As String)
                Labels([class]) = value
            End Set
        End Property
        ''' <summary>
        ''' The symbol is discarded in this stub, while ArcObjects stores it for that class.
        ''' </summary>
        Public WriteOnly Property Symbol(ByVal heading As Integer, ByVal [class] As Integer) As Object Implements IRasterUniqueValueRenderer.Symbol
            Set(ByVal value As Object)
            End Set
        End Property
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesRaster
    Public Class RasterWorkspaceFactory
        Inherits ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
    End Class
    Public Class RasterWorkspaceFactoryClass
        Inherits RasterWorkspaceFactory
    End Class
    Public Interface IRasterWorkspace
        Function OpenRasterDataset(ByVal name As String) As IRasterDataset
    End Interface
    Public Class Raster
        Inherits StandInRaster
    End Class
    Public Class RasterDataset
        Inherits StandInRaster
    End Class
    Public Interface IPnt
        ReadOnly Property X() As Double
        ReadOnly Property Y() As Double
    End Interface
    Public Interface IRasterProps
        ReadOnly Property Height() As Integer
        ReadOnly Property Width() As Integer
        ReadOnly Property MeanCellSize() As IPnt
    End Interface
    Public Interface IRasterBand
        ReadOnly Property RasterDataset() As IRasterDataset
        Sub HasTable(ByRef hasTable As Boolean)
        ReadOnly Property AttributeTable() As ITable
    End Interface
    Public Interface IRasterBandCollection
        ReadOnly Property Item(ByVal index As Integer) As IRasterBand
        Sub AppendBands(ByVal bands As Object)
    End Interface
    Public Interface ITemporaryDataset
        Function MakePermanentAs(ByVal name As String, ByVal workspace As IWorkspace, ByVal format As String) As IDataset
    End Interface
    Public Enum esriRasterError
        esriRasterNoError = 0
    End Enum
End Namespace

Namespace ESRI.ArcGIS.GeoAnalyst
    Public Enum esriRasterEnvSettingEnum
        esriRasterEnvMinOf = 1
        esriRasterEnvMaxOf = 2
        esriRasterEnvValue = 3
    End Enum
    Public Interface IRasterAnalysisEnvironment
        Sub SetCellSize(ByVal envType As esriRasterEnvSettingEnum, ByVal cellSizeProvider As Object)
        Sub GetCellSize(ByVal envType As esriRasterEnvSettingEnum, ByRef cellSize As Double)
        Sub SetExtent(ByVal envType As esriRasterEnvSettingEnum, ByVal extentProvider As Object)
        Sub GetExtent(ByVal envType As esriRasterEnvSettingEnum, ByRef extent As ESRI.ArcGIS.Geometry.IEnvelope)
        Property Mask() As IGeoDataset
        Property OutWorkspace() As IWorkspace
        Property OutSpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference
        Property DefaultOutputRasterPrefix() As String
        Property DefaultOutputVectorPrefix() As String
        Property VerifyType() As Object
    End Interface
    Public Class RasterAnalysis
        Inherits AnalysisEnvironment
    End Class
    Public Interface IConversionOp
        Function ToRasterDataset(ByVal geoDataset As IGeoDataset, ByVal rasterFormat As String, ByVal workspace As IWorkspace, ByVal name As String) As IRasterDataset
    End Interface
    Public Interface IRasterExportOp
        Sub ExportToFloat(ByVal raster As IRaster, ByVal fileName As String)
    End Interface
    Public Class RasterConversionOp
        Inherits AnalysisEnvironment
        Implements IConversionOp, IRasterExportOp

        ''' <summary>Writes the raster as a float grid: name.flt (32-bit floats, top row first) and name.hdr, NoData -9999.</summary>
        Public Sub ExportToFloat(ByVal raster As IRaster, ByVal fileName As String) Implements IRasterExportOp.ExportToFloat
            Dim grid As StandInRaster = DirectCast(raster, StandInRaster)
            Using writer As New IO.BinaryWriter(IO.File.Create(fileName))
                For Each v As Double In grid.Values
                    writer.Write(CSng(If(Double.IsNaN(v), -9999, v)))
                Next
            End Using
            Dim invariant As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            IO.File.WriteAllLines(IO.Path.ChangeExtension(fileName, ".hdr"), {"NCOLS " & grid.Cols, "NROWS " & grid.Rows, "XLLCORNER " & grid.XMin.ToString(invariant),
                "YLLCORNER " & grid.YMin.ToString(invariant), "CELLSIZE " & grid.CellSize.ToString(invariant), "NODATA_VALUE -9999", "BYTEORDER LSBFIRST"})
        End Sub

        ''' <summary>
        ''' Polygons to a raster on the environment's cells (over the features' extent when none is
        ''' set): each cell whose centre lies in a polygon gets that feature's ID, or for a descriptor
        ''' its field value (a text value its place among the values, from 1).
        ''' </summary>
        Public Function ToRasterDataset(ByVal geoDataset As IGeoDataset, ByVal rasterFormat As String, ByVal workspace As IWorkspace, ByVal name As String) As IRasterDataset Implements IConversionOp.ToRasterDataset
            Dim zones As FeatureClassDescriptor = TryCast(geoDataset, FeatureClassDescriptor)
            If zones Is Nothing Then
                zones = New FeatureClassDescriptor
                zones.Create(geoDataset, Nothing, "FID")
            End If
            Dim texts As List(Of Object) = zones.Zones.Select(Function(z) z.Value).Where(Function(v) Not IsNumeric(v)).Distinct().ToList()
            Dim grid As StandInRaster = StandInRaster.Blank(If(Extent, zones.Extent), CellSize, True)
            For row As Integer = 0 To grid.Rows - 1
                For col As Integer = 0 To grid.Cols - 1
                    Dim zone As Object = zones.ZoneAt(grid.CentreX(col), grid.CentreY(row))
                    If zone IsNot Nothing Then grid.Values(row, col) = If(IsNumeric(zone), CDbl(zone), texts.IndexOf(zone) + 1)
                Next
            Next
            Return grid.SaveAs(workspace.PathName, name)
        End Function
    End Class
    Public Interface INumberRemap
        Sub MapValue(ByVal fromValue As Double, ByVal toValue As Integer)
    End Interface
    Public Class NumberRemap
        Implements INumberRemap
        Friend ReadOnly Map As New Dictionary(Of Double, Integer)
        Public Sub MapValue(ByVal fromValue As Double, ByVal toValue As Integer) Implements INumberRemap.MapValue
            Map(fromValue) = toValue
        End Sub
    End Class
    Public Interface IReclassOp
        Function ReclassByRemap(ByVal geoDataset As IGeoDataset, ByVal remap As INumberRemap, ByVal noDataToZero As Boolean) As IGeoDataset
    End Interface
    Public Class RasterReclassOp
        Inherits AnalysisEnvironment
        Implements IReclassOp
        ''' <summary>Each cell's value through the remap; values the remap does not name become NoData.</summary>
        Public Function ReclassByRemap(ByVal geoDataset As IGeoDataset, ByVal remap As INumberRemap, ByVal noDataToZero As Boolean) As IGeoDataset Implements IReclassOp.ReclassByRemap
            Dim map = DirectCast(remap, NumberRemap).Map
            Return DirectCast(geoDataset, StandInRaster).Apply(Function(v) If(map.ContainsKey(v), map(v), StandInRaster.NoData), True)
        End Function
    End Class
    Public Interface IGridTableOp
        Function Update(ByVal rasterDataset As IRasterDataset, ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
        Sub AddField(ByVal rasterDataset As IRasterDataset, ByVal field As IField)
    End Interface
    Public Class GridTableOp
        Implements IGridTableOp
        Public Function Update(ByVal rasterDataset As IRasterDataset, ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements IGridTableOp.Update
            Return DirectCast(rasterDataset, StandInRaster).Vat.SearchRows(filter, Recycling)
        End Function
        Public Sub AddField(ByVal rasterDataset As IRasterDataset, ByVal field As IField) Implements IGridTableOp.AddField
            DirectCast(rasterDataset, StandInRaster).Vat.AddField(field)
        End Sub
    End Class
    Public Interface IFeatureClassDescriptor
        Sub Create(ByVal featureClass As IFeatureClass, ByVal filter As IQueryFilter, ByVal fieldName As String)
        Sub CreateFromSelectionSet(ByVal selectionSet As ISelectionSet, ByVal filter As IQueryFilter, ByVal fieldName As String)
    End Interface
    ''' <summary>The features of a class or selection, each with the value of one field, as zones.</summary>
    Public Class FeatureClassDescriptor
        Implements IFeatureClassDescriptor, IGeoDataset
        Friend ReadOnly Zones As New List(Of KeyValuePair(Of NetTopologySuite.Geometries.Geometry, Object))
        Friend Field As Field

        Public Sub Create(ByVal featureClass As IFeatureClass, ByVal filter As IQueryFilter, ByVal fieldName As String) Implements IFeatureClassDescriptor.Create
            Dim table As StandInTable = DirectCast(featureClass, StandInTable)
            Fill(table, table.SelectRows(filter), fieldName)
        End Sub
        Public Sub CreateFromSelectionSet(ByVal selectionSet As ISelectionSet, ByVal filter As IQueryFilter, ByVal fieldName As String) Implements IFeatureClassDescriptor.CreateFromSelectionSet
            Dim selection As StandInSelectionSet = DirectCast(selectionSet, StandInSelectionSet)
            Fill(selection.Table, selection.Rows(filter), fieldName)
        End Sub
        Private Sub Fill(ByVal table As StandInTable, ByVal rows As Data.DataRow(), ByVal fieldName As String)
            Dim index As Integer = table.FindField(fieldName)
            Field = DirectCast(table.Fields.Field(index), Field)
            Zones.Clear()
            Zones.AddRange(rows.Select(Function(r) New KeyValuePair(Of NetTopologySuite.Geometries.Geometry, Object)(r(1), r(index))))
        End Sub

        ''' <summary>The value of the first zone covering the point; Nothing outside them all.</summary>
        Friend Function ZoneAt(ByVal x As Double, ByVal y As Double) As Object
            Dim centre As New NetTopologySuite.Geometries.Point(x, y)
            Return Zones.FirstOrDefault(Function(z) z.Key.Covers(centre)).Value
        End Function
        Friend ReadOnly Property Extent() As Envelope
            Get
                Dim box As New NetTopologySuite.Geometries.Envelope
                For Each zone In Zones
                    box.ExpandToInclude(zone.Key.EnvelopeInternal)
                Next
                Return New Envelope With {.XMin = box.MinX, .YMin = box.MinY, .XMax = box.MaxX, .YMax = box.MaxY}
            End Get
        End Property
    End Class
End Namespace

Namespace ESRI.ArcGIS.SpatialAnalyst
    Public Interface IGeneralizeOp
        Function RegionGroup(ByVal geoDataset As IGeoDataset, ByVal useEightConnectedness As Boolean, ByVal withinZones As Boolean, ByVal addLink As Boolean) As IGeoDataset
    End Interface
    Public Class RasterGeneralizeOp
        Inherits AnalysisEnvironment
        Implements IGeneralizeOp
        ''' <summary>
        ''' withinZones and addLink are ignored, and the result always gets a LINK field; ArcObjects
        ''' adds that field only when addLink is true.
        ''' </summary>
        Public Function RegionGroup(ByVal geoDataset As IGeoDataset, ByVal useEightConnectedness As Boolean, ByVal withinZones As Boolean, ByVal addLink As Boolean) As IGeoDataset Implements IGeneralizeOp.RegionGroup
            Return DirectCast(geoDataset, StandInRaster).RegionGroup(useEightConnectedness)
        End Function
    End Class
    Public Interface IZonalOp
        Function ZonalGeometryAsTable(ByVal zoneDataset As IGeoDataset) As ITable
        Function ZonalStatisticsAsTable(ByVal zoneDataset As IGeoDataset, ByVal valueRaster As IRaster, ByVal ignoreNoData As Boolean) As ITable
    End Interface
    Public Class RasterZonalOp
        Inherits AnalysisEnvironment
        Implements IZonalOp
        ''' <summary>One row per zone, its ID the zone value: Value, Area and Perimeter in map units.</summary>
        Public Function ZonalGeometryAsTable(ByVal zoneDataset As IGeoDataset) As ITable Implements IZonalOp.ZonalGeometryAsTable
            Return DirectCast(zoneDataset, StandInRaster).ZonalGeometry()
        End Function
        Public Function ZonalStatisticsAsTable(ByVal zoneDataset As IGeoDataset, ByVal valueRaster As IRaster, ByVal ignoreNoData As Boolean) As ITable Implements IZonalOp.ZonalStatisticsAsTable
            ' The zone dataset must be a FeatureClassDescriptor or the cast throws, whereas
            ' ArcObjects also accepts a raster of zones.
            Return DirectCast(valueRaster, StandInRaster).ZonalStatistics(DirectCast(zoneDataset, ESRI.ArcGIS.GeoAnalyst.FeatureClassDescriptor))
        End Function
    End Class
    Public Interface IExtractionOp
        Function Raster(ByVal inRaster As IRaster, ByVal maskDataset As IGeoDataset) As IGeoDataset
    End Interface
    Public Class RasterExtractionOp
        Inherits AnalysisEnvironment
        Implements IExtractionOp
        ''' <summary>Extract by mask: the cells whose centre falls on a NoData (or no) cell of the mask become NoData.</summary>
        Public Function Raster(ByVal inRaster As IRaster, ByVal maskDataset As IGeoDataset) As IGeoDataset Implements IExtractionOp.Raster
            Dim source As StandInRaster = DirectCast(inRaster, StandInRaster)
            Dim mask As StandInRaster = DirectCast(maskDataset, StandInRaster)
            Return source.Apply(Function(v, x, y) If(Double.IsNaN(mask.ValueAt(x, y)), StandInRaster.NoData, v), source.IsInteger)
        End Function
    End Class
    Public Interface ILocalOp
        Function Combine(ByVal rasters As Object) As IGeoDataset
    End Interface
    Public Class RasterLocalOp
        Inherits AnalysisEnvironment
        Implements ILocalOp
        Public Function Combine(ByVal rasters As Object) As IGeoDataset Implements ILocalOp.Combine
            Return StandInRaster.Combine(DirectCast(rasters, StandInRaster).Bands)
        End Function
    End Class
    Public Interface IConditionalOp
        Function Con(ByVal conditionalRaster As IRaster, ByVal trueRaster As IRaster) As IGeoDataset
    End Interface
    Public Class RasterConditionalOp
        Inherits AnalysisEnvironment
        Implements IConditionalOp
        ''' <summary>The true raster's value where the condition raster's cell is neither NoData nor 0; NoData elsewhere.</summary>
        Public Function Con(ByVal conditionalRaster As IRaster, ByVal trueRaster As IRaster) As IGeoDataset Implements IConditionalOp.Con
            Dim condition As StandInRaster = DirectCast(conditionalRaster, StandInRaster)
            Dim source As StandInRaster = DirectCast(trueRaster, StandInRaster)
            Return source.Apply(Function(v, x, y) If(Double.IsNaN(condition.ValueAt(x, y)) OrElse condition.ValueAt(x, y) = 0, StandInRaster.NoData, v), source.IsInteger)
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.SpatialAnalystUI
    Public Class RasterSettings
        Inherits AnalysisEnvironment
    End Class
End Namespace

Namespace ESRI.ArcGIS.Display
    Public Interface IRandomColorRamp
        WriteOnly Property Size() As Integer
        WriteOnly Property Seed() As Integer
        Sub CreateRamp(ByVal ok As Boolean)
        ReadOnly Property Color(ByVal index As Integer) As Object
    End Interface
    ''' <summary>Random colours, as a plain holder: nothing is drawn.</summary>
    Public Class RandomColorRamp
        Implements IRandomColorRamp
        Private m_random As New Random
        Private m_size As Integer
        Public WriteOnly Property Size() As Integer Implements IRandomColorRamp.Size
            Set(ByVal value As Integer)
                m_size = value
            End Set
        End Property
        Public WriteOnly Property Seed() As Integer Implements IRandomColorRamp.Seed
            Set(ByVal value As Integer)
                m_random = New Random(value)
            End Set
        End Property
        ''' <summary>
        ''' CreateRamp builds nothing and leaves ok untouched; in ArcObjects it fills the ramp and
        ''' reports success through ok.
        ''' </summary>
        Public Sub CreateRamp(ByVal ok As Boolean) Implements IRandomColorRamp.CreateRamp
        End Sub
        ''' <summary>
        ''' Each read draws a new colour, so the same index gives a different colour every time and
        ''' the stored size is never used; ArcObjects returns a fixed colour per index once the ramp
        ''' is created.
        ''' </summary>
        Public ReadOnly Property Color(ByVal index As Integer) As Object Implements IRandomColorRamp.Color
            Get
                Return Drawing.Color.FromArgb(m_random.Next(256), m_random.Next(256), m_random.Next(256))
            End Get
        End Property
    End Class
    Public Interface ISimpleFillSymbol
        WriteOnly Property Color() As Object
    End Interface
    Public Class SimpleFillSymbol
        Implements ISimpleFillSymbol
        Public Property Color() As Object Implements ISimpleFillSymbol.Color
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geoprocessor
    Public Interface IGeoprocessorMarker
    End Interface
End Namespace
