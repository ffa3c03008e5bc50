' Adds an ArcMap command that turns the selected grid layer into a patch grid: each connected
' group of cells sharing a grid value becomes its own region, which carries its class value, area
' and perimeter. OnClick checks the licence, the layer and the user's choices, then passes the
' raster, class field, neighbour rule and output folder to RunClumper. RunClumper recodes the
' grid, region-groups it, copies zonal geometry into the new grid's table, saves it under a free
' folder name and adds it to the focus map. ChangeRenderToUVRenderer then colours the new layer by
' class. The map and document are reached through m_application, which OnCreate must set before
' any click.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports esriSystem = ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports esriGeodatabase = ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports esriSymb = ESRI.ArcGIS.Display
Imports esriOutput = ESRI.ArcGIS.Carto
Imports esriSA = ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoDatabaseUI

''' <summary>
''' ComClass exposes the command to COM under the three GUIDs below, and ProgId gives it a registry
''' name through which ArcMap can create it.
''' </summary>
<ComClass(CreatePatchCommand.ClassId, CreatePatchCommand.InterfaceId, CreatePatchCommand.EventsId), _
 ProgId("PatchGrid.CreatePatchCommand")> _
Public NotInheritable Class CreatePatchCommand
    Inherits BaseCommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Called during COM registration; it adds the class to the ArcMap commands category so ArcMap
    ''' lists it among its commands.
    ''' </summary>
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

    End Sub

    ''' <summary>
    ''' Reverses RegisterFunction by taking the class out of the same category.
    ''' </summary>
    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are escapes, so the key ends in the GUID inside single braces, e.g.
        ' ...\CLSID\{0f621aeb-a425-465f-94d3-59c894abb269}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        ' Builds the same key as registration, so the entry removed is the one that was added.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region

#Region "Class Constants"
    ''' <summary>
    ''' These GUIDs fix the COM identity of the command; changing any of them means the command must
    ''' be registered again.
    ''' </summary>
    Public Const ClassId As String = "0f621aeb-a425-465f-94d3-59c894abb269"
    Public Const InterfaceId As String = "390a4fab-10ce-4b25-a32a-53d5c4381e13"
    Public Const EventsId As String = "09510c65-660e-4f57-9df9-2a188b115121"
#End Region

#Region "Class Members"
    ''' <summary>
    ''' The hosting application, set in OnCreate; Map, OnClick, Enabled and the renderer code all
    ''' read it, so it must be set before they run.
    ''' </summary>
    Private m_application As IApplication
#End Region

#Region "Class Properties"
    ''' <summary>
    ''' Reads the focus map afresh on every call, so it follows the user switching to another map in
    ''' the document.
    ''' </summary>
    Public ReadOnly Property Map() As esriOutput.IMap
        Get
            Dim pMxDoc As IMxDocument
            pMxDoc = CType(m_application.Document, IMxDocument)
            Return pMxDoc.FocusMap
        End Get
    End Property
#End Region

#Region "Class Construction"
    Sub New()
        MyBase.New()

        ' BaseCommand reads these fields for the caption, tooltip and category that ArcMap shows;
        ' m_name must stay unique among commands.
        m_category = "" 'localizable text
        m_caption = "Create Patch Theme from Grid"  'localizable text 
        m_message = ""  'localizable text 
        m_toolTip = ""  'localizable text 
        m_name = "PatchGrid_CreatePatch" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")

    End Sub
#End Region

#Region "Class Methods"
    ''' <summary>
    ''' ArcMap passes itself as the hook. With a null hook nothing is set and m_application stays
    ''' Nothing; with a non-ArcMap application the command is disabled.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)
            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Gathers the inputs in order: map units, licence, layers, a selected raster layer, the class
    ''' field, the neighbour rule and the output folder. Any missing answer stops the command
    ''' without changing the map.
    ''' </summary>
    Public Overrides Sub OnClick()
        'Check for the Spatial Analyst Extension
        Try
            CommonGridProcesses.CheckAndSetMapUnits(m_application)
        Catch ex As Exception
            ' A failure to set map units only warns; the command still goes on.
            MessageBox.Show("Error encountered trying to set map units")
        End Try
        ' The reclass, region-group and zonal steps in RunClumper need Spatial Analyst, so without
        ' the licence the command stops here.
        If CommonGridProcesses.CheckSpatialAnalystLicense() = False Then
            MessageBox.Show("spatial analyst license not checked out")
            Exit Sub
        End If
        If Map.LayerCount = 0 Then
            MsgBox("There are no layers loaded.  Cannot continue.")
            Exit Sub
        End If
        If m_application Is Nothing Then
            MsgBox("Error with ArcMap hook", MsgBoxStyle.Exclamation, "Cannot Continue")
            Exit Sub
        End If
        Dim pBaseDoc As IBasicDocument = CType(m_application.Document, IBasicDocument)

        If pBaseDoc.SelectedLayer Is Nothing Then
            MsgBox("You need to have one, and only one, layer selected.", MsgBoxStyle.Information, "Invalid Layer Selection")
            Exit Sub
        End If

        Dim pLayer As esriOutput.ILayer
        pLayer = pBaseDoc.SelectedLayer
        Dim pRasLay As esriOutput.IRasterLayer

        ' Only raster layers go on; any other kind of layer is turned away.
        If TypeOf pLayer Is esriOutput.IRasterLayer Then
            pRasLay = CType(pLayer, esriOutput.IRasterLayer)

        Else
            MsgBox("Layer must be a grid layer to create patch from.")
            Exit Sub
        End If

        ' Determine which field to clump on
        Dim ClassField As String

        Dim Message As String = "Choose the field to reclass and clump by: "
        ' The choices come from the selected layer's fields; an empty answer stops the command.
        ClassField = CustomInputModule.ListInput(Message, CommonGridProcesses.GetFields(pLayer), "Clumping Field")
        If ClassField = "" Then
            MsgBox("No field was chosen to clump on")
            Exit Sub
        End If

        Message = "Choose clumping method"
        Dim clumpMethod As String
        ' Both option strings must match the test below character for character.
        clumpMethod = CustomInputModule.ListInput(Message, New Object() {"4N - Use Orthogonals", "8N - Use Diagonals"}, "Clumping Method")
        ' The folder is asked for before the method answer is checked, so an empty method still
        ' stops the command after a folder has been picked.
        Dim saveloc As String = CustomInputModule.GetDirectory("Select Folder to Save New Grid in")
        If saveloc = "" Then Exit Sub
        If clumpMethod = "" Then Exit Sub


        ' Any answer other than the exact 4N string turns on eight-neighbour grouping; e.g.
        ' choosing "8N - Use Diagonals" passes True as as8N.
        If clumpMethod = "4N - Use Orthogonals" Then
            RunClumper(pRasLay, ClassField, False, saveloc)
        Else
            RunClumper(pRasLay, ClassField, True, saveloc)
        End If

    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' And evaluates both sides, so IsRasterLayerSelected runs even when the base command
            ' is disabled; the button is live only when a raster layer is selected and OnCreate
            ' found ArcMap.
            Return CommonGridProcesses.IsRasterLayerSelected(m_application) And MyBase.Enabled
        End Get
    End Property
    ''' <summary>
    ''' Builds the patch grid. Order matters: the remap codes and DictVal made from the input table
    ''' are needed later to turn each region's Link back into a class value, and the zonal table
    ''' must exist before the region rows are filled. On an error a message is shown and the method
    ''' returns.
    ''' </summary>
    Sub RunClumper(ByRef InGrid As esriOutput.IRasterLayer, ByRef ClassName As String, ByRef as8N As Boolean, ByRef SaveLocation As String)
        ' Based on GeoAnalyst's Explore->Clump method.  Extracts basic properties of region groups from a grid file
        Dim doEventsThisFlush As Boolean
        ' Toggled at each flush, so DoEvents runs on every other flush only.
        doEventsThisFlush = False
        ' Declared outside the Try so the outer Catch can close the progress form if it was shown.
        Dim pfrm As frmProgress
        Try
            ' This is to let us xfer info from original clumped file
            Dim pMap As esriOutput.IMap
            pMap = Map
            Dim pGeoDS As esriGeodatabase.IGeoDataset
            Dim pEnv As IRasterAnalysisEnvironment

            Dim pLay As esriOutput.ILayer
            pLay = InGrid

            Dim pRasLayer As esriOutput.IRasterLayer
            If TypeOf pLay Is esriOutput.IRasterLayer Then
                pRasLayer = CType(pLay, esriOutput.IRasterLayer)

            Else
                Exit Sub
            End If
            Dim pRaster As esriGeodatabase.IRaster
            pRaster = pRasLayer.Raster

            Dim pGridTableOp As IGridTableOp
            pGridTableOp = New GridTableOp
            Dim pTabCursor As esriGeodatabase.ICursor
            'get the raster as a raster dataset, make into table

            '******* This changes pRaster - It makes it no longer a null raster -- don't get the value field?
            pTabCursor = pGridTableOp.Update(CommonGridProcesses.GetRasterDSfromGeoDS(pRaster), Nothing, True)

            ' Value holds each grid value of the attribute table; without it no remap can be
            ' built, so the method stops.
            Dim ValueFieldIndex As Short = CShort(pTabCursor.FindField("Value"))

            If ValueFieldIndex <> -1 Then
                Dim ogField As esriGeodatabase.IField
                ogField = pTabCursor.Fields.Field(ValueFieldIndex)
            Else
                MsgBox("Cannot find value field in the Grid.  Cannot continue.", MsgBoxStyle.Critical, "Missing Field")
                Exit Sub
            End If

            Dim ClassValueIndex As Short
            ' FindField returns -1 when the field is absent.
            ClassValueIndex = CShort(pTabCursor.FindField(ClassName))
            Dim ogClassValue As esriGeodatabase.IField
            If ClassValueIndex <> -1 Then
                ogClassValue = pTabCursor.Fields.Field(ClassValueIndex)
            Else
                ' With no such field, each grid value becomes its own class, e.g. values 3 and 7
                ' stay classes 3 and 7.
                MsgBox("Cannot find " & ClassName & " field in the Grid." & vbCrLf & "Using Value field instead", MsgBoxStyle.Information, "Missing Field")
                ogClassValue = pTabCursor.Fields.Field(ValueFieldIndex)
                ClassValueIndex = ValueFieldIndex
            End If
            Dim sfilename As String
            Dim sworkspace As String


            sworkspace = SaveLocation

            Dim ipRasterWorkspaceFactory As esriGeodatabase.IWorkspaceFactory = New ESRI.ArcGIS.DataSourcesRaster.RasterWorkspaceFactory
            ' The chosen folder is opened as a raster workspace; it is released at the end along
            ' with the other objects.
            Dim pWorkspace As esriGeodatabase.IWorkspace = ipRasterWorkspaceFactory.OpenFromFile(sworkspace, 0)

            sfilename = ClassName
            Dim pRemap As INumberRemap = New NumberRemap
            Dim DictVal As New Dictionary(Of Integer, Object)
            Dim aRow As esriGeodatabase.IRow = pTabCursor.NextRow
            ' Each attribute row gets a new code in row order: rows with Value 3, 7, 12 and
            ' classes A, B, A map 3 to 0, 7 to 1, 12 to 2, and DictVal becomes {0: A, 1: B, 2: A}.
            Dim reclassCode As Integer = 0
            While aRow IsNot Nothing

                ' reclassCode grows by one for each row, so Add never meets a duplicate key.
                DictVal.Add(reclassCode, aRow.Value(ClassValueIndex))
                pRemap.MapValue(CDbl(aRow.Value(ValueFieldIndex)), reclassCode)
                aRow = pTabCursor.NextRow
                reclassCode += 1
            End While

            Dim pReRaster As esriGeodatabase.IRaster
            Dim pReclassOp As IReclassOp = New RasterReclassOp
            ' The third argument turns values missing from the remap into NoData; every table
            ' value is mapped, so only cells whose value is not in the table are lost.
            pReRaster = pReclassOp.ReclassByRemap(CType(pRaster, esriGeodatabase.IGeoDataset), pRemap, True)
            '*** This is different than what I have used.
            Dim pRasterGeneralizeOp As esriSA.IGeneralizeOp = New esriSA.RasterGeneralizeOp
            Dim pRegionGroupGeoDS As esriGeodatabase.IGeoDataset
            ' Splits the recoded grid into connected regions, using eight neighbours when as8N is
            ' True and four otherwise. Grouping within zones keeps cells of different codes apart,
            ' and the added Link field records each region's code. Because codes are per grid
            ' value, touching cells of values 3 and 12 form separate regions even though both are
            ' class A.
            pRegionGroupGeoDS = pRasterGeneralizeOp.RegionGroup(CType(pReRaster, esriGeodatabase.IGeoDataset), as8N, True, True)

            ' Create ZonalOp to get properties
            Dim fPropertiesTable As esriGeodatabase.ITable
            Dim pZonalOp As esriSA.IZonalOp = New esriSA.RasterZonalOp
            ' One row per region with its Value, Area and Perimeter, read in the fill loop below.
            fPropertiesTable = pZonalOp.ZonalGeometryAsTable(pRegionGroupGeoDS)

            Dim PropIDFieldName As String
            ' The region grid already has its own Value field, so when clumping by Value the class
            ' goes into OldValue instead.
            If UCase(ClassName) = "VALUE" Then
                PropIDFieldName = "OldValue"
            Else
                PropIDFieldName = ClassName
            End If
            ' Add attributes to the GRID
            Dim GridStatsAdded As Boolean
            GridStatsAdded = False
            Dim pOut As esriGeodatabase.IRasterDataset
            Dim ClassValIdx As Short, AreaIdx As Short, PerimIdx As Short
            Dim ogAreaField As esriGeodatabase.IField
            Dim ogPerimField As esriGeodatabase.IField
            Dim pFieldEdit As esriGeodatabase.IFieldEdit
            Try
                ' The fields are added to the region-group dataset, which is the grid that becomes
                ' the output.
                pOut = CommonGridProcesses.GetRasterDSfromGeoDS(pRegionGroupGeoDS)

                ' The input cursor is released before a new one is opened on the output dataset.
                CommonGridProcesses.Release(pTabCursor)
                pGridTableOp = New GridTableOp
                pTabCursor = pGridTableOp.Update(pOut, Nothing, True)

                ClassValIdx = CShort(pTabCursor.FindField(PropIDFieldName))

                ' A missing class field is created with the same type, precision, scale and length
                ' as the source field, so the copied class values fit.
                If ClassValIdx = -1 Then
                    Dim ogClassField As esriGeodatabase.IField

                    ogClassField = New esriGeodatabase.Field

                    pFieldEdit = CType(ogClassField, esriGeodatabase.IFieldEdit)

                    With pFieldEdit
                        .Name = PropIDFieldName
                        .Type = ogClassValue.Type
                        .Precision = ogClassValue.Precision
                        .Scale = ogClassValue.Scale
                        .Length = ogClassValue.Length
                    End With
                    pGridTableOp.AddField(pOut, ogClassField)
                    GridStatsAdded = True
                End If

                AreaIdx = CShort(pTabCursor.FindField("Area"))

                ' Area and Perimeter are added as single-precision fields only when absent, and
                ' each addition sets GridStatsAdded.
                If AreaIdx = -1 Then

                    ogAreaField = New esriGeodatabase.Field


                    pFieldEdit = CType(ogAreaField, esriGeodatabase.IFieldEdit)

                    With pFieldEdit
                        .Name = "Area"
                        .Type = esriGeodatabase.esriFieldType.esriFieldTypeSingle
                        .Precision = 20
                        .Scale = 5

                    End With
                    pGridTableOp.AddField(pOut, ogAreaField)

                    GridStatsAdded = True
                End If

                PerimIdx = CShort(pTabCursor.FindField("Perimeter"))

                If PerimIdx = -1 Then

                    ogPerimField = New esriGeodatabase.Field


                    pFieldEdit = CType(ogPerimField, esriGeodatabase.IFieldEdit)

                    With pFieldEdit
                        .Name = "Perimeter"
                        .Type = esriGeodatabase.esriFieldType.esriFieldTypeSingle
                        .Precision = 20
                        .Scale = 5

                    End With
                    pGridTableOp.AddField(pOut, ogPerimField)
                    GridStatsAdded = True

                End If
            Catch ex As Exception
                MsgBox("Error encountered trying to add missing fields to raster dataset")
                Exit Sub
            End Try
            Try
                ' The cursor is reopened after fields are added so it sees them, and only the
                ' indices that were -1 are looked up again.
                If GridStatsAdded = True Then
                    CommonGridProcesses.Release(pTabCursor)
                    pTabCursor = pGridTableOp.Update(pOut, Nothing, True)
                    If ClassValIdx = -1 Then ClassValIdx = CShort(pTabCursor.FindField(PropIDFieldName))
                    If AreaIdx = -1 Then AreaIdx = CShort(pTabCursor.FindField("Area"))
                    If PerimIdx = -1 Then PerimIdx = CShort(pTabCursor.FindField("Perimeter"))
                End If
            Catch ex As Exception
                MsgBox("Error encountered trying to get field indices for newly added fields")
                Exit Sub
            End Try

            Dim AreaIndex As Short, PerimIndex As Short, GridValIdx As Short
            ' Field positions in the zonal table; Value there is the region number.
            AreaIndex = CShort(fPropertiesTable.FindField("Area"))
            PerimIndex = CShort(fPropertiesTable.FindField("Perimeter"))
            GridValIdx = CShort(fPropertiesTable.FindField("Value"))

            Dim regGroupIndex As Short
            ' In the output table Value is the region number and Link is the reclass code carried
            ' over by RegionGroup.
            regGroupIndex = CShort(pTabCursor.FindField("Value"))

            Dim LinkIndex As Short
            LinkIndex = CShort(pTabCursor.FindField("Link"))
            Dim rowsSinceFlush As Short = 0
            Dim propertyRow As esriGeodatabase.IRow
            ' The progress form is parented to the ArcMap window; its maximum is the region count,
            ' and it steps once per output row.
            pfrm = New frmProgress(CType(m_application.hWnd, IntPtr))
            pfrm.lblProgress.Text = "Calculating Area and Perimeter"
            pfrm.Max = fPropertiesTable.RowCount(Nothing)
            pfrm.Show()
            aRow = pTabCursor.NextRow
            While (aRow IsNot Nothing)
                ' Fast path: the property row whose ID equals the region number, e.g. region 5
                ' from row 5, is used when its Value matches.
                propertyRow = fPropertiesTable.GetRow(CInt(aRow.Value(regGroupIndex)))

                If (propertyRow.Value(GridValIdx) = aRow.Value(regGroupIndex)) Then
                    aRow.Value(AreaIdx) = propertyRow.Value(AreaIndex)
                    aRow.Value(PerimIdx) = propertyRow.Value(PerimIndex)
                    ' Link holds the reclass code, so DictVal gives back the class value; for code
                    ' 2 in the example above that is A.
                    aRow.Value(ClassValIdx) = DictVal.Item(CInt(aRow.Value(LinkIndex)))
                Else
                    ' Otherwise property rows from ID 1 up to RowCount are scanned for the
                    ' matching Value; if none matches, the row is stored with those fields
                    ' unchanged.
                    For i As Integer = 1 To fPropertiesTable.RowCount(Nothing)
                        propertyRow = fPropertiesTable.GetRow(i)

                        If (propertyRow.Value(GridValIdx) = aRow.Value(regGroupIndex)) Then
                            aRow.Value(AreaIdx) = propertyRow.Value(AreaIndex)
                            aRow.Value(PerimIdx) = propertyRow.Value(PerimIndex)
                            aRow.Value(ClassValIdx) = DictVal.Item(CInt(aRow.Value(LinkIndex)))
                            Exit For
                        End If
                    Next
                End If
                ' The edited row is written back through the update cursor.
                aRow.Store()
                pTabCursor.UpdateRow(aRow)

                ' rowsSinceFlush starts at 0 and triggers a flush once it passes 100, i.e. on
                ' every 102nd row; with the toggle, DoEvents runs on every second flush, about
                ' every 204 rows, so the progress form keeps repainting.
                If rowsSinceFlush > 100 Then
                    pTabCursor.Flush()
                    rowsSinceFlush = 0
                    If doEventsThisFlush = True Then
                        System.Windows.Forms.Application.DoEvents()
                        doEventsThisFlush = False
                    Else
                        doEventsThisFlush = True
                    End If
                Else
                    rowsSinceFlush = rowsSinceFlush + 1
                End If
                aRow = pTabCursor.NextRow
                pfrm.Value = pfrm.Value + 1
            End While
            ' A final flush writes the rows left since the last one.
            pTabCursor.Flush()
            pfrm.Close()
            'Save the clumped file to disk.
            Dim Foldername As String
            Dim nameFound As Boolean
            nameFound = False
            ' The output folder is first named after the input grid; if that folder already
            ' exists, a numbered suffix is sought below.
            Foldername = sworkspace & IO.Path.DirectorySeparatorChar & InGrid.Name
            Dim fnum As Integer

            If Directory.Exists(Foldername) = True Then
                ' Each suffix range trims the base so the name stays at most 13 characters: 11
                ' plus _1 to _9, 10 plus _10 to _99, 9 plus _100 to _999. If every one is taken,
                ' the name ends as the first nine characters with no suffix.
                Foldername = sworkspace & IO.Path.DirectorySeparatorChar & Left(InGrid.Name, 11)
                For fnum = 1 To 9
                    If Directory.Exists(Foldername & "_" & CStr(fnum)) = False Then
                        Foldername = Foldername & "_" & CStr(fnum)
                        nameFound = True
                        Exit For
                    End If

                Next
                If nameFound = False Then
                    Foldername = sworkspace & IO.Path.DirectorySeparatorChar & Left(InGrid.Name, 10)
                    For fnum = 10 To 99
                        If Directory.Exists(Foldername & "_" & CStr(fnum)) = False Then
                            Foldername = Foldername & "_" & CStr(fnum)
                            nameFound = True
                            Exit For
                        End If

                    Next
                End If
                If nameFound = False Then
                    Foldername = sworkspace & IO.Path.DirectorySeparatorChar & Left(InGrid.Name, 9)
                    For fnum = 100 To 999
                        If Directory.Exists(Foldername & "_" & CStr(fnum)) = False Then
                            Foldername = Foldername & "_" & CStr(fnum)
                            nameFound = True
                            Exit For
                        End If

                    Next
                End If
            End If
            Dim saveFailed As Boolean

            Try
                ' Strips the workspace path so only the folder name is passed as the raster name.
                Foldername = Replace(Foldername, sworkspace & IO.Path.DirectorySeparatorChar, "")
                ' saveFailed is True when MakePermanentRaster returns False or throws, and then the
                ' unsaved pOut is shown instead of a layer opened from disk.
                saveFailed = Not CommonGridProcesses.MakePermanentRaster(pOut.CreateDefaultRaster, sworkspace, Foldername)

            Catch ex As Exception
                MsgBox("error here")
                saveFailed = True
            End Try


            ' Create new raster layer for output
            Dim pOutLayer As esriOutput.IRasterLayer
            pOutLayer = New esriOutput.RasterLayer
            Dim pOutDataset As esriGeodatabase.IRasterDataset
            ' When saving failed, the unsaved region dataset is shown; otherwise the saved copy is
            ' reopened from disk.
            If saveFailed = True Then
                pOutDataset = pOut
            Else
                pOutDataset = CommonGridProcesses.OpenRasterDataset(sworkspace, Foldername)
            End If
            Try
                pOutLayer.CreateFromDataset(pOutDataset)
            Catch ex As Exception
                MsgBox("Error encountered running clumper" & vbCrLf & ex.Message)
                Exit Sub
            End Try
            ' The renderer is set before the layer is added, and the layer name joins the source
            ' grid and the class field, e.g. "landuse by OldValue".
            ChangeRenderToUVRenderer(pOutLayer, PropIDFieldName, DictVal)
            pLay = pOutLayer
            pLay.Name = InGrid.Name & " by " & PropIDFieldName
            pMap.AddLayer(pOutLayer)


            ' COM references are released explicitly here rather than left to garbage collection.
            Try
                CommonGridProcesses.Release(pRasterGeneralizeOp)
                CommonGridProcesses.Release(pGeoDS)
                CommonGridProcesses.Release(pEnv)
                CommonGridProcesses.Release(pRegionGroupGeoDS)
                CommonGridProcesses.Release(fPropertiesTable)
                CommonGridProcesses.Release(pZonalOp)
                CommonGridProcesses.Release(pOut)
                CommonGridProcesses.Release(pGridTableOp)
                CommonGridProcesses.Release(pTabCursor)
                CommonGridProcesses.Release(ogAreaField)
                CommonGridProcesses.Release(pFieldEdit)
                CommonGridProcesses.Release(ogPerimField)
                CommonGridProcesses.Release(pFieldEdit)
                CommonGridProcesses.Release(aRow)
                CommonGridProcesses.Release(propertyRow)
                CommonGridProcesses.Release(pMap)
                CommonGridProcesses.Release(pLay)
                CommonGridProcesses.Release(pRasLayer)
                CommonGridProcesses.Release(pRaster)

                CommonGridProcesses.Release(ipRasterWorkspaceFactory)
                CommonGridProcesses.Release(pWorkspace)
            Catch ex As Exception
                MsgBox("Error encountered trying to release COM objects clumper")
                ' Rethrowing hands the error to the outer Catch, which shows a second message.
                Throw ex
            End Try


        Catch ex As Exception

            Dim st As New Diagnostics.StackTrace(ex, True)
            Dim SB As String = ""
            For i As Integer = 0 To st.FrameCount - 1
                Dim sf As StackFrame = st.GetFrame(i)
                SB += "  "
            Next
            ' Closes the progress form if the error came while it was open.
            If pfrm IsNot Nothing Then pfrm.Close()
            MsgBox("Error encountered running clumper" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Create Patch")
        End Try

    End Sub

    ''' <summary>
    ''' Gives the layer a unique-value renderer with one class per distinct value in DictValues,
    ''' each labelled with its value and coloured from a random ramp, then refreshes the view and
    ''' the table of contents.
    ''' </summary>
    Sub ChangeRenderToUVRenderer(ByRef InputRasterLayer As esriOutput.IRasterLayer, ByRef FieldName As String, ByRef DictValues As Dictionary(Of Integer, Object))
        Dim pDoc As IMxDocument = CType(m_application.Document, IMxDocument)
        Dim pMap As esriOutput.IMap = Map
        Dim pRasterlayer As esriOutput.IRasterLayer = InputRasterLayer
        Dim pRaster As esriGeodatabase.IRaster = pRasterlayer.Raster
        ' The distinct class values, sorted so the legend runs in class order: grid values sharing
        ' a class share its entry. Array.Sort on Object needs the class values to be comparable
        ' with each other.
        Dim classValues() As Object = DictValues.Values.Distinct().ToArray()
        Array.Sort(classValues)
        Dim pColorRamp As esriSymb.IRandomColorRamp = New esriSymb.RandomColorRamp
        ' The ramp size is one colour per class, which matches the number of entries added
        ' below.
        pColorRamp.Size = classValues.Length

        ' A fixed seed makes the random ramp give the same colours on each run.
        pColorRamp.Seed = 100
        pColorRamp.CreateRamp(True)

        Dim pRasUVRend As esriOutput.IRasterUniqueValueRenderer
        pRasUVRend = New esriOutput.RasterUniqueValueRenderer

        Dim pRasRender As esriOutput.IRasterRenderer
        pRasRender = CType(pRasUVRend, esriOutput.IRasterRenderer)
        Try
            ' The renderer needs the layer's raster before Update can read its values.
            pRasRender.Raster = pRaster
            pRasRender.Update()
        Catch ex As Exception
            If ex.Message.Contains("0x") Then
                Dim xn As String = ex.Message.Substring(ex.Message.IndexOf("0x"))
                Dim h As Integer = CInt(CommonGridProcesses.GetCode(xn))
                System.Enum.IsDefined(GetType(ESRI.ArcGIS.DataSourcesRaster.esriRasterError), h)
            End If
            ' Without its raster the renderer is of no use, so the layer keeps its own.
            MsgBox("Error encountered running clumper" & vbCrLf & ex.Message)
            Exit Sub
        End Try

        ' There is a single heading, and it holds one class for each distinct DictValues entry.
        pRasUVRend.HeadingCount = 1
        pRasUVRend.ClassCount(0) = classValues.Length
        ' Field is the attribute the classes are matched on, here the class field or OldValue
        ' chosen in RunClumper.
        pRasUVRend.Field = FieldName

        ' The colour for each class is picked by its sorted position.

        Dim pFillSym As ISimpleFillSymbol
        For i As Integer = 0 To UBound(classValues)
            Dim v As Object = classValues(i)
            ' Heading 0 and index i tie each class's value, label and symbol together; CStr turns
            ' the class value into its label.
            pRasUVRend.AddValue(0, i, v)
            pRasUVRend.Label(0, i) = CStr(v)
            pFillSym = New SimpleFillSymbol
            pFillSym.Color = pColorRamp.Color(i)

            pRasUVRend.Symbol(0, i) = pFillSym
        Next
        ' Update runs again once the classes are set, then the renderer is assigned to the layer
        ' and the view and contents are refreshed.
        pRasRender.Update()
        pRasterlayer.Renderer = pRasUVRend
        pDoc.ActiveView.Refresh()
        pDoc.UpdateContents()
        CommonGridProcesses.Release(pDoc)
        CommonGridProcesses.Release(pRasUVRend)
        CommonGridProcesses.Release(pRasRender)
        CommonGridProcesses.Release(pColorRamp)
        CommonGridProcesses.Release(pFillSym)
        ' pRasterlayer points to the caller's layer, which is added to the map afterwards, so it
        ' is set to Nothing rather than released.
        pRaster = Nothing
        pRasterlayer = Nothing
        CommonGridProcesses.Release(pMap)
    End Sub
#End Region
    End Class
