' Adds an ArcMap command that clips a chosen raster layer to a chosen polygon layer and adds the
' clipped raster to the map as a new layer. OnClick drives the whole flow. It lists the raster
' names and then the polygon layer names, asks for an output path and, when the polygon layer has
' a selection, first exports only the selected features to a temporary shapefile in the source
' folder. The polygons are then converted to a temporary grid that uses the input raster's cell
' size, mask and extent. The raster is extracted by that grid, saved under the chosen path and
' reopened as a layer, and the temporary grid and shapefile are deleted. OnCreate and Enabled
' decide when the command can run.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Framework

''' <summary>
''' The three GUID constants below give the class its fixed COM identity, and the registration key
''' is built from this class GUID, so changing them makes ArcMap see a different command.
''' </summary>
<ComClass(GridClipCommand.ClassId, GridClipCommand.InterfaceId, GridClipCommand.EventsId), ProgId("PatchGrid.GridClipCommand")> _
Public NotInheritable Class GridClipCommand
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "ec0eea02-3960-4475-af66-8f99765f6953"
    Public Const InterfaceId As String = "f3fff6e3-03da-47ef-9f3b-256bf9aaeffa"
    Public Const EventsId As String = "8284b502-8b36-4cc1-b6a2-896748680416"
#End Region

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM and files the class under the ArcMap commands
    ''' category, which is how ArcMap finds it.
    ''' </summary>
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces produce literal braces around the GUID, for example
        ' "HKEY_CLASSES_ROOT\CLSID\{ec0eea02-3960-4475-af66-8f99765f6953}".
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region
#End Region
#Region "private variables"

    ''' <summary>
    ''' Set in OnCreate; every map access goes through it via the Map property.
    ''' </summary>
    Private m_application As ESRI.ArcGIS.Framework.IApplication

#End Region

    ''' <summary>
    ''' The focus map is read again on every access, so each use sees the map that is current at
    ''' that moment. OnCreate must already have stored a hook.
    ''' </summary>
    Public ReadOnly Property Map() As IMap
        Get
            Dim pDoc As IMxDocument
            pDoc = m_application.Document
            Map = pDoc.FocusMap
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        m_category = "" 'localizable text
        m_caption = "Clip Grids to Polygon Theme" 'localizable text
        m_message = "" 'localizable text
        m_toolTip = "" 'localizable text
        m_name = "PatchGrid_GridClip" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")
    End Sub

#Region "Overridden Class Methods"

    ''' <summary>
    ''' The hook is stored even when it is not an ArcMap application; in that case the command is
    ''' only marked disabled.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Return
        'Get the IApplication interface (root object) from Hook.
        m_application = hook
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    Public Overrides Sub OnClick()
        If m_application Is Nothing Then
            MsgBox("Error with ArcMap hook", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Cannot Continue")
            Exit Sub
        End If
        ' Only an empty map is rejected here; Enabled already requires both a raster layer and a
        ' feature layer.
        If Map.LayerCount = 0 Then
            MsgBox("Map must have 2 or more layers.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Cannot Continue")
            Exit Sub
        End If
        Dim pEnumLayer As IEnumLayer
        ' Passing Nothing with True walks every layer, including layers nested inside group
        ' layers.
        pEnumLayer = Map.Layers(Nothing, True)

        pEnumLayer.Reset()
        Dim nGrids As Short
        nGrids = 0
        Dim pLayer As ILayer
        pLayer = pEnumLayer.Next
        ' The array grows one slot per raster layer, so after three rasters it holds indices 0 to
        ' 2 and nGrids is 3.
        Dim Grids() As String
        While Not pLayer Is Nothing
            If TypeOf pLayer Is IRasterLayer Then
                ReDim Preserve Grids(nGrids)
                Grids(nGrids) = pLayer.Name
                nGrids = nGrids + 1
            End If
            pLayer = pEnumLayer.Next
        End While
        Dim clipGridName As String
        Dim InputData As String

        InputData = CustomInputModule.ListInput(vbCrLf & "Pick the Grid theme to clip", Grids, "Choose Theme to Clip")


        ' An empty answer means nothing was chosen, and the command ends without changing
        ' anything.
        If InputData = "" Then Exit Sub
        ' The chosen grid's name is kept, because Grids is reused next for the polygon names.
        clipGridName = InputData

        'now select the polygon theme
        pEnumLayer = Map.Layers(Nothing, True)
        ' The enumeration is fetched again and reset so the second pass starts from the first
        ' layer.
        pEnumLayer.Reset()
        Dim nPolyShps As Short
        Dim pFeatureLayer As IFeatureLayer
        Dim polyName As String
        nPolyShps = 0
        ' A bound of -1 gives a zero-length array, ready to grow again from index 0.
        ReDim Grids(-1)
        pLayer = pEnumLayer.Next
        While Not pLayer Is Nothing

            If TypeOf pLayer Is IFeatureLayer Then
                pFeatureLayer = pLayer
                Dim pPolyFeatureClass As IFeatureClass
                pPolyFeatureClass = pFeatureLayer.FeatureClass
                ' Feature layers of any other shape type fall into the empty branch and are
                ' skipped, so only polygon layers are offered.
                If pPolyFeatureClass.ShapeType <> esriGeometryType.esriGeometryPolygon Then

                Else
                    ' Grids was emptied above, so no raster name from the first list is offered
                    ' here, even with no polygon layer at all.
                    ReDim Preserve Grids(nPolyShps)
                    Grids(nPolyShps) = pLayer.Name
                    nPolyShps = nPolyShps + 1
                End If
            End If
            pLayer = pEnumLayer.Next
        End While
        InputData = CustomInputModule.ListInput(vbCrLf & "Pick the polygon theme to clip with", Grids, "Choose Clip Theme")

        If InputData = "" Then Exit Sub
        polyName = InputData
        Dim sFileName As String
        ' The single path returned here is split below into a folder and a raster name, for
        ' example "D:\work\clip1" gives "D:\work" and "clip1".
        sFileName = CustomInputModule.GetSaveLocation()
        If sFileName = "" Then Exit Sub

        Dim outDir As String
        Dim outName As String

        outDir = IO.Path.GetDirectoryName(sFileName)
        outName = IO.Path.GetFileName(sFileName)

        Dim pFeatSel As IFeatureSelection
        Dim pFeatLayer As IFeatureLayer
        ' The names picked from the lists are turned back into layer objects by their display
        ' names.
        pFeatLayer = CommonGridProcesses.FindLayerByName(Map, polyName)

        Dim pFeatClass As IFeatureClass
        Dim pSelectSet As ISelectionSet
        Dim pPolyLayer As IDataLayer
        Dim TempShapefileName As String
        Dim pDSName As IDatasetName
        Dim pRSName As IDatasetName
        Dim pFCName As IFeatureClassName
        Dim WasSelected As Boolean

        Dim InGrid As IRaster
        Dim pInRLayer As IRasterLayer
        pInRLayer = CommonGridProcesses.FindLayerByName(Map, clipGridName)
        Dim pExtractOp As IExtractionOp
        ' The extraction operator is created here but used only at the end, on the grid built from
        ' the polygons.
        pExtractOp = New RasterExtractionOp

        pFeatSel = pFeatLayer
        pSelectSet = pFeatSel.SelectionSet
        ' When features are selected, only those polygons should clip the raster, so they are
        ' copied to a temporary shapefile first. Otherwise the whole feature class is used.
        If pSelectSet.Count > 0 Then
            pPolyLayer = pFeatLayer
            pDSName = pPolyLayer.DataSourceName
            pFeatClass = pFeatLayer.FeatureClass

            ' The new name describes the output feature class with the same feature type, shape
            ' type and shape field as the source.
            pFCName = New FeatureClassName
            pFCName.FeatureType = pFeatClass.FeatureType
            pFCName.ShapeType = pFeatClass.ShapeType
            pFCName.ShapeFieldName = pFeatClass.ShapeFieldName
            ' Only the generated name is wanted, without its folder and .tmp suffix.
            TempShapefileName = IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetTempFileName())
            Dim pWSFact As IWorkspaceFactory
            pWSFact = New ShapefileWorkspaceFactory
            Dim srcWS As IFeatureWorkspace
            ' The source layer's workspace path is opened as a shapefile workspace, and the
            ' temporary shapefile is written into that same folder.
            srcWS = pWSFact.OpenFromFile(pDSName.WorkspaceName.PathName, 0)

            Dim pSrcDS As IDataset
            pSrcDS = srcWS
            Dim pWsName As IWorkspaceName
            pWsName = pSrcDS.FullName

            ' pRSName is the same object as pFCName, seen through IDatasetName, so setting its
            ' name and workspace completes the output description.
            pRSName = pFCName

            pRSName.Name = TempShapefileName
            pRSName.WorkspaceName = pDSName.WorkspaceName
            Dim pExportOp As IExportOperation
            pExportOp = New ExportOperation
            ' Passing the selection set makes the export copy only the selected features. The copy
            ' is then reopened by its temporary name from the same workspace.
            pExportOp.ExportFeatureClass(pDSName, Nothing, pSelectSet, Nothing, pRSName, 0)
            pFeatClass = srcWS.OpenFeatureClass(TempShapefileName)
            ' WasSelected records that pFeatClass now points at a temporary copy that must be
            ' deleted at the end.
            WasSelected = True
        Else
            pFeatClass = pFeatLayer.FeatureClass
            WasSelected = False
        End If

        InGrid = pInRLayer.Raster


        Dim pRAEnv As IRasterAnalysisEnvironment
        Dim pGRO As IRasterAnalysisEnvironment

        'Sets the analysis environment setting for the cellsize and mask
        ' Set the analysis environment to determine the output cellsize and extent.

        pRAEnv = New RasterAnalysis

        ' The input raster supplies the cell size, mask and extent, so the polygon grid lines up
        ' cell for cell with the raster being clipped.
        pRAEnv.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, InGrid)
        Dim cellsize As Double
        pRAEnv.GetCellSize(esriRasterEnvSettingEnum.esriRasterEnvMaxOf, cellsize)
        pRAEnv.Mask = InGrid
        pRAEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, InGrid)
        Dim ext As IEnvelope

        pRAEnv.GetExtent(esriRasterEnvSettingEnum.esriRasterEnvMaxOf, ext)

        ' The same environment object is handed on through a second variable.
        ' CommonGridProcesses.SetSpatialAnalysisSettings applies it to the conversion operator.
        pGRO = pRAEnv

        'Set the previously specified environment settings for generating grids from features
        Dim pConOp As IConversionOp
        pConOp = New RasterConversionOp
        CommonGridProcesses.SetSpatialAnalysisSettings(pConOp, pGRO)
        Dim pOutGridWS As IWorkspace
        ' The temporary polygon grid is written to the output workspace of this environment.
        pOutGridWS = pGRO.OutWorkspace
        'Converts the features specified to grids

        Dim pPolyGrid As IRasterDataset
        Dim geodata As IGeoDataset

        'this should output a gridDS to r_in_memory

        TempShapefileName = IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetTempFileName())
        ' The polygon grid gets a fresh base name from GetTempFileName. If the conversion throws,
        ' the user sees a message and the command stops.
        Try

            pPolyGrid = New RasterDataset
            Dim pPolyGeoData As IGeoDataset
            pPolyGeoData = TryCast(pFeatClass, IGeoDataset)
            pPolyGrid = pConOp.ToRasterDataset(pPolyGeoData, "GRID", pOutGridWS, TempShapefileName)
            geodata = TryCast(pPolyGrid, IGeoDataset)
        Catch ex As Exception
            MsgBox("Error encountered trying to clip")
            Exit Sub
        End Try

        'Extract the features we want for the analysis area
        Dim OutputExtractionGrid As IRaster
        ' Input cells are kept only where the polygon grid has data, so the output takes the shape
        ' of the polygons.
        OutputExtractionGrid = pExtractOp.Raster(InGrid, geodata)
        ' The in-memory result is saved under the chosen folder and name, then reopened from disk
        ' so the new layer points at the saved copy.
        CommonGridProcesses.MakePermanentRaster(OutputExtractionGrid, outDir, outName)

        pInRLayer = Nothing
        pInRLayer = New RasterLayer
        pInRLayer.CreateFromDataset(CommonGridProcesses.OpenRasterDataset(outDir, outName))


        Map.AddLayer(pInRLayer)
        Dim pDS As IDataset
        pDS = geodata
        ' The temporary polygon grid is always removed once the output is saved; the temporary
        ' shapefile is removed only when one was created.
        If pDS.CanDelete Then pDS.Delete()
        If WasSelected Then
            'delete the temp shapefile
            pDS = pFeatClass
            If pDS.CanDelete Then pDS.Delete()
        End If

    End Sub


    ''' <summary>
    ''' Outside ArcMap the command stays disabled. Any feature layer counts here, not only polygon
    ''' layers; at least one feature layer and one raster layer are needed.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If Not m_enabled Then Return False
            Dim pEnumLayer As IEnumLayer
            ' Each flag latches once true, so the later layers cannot clear it. Both a feature
            ' layer and a raster layer must turn up somewhere in the map.
            pEnumLayer = Map.Layers(Nothing, True)

            Dim pLayer As ILayer
            pLayer = pEnumLayer.Next
            Dim Poly As Boolean = False
            Dim grid As Boolean = False
            While Not pLayer Is Nothing

                If Not Poly Then
                    Poly = TypeOf pLayer Is IFeatureLayer
                End If

                If Not grid Then
                    grid = TypeOf pLayer Is IRasterLayer
                End If


                pLayer = pEnumLayer.Next
            End While
            Return Poly And grid
        End Get
    End Property



#End Region
End Class
