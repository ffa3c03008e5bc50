' Adds an ArcMap command that combines two raster layers into one output raster that assigns a
' value to each distinct pair of input cell values, then adds that raster to the map. OnClick
' checks the Spatial Analyst license, the map and the hook. It lists the raster layer names, asks
' for a first grid and then offers only the remaining names for the second. It asks for a save
' path, stacks both datasets as bands of one raster and runs Combine on them. The result is saved
' permanently and reopened from disk as a new layer. Enabled allows the command only when at least
' two raster layers are present.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesRaster

''' <summary>
''' The GUID constants below fix this command's COM identity, and registration uses the class GUID
''' to file it among the ArcMap commands.
''' </summary>
<ComClass(GridIntersectCommand.ClassId, GridIntersectCommand.InterfaceId, GridIntersectCommand.EventsId), ProgId("PatchGrid.GridIntersectCommand")> _
Public NotInheritable Class GridIntersectCommand
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "1d308a11-dbf6-436f-8d6c-348da83e854c"
    Public Const InterfaceId As String = "e0d12fcf-2e6c-408b-81e6-7380a274943a"
    Public Const EventsId As String = "41dc087f-3255-4901-ad72-3c945a1a686b"
#End Region

#Region "COM Registration Function(s)"
    <ComVisible(False), ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComVisible(False), ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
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

    Private m_application As ESRI.ArcGIS.Framework.IApplication

#End Region

    ''' <summary>
    ''' The document's current focus map is fetched on each access, so the layer lists always
    ''' reflect the map being viewed.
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
        Me.m_category = "" 'localizable text
        Me.m_caption = "Intersect (Combine) Grids" 'localizable text
        Me.m_message = "" 'localizable text
        Me.m_toolTip = "" 'localizable text
        Me.m_name = "patchGrid_GridIntersect"
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub
        'Get the IApplication interface (root object) from Hook.
        m_application = hook
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub
    ''' <summary>
    ''' This check looks only at the layers and not at the hook type recorded in OnCreate.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim pEnumLayer As IEnumLayer
            pEnumLayer = Me.Map.Layers(Nothing, True)
            If Map.LayerCount > 1 Then
                Dim pLayer As ILayer
                Dim nGrids As Short
                nGrids = 0
                pLayer = pEnumLayer.Next()
                While Not pLayer Is Nothing
                    If TypeOf pLayer Is IRasterLayer Then
                        nGrids = nGrids + 1
                    End If
                    ' Scanning stops at the second raster found, because two rasters are all the
                    ' command needs.
                    If nGrids > 1 Then
                        Exit While
                    End If
                    pLayer = pEnumLayer.Next()
                End While
                Return nGrids > 1
            Else
                Return False
            End If
        End Get
    End Property
    Public Overrides Sub OnClick()
        ' Without a Spatial Analyst license the command stops before any dialog is shown.
        If Not CommonGridProcesses.CheckSpatialAnalystLicense() Then Exit Sub

        If Me.Map.LayerCount = 0 Then
            MsgBox("There are no layers loaded.  Cannot continue.")
            Exit Sub
        End If

        If m_application Is Nothing Then
            MsgBox("Error with ArcMap hook", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Cannot Continue")
            Exit Sub
        End If

        Dim pEnumLayer As IEnumLayer
        pEnumLayer = Me.Map.Layers(Nothing, True)
        pEnumLayer.Reset()
        Dim nGrids As Short
        nGrids = 0
        Dim pLayer As ILayer
        pLayer = pEnumLayer.Next
        Dim grids() As String
        While Not pLayer Is Nothing
            If TypeOf pLayer Is IRasterLayer Then
                ' Each raster name is appended at index nGrids, so the list keeps map order.
                ReDim Preserve grids(nGrids)
                grids(nGrids) = pLayer.Name
                nGrids = nGrids + 1
            End If
            pLayer = pEnumLayer.Next
        End While

        Dim InputData As String
        InputData = CustomInputModule.ListInput(vbCrLf & "Pick first grid", grids, "Grid to Combine")

        If InputData = "" Then Exit Sub
        Dim theChosen As String = InputData
        Dim theOther As String
        Dim ChoseGrid1 As Short
        Dim gridsOther() As String

        ChoseGrid1 = 0
        ' gridsOther has one slot fewer than grids, and each name after the chosen one shifts down
        ' by one. For example, {A,B,C} with B chosen gives {A,C}, because C goes to index 2-1=1.
        ReDim gridsOther(UBound(grids) - 1)
        Dim i As Short
        For i = 0 To UBound(grids)
            If grids(i) <> theChosen Then
                gridsOther(i - ChoseGrid1) = grids(i)
            Else
                ChoseGrid1 = 1
            End If
        Next

        InputData = CustomInputModule.ListInput(vbCrLf & "Pick second grid", gridsOther, "Grid to Combine")

        If InputData = "" Then Exit Sub
        theOther = InputData


        Dim sFileName As String
        sFileName = CustomInputModule.GetSaveLocation()
        If sFileName = "" Then Exit Sub

        Dim pLocalOp As ILocalOp
        pLocalOp = New RasterLocalOp

        Dim pInGrid1Dataset As IRasterDataset
        Dim pInGrid2Dataset As IRasterDataset
        Dim pInGrid1Layer As IRasterLayer
        Dim pInGrid2Layer As IRasterLayer


        pInGrid1Layer = CommonGridProcesses.FindLayerByName(Me.Map, theChosen)
        pInGrid2Layer = CommonGridProcesses.FindLayerByName(Me.Map, theOther)

        ' Both datasets are opened from the layers' file paths, so only file-based rasters can be
        ' combined.
        pInGrid1Dataset = CommonGridProcesses.OpenRasterDataset(pInGrid1Layer.FilePath)
        pInGrid2Dataset = CommonGridProcesses.OpenRasterDataset(pInGrid2Layer.FilePath)

        Dim pTmpBandCol As IRasterBandCollection
        pTmpBandCol = New Raster

        ' The first grid becomes band one and the second becomes band two; Combine treats each
        ' band as a separate input.
        pTmpBandCol.AppendBands(pInGrid1Dataset)
        pTmpBandCol.AppendBands(pInGrid2Dataset)

        Dim pOutRaster As IRaster
        pOutRaster = pLocalOp.Combine(pTmpBandCol)
        Dim outDir As String
        Dim outName As String

        ' The path is split at its last separator, so "D:\work\comb1" gives the folder "D:\work"
        ' and the name "comb1".
        outDir = Microsoft.VisualBasic.Left(sFileName, InStrRev(sFileName, IO.Path.DirectorySeparatorChar) - 1)
        outName = Microsoft.VisualBasic.Mid(sFileName, InStrRev(sFileName, IO.Path.DirectorySeparatorChar) + 1)
        CommonGridProcesses.MakePermanentRaster(pOutRaster, outDir, outName)

        Dim pTmpRLayer As IRasterLayer

        pTmpRLayer = Nothing
        pTmpRLayer = New RasterLayer
        ' The saved raster is reopened from disk so the new layer refers to the permanent copy.
        pTmpRLayer.CreateFromDataset(CommonGridProcesses.OpenRasterDataset(outDir, outName))

        Me.Map.AddLayer(pTmpRLayer)

        pOutRaster = Nothing
        Exit Sub

    End Sub
End Class
