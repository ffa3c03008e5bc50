Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Shared helpers for the add-in's commands, covering map units, layer fields, area and perimeter
''' fields, output file names and attribute tables.
''' </summary>
Module CommonProcesses

    Public Const g_blnLayersOn As Boolean = True

    ''' <summary>
    ''' Returns the location of the sample data used by the Tutorial found 
    ''' at %AppData%\PatchAnalyst\SampleData.
    ''' This can be programmatically changed to point to the location of the
    ''' installed files in a custom setup project.
    ''' </summary>
    Public ReadOnly Property sampleDataLocation() As String
        Get
            Dim path As String

            ' This path is only built here; the folder is neither created nor checked, so callers
            ' must cope with it being absent.
            path = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            path = System.IO.Path.Combine(path, "PatchAnalyst")
            path = System.IO.Path.Combine(path, "SampleData")
            Return path
        End Get
    End Property

    ''' <summary>
    ''' Returns the name of the ini file used to configure PatchAnalyst. Under Windows 7, the default location is:
    ''' C:\Users\{user name}\AppData\Roaming\PatchAnalyst folder.
    ''' If the file does not exist, it will be created. If the parent folder does not exist
    ''' it will be created. See <see cref="Microsoft.Win32.registry">Registry Settings</see>
    ''' for more of a background on this approach to storing config data.
    ''' </summary>
    ''' <returns>Location of the ini file.</returns>
    Public ReadOnly Property iniFileName() As String
        Get

            Dim path As String

            path = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            path = System.IO.Path.Combine(path, "PatchAnalyst")
            path = System.IO.Path.Combine(path, "PatchAnalyst.ini")

            ' Reading this property has a side effect: the first read creates the folders and a
            ' starter ini file, so later reads only return the path.
            If System.IO.File.Exists(path) = False Then
                If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(path)) = False Then
                    If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(path))) = False Then
                        ' This is the roaming application data folder itself, which is created
                        ' here if it is missing.
                        System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(path)))
                    End If
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path))
                End If

                Dim file As StreamWriter = System.IO.File.CreateText(path)
                ' The starter file holds a [PatchBatch] section with an empty Location key, so
                ' readers of that key get an empty value rather than a missing section.
                file.WriteLine("[PatchBatch]")
                file.WriteLine("Location=")
                file.Flush()
                file.Close()
            End If

            Return path
        End Get
    End Property

    Public Sub CheckAndSetMapUnits(ByVal TargetApplication As IApplication)
        Dim mapDoc As IMxDocument
        Dim map As IMap

        mapDoc = TargetApplication.Document
        map = mapDoc.FocusMap
        'Set the map's display units to metres if they are unknown
        If map.MapUnits = esriUnits.esriUnknownUnits Then
            MessageBox.Show("Map Units are unknown." & vbCrLf & "Setting map units to metres." & vbCrLf & _
                    "Setting distance units to kilometres.", "Setting Map Units", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            map.MapUnits = esriUnits.esriMeters
            map.DistanceUnits = esriUnits.esriKilometers
        End If
    End Sub

    Public Function getCursor(ByRef TargetLayer As ILayer, Optional ByRef strQueryString As String = "") As IFeatureCursor
        Dim lyrFLayer As IFeatureLayer
        Dim lyrFClass As IFeatureClass
        Dim lyrSelection As IFeatureSelection
        Dim lyrCurrentSelection As ISelectionSet
        Dim queryFilter As IQueryFilter
        Dim lyrFCursor As IFeatureCursor
        '
        lyrFLayer = TargetLayer
        '
        'Stow the current selection of the targeted layer...
        lyrFClass = lyrFLayer.FeatureClass
        '
        'Set a temporary selection...
        lyrSelection = TargetLayer
        ' When the layer has a selection, the search is limited to the selected features and any
        ' query string only narrows that set further.
        lyrCurrentSelection = lyrSelection.SelectionSet
        If lyrCurrentSelection.Count > 0 Then
            If strQueryString = "" Then
                lyrCurrentSelection.Search(Nothing, False, lyrFCursor)
            Else
                queryFilter = New QueryFilter
                queryFilter.WhereClause = strQueryString
                Try
                    ' A where clause the data source rejects makes this function return Nothing
                    ' instead of throwing, so callers must test the result.
                    lyrCurrentSelection.Search(queryFilter, False, lyrFCursor)
                Catch err As System.Exception
                    Return Nothing
                End Try
            End If
        Else
            If strQueryString = "" Then
                ' Without a selection, the whole feature class is searched.
                lyrFCursor = lyrFClass.Search(Nothing, False)
            Else
                queryFilter = New QueryFilter
                queryFilter.WhereClause = strQueryString
                Try
                    lyrFCursor = lyrFClass.Search(queryFilter, False)
                Catch err As System.Exception
                    Return Nothing
                End Try
            End If
        End If
        getCursor = lyrFCursor
    End Function

    Public Sub PopulateFieldListBox(ByRef lyrSource As ILayer, ByRef cboTarget As System.Windows.Forms.ComboBox)
        Dim intIndex As Short
        Dim lyrFields As ITableFields
        Dim strLayerName
        '
        If lyrSource Is Nothing Then
            MsgBox("PopulateFieldListBox cannot find layer '" & strLayerName & "'", MsgBoxStyle.Critical, "Layer Not Found")
            Exit Sub
        End If
        '
        lyrFields = lyrSource
        ' The combo box is cleared only when the layer has fields; otherwise its old items stay
        ' and a message is shown.
        If lyrFields.FieldCount > 0 Then
            cboTarget.Items.Clear()
            For intIndex = 0 To lyrFields.FieldCount - 1
                ' FID and SHAPE are left out whatever their case, and the remaining names are
                ' added in upper case.
                If Not (UCase(lyrFields.Field(intIndex).Name) = "FID") And _
                   Not (UCase(lyrFields.Field(intIndex).Name) = "SHAPE") Then
                    cboTarget.Items.Add(lyrFields.Field(intIndex).Name.ToUpper)
                End If
            Next
        Else
            MsgBox(lyrSource.Name & " has no fields in it")
        End If
    End Sub

    Public Function FindLayerByName(ByRef Map As IMap, ByRef strLayerName As String) As ILayer
        Dim enumLayer As IEnumLayer
        Dim aLayer As ILayer

        ' Passing True enumerates layers nested inside group layers too, and the first layer whose
        ' name matches is returned.
        enumLayer = Map.Layers(Nothing, True)
        aLayer = enumLayer.Next
        Do Until aLayer Is Nothing
            If aLayer.Name = strLayerName Then
                Return aLayer
            End If
            aLayer = enumLayer.Next
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds area and perimeter fields to the target layer and populates it with
    ''' the polygon geometry's area and perimeter.
    ''' </summary>
    ''' <param name="TargetLayer"></param>
    ''' <remarks>
    ''' AddFields adds area and perimeter fields to a layer and populates it with values
    ''' </remarks>
    Public Sub AddAreaAndPerimFields(ByRef TargetLayer As ILayer, ByRef RunQuietly As Boolean)
        Dim intAreaField As Short
        Dim intPerimField As Short
        Dim FeatPol As IArea
        Dim FeatCurve As ICurve
        Dim blnAreaField As Boolean
        Dim blnPerimField As Boolean
        Dim pFCursor As IFeatureCursor
        '
        Dim lyrFLayer As IFeatureLayer
        Dim lyrDataSet As IDataset
        Dim lyrFClass As IFeatureClass
        Dim lyrWorkspace As IWorkspace
        '
        Dim fldArea As IField
        Dim fldEdit As IFieldEdit
        Dim lyrFeat As IFeature
        '
        If TargetLayer Is Nothing Then
            MsgBox("Requested layer cannot be found.  Cannot add Area and Perimeter fields", MsgBoxStyle.Information, "Invalid Layer Selection")
            Exit Sub
        End If

        'If the layer is a shapefile, check if read only
        If TypeOf TargetLayer Is FeatureLayer Then
            Dim featureLayer As IFeatureLayer = TargetLayer
            lyrDataSet = featureLayer.FeatureClass
            lyrWorkspace = lyrDataSet.Workspace
            If FileIsReadonly(lyrWorkspace.PathName & "\" & lyrDataSet.Name & ".dbf") = True Then
                MsgBox("Cannot add area and perimeter to " & lyrDataSet.Name & "." & vbCrLf & _
                                "File is Read-Only.", MsgBoxStyle.OkOnly, "File Access Error")
                Exit Sub
            End If
        End If

        '
        lyrFLayer = TargetLayer
        '
        lyrFClass = lyrFLayer.FeatureClass

        ' FindField returns -1 when a field is absent, and the branches below rely on that.
        intAreaField = lyrFClass.FindField("Area")
        intPerimField = lyrFClass.FindField("Perimeter")

        fldArea = New Field
        fldEdit = fldArea

        If intAreaField = -1 Then
            'When the field does not exist, there is no verify overwrite alert...
            With fldEdit
                .Name = "Area"
                .Type = esriFieldType.esriFieldTypeSingle
                .Precision = 20
                .Scale = 5
            End With

            lyrFClass.AddField(fldArea)
            ' The index is looked up again after AddField, because the new field's position is
            ' only known once it has been added.
            intAreaField = lyrFClass.FindField("Area")
            blnAreaField = True
        Else
            If RunQuietly = False Then
                ' The default button is No, so pressing Enter keeps the existing values.
                blnAreaField = (MsgBox("Overwrite existing Area field?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + _
                                  MsgBoxStyle.DefaultButton2, "Confirm Changes") = MsgBoxResult.Yes)
            Else
                ' In quiet mode, existing Area values are overwritten without asking.
                blnAreaField = True
            End If
        End If

        If intPerimField = -1 Then
            'When the field does not exist, there is no verify overwrite alert...
            ' A new field object: the one added as Area belongs to the class now.
            fldArea = New Field
            fldEdit = fldArea
            With fldEdit
                .Name = "Perimeter"
                .Type = esriFieldType.esriFieldTypeSingle
                .Precision = 20
                .Scale = 5
            End With

            lyrFClass.AddField(fldArea)
            intPerimField = lyrFClass.FindField("Perimeter")
            blnPerimField = True
        Else
            If RunQuietly = False Then
                blnPerimField = (MsgBox("Overwrite existing Perimeter field?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + _
                                  MsgBoxStyle.DefaultButton2, "Confirm Changes") = MsgBoxResult.Yes)
            Else

                blnPerimField = True
            End If
        End If

        'Open the cursor...
        pFCursor = lyrFClass.Update(Nothing, False)
        '
        'Populate the area and perimeter fields...
        lyrFeat = pFCursor.NextFeature
        Do While Not lyrFeat Is Nothing

            FeatPol = lyrFeat.Shape
            FeatCurve = lyrFeat.Shape
            If blnAreaField = True Then
                ' Area and length are in the units of the feature class's coordinate system.
                lyrFeat.Value(intAreaField) = FeatPol.Area
            End If
            If blnPerimField = True Then
                lyrFeat.Value(intPerimField) = FeatCurve.Length
            End If
            ' Each feature is written back through the update cursor before the next one is
            ' fetched.
            pFCursor.UpdateFeature(lyrFeat)
            lyrFeat = pFCursor.NextFeature
        Loop
        Release(pFCursor)
    End Sub


    Public Function FileInUse(ByVal filename As String) As Boolean
        If System.IO.File.Exists(filename) = True Then
            Try
                ' Opening the file for input fails while another process holds it locked, and that
                ' failure is reported as in use. A missing file counts as not in use.
                FileOpen(1, filename, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                FileClose(1)
                Return False
            Catch ex As System.Exception
                Return True
            End Try
        Else
            Return False
        End If
        Return True

    End Function

    Public Function FileIsReadonly(ByVal filename As String) As Boolean
        ' The result is True only when the file exists and has the read-only attribute set.
        If System.IO.File.Exists(filename) = True Then
            If (System.IO.File.GetAttributes(filename) And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                Return True
            End If
        Else
            Return False
        End If

    End Function

    Public Function IsLayerSelected(ByRef ArcMapHook As IApplication) As Boolean
        IsLayerSelected = False
        Dim pBasicDoc As IBasicDocument
        Dim pFLayer As IFeatureLayer
        Dim pLayer As ILayer
        Dim mxDoc As IMxDocument
        Dim map As IMap
        mxDoc = ArcMapHook.Document
        map = mxDoc.FocusMap
        ' The result is True only when the map has layers and the item selected in the table of
        ' contents is a feature layer.
        If map.LayerCount > 0 Then
            pBasicDoc = ArcMapHook.Document
            pLayer = pBasicDoc.SelectedLayer
            If pLayer Is Nothing Then
                IsLayerSelected = False
            Else
                If TypeOf pLayer Is IFeatureLayer Then
                    pFLayer = pBasicDoc.SelectedLayer
                End If
                If pFLayer Is Nothing Then
                    IsLayerSelected = False
                Else
                    IsLayerSelected = True
                End If
            End If

        Else
            IsLayerSelected = False
        End If
    End Function

    Public Function MakeFileName(ByRef strDirectory As String, ByRef strFilename As String, ByRef strExtension As String) As String
        Dim i As Short

        If System.IO.Directory.Exists(strDirectory) Then
            ' Numbering starts at 2. If Hex.shp and Hex2.shp both exist, the result is Hex3.shp.
            i = 2
            If System.IO.File.Exists(System.IO.Path.Combine(strDirectory, (strFilename & "." & strExtension))) Then
                While System.IO.File.Exists(System.IO.Path.Combine(strDirectory, (strFilename & CStr(i) & "." & strExtension)))
                    i = i + 1
                End While
                MakeFileName = System.IO.Path.Combine(strDirectory, (strFilename & CStr(i) & "." & strExtension))
            Else
                MakeFileName = System.IO.Path.Combine(strDirectory, (strFilename & "." & strExtension))
            End If
        Else
            ' A missing folder is raised as an exception rather than returned, so callers need a
            ' handler.
            Throw New Exception("Folder " & strDirectory & " does not exist.  Cannot build hexes")
        End If
    End Function

    '''<summary>Get a list of fields from a layer.</summary>
    Public Function GetFields(ByRef lyrSource As ILayer) As String()
        Dim intIndex As Short
        Dim lyrFields As ITableFields
        '
        Dim fields() As String

        If lyrSource Is Nothing Then
            MsgBox("Layer not provided. Cannot get a list of fields.", MsgBoxStyle.Critical, "Layer Not Found")
            Return Nothing
        End If
        '
        lyrFields = lyrSource
        If lyrFields.FieldCount = 0 Then
            MsgBox(lyrSource.Name & " has no fields in it")
            Return Nothing
        End If

        ' The array keeps the field order of the layer, and every field is included, FID and SHAPE
        ' among them.
        ReDim fields(lyrFields.FieldCount - 1)
        For intIndex = 0 To lyrFields.FieldCount - 1
            fields(intIndex) = lyrFields.Field(intIndex).Name
        Next intIndex

        Return fields
    End Function

    ''' <summary>
    ''' GetListOfControls recursively searches all the child controls of a control and
    ''' returns them in a list. This is useful to find controls contained within
    ''' a Panel or GroupBox.
    ''' </summary>
    ''' <param name="startingPoint">The parent control to start the search with.</param>
    ''' <returns>List of all child controls in parent control.</returns>
    Function GetListOfControls(ByVal startingPoint As Control) As List(Of Control)
        Dim listResult As New List(Of Control)
        ' The starting control is always the first item, and each container comes before its
        ' children.
        listResult.Add(startingPoint)
        Dim ctrl As Control
        For Each ctrl In startingPoint.Controls
            ' Only Panel and GroupBox are searched into; children of other container types are
            ' left out.
            If TypeOf ctrl Is Panel Or TypeOf ctrl Is GroupBox Then
                'Find child controls
                Dim listChildControls As List(Of Control) = GetListOfControls(ctrl)
                For intIndex As Long = 0 To listChildControls.Count - 1
                    listResult.Add(listChildControls(intIndex))
                Next
            Else
                listResult.Add(ctrl)
            End If
        Next
        Return listResult
    End Function

    Public Sub Release(ByRef target As Object)
        If Not target Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(target) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(target)
            ' Because target is ByRef, the caller's own variable is cleared once the COM object
            ' has been released.
            target = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Opens the attribute table of a feature layer, or refreshes it if it is already open.
    ''' </summary>
    ''' <param name="featureLayer">The layer for which the table is displayed.</param>
    Sub ShowTable(ByVal featureLayer As IFeatureLayer, ByVal mapApplication As IApplication)
        Dim lyrTable As ITable
        lyrTable = featureLayer

        Try
            Dim pTableWindow2 As ITableWindow2 = New TableWindow
            ' FindViaLayer returns an attribute window that is already open for this layer, so the
            ' same table is not opened twice.
            Dim table As ITableWindow = pTableWindow2.FindViaLayer(featureLayer)

            If table Is Nothing Then 'The feature layer is not yet loaded

                With pTableWindow2
                    .FindViaLayer(featureLayer)
                    .Layer = featureLayer
                    .Application = mapApplication
                    .Show(True)
                End With

            Else
                pTableWindow2 = table
                pTableWindow2.Refresh()
            End If

        Catch ex As System.Exception
            MsgBox("Error encountered trying to display attribute table")
        End Try
    End Sub

    Public Sub Add_Table_TOC(arcMapHook As IApplication, ByRef pTable As ESRI.ArcGIS.Geodatabase.ITable, Optional displayTheTable As Boolean = True)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = arcMapHook.Document

        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDoc.FocusMap
        Dim pStanAloneT As ESRI.ArcGIS.Carto.IStandaloneTable = New ESRI.ArcGIS.Carto.StandaloneTable
        pStanAloneT.Table = pTable

        Dim pSTColl As ESRI.ArcGIS.Carto.IStandaloneTableCollection = pMap
        ' The table must be in the map's standalone table collection before a window is bound to
        ' it, so it also shows in the table of contents.
        pSTColl.AddStandaloneTable(pStanAloneT)

        'use the standalone table as a guide that points back to the ArcMap's TOC table collection.  
        'The standalone table we created is just a glorified pointer to the table object within the table collection.
        Dim pTableWindow As ESRI.ArcGIS.ArcMapUI.ITableWindow2 = New ESRI.ArcGIS.ArcMapUI.TableWindow
        With pTableWindow
            .StandaloneTable = pStanAloneT
            .ShowSelected = False
            .TableSelectionAction = ESRI.ArcGIS.GeoDatabaseUI.esriTableSelectionActions.esriTableSelectionActionHighlight
            .ShowAliasNamesInColumnHeadings = True
            .Application = arcMapHook
            .Show(displayTheTable) ' Display the Table and add to the TOC.
        End With

        ' Refreshes the table of contents so the newly added table becomes visible.
        pMxDoc.UpdateContents()

    End Sub

    ''' <summary>
    ''' Add a table, given its filename, to the ArcGIS TOC.
    ''' From http://blogs.esri.com/esri/arcgis/2008/08/31/adding-tables-to-arcmap-from-disk/.
    ''' </summary>
    Public Sub Add_Table_TOC(arcMapHook As IApplication, ByRef tableFileName As String, Optional displayTheTable As Boolean = True)
        Dim pWorkspaceFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
        ' The folder serves as the workspace, and the table is opened by its file name within that
        ' folder.
        Dim pFWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = pWorkspaceFactory.OpenFromFile(System.IO.Path.GetDirectoryName(tableFileName), 0)
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable = pFWorkspace.OpenTable(System.IO.Path.GetFileName(tableFileName))
        Add_Table_TOC(arcMapHook, pTable, displayTheTable)
    End Sub

End Module
