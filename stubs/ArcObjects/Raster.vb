' Stand-in for the ArcObjects raster types PatchGrid calls (Carto raster layers and renderers,
' DataSourcesRaster, GeoAnalyst, SpatialAnalyst, SpatialAnalystUI, Display). Declarations only:
' the classes come with the raster jobs, and until then a cast to their interfaces fails.
Imports ESRI.ArcGIS.Geodatabase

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
    Public Class RasterLayer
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
    Public Class RasterUniqueValueRenderer
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesRaster
    Public Class RasterWorkspaceFactory
    End Class
    Public Class RasterWorkspaceFactoryClass
    End Class
    Public Interface IRasterWorkspace
        Function OpenRasterDataset(ByVal name As String) As IRasterDataset
    End Interface
    Public Class Raster
    End Class
    Public Class RasterDataset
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
    End Class
    Public Interface IConversionOp
        Function ToRasterDataset(ByVal geoDataset As IGeoDataset, ByVal rasterFormat As String, ByVal workspace As IWorkspace, ByVal name As String) As IRasterDataset
    End Interface
    Public Interface IRasterExportOp
        Sub ExportToFloat(ByVal raster As IRaster, ByVal fileName As String)
    End Interface
    Public Class RasterConversionOp
    End Class
    Public Interface INumberRemap
        Sub MapValue(ByVal fromValue As Double, ByVal toValue As Integer)
    End Interface
    Public Class NumberRemap
    End Class
    Public Interface IReclassOp
        Function ReclassByRemap(ByVal geoDataset As IGeoDataset, ByVal remap As INumberRemap, ByVal noDataToZero As Boolean) As IGeoDataset
    End Interface
    Public Class RasterReclassOp
    End Class
    Public Interface IGridTableOp
        Function Update(ByVal rasterDataset As IRasterDataset, ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
        Sub AddField(ByVal rasterDataset As IRasterDataset, ByVal field As IField)
    End Interface
    Public Class GridTableOp
    End Class
    Public Interface IFeatureClassDescriptor
        Sub Create(ByVal featureClass As IFeatureClass, ByVal filter As IQueryFilter, ByVal fieldName As String)
        Sub CreateFromSelectionSet(ByVal selectionSet As ISelectionSet, ByVal filter As IQueryFilter, ByVal fieldName As String)
    End Interface
    Public Class FeatureClassDescriptor
    End Class
End Namespace

Namespace ESRI.ArcGIS.SpatialAnalyst
    Public Interface IGeneralizeOp
        Function RegionGroup(ByVal geoDataset As IGeoDataset, ByVal useEightConnectedness As Boolean, ByVal withinZones As Boolean, ByVal addLink As Boolean) As IGeoDataset
    End Interface
    Public Class RasterGeneralizeOp
    End Class
    Public Interface IZonalOp
        Function ZonalGeometryAsTable(ByVal zoneDataset As IGeoDataset) As ITable
        Function ZonalStatisticsAsTable(ByVal zoneDataset As IGeoDataset, ByVal valueRaster As IRaster, ByVal ignoreNoData As Boolean) As ITable
    End Interface
    Public Class RasterZonalOp
    End Class
    Public Interface IExtractionOp
        Function Raster(ByVal inRaster As IRaster, ByVal maskDataset As IGeoDataset) As IGeoDataset
    End Interface
    Public Class RasterExtractionOp
    End Class
    Public Interface ILocalOp
        Function Combine(ByVal rasters As Object) As IGeoDataset
    End Interface
    Public Class RasterLocalOp
    End Class
    Public Interface IConditionalOp
        Function Con(ByVal conditionalRaster As IRaster, ByVal trueRaster As IRaster) As IGeoDataset
    End Interface
    Public Class RasterConditionalOp
    End Class
End Namespace

Namespace ESRI.ArcGIS.SpatialAnalystUI
    Public Class RasterSettings
    End Class
End Namespace

Namespace ESRI.ArcGIS.Display
    Public Interface IRandomColorRamp
        WriteOnly Property Size() As Integer
        WriteOnly Property Seed() As Integer
        Sub CreateRamp(ByVal ok As Boolean)
        ReadOnly Property Color(ByVal index As Integer) As Object
    End Interface
    Public Class RandomColorRamp
    End Class
    Public Interface ISimpleFillSymbol
        WriteOnly Property Color() As Object
    End Interface
    Public Class SimpleFillSymbol
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geoprocessor
    Public Interface IGeoprocessorMarker
    End Interface
End Namespace
