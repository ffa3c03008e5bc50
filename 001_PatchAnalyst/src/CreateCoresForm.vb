#Region "Imports statements"
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
#End Region
Public Class CreateCoresForm
    Private m_ArcMapHook As IApplication
    Private m_srcLayer As ILayer

#Region "Properties"
    Public ReadOnly Property Map() As IMap
        Get
            ' The map is read from the current document on every access, so it follows a change of
            ' focus map.
            With CType(m_ArcMapHook.Document, IMxDocument)
                Map = .FocusMap

            End With

        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New(ByVal arcMapHook As IApplication)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_ArcMapHook = arcMapHook

    End Sub
#End Region

    'This procedure enables the OK button if all the required information has been provided
    Private Sub EnableOKButton(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBufferSize.TextChanged, cboIdField.SelectedIndexChanged, cboIdField.TextChanged
        ' The file name has no TextChanged handler here; it only changes through GetSaveLocation,
        ' whose caller repeats this check.
        cmdOK.Enabled = cboIdField.SelectedIndex >= 0 And txtFilenameOut.Text <> "" And IsNumeric(txtBufferSize.Text)
        
    End Sub

    ' Batch needs the same information as OK, so it is enabled with it.
    Private Sub cmdOK_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.EnabledChanged
        cmdBatch.Enabled = cmdOK.Enabled
    End Sub

    Private Sub cboIdField_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles cboIdField.Validating
        ' Cancel is written back unchanged, so this validation never keeps focus in the combo box.
        Dim Cancel As Boolean = eventArgs.Cancel
        cmdOK.Enabled = cboIdField.SelectedIndex >= 0 And txtFilenameOut.Text <> "" And IsNumeric(txtBufferSize.Text)
        eventArgs.Cancel = Cancel
    End Sub

    'This procedure closes the form
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        'Simply close the form
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim blnAddToMap As Boolean
        Dim blnExplode As Boolean
        Dim strLayerName As String
        Dim strIDFieldName As String
        Dim folderName As String
        Dim shapefileName As String
        Dim dblBufferSize As Double

        'Change the cursor to indicate user wait
        Cursor.Current = Cursors.WaitCursor

        'Get the folder where to place the output file
        folderName = System.IO.Path.GetDirectoryName(txtFilenameOut.Text)

        'Get the name of the file
        shapefileName = System.IO.Path.GetFileNameWithoutExtension(txtFilenameOut.Text)

        'Get the name of the layer
        strLayerName = lstLayers.Text

        blnExplode = (chkDetach.CheckState = CheckState.Checked)
        blnAddToMap = (chkAddLayer.CheckState = CheckState.Checked)

        'Get the ID field name
        strIDFieldName = cboIdField.Text

        'Get the size of the buffer
        dblBufferSize = CDbl(txtBufferSize.Text)

        'Create the core area layer
        CreateCores(folderName, shapefileName, strLayerName, strIDFieldName, dblBufferSize, blnExplode, blnAddToMap)

        'Change the cursor back to normal
        Cursor.Current = Cursors.Default

        ' The form closes after one run; there is no way to rerun with the same settings.
        Me.Close()


    End Sub

    Private Sub cmdBatch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBatch.Click
        Dim blnAddToMap As Boolean
        Dim blnExplode As Boolean
        Dim strLayerName As String
        Dim strIDFieldName As String
        Dim folderName As String
        Dim shapefileName As String
        Dim dblBufferSize As Double
        Dim strPatchBatchFileName As String = ""
        Dim strLine As String

        ' The ini file holds the batch file name, so nothing is collected or written without it.
        If Not System.IO.File.Exists(CommonProcesses.iniFileName) Then
            MsgBox("'" & CommonProcesses.iniFileName & "' could not be found.  Cannot continue.", , "Missing system file")
            Exit Sub
        End If
        'Change the cursor to indicate user wait
        Cursor.Current = Cursors.WaitCursor

        'Get the folder where to place the output file
        folderName = System.IO.Path.GetDirectoryName(txtFilenameOut.Text)

        'Get the name of the file
        shapefileName = System.IO.Path.GetFileNameWithoutExtension(txtFilenameOut.Text)

        'Get the name of the layer
        strLayerName = lstLayers.Text

        blnExplode = (chkDetach.CheckState = CheckState.Checked)
        blnAddToMap = (chkAddLayer.CheckState = CheckState.Checked)

        'Get the ID field name
        strIDFieldName = cboIdField.Text

        'Get the size of the buffer
        dblBufferSize = CDbl(txtBufferSize.Text)

        'Open the ini file for reading so the user-defined batch file can be extracted
        FileOpen(1, CommonProcesses.iniFileName, OpenMode.Input)

        Do While Not EOF(1)
            strLine = LineInput(1)

            ' Only the single line right after the [PatchBatch] header is read, and the text after
            ' its first "=" is trimmed, e.g. "File = cores.txt" gives "cores.txt"; a later header
            ' overrides an earlier one, and with no header, or one on the last line, the name stays
            ' empty.
            If strLine = "[PatchBatch]" And Not EOF(1) Then
                strLine = LineInput(1)
                strPatchBatchFileName = strLine
                strPatchBatchFileName = Trim(Mid(strPatchBatchFileName, InStr(strPatchBatchFileName, "=") + 1))
            End If
        Loop

        FileClose(1)
        If strPatchBatchFileName = "" Then
            Cursor.Current = Cursors.Default
            MsgBox("No batch file is set.  Set one in Set and Run Batch Processes.", MsgBoxStyle.Exclamation, "Missing Information")
            Exit Sub
        End If

        'Add the command to the batch file
        FileOpen(1, strPatchBatchFileName, OpenMode.Append)
        ' Values are joined by ", " unquoted, in the same order as CreateCores' parameters; the
        ' booleans are written as True or False.
        strLine = "CreateCores " & folderName & ", " & shapefileName & ", " & strLayerName & ", " & strIDFieldName & ", " & dblBufferSize & ", " & blnExplode & ", " & blnAddToMap
        PrintLine(1, strLine)
        FileClose(1)

        'Change the cursor back to normal
        Cursor.Current = Cursors.Default

        Me.Close()
    End Sub


    Private Sub CreateCoresForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer

        'If there is no current map, just exit the function
        If Map.LayerCount = 0 Then Exit Sub

        ' The layer enumeration descends into group layers; only feature layers are listed, by
        ' name.
        pEnumLayer = Map.Layers(Nothing, True)
        pLayer = pEnumLayer.Next

        While Not pLayer Is Nothing
            If TypeOf pLayer Is IFeatureLayer Then lstLayers.Items.Add(pLayer.Name)

            pLayer = pEnumLayer.Next
        End While


        txtBufferSize.Text = ""
        txtFilenameOut.Text = ""
        cmdOK.Enabled = False
        cboIdField.Items.Clear() 'Clear any items in the list box

        txtFilenameOut.ReadOnly = True
    End Sub

    'When the layer is changed, the ID fields combo box must be updated to contain the names of the appropriate fields
    Private Sub lstLayers_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLayers.SelectedIndexChanged
        'Set the cursor to indicate that something is going on
        Cursor.Current = Cursors.WaitCursor

        ' The ID field list is rebuilt from the layer found by its displayed name each time the
        ' selection changes.
        m_srcLayer = CommonProcesses.FindLayerByName(Map, lstLayers.Text)
        CommonProcesses.PopulateFieldListBox(m_srcLayer, cboIdField)

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub txtBufferSize_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtBufferSize.KeyPress
        ' Only digits, backspace (8), enter (13) and the decimal point (46) get through; a minus
        ' sign is rejected, and the sign is dropped later anyway.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        'Just accept numbers, backspace, enter, and the decimal point
        If IsNumeric(Chr(KeyAscii)) Or KeyAscii = 8 Or KeyAscii = 13 Or KeyAscii = 46 Then

        Else
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        ' Marking the key handled after replacing it with character 0 keeps it out of the text
        ' box.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Tabbing into the box as well as clicking it opens the save dialog, the only way to set the
    ''' name since the box is read-only.
    ''' </summary>
    Private Sub txtFilenameOut_Usage(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFilenameOut.Enter, txtFilenameOut.Click

        GetSaveLocation()


        Me.cmdOK.Enabled = cboIdField.SelectedIndex >= 0 And txtFilenameOut.Text <> "" And IsNumeric(txtBufferSize.Text)

    End Sub

    'This procedure opens a dialog to allow the user to specify a file name for the output shapefile.
    Sub GetSaveLocation()
        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.Filter = "Shapefiles(*.shp)|*.shp"
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        ' A cancelled dialog returns an empty name, which clears the box and the check below
        ' disables OK.
        txtFilenameOut.Text = SaveFileDialog1.FileName
    End Sub


    '**********************************************************************************************************************
    'This function creates units around each patch.
    Public Function CreateCores(ByRef folderName As String, ByRef shapefileName As String, ByRef strLayerName As String, ByRef strIDFieldName As String, ByRef dblBufferSize As Double, ByRef blnExplode As Boolean, ByRef blnAddToMap As Boolean)
        Dim featCur As IFeatureCursor
        Dim geomBag As IGeometryBag
        Dim geomCollection As IEnumGeometry
        Dim geomPatch As IPolygon
        Dim shpArea As Double
        Dim CoreShpArea As Double
        Dim bufferDbl As Double
        Dim currentBufferDbl As Double
        Dim pIDField As IField

        Dim coreAreaIdx As Short
        Dim areaIdx As Short
        Dim idIdx As Short
        Dim srcIDX As Short
        Dim patchAreaIdx As Short
        Dim intR As Integer

        Dim bufferLayer As ILayer
        Dim bufferFC As IFeatureClass
        Dim bufferLayerSpatialRef As ISpatialReference

        Dim patchArea As IArea
        Dim coreArea As IArea

        Dim frmProgress As New frmProgress(Me)

        'Add the buffer attributes to the input layer attributes
        bufferLayer = CommonProcesses.FindLayerByName(Map, strLayerName)
        If bufferLayer Is Nothing Then
            MsgBox(strLayerName & " is not loaded into the current map.", MsgBoxStyle.Exclamation, "Cannot Buffer Layer")
            Return Nothing
        End If

        With bufferLayer
            'Make sure the ID field exists
            srcIDX = CType(bufferLayer, ITableFields).FindField(strIDFieldName)
            If srcIDX >= 0 Then pIDField = CType(bufferLayer, ITableFields).Field(srcIDX)
            If pIDField Is Nothing Then
                MsgBox("Cannot find ID field " & strIDFieldName & " in layer " & strLayerName, MsgBoxStyle.Exclamation, "Cannot Buffer Layer")
                Return Nothing
            End If
        End With

        'Open the shapefile
        bufferFC = CreateCoreShapefile(folderName, shapefileName, pIDField)
        If bufferFC Is Nothing Then
            MsgBox("Error in creating layer. Try deleting """ & shapefileName & """ manually.", MsgBoxStyle.Critical, "Shapefile not created")
            Return Nothing
        End If


        'Traverse through each feature of the input layer, creating a buffer polygon and copying attributes
        'Add the new attributes to the feature
        'Create a seed value to determine when the loop should DoEvents
        'Create the insert cursor to create features.

        'If only selected features are to be used, get the appropriate number of features
        With bufferLayer

            ' When the layer has a selection, only the selected features are processed and the
            ' progress maximum is the selection size.
            If CType(bufferLayer, IFeatureSelection).SelectionSet.Count > 0 Then
                CType(bufferLayer, IFeatureSelection).SelectionSet.Search(Nothing, True, featCur)
                frmProgress.progBar.Maximum = CType(bufferLayer, IFeatureSelection).SelectionSet.Count
            Else 'select all the features
                featCur = CType(bufferLayer, IFeatureLayer).Search(Nothing, True)
                frmProgress.progBar.Maximum = CType(bufferLayer, IFeatureLayer).FeatureClass.FeatureCount(Nothing)
            End If
        End With


        ' Shapefile aliases match the names given in CreateCoreShapefile.
        coreAreaIdx = bufferFC.Fields.FindFieldByAliasName("Core_Area")
        patchAreaIdx = bufferFC.Fields.FindFieldByAliasName("Patch_Area")
        areaIdx = bufferFC.Fields.FindFieldByAliasName("Area")
        idIdx = bufferFC.Fields.FindFieldByAliasName(strIDFieldName)

        Dim patchFeat As IFeature = featCur.NextFeature
        Dim featbuf As IFeatureBuffer
        Dim insFeatCur As IFeatureCursor
        ' The insert cursor buffers rows, so they only reach the shapefile on Flush; the periodic
        ' flush and the final one below are both needed.
        insFeatCur = bufferFC.Insert(True)

        Dim doEventsThisFlush As Boolean
        frmProgress.Show()
        frmProgress.Value = 0
        Dim cnt As Short = 0

        intR = 0
        bufferLayerSpatialRef = Map.SpatialReference

        ' The entered size is forced negative, so the buffer always shrinks each patch inward
        ' whatever sign was typed; e.g. 50 or -50 both give -50, trimming 50 units off every edge.
        bufferDbl = Math.Abs(dblBufferSize) * -1

        'While there is an available feature in the dataset perform some actions on it.
        Try
            While Not patchFeat Is Nothing
                'Create the buffer polygon
                Dim geomB As IGeometry = patchFeat.ShapeCopy
                ' The copy is tagged with the map's spatial reference and snapped to its grid
                ' before simplifying, so the buffer works on that copy, not the stored shape.
                geomB.SpatialReference = bufferLayerSpatialRef

                geomB.SnapToSpatialReference()
                Dim topoOp As ITopologicalOperator2 = geomB

                'Must make the geometry known simple to avoid SDE insert error
                topoOp.IsKnownSimple = False
                topoOp.Simplify()


                'Create the buffer geometry
                geomPatch = patchFeat.Shape
                Dim pBuffer As IGeometry = Nothing

                currentBufferDbl = bufferDbl
                ' Each retry moves the distance another 0.00005 inward, e.g. -50 becomes
                ' -50.00005, so the loop stops once a buffer call no longer fails with this code.
                While pBuffer Is Nothing
                    Try
                        pBuffer = topoOp.Buffer(currentBufferDbl)
                    Catch ex As COMException When ex.ErrorCode = &H80040239
                        currentBufferDbl = currentBufferDbl - 0.00005
                    End Try
                End While

                Dim pPolygon As IPolygon = pBuffer

                'update the area field
                patchArea = patchFeat.Shape
                coreArea = pPolygon
                shpArea = patchArea.Area
                CoreShpArea = coreArea.Area

                ' A patch that the inward buffer removes entirely writes no row, but it still
                ' counts toward progress and intR.
                If CoreShpArea > 0 Then
                    ' A core is split only when detaching is on and the buffer left more than one
                    ' exterior ring; a single-ring core always goes out as one row.
                    If pPolygon.ExteriorRingCount > 1 And blnExplode = True Then
                        Dim polygonArr(0 To pPolygon.ExteriorRingCount - 1) As IPolygon
                        Dim pPolygon4 As IPolygon4
                        Try
                            pPolygon4 = pPolygon
                            geomBag = pPolygon4.ConnectedComponentBag
                            geomCollection = geomBag
                        Catch ex As Exception
                            MsgBox("Error encountered trying to create buffers")
                            insFeatCur.Flush()
                            frmProgress.Close()
                            Return Nothing
                        End Try

                        geomPatch = geomCollection.Next
                        While Not geomPatch Is Nothing
                            Dim shape As IArea = geomPatch
                            Dim shpArea2 As Double = shape.Area

                            If shpArea2 > 0 Then
                                featbuf = bufferFC.CreateFeatureBuffer
                                featbuf.Shape = geomPatch
                                ' Every part of a split core gets the same Patch_Area and
                                ' Core_Area totals and its own size in Area; e.g. a 30-unit core
                                ' split 20 + 10 gives two rows, Area 20 and Area 10, both with
                                ' Core_Area 30.
                                featbuf.Value(patchAreaIdx) = shpArea
                                featbuf.Value(coreAreaIdx) = CoreShpArea
                                featbuf.Value(areaIdx) = shpArea2
                                featbuf.Value(idIdx) = patchFeat.Value(srcIDX)
                                intR += 1
                                insFeatCur.InsertFeature(featbuf)
                            End If
                            geomPatch = geomCollection.Next

                        End While
                    Else
                        featbuf = bufferFC.CreateFeatureBuffer
                        featbuf.Shape = pPolygon
                        featbuf.Value(patchAreaIdx) = shpArea
                        featbuf.Value(coreAreaIdx) = CoreShpArea
                        featbuf.Value(areaIdx) = CoreShpArea
                        featbuf.Value(idIdx) = patchFeat.Value(srcIDX)
                        intR += 1
                        insFeatCur.InsertFeature(featbuf)
                    End If

                End If

                ' Rows are flushed about every 101 patches, and DoEvents runs only on every second
                ' flush, so the UI is pumped about every 202 patches.
                If cnt > 100 Then
                    insFeatCur.Flush()
                    cnt = 0
                    If doEventsThisFlush Then
                        System.Windows.Forms.Application.DoEvents()
                        doEventsThisFlush = False
                    Else
                        doEventsThisFlush = True
                    End If
                Else
                    cnt += 1
                End If
                ' intR gains one per inserted row above and one here per input patch, so the count
                ' in the error message is not the patch count alone.
                intR += 1
                patchFeat = featCur.NextFeature

                frmProgress.Value += 1
                Me.Refresh()
            End While
        Catch ex As Exception
            ' After an error the loop stops, but the rows already inserted are still flushed below
            ' and the layer is still added.
            If patchFeat Is Nothing Then
                MsgBox("Error encountered on line " & Erl() & " with " & intR & " features run through" & vbNewLine & Err.Number & " : " & Err.Description, MsgBoxStyle.Critical, "Create Cores")
            Else
                MsgBox("Error encountered with OID " & patchFeat.OID & " on line " & Erl() & " with " & intR & " features run through" & vbNewLine & Err.Number & " : " & Err.Description, MsgBoxStyle.Critical, "Create Cores")
            End If
        End Try

        Try
            insFeatCur.Flush()
        Catch ex As Exception
            ' Failures here and in the add-to-map step are shown, and the run ends.
            frmProgress.Close()
            MsgBox("Unable to apply final change" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Create Cores")
            Return Nothing
        End Try
        CommonProcesses.Release(insFeatCur)
        CommonProcesses.Release(featCur)

        Try
            If blnAddToMap Then
                Dim lyrFLayer As IFeatureLayer
                lyrFLayer = New FeatureLayer
                lyrFLayer.FeatureClass = bufferFC

                lyrFLayer.Name = lyrFLayer.FeatureClass.AliasName
                lyrFLayer.Visible = True
                Map.AddLayer(lyrFLayer)
            End If
        Catch ex As Exception
            frmProgress.Close()
            MsgBox("Error encountered trying to add " & bufferFC.AliasName & " to the map" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Create Cores")
            Return Nothing
        End Try

        frmProgress.Close()
    End Function
    '**********************************************************************************************************************
    'This Function checks whether or not the specified shapefile exists.
    'If it doesn't exist, it is created using the specified linear reference information
    Public Function CreateCoreShapefile(ByRef folderName As String, ByRef shapefileName As String, ByRef idField As IField) As IFeatureClass
        Dim pFeatClass As IFeatureClass

        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pFields As IFields
        Dim pFieldsEdit As IFieldsEdit
        pFields = New Fields
        pFieldsEdit = CType(pFields, IFieldsEdit)
        pField = New Field
        pFieldEdit = pField

        Dim pFeatWorkspace As IFeatureWorkspace
        Dim pGeomDef As IGeometryDef
        Dim pGeomDefEdit As IGeometryDefEdit

        pGeomDef = New GeometryDef
        pGeomDefEdit = pGeomDef
        pGeomDefEdit.GeometryType = esriGeometryType.esriGeometryPolygon
        ' The output class gets the map's coordinate system, which CreateCores gives the cores.
        pGeomDefEdit.SpatialReference = Map.SpatialReference

        With pFieldEdit
            .Name = "Shape"
            .Type = esriFieldType.esriFieldTypeGeometry
            .GeometryDef = pGeomDef
        End With

        pFieldsEdit.AddField(pField)
        ' The source ID field is added as is, so the output keeps its name and type, which the
        ' alias lookup in CreateCores depends on.
        pFieldsEdit.AddField(idField)

        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Name = "Patch_Area"
            .Type = esriFieldType.esriFieldTypeDouble
            ' Area fields hold up to 20 digits with 5 after the decimal point.
            .Precision = 20
            .Scale = 5

        End With
        pFieldsEdit.AddField(pField)


        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Name = "Core_Area"
            .Type = esriFieldType.esriFieldTypeDouble
            .Precision = 20
            .Scale = 5
        End With
        pFieldsEdit.AddField(pField)


        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Name = "Area"
            .Type = esriFieldType.esriFieldTypeDouble
            .Precision = 20
            .Scale = 5
        End With
        pFieldsEdit.AddField(pField)

        'Create the feature class
        Dim sfw As IWorkspaceFactory = New ShapefileWorkspaceFactory()

        pFeatWorkspace = sfw.OpenFromFile(folderName, 0)
        ' A failed open is taken to mean the shapefile does not exist yet.
        Try
            pFeatClass = pFeatWorkspace.OpenFeatureClass(shapefileName)
        Catch ex As Exception
        End Try

        'Delete the dataset if it exists
        Try
            ' An existing shapefile of that name is deleted so it can be recreated with the fields
            ' above; if it cannot be deleted, the create step still runs against that name.
            If pFeatClass Is Nothing = False Then
                With CType(pFeatClass, IDataset)
                    If .CanDelete Then
                        .Delete()
                    End If
                End With
            End If
        Catch ex As Exception
            Throw New Exception("Error encountered trying to delete " & shapefileName)
        End Try
        Try
            'Create a feature class with the proposed fields
            pFeatClass = pFeatWorkspace.CreateFeatureClass(shapefileName, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Catch ex As Exception
            Throw New Exception("Unable to create " & shapefileName)
        End Try

        Return pFeatClass
    End Function

End Class
