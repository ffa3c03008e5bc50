' Shared helpers for ArcMap tools that work on rasters. They read the focus map and its selected
' layer, enable the Spatial Analyst extension, and copy analysis-environment settings. They also
' open, save and attach raster datasets and tables, list field names, and walk WinForms control
' trees. Most raster helpers take the first band of an IRasterBandCollection to reach the
' underlying IRasterDataset or attribute table. SetRasterWorkspace is the one place that resolves
' a folder path to a raster workspace, and both OpenRasterDataset overloads and
' MakePermanentRaster depend on it. Many helpers report failure with a MsgBox and return Nothing
' or False instead of throwing.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports System.Windows.Forms
Imports System.Convert
Imports ESRI.ArcGIS.SpatialAnalystUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.IO
Module CommonGridProcesses


    Public ReadOnly Property sampleDataLocation() As String
        Get
            ' The folder is built under the user's roaming application-data folder, giving a path
            ' ending in PatchAnalyst\SampleData; nothing here creates it or checks that it exists.
            Dim location As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            location = Path.Combine(location, "PatchAnalyst")
            Return Path.Combine(location, "SampleData")
        End Get
    End Property

    Public Sub CheckAndSetMapUnits(ByVal TargetApplication As IApplication)
        Dim pDoc As IMxDocument
        Dim pMap As IMap
        pDoc = TargetApplication.Document
        pMap = pDoc.FocusMap
        ' Only an unknown unit is overwritten; a map that already has units keeps both its map and
        ' distance units.
        If pMap.MapUnits = esriUnits.esriUnknownUnits Then
            MessageBox.Show("Map Units are unknown." & vbCrLf & "Setting map units to metres." & vbCrLf & "Setting distance units to kilometres.", _
            "Setting Map Units", MessageBoxButtons.OK, MessageBoxIcon.Information)
            pMap.MapUnits = esriUnits.esriMeters
            pMap.DistanceUnits = esriUnits.esriKilometers
        End If
    End Sub

    Public Function IsRasterLayerSelected(ByRef TargetApp As IApplication) As Boolean
        Dim pMxDoc As IBasicDocument
        pMxDoc = TargetApp.Document
        Dim pDoc2 As IMxDocument
        Dim pMap As IMap
        pDoc2 = TargetApp.Document
        pMap = pDoc2.FocusMap
        ' The result stays False when the map has no layers or nothing is selected.
        IsRasterLayerSelected = False
        'If there is no Map Loaded, Exit... 
        If pMap.LayerCount <= 0 Then Exit Function

        If Not pMxDoc.SelectedLayer Is Nothing Then
            ' The null check is made on SelectedLayer, but the type test is made on SelectedItem.
            If TypeOf pMxDoc.SelectedItem Is IRasterLayer Then
                IsRasterLayerSelected = True
            Else
                IsRasterLayerSelected = False
            End If
        End If
    End Function
    Public Sub SetRasterEnv(ByRef RasterIn As IRaster)
        Dim pEnvDouble As Double, pEnvEnvelope As IEnvelope
        Dim pEnv As IRasterAnalysisEnvironment
        ' A fresh RasterAnalysis object receives the raster as cell-size, mask and extent source;
        ' the values read back into pEnvDouble and pEnvEnvelope are local and are not returned.
        pEnv = New ESRI.ArcGIS.GeoAnalyst.RasterAnalysis
        pEnv.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, RasterIn)
        pEnv.GetCellSize(esriRasterEnvSettingEnum.esriRasterEnvMaxOf, pEnvDouble)
        pEnv.Mask = RasterIn
        pEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, RasterIn)
        pEnv.GetExtent(esriRasterEnvSettingEnum.esriRasterEnvMaxOf, pEnvEnvelope)
    End Sub
    Public Function GetSpatialAnalystSettings(ByRef pApp As IApplication) As IRasterAnalysisEnvironment
        Dim pEnv As IRasterAnalysisEnvironment
        Dim pSettings As RasterSettings
        ' The RasterSettings object is returned through its IRasterAnalysisEnvironment interface;
        ' pApp is not read.
        pSettings = New RasterSettings
        pEnv = pSettings
        Return pEnv

    End Function
    Public Function CheckSpatialAnalystLicense() As Boolean
        Dim pExtensionMgr As IExtensionManager
        Dim pExtensionMgrAdmin As IExtensionManagerAdmin
        Dim UID As String
        Dim pUID As IUID
        Dim pExtension As IExtension
        Dim pExtensionConfig As IExtensionConfig

        Try

            'Get the Extension Manager Administrator and get the Extension's UID
            pExtensionMgr = New ExtensionManagerClass
            pExtensionMgrAdmin = pExtensionMgr
            ' The extension is addressed by its ProgID string, registered with the manager, looked
            ' up again and switched to Enabled; any failure along the way lands in the Catch and
            ' yields False.
            UID = "esriGeoAnalyst.SAExtension.1"
            pUID = New UIDClass
            pUID.Value = UID

            'Add the Extension to the Extension Manager... 
            pExtensionMgrAdmin.AddExtension(pUID, Nothing)

            'Get a reference to the Extension and Specify that you wish it to be enabled...
            pExtension = pExtensionMgr.FindExtension(pUID)
            pExtensionConfig = pExtension
            pExtensionConfig.State = esriExtensionState.esriESEnabled
            CheckSpatialAnalystLicense = True
        Catch ex As Exception
            MsgBox("Check Spatial Analyst License Error:" & vbCrLf & ex.Message)
            CheckSpatialAnalystLicense = False
        End Try
    End Function
    Public Function GetFields(ByRef lyrSource As ILayer) As String()

        Dim vfields() As String
        Dim i As Short
        If lyrSource Is Nothing Then
            MsgBox("Layer not provided. Cannot get a list of fields.", MsgBoxStyle.Critical, "Layer Not Found")
            Return Nothing
        End If


        Dim pTbldef As ITableFields
        ' The layer is cast to ITableFields, so a layer that does not implement it throws here
        ' rather than returning Nothing.
        pTbldef = lyrSource
        If pTbldef.FieldCount = 0 Then
            MsgBox(lyrSource.Name & " has no fields in it")
            Return Nothing
        End If
        ReDim vfields(0 To pTbldef.FieldCount - 1)
        For i = 0 To pTbldef.FieldCount - 1
            vfields(i) = pTbldef.Field(i).Name
        Next
        GetFields = Nothing
        ' The names are copied into a result array of the same length; for three fields the result
        ' has indexes 0 to 2.
        ReDim GetFields(vfields.GetUpperBound(0))
        Array.Copy(vfields, GetFields, vfields.Length)
    End Function
    Public Function GetRasterDSfromGeoDS(ByRef gdsIN As IGeoDataset) As IRasterDataset
        Dim rbc As IRasterBandCollection
        Dim r As IRasterBand
        rbc = gdsIN
        ' Only band 0 is used to reach the raster dataset, so every band of a multi-band raster
        ' maps to the same dataset.
        r = rbc.Item(0)
        Dim rds As IRasterDataset
        rds = r.RasterDataset
        GetRasterDSfromGeoDS = rds
    End Function
    Public Function MakePermanentRaster(ByRef pRaster As IRaster, ByRef sOutputPath As String, ByRef sOutputName As String) As Boolean
        Dim iFound As Short, sFileExt As String, sRasterExtension As String, pWS As IWorkspace
        Dim pRasterBand As IRasterBand, pRasterBC As IRasterBandCollection, pRasterDS As IRasterDataset
        Dim pTempDataset As ITemporaryDataset
        Try
            If sOutputPath = "" Or sOutputName = "" Then
                MakePermanentRaster = False
                Exit Function
            End If

            ' A leftover .aux file with the output name is removed only when no directory of that
            ' name exists in the output folder.
            If Not Directory.Exists(sOutputPath & IO.Path.DirectorySeparatorChar & sOutputName) Then
                If File.Exists(sOutputPath & IO.Path.DirectorySeparatorChar & sOutputName & ".aux") = True Then
                    File.Delete(sOutputPath & IO.Path.DirectorySeparatorChar & sOutputName & ".aux")
                End If
            End If

            'iFound tells what the . is located in the string.
            iFound = InStr(sOutputName, ".")
            If iFound > 0 Then
                sFileExt = Mid(sOutputName, iFound + 1)
            Else
                sFileExt = ""
            End If

            Select Case sFileExt
                Case ""
                    sRasterExtension = "GRID"
                Case "tif"
                    sRasterExtension = "TIFF"
                Case "img"
                    sRasterExtension = "IMAGINE Image"
                Case Else
                    MsgBox("Make Permanent Raster: Unsupported file extension")
                    MakePermanentRaster = False
                    Exit Function
            End Select

            ' The output folder is opened, or created as a workspace, before any copy, so an
            ' unusable path surfaces as an exception below.
            pWS = SetRasterWorkspace(sOutputPath)

            'convert iraster to iRasterDataset
            pRasterBC = pRaster
            pRasterBand = pRasterBC.Item(0)
            pRasterDS = pRasterBand.RasterDataset

            ' GRID output copies the dataset under the new name and returns False if it cannot be
            ' copied; TIFF and IMAGINE output turns the temporary dataset into a permanent one in
            ' the given format.
            If sRasterExtension = "GRID" Then
                If pRasterDS.CanCopy = False Then
                    MakePermanentRaster = False
                    Exit Function
                End If
                pRasterDS.Copy(sOutputName, pWS)
            Else
                pTempDataset = pRasterDS
                pTempDataset.MakePermanentAs(sOutputName, pWS, sRasterExtension)
            End If
            MakePermanentRaster = True

        Catch ex As Exception
            MsgBox("Make Permanent Raster:" & ex.Message)
            MakePermanentRaster = False
        End Try
    End Function
    Public Function SetRasterWorkspace(ByRef sPath As String) As IWorkspace
        Try
            'Create a set output workspace as a raster workspace
            'This function can also add an arcinfo coverage. 
            SetRasterWorkspace = Nothing
            Dim pWSF As IWorkspaceFactory
            pWSF = New RasterWorkspaceFactoryClass
            ' An existing raster workspace is opened directly and nothing is created.
            If pWSF.IsWorkspace(sPath) = True Then
                SetRasterWorkspace = pWSF.OpenFromFile(sPath, 0)
                Exit Function
            End If
            'If the workspace doesn't exist then....
            'Open a info workspaceFactory and create the workspace. Delete whatever if find there.
            Dim sPathOnly As String
            Dim sWorkspaceName As String
            ' The path is split at its last separator, so "C:\data\ws" gives the parent "C:\data"
            ' and the workspace name "ws". A path with no separator makes Left$ receive -1, which
            ' throws and returns Nothing through the Catch.
            sPathOnly = Left$(sPath, InStrRev(sPath, IO.Path.DirectorySeparatorChar) - 1)
            sWorkspaceName = Mid$(sPath, InStrRev(sPath, IO.Path.DirectorySeparatorChar) + 1)
            pWSF = New ArcInfoWorkspaceFactoryClass
            pWSF.Create(sPathOnly, sWorkspaceName, Nothing, 0)
            'Now.... Go get the workspace....
            pWSF = New RasterWorkspaceFactoryClass
            SetRasterWorkspace = pWSF.OpenFromFile(sPath, 0)
        Catch ex As Exception
            SetRasterWorkspace = Nothing
        End Try
    End Function
    Public Function OpenRasterDataset(ByRef sOutputPath As String, ByRef sOutputName As String) As IRasterDataset
        Try
            If sOutputPath = "" Or sOutputName = "" Then
                OpenRasterDataset = Nothing
                Exit Function
            End If
            ' If the workspace cannot be resolved, pWS is Nothing and the call on pRasterWS
            ' throws, which the Catch turns into a message and Nothing.
            Dim pWS As IWorkspace = SetRasterWorkspace(sOutputPath)
            Dim pRasterWS As IRasterWorkspace = pWS
            OpenRasterDataset = pRasterWS.OpenRasterDataset(sOutputName)
        Catch ex As Exception
            MsgBox("Open Raster Dataset Error:" + ex.Message)
            OpenRasterDataset = Nothing
        End Try

    End Function
    Public Function OpenRasterDataset(ByVal rasterFilename As String) As IRasterDataset
        Try
            If rasterFilename = "" Then
                OpenRasterDataset = Nothing
                Exit Function
            End If
            ' The full file name is split at its last separator into folder and dataset name. A
            ' name with no separator gives LastIndexOf -1, so Substring throws and the Catch
            ' returns Nothing.
            Dim sOutputPath As String = rasterFilename.Substring(0, rasterFilename.LastIndexOf(IO.Path.DirectorySeparatorChar))
            Dim sOutputName As String = rasterFilename.Substring(rasterFilename.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)

            Dim pWS As IWorkspace = SetRasterWorkspace(sOutputPath)
            Dim pRasterWS As IRasterWorkspace = pWS
            OpenRasterDataset = pRasterWS.OpenRasterDataset(sOutputName)
        Catch ex As Exception
            MsgBox("Open Raster Dataset Error:" + ex.Message)
            OpenRasterDataset = Nothing
        End Try
    End Function
    Public Function FindLayerByName(ByRef Map As IMap, ByRef strLayerName As String) As ILayer
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        ' Passing Nothing as the type filter and True for recursion walks every layer, including
        ' those nested in group layers. The first layer whose name matches exactly, with case, is
        ' returned; if none matches the result is Nothing.
        pEnumLayer = Map.Layers(Nothing, True)
        pLayer = pEnumLayer.Next
        Do Until pLayer Is Nothing
            If pLayer.Name = strLayerName Then
                Return pLayer
            End If
            pLayer = pEnumLayer.Next
        Loop
        Return Nothing
    End Function
    Public Sub SetSpatialAnalysisSettings(ByRef pEnv1 As IRasterAnalysisEnvironment, ByRef pEnv2 As IRasterAnalysisEnvironment)
        '        Action: pEnv2 is set of spatial analysis prior to function execution. Now pEnv1 will be set post function execution. 
        '               pEnvironment method consits of 2 parts, 1st part is the object - Interface
        '               2nd part is the property - this is what you want setting or testing, i.e. do you want the cellsize, the Extent, the Mask....
        Dim dCellSize As Double, pEnvelope As IEnvelope
        Try
            ' Settings flow from pEnv2 into pEnv1. A Nothing source leaves pEnv1 unchanged, and a
            ' mask or spatial reference is only copied when the source has one.
            If Not pEnv2 Is Nothing Then
                'set workspace
                pEnv1.OutWorkspace = pEnv2.OutWorkspace
                'set SpatialReference
                If Not pEnv2.OutSpatialReference Is Nothing Then
                    pEnv1.OutSpatialReference = pEnv2.OutSpatialReference
                End If
                'set Default output grid prefix
                pEnv1.DefaultOutputRasterPrefix = pEnv2.DefaultOutputRasterPrefix
                'set Default output vector prefix
                pEnv1.DefaultOutputVectorPrefix = pEnv2.DefaultOutputVectorPrefix

                'set Mask
                If Not pEnv2.Mask Is Nothing Then
                    pEnv1.Mask = pEnv2.Mask
                End If
                'set cellsize, just manual from RasterAnalyis Settings
                pEnv2.GetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, dCellSize)
                If dCellSize <> 0 Then
                    pEnv1.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, dCellSize)
                End If
                'set Extent, just manual from RasterAnalyis Settings
                pEnv2.GetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pEnvelope)
                If Not pEnvelope Is Nothing Then
                    pEnv1.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pEnvelope)
                End If

                'set Raster Types ie img,bil or grids only?.
                pEnv1.VerifyType = pEnv2.VerifyType

            End If
        Catch ex As Exception
            MsgBox("Set Spatial Analysis Settings Error: " & ex.Message)
        End Try
    End Sub
    Public Function IsUsableIntegerGrid(ByRef LayerIn As ILayer) As Boolean
        Dim MyField As IField
        Dim MyTable As ITable
        Dim FieldIndex As Short
        IsUsableIntegerGrid = False
        ' A non-raster layer, or a raster without an attribute table, returns False.
        If TypeOf LayerIn Is IRasterLayer Then
            Dim rLayer As IRasterLayer = LayerIn
            MyTable = GetRasterTable(rLayer.Raster)
            If Not MyTable Is Nothing Then     'can do some useful work...
                ' The field lookup tries "value", then "Value", then "VALUE"; only Integer and
                ' SmallInteger value fields count as usable.
                FieldIndex = MyTable.FindField("value")
                If FieldIndex = -1 Then         'lower case value not found try captial Value
                    FieldIndex = MyTable.FindField("Value")
                    If FieldIndex = -1 Then         'captial Value not found try VALUE
                        FieldIndex = MyTable.FindField("VALUE")
                    End If
                End If
                MyField = MyTable.Fields.Field(FieldIndex)
                If MyField.Type = esriFieldType.esriFieldTypeInteger Then
                    IsUsableIntegerGrid = True
                ElseIf MyField.Type = esriFieldType.esriFieldTypeSmallInteger Then
                    IsUsableIntegerGrid = True
                End If
            End If
        End If
    End Function
    Public Function GetRasterTable(ByRef gdsIN As IGeoDataset) As ITable
        Dim rbc As IRasterBandCollection
        Dim r As IRasterBand
        Dim HasTable As Boolean

        rbc = gdsIN
        r = rbc.Item(0)
        ' HasTable fills its ByRef argument, and only band 0 is checked for an attribute table.
        r.HasTable(HasTable)
        If HasTable Then
            GetRasterTable = r.AttributeTable
        Else
            GetRasterTable = Nothing
        End If
    End Function

    ''' <summary>
    ''' The walk is depth-first and starts with the given control itself. Children of Panel and
    ''' GroupBox are expanded recursively, and each container appears before its own children. Other
    ''' container types are added without their children.
    ''' </summary>
    Public Function GetListOfControls(ByVal startingPoint As Control) As List(Of Control)
        Dim allControls As New List(Of Control)
        allControls.Add(startingPoint)
        For Each cont As Control In startingPoint.Controls
            If TypeOf (cont) Is Panel Or TypeOf (cont) Is GroupBox Then
                Dim subList As List(Of Control) = GetListOfControls(cont)
                For j As Long = 0 To subList.Count - 1
                    allControls.Add(subList.Item(j))
                Next
            Else
                allControls.Add(cont)
            End If
        Next
        Return allControls
    End Function

    Public Sub PopulateFieldListBox(ByRef lyrSource As ILayer, ByRef cboTarget As ComboBox)
        Dim i As Short
        Dim pTbldef As ITableFields
        Dim layerName As Object
        If lyrSource Is Nothing Then
            MsgBox("PopulateFieldListBox cannot find layer '" & layerName & "'", MsgBoxStyle.Critical, "Layer Not Found")
            Exit Sub
        End If
        pTbldef = lyrSource
        ' Existing combo items are cleared only when the layer has fields. Fields named OBJECTID,
        ' FID or SHAPE, in any case, are skipped.
        If pTbldef.FieldCount > 0 Then
            cboTarget.Items.Clear()
            For i = 0 To pTbldef.FieldCount - 1
                'only choose fields that are useful. Do not include OBJECTID
                If UCase(pTbldef.Field(i).Name) <> "OBJECTID" And UCase(pTbldef.Field(i).Name) <> "FID" And UCase(pTbldef.Field(i).Name) <> "SHAPE" Then
                    cboTarget.Items.Add(pTbldef.Field(i).Name)
                End If
            Next
        Else
            MsgBox(lyrSource.Name & " has no fields in it")
        End If
    End Sub

    Public Function GetCode(ByVal ErrorStr As String) As String
        ' A string beginning with "0x" is read as hex, so "0x1F" gives 31 and is returned as "31".
        ' Otherwise the text from the first "0x" to the end is parsed. Parse failures there are
        ' swallowed, and a string with no "0x" falls through, so the function returns Nothing.
        If ErrorStr.Substring(0, 2) = "0x" Then
            Return Convert.ToInt32(ErrorStr.Substring(2), 16)
        ElseIf ErrorStr.Contains("0x") Then
            Dim hexCode As String = ErrorStr.Substring(ErrorStr.IndexOf("0x"))
            Try
                Return Convert.ToInt32(hexCode.Substring(2), 16)
            Catch ex As Exception

            End Try
        End If
    End Function

    Public Sub Release(ByRef target As Object)
        If Not (target Is Nothing) Then
            ' ReleaseComObject is called only for COM wrappers, and because target is ByRef the
            ' caller's variable is set to Nothing in every non-null case.
            If System.Runtime.InteropServices.Marshal.IsComObject(target) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(target)
            target = Nothing
        End If
    End Sub

    Public Sub Add_Table_TOC(ByVal arcMapHook As IApplication, ByRef pTable As ITable, Optional ByVal displayTheTable As Boolean = True)
        Try
            Dim pMxDoc As IMxDocument = CType(arcMapHook.Document, IMxDocument)
            Dim pMap As IMap = pMxDoc.FocusMap
            ' The table is wrapped in a standalone table and added to the focus map; the optional
            ' table window shows all rows and highlights selections, and UpdateContents refreshes
            ' the ToC either way.
            Dim pStandaloneTable As IStandaloneTable = New StandaloneTableClass
            pStandaloneTable.Table = pTable
            Dim pTableCollection As IStandaloneTableCollection = pMap
            pTableCollection.AddStandaloneTable(pStandaloneTable)
            If displayTheTable Then
                Dim pTableWindow As ITableWindow2 = New TableWindowClass
                With pTableWindow
                    .StandaloneTable = pStandaloneTable
                    .ShowSelected = False
                    .TableSelectionAction = esriTableSelectionActions.esriTableSelectionActionHighlight
                    .ShowAliasNamesInColumnHeadings = True
                    .Application = arcMapHook
                    .Show(displayTheTable)
                End With
            End If
            pMxDoc.UpdateContents()
        Catch
            MsgBox("Error encounter trying to add table to ToC")
        End Try

    End Sub
    ''' <summary>
    ''' Add the table found at the specified location in the file system to the ToC 
    ''' and by default pop-up the table to the user.
    ''' </summary>
    Public Sub Add_Table_TOC(ByVal arcMapHook As IApplication, ByRef tableFileName As String, Optional ByVal displayTheTable As Boolean = True)
        ' The shapefile workspace factory opens the containing folder, and the file name,
        ' extension included, is passed as the table name before delegating to the ITable
        ' overload.
        Dim wsf As IWorkspaceFactory = New ShapefileWorkspaceFactoryClass
        Dim featureWorkspace As IFeatureWorkspace = CType(wsf.OpenFromFile(System.IO.Path.GetDirectoryName(tableFileName), 0), IFeatureWorkspace)
        Dim pTable As ITable = featureWorkspace.OpenTable(System.IO.Path.GetFileName(tableFileName))
        Add_Table_TOC(arcMapHook, pTable, displayTheTable)
    End Sub


End Module
