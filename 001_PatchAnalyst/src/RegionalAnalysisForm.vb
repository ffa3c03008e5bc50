' Runs a per-region patch-statistics analysis on a feature layer in ArcMap and writes the results
' to a dBase table. The form lists the map's feature layers and their fields, and the OK handler
' gathers the sorted region values and adds area and perimeter fields to the source layer. It then
' calls RunRegionalSpatialStats once per region, or once for the whole landscape. Each run copies
' the layer into the output folder as a stripped-down shapefile and writes one row per class
' holding the chosen statistics, then deletes the copy. The first run creates the output table and
' later runs append to it. At the end the table is reopened and added to the map.
Imports System.IO
Imports System.Windows.Forms

Imports ESRI.ArcGIS.Catalog.DAConnection
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ArcCatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessor

Public Class RegionalAnalysisForm

    ''' <summary>
    ''' Application hook passed to the constructor; Map, cmdOK_Click and the analysis all reach the
    ''' map document through it, so it must be set before the form loads.
    ''' </summary>
    Dim m_pArcMapHook As ESRI.ArcGIS.Framework.IApplication
    Private m_saveDialog As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' Creates the save dialog on first use and reuses it afterwards, so its last FileName persists
    ''' between clicks.
    ''' </summary>
    Private ReadOnly Property cmnDlgSave() As System.Windows.Forms.SaveFileDialog
        Get
            If m_saveDialog Is Nothing Then
                m_saveDialog = New System.Windows.Forms.SaveFileDialog
            End If

            Return m_saveDialog
        End Get
    End Property

    ''' <summary>
    ''' Reads the focus map from the hook's document on every call, so the layer list and layer
    ''' lookups follow whichever data frame is active at that moment.
    ''' </summary>
    Public ReadOnly Property Map() As IMap
        Get
            Dim pArcMxDoc As IMxDocument
            pArcMxDoc = m_pArcMapHook.Document
            Return pArcMxDoc.FocusMap
        End Get
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lists only feature layers by name; other layer types are skipped. The later lookup goes by
    ''' this name through FindLayerByName.
    ''' </summary>
    Private Sub PopulateLayerList()
        Dim pLayer As ILayer
        ' clear layer list box
        lstLayers.Items.Clear()
        If Map.LayerCount < 1 Then
        Else ' populate listbox
            Dim pEnumLayer As IEnumLayer
            ' Passing Nothing with True enumerates every layer recursively, so feature layers
            ' nested in group layers are listed too.
            pEnumLayer = Map.Layers(Nothing, True)
            pLayer = pEnumLayer.Next
            Do Until pLayer Is Nothing
                If TypeOf pLayer Is IFeatureLayer Then
                    lstLayers.Items.Add(pLayer.Name)
                End If
                pLayer = pEnumLayer.Next
            Loop
        End If

    End Sub


    ''' <summary>
    ''' Validates the chosen layer, fields and output path, runs the analysis once per region (class
    ''' mode) or once for the whole layer (landscape mode), then adds the finished table to the map.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' Upper bound of the statistic name array, so it holds 15 names (indexes 0 to 14). These
        ' names are also the statistic field names that AddOtherFields creates in the output
        ' table.
        Const numFunct As Short = 14
        Dim result As MsgBoxResult
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pFWorkspace As IFeatureWorkspace
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim i As Short
        Dim blnFirstTime As Boolean
        Dim pFLayer As ILayer
        Dim strFunctList(numFunct) As String

        lblStatus.Text = "Initializing"
        ' The work runs on the UI thread, so the form is repainted by hand to show each status
        ' text before the long steps block it.
        Me.Refresh()

        strFunctList(0) = "CA"
        strFunctList(1) = "TLA"
        strFunctList(2) = "NumP"
        strFunctList(3) = "MPS"
        strFunctList(4) = "MedPS"
        strFunctList(5) = "PSCoV"
        strFunctList(6) = "PSSD"
        strFunctList(7) = "TE"
        strFunctList(8) = "ED"
        strFunctList(9) = "MPE"
        strFunctList(10) = "MSI"
        strFunctList(11) = "AWMSI"
        strFunctList(12) = "MPAR"
        strFunctList(13) = "MPFD"
        strFunctList(14) = "AWMPFD"

        Dim ClassField As String
        ClassField = cboClass.Text
        Dim ClassValue() As Object
        Dim RegionField As String
        RegionField = cboRegion.Text


        pMxDoc = m_pArcMapHook.Document
        pMap = pMxDoc.FocusMap
        pFLayer = FindLayerByName(pMap, lstLayers.Text)

        lblStatus.Text = "Initializing - Creating list of region values"
        Dim lRegionValues() As Object = GetClassList(pFLayer, RegionField)
        ' Sorting makes regions run, and rows get appended, in ascending value order.
        Call Array.Sort(lRegionValues)

        If optClass.Checked = True Then
            lblStatus.Text = "Initializing - Creating list of class values"
            ClassValue = GetClassList(pFLayer, ClassField)
            Call Array.Sort(ClassValue)
        End If

        ' UBound 50 or more means at least 51 values, which the message reports as more than 50;
        ' the user may still go on.
        If UBound(lRegionValues) > 49 Then
            result = MsgBox("Regions field has more than 50 unique records." + vbNewLine + "CONTINUE?", MsgBoxStyle.YesNo, "Regions Count")
            If result = MsgBoxResult.No Then Exit Sub
        End If
        ' UBound below 1 means at most one value, and -1 for an empty list, which leaves no
        ' region to run whatever the answer.
        If UBound(lRegionValues) < 1 Then
            result = MsgBox("Regions field has 1 or less unique records." + vbNewLine + "CONTINUE?", MsgBoxStyle.YesNo, "Regions Count")
            If result = MsgBoxResult.No Or UBound(lRegionValues) < 0 Then Exit Sub
        End If

        If optClass.Checked = True Then
            ' Here an empty class list can still be confirmed. The runs then go ahead, because the
            ' class list each run iterates is rebuilt from the copied layer.
            If UBound(ClassValue) < 1 Then
                result = MsgBox("Class field has 1 or less unique records." + vbNewLine + "CONTINUE?", MsgBoxStyle.YesNo, "Class Count")
                If result = MsgBoxResult.No Then Exit Sub
            End If
        End If
        ' The path is needed both for the copy's folder and for the table itself, so the check
        ' comes before any work starts.
        If txtTableName.Text = "" Then
            MsgBox("No filename provided for output table", MsgBoxStyle.Exclamation, "Missing Information")
            Exit Sub
        End If

        lblStatus.Text = "Calculating area and perimeter on source layer"
        Me.Refresh()
        ' Runs before any region so that each per-run copy made in RunRegionalSpatialStats starts
        ' from the updated source layer.
        Call AddAreaAndPerimFields(pFLayer, True)

        If optClass.Checked = True Then
            ' The flag is passed as blnAppend. False makes the first run create or overwrite the
            ' table, and it is set to True after each run so the later runs append.
            blnFirstTime = False            'start a new output table
            lblStatus.Text = "Processing  --  " & RegionField & " = " & lRegionValues(0) & "   (0% complete)"
            Me.Refresh()
            For i = 0 To UBound(lRegionValues)
                Try
                    ' An exception in one region's run is shown and ends the analysis; the rows of
                    ' the regions before it stay in the table.
                    Call Me.RunRegionalSpatialStats(m_pArcMapHook, pFLayer.Name, ClassField, False, _
                        False, txtTableName.Text, blnFirstTime, strFunctList, Not optClass.Checked, False, RegionField, (lRegionValues(i)))
                Catch ex As Exception
                    MsgBox("Error encountered with " & RegionField & " = " & lRegionValues(i) & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Analysis by Regions")
                    Exit Sub
                End Try
                blnFirstTime = True             'the remaining runs will append to existing table
                ' Percentage after finishing region i: with 4 regions, i = 0 gives Int(1/4*100) =
                ' 25 and i = 3 gives 100.
                lblStatus.Text = "Processing  --  " & RegionField & " = " & lRegionValues(i) & "   (" & Int(((i + 1) / (UBound(lRegionValues) + 1)) * 100) & "% complete)"
                Me.Refresh()
            Next i
        Else
            blnFirstTime = False            'start a new output table
            ' In landscape mode the region field acts as the class field and no region filter is
            ' used, so each region value becomes one row in a single run.
            Me.RunRegionalSpatialStats(m_pArcMapHook, pFLayer.Name, RegionField, False, _
                False, txtTableName.Text, blnFirstTime, strFunctList, Not optClass.Checked, False, "", Nothing)
        End If
        lblStatus.Text = "FINISHED"

        pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory

        ' The output table is opened through a shapefile workspace on its folder, the same way it
        ' was created.
        pFWorkspace = pWorkspaceFactory.OpenFromFile(System.IO.Path.GetDirectoryName(txtTableName.Text), 0)

        Dim pOutputTable As ITable
        ' The table name is the text after the last separator, so a path ending in \stats.dbf
        ' yields stats.dbf.
        pOutputTable = pFWorkspace.OpenTable(Mid(txtTableName.Text, InStrRev(txtTableName.Text, IO.Path.DirectorySeparatorChar) + 1))
        Call Add_Table_TOC(m_pArcMapHook, pOutputTable, True)

    End Sub



    ''' <summary>
    ''' Resets the form on open: it lists the map's feature layers, clears the output path and shows
    ''' an idle status.
    ''' </summary>
    Private Sub frmRegionalAnalysis_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Call PopulateLayerList()
        txtTableName.Text = ""
        lblStatus.Text = "Idle"
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Fills the class combo with the selected layer's fields, then copies the same items into the
    ''' region combo so both offer one field list.
    ''' </summary>
    Private Sub lstLayers_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLayers.SelectedIndexChanged
        Dim pFLayer As ILayer
        pFLayer = FindLayerByName(Map, lstLayers.Text)
        Call PopulateFieldListBox(pFLayer, cboClass)

        Dim i As Short
        cboRegion.Items.Clear()
        For i = 0 To cboClass.Items.Count - 1
            cboRegion.Items.Add(cboClass.Items(i))
        Next

    End Sub
    ''' <summary>
    ''' Computes the statistics named in CheckedBoxes for each class value of a temporary copy of
    ''' the layer, limited to one region unless blnLandscape is set. It writes one output row per
    ''' class that has features. All arguments are ByRef, but only local variables are reassigned.
    ''' </summary>
    Friend Sub RunRegionalSpatialStats(ByRef ArcMapApp As ESRI.ArcGIS.Framework.IApplication, _
                ByRef ThemeName As String, ByRef ClassField As String, ByRef blnRaster As Boolean, _
                ByRef blnAddNewLayerToMap As Boolean, ByRef NewTableFileName As String, _
                ByRef blnAppend As Boolean, ByRef CheckedBoxes() As String, ByRef blnLandscape As Boolean, _
                ByRef blnAsHectares As Boolean, ByRef RegionField As String, ByRef RegionValue As Object)

        Dim pInputFeatureClass As IFeatureClass
        Dim pLayer As ILayer
        Dim pCurrentDataset As IDataset
        Dim bDesiredStatistic As Double
        Dim currentFunctName As String
        Dim strWhereClause As String
        Dim strStatField As String
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim AreaDivisor As Integer
        Dim pFClassCursor As ICursor
        Dim pFClassCursor2 As ICursor
        Dim i As Short
        Dim j As Short
        Dim pFeature2 As IRow
        Dim pOutputRow As IRow
        Dim pOutputTable As ITable
        Dim strSQL As String
        Dim strSQLLandscape As String
        Dim strRegionalSQL As String
        Dim ClassValues() As Object

        Dim blnIsPolygon As Boolean

        ' get the activeview it can be either the map or pagelayout
        ' so use the FocusMap
        pMxDoc = ArcMapApp.Document
        pMap = pMxDoc.FocusMap

        ' find theme in map
        pLayer = FindLayerByName(pMap, ThemeName)
        ' A missing layer ends the run with a message rather than an exception, so cmdOK_Click
        ' goes on to the next region.
        If pLayer Is Nothing Then
            MsgBox("Layer '" + ThemeName + "' could not be found on map." + vbNewLine + "Cannot continue", MsgBoxStyle.Exclamation, "Missing Data")
            Exit Sub
        Else
            pInputFeatureClass = CType(pLayer, IFeatureLayer).FeatureClass
        End If

        If pInputFeatureClass.FindField(ClassField) = -1 Then            'check for existence of Class field
            MsgBox("Could not find class field '" + ClassField + "' in layer '" + ThemeName + "'." + vbNewLine + "Cannot continue.", MsgBoxStyle.Exclamation, "Missing Field")
            Exit Sub
        End If

        If blnLandscape = False Then            'check for existence of Region field
            If pInputFeatureClass.FindField(RegionField) = -1 Then
                MsgBox("Could not find region field '" + RegionField + "' in layer '" + ThemeName + "'." + vbNewLine + "Cannot continue.", MsgBoxStyle.Exclamation, "Missing Field")
                Exit Sub
            End If
        End If

        ' all of the statistics will be based on Input Layer
        ' Copy the layer to the workspace
        If blnLandscape = False Then
            ' The copy goes into the output table's folder and keeps only geometry, ID, area and
            ' perimeter fields plus the class field and the region field (region only when
            ' filtering by region).
            pCurrentDataset = CopyAndRemoveFields(System.IO.Path.GetDirectoryName(NewTableFileName), pInputFeatureClass, ClassField, RegionField)
        Else
            pCurrentDataset = CopyAndRemoveFields(System.IO.Path.GetDirectoryName(NewTableFileName), pInputFeatureClass, ClassField, "")
        End If

        ' From here on every query runs against the copy through a new layer that is never added
        ' to the map. That copy is deleted on each exit path after this point that is shown below.
        pInputFeatureClass = pCurrentDataset
        pLayer = New ESRI.ArcGIS.Carto.FeatureLayer
        CType(pLayer, IFeatureLayer).FeatureClass = pInputFeatureClass

        ' get the class and region fields.  These are objects 
        Dim pClassFld As IField
        Dim pRegionFld As IField
        ' The field objects are taken from the copy so that their types decide how the where
        ' clauses quote values and how the region column is typed.
        pClassFld = pInputFeatureClass.Fields.Field(pInputFeatureClass.FindField(ClassField))
        If blnLandscape = False Then 'if not landscape level analysis then get region field
            pRegionFld = pInputFeatureClass.Fields.Field(pInputFeatureClass.FindField(RegionField))
        Else
            pRegionFld = Nothing
        End If

        ' get the class values that we will iterate through
        ClassValues = GetClassList(pLayer, ClassField)

        ' set the divisor to convert Map Area units to appropriate units
        ' assuming area is initially in Map Area units
        If blnAsHectares = True Then
            ' Meters divide by 10000 to give hectares, feet and yards use the divisors shown, and
            ' any other map unit leaves area unchanged. cmdOK_Click passes False for
            ' blnAsHectares, so the divisor is 1 from this form.
            Select Case pMap.MapUnits
                Case ESRI.ArcGIS.esriSystem.esriUnits.esriMeters
                    AreaDivisor = 10000 'sq meters to hectares
                Case ESRI.ArcGIS.esriSystem.esriUnits.esriFeet
                    AreaDivisor = 4840
                Case ESRI.ArcGIS.esriSystem.esriUnits.esriYards
                    AreaDivisor = 43560
                Case Else
                    AreaDivisor = 1
            End Select
        Else
            AreaDivisor = 1
        End If

        ' this is the main part of this subroutine.  We 
        ' create one overall table that has a field for 
        ' each of the statistics and stores distinct values 
        ' for each of the classes from the InputClassField
        ' Statistics are added to the output table as additional
        ' rows until summary stats for each class have been computed
        If blnAppend = False Then
            If blnLandscape = False Then
                ' The region column in the output copies the source type in broad terms: string
                ' stays string, and every other type becomes integer.
                If pRegionFld.Type = esriFieldType.esriFieldTypeString Then
                    pOutputTable = CreateOutputTable(NewTableFileName, RegionField, esriFieldType.esriFieldTypeString)
                Else
                    pOutputTable = CreateOutputTable(NewTableFileName, RegionField, esriFieldType.esriFieldTypeInteger)
                End If
            Else
                pOutputTable = CreateOutputTable(NewTableFileName, "", esriFieldType.esriFieldTypeInteger)
            End If
        Else
            pOutputTable = GetOutputTable(NewTableFileName)
        End If

        ' Appended runs reuse the existing columns, because AddOtherFields adds only the names the
        ' table lacks.
        Call AddOtherFields(pOutputTable, CheckedBoxes)

        strRegionalSQL = ""
        If blnLandscape = False Then
            If pRegionFld.Type = esriFieldType.esriFieldTypeString Then
                ' String values are quoted and any single quote is doubled: a region O'Hara
                ' becomes RegionField = 'O''Hara'. Appending an empty string turns a null value
                ' into empty text.
                strWhereClause = RegionField & " = '" & Replace(RegionValue & "", "'", "''") & "'"
                ' This cursor only tests that the layer can be queried with the region filter. It
                ' is replaced before any statistic uses it.
                pFClassCursor = getCursor(pLayer, strWhereClause)
                If pFClassCursor Is Nothing Then
                    MsgBox("Unable to search the layer.", MsgBoxStyle.Critical, "frmRegionalAnalysis.RunRegionalSpatialStats")
                    pCurrentDataset.Delete()
                    Exit Sub
                End If
                strRegionalSQL = RegionField & " = '" & Replace(RegionValue & "", "'", "''") & "'"
            Else
                ' Non-string values are written bare, e.g. RegionField = 3.
                strWhereClause = RegionField & " = " & RegionValue
                pFClassCursor = getCursor(pLayer, strWhereClause)
                If pFClassCursor Is Nothing Then
                    MsgBox("Unable to search the layer.", MsgBoxStyle.Critical, "frmRegionalAnalysis.RunRegionalSpatialStats")
                    pCurrentDataset.Delete()
                    Exit Sub
                End If
                strRegionalSQL = RegionField & " = " & RegionValue
            End If
        End If

        ' One pass per class value. Each pass builds the class filter, combines it with the region
        ' filter, and writes at most one output row.
        For i = 0 To UBound(ClassValues)
            If pClassFld.Type = esriFieldType.esriFieldTypeString Then
                strWhereClause = ClassField & " = '" & Replace(ClassValues(i) & "", "'", "''") & "'"
                pFClassCursor = getCursor(pLayer, strWhereClause)
                If pFClassCursor Is Nothing Then
                    MsgBox("Unable to search the layer.", MsgBoxStyle.Critical, "frmRegionalAnalysis.RunRegionalSpatialStats")
                    pCurrentDataset.Delete()
                    Exit Sub
                End If
                strSQLLandscape = ClassField & " = '" & Replace(ClassValues(i) & "", "'", "''") & "'"
            Else
                strWhereClause = ClassField & " = " & ClassValues(i)
                pFClassCursor = getCursor(pLayer, strWhereClause)
                If pFClassCursor Is Nothing Then
                    MsgBox("Unable to search the layer.", MsgBoxStyle.Critical, "frmRegionalAnalysis.RunRegionalSpatialStats")
                    pCurrentDataset.Delete()
                    Exit Sub
                End If
                strSQLLandscape = ClassField & " = " & ClassValues(i)
            End If

            If blnLandscape = True Then
                pFClassCursor2 = getCursor(pLayer, strSQLLandscape)
            Else
                ' Combined filter for one region and one class, e.g. Zone = 'North' AND Cover = 4.
                strSQL = strRegionalSQL + " AND " + strSQLLandscape
                pFClassCursor2 = getCursor(pLayer, strSQL)
            End If

            pFeature2 = pFClassCursor2.NextRow
            ' A class with no features in this region (or in the layer, in landscape mode) gets no
            ' row at all.
            If pFeature2 Is Nothing Then GoTo NextClassValue

            ' add a row to the output table
            pOutputRow = pOutputTable.CreateRow
            ' The current date and time are written into the string RunDate column, so rows from
            ' separate runs can be told apart.
            pOutputRow.Value(pOutputRow.Fields.FindField("RunDate")) = Now
            ' The Class column is a string, so numeric class values are stored as text.
            pOutputRow.Value(pOutputRow.Fields.FindField("Class")) = ClassValues(i)
            If blnLandscape = False Then
                pOutputRow.Value(pOutputRow.Fields.FindField(RegionField)) = RegionValue
            End If

            ' The shape index and fractal dimension functions take the polygon flag. cmdOK_Click
            ' passes False for blnRaster, so it is True from this form.
            blnIsPolygon = Not blnRaster

            For j = 0 To UBound(CheckedBoxes)
                strWhereClause = ""
                ' The cursors are rebuilt for every statistic because an ICursor is forward-only
                ' and each Get function reads through its rows. The empty where clause selects
                ' every feature of the copy.
                pFClassCursor = getCursor(pLayer, strWhereClause)
                If blnLandscape = False Then
                    strSQL = strRegionalSQL + " AND " + strSQLLandscape
                    pFClassCursor2 = getCursor(pLayer, strSQL)
                Else
                    pFClassCursor2 = getCursor(pLayer, strSQLLandscape)
                End If

                currentFunctName = CheckedBoxes(j)
                If currentFunctName = "CA" Then
                    bDesiredStatistic = GetCA(pFClassCursor2) / AreaDivisor
                    strStatField = "CA"
                ElseIf currentFunctName = "TLA" Then
                    If blnLandscape = True Then
                        ' Total landscape area is the whole copy in landscape mode, but only the
                        ' current region when filtering by region, since strRegionalSQL holds the
                        ' region clause alone.
                        bDesiredStatistic = GetTLA(pFClassCursor) / AreaDivisor
                    Else
                        bDesiredStatistic = GetTLA(getCursor(pLayer, strRegionalSQL)) / AreaDivisor
                    End If
                    strStatField = "TLA"
                ElseIf currentFunctName = "NumP" Then
                    bDesiredStatistic = GetNumOfPatches(pFClassCursor2)
                    strStatField = "NumP"
                ElseIf currentFunctName = "MPS" Then
                    ' Area-based statistics are divided by AreaDivisor. Counts, coefficient of
                    ' variation and edge measures are stored unchanged.
                    bDesiredStatistic = GetMPS(pFClassCursor2) / AreaDivisor
                    strStatField = "MPS"
                ElseIf currentFunctName = "MedPS" Then
                    bDesiredStatistic = GetMedPS(pFClassCursor2) / AreaDivisor
                    strStatField = "MedPS"
                ElseIf currentFunctName = "PSCoV" Then
                    bDesiredStatistic = GetPSCoV(pFClassCursor2)
                    strStatField = "PSCoV"
                ElseIf currentFunctName = "PSSD" Then
                    bDesiredStatistic = GetPSSD(pFClassCursor2) / AreaDivisor
                    strStatField = "PSSD"
                ElseIf currentFunctName = "TE" Then
                    bDesiredStatistic = GetTE(pFClassCursor2)
                    strStatField = "TE"
                ElseIf currentFunctName = "ED" Then
                    ' Edge density reads the TE and TLA values already set on this row, so those
                    ' names must come earlier in CheckedBoxes. The list from cmdOK_Click has TLA
                    ' at index 1, TE at 7 and ED at 8.
                    bDesiredStatistic = pOutputRow.Value(pOutputRow.Fields.FindField("TE")) / pOutputRow.Value(pOutputRow.Fields.FindField("TLA"))
                    strStatField = "ED"
                ElseIf currentFunctName = "MPE" Then
                    bDesiredStatistic = GetMPE(pFClassCursor2)
                    strStatField = "MPE"
                ElseIf currentFunctName = "MSI" Then
                    bDesiredStatistic = GetMSI(pFClassCursor2, blnIsPolygon)
                    strStatField = "MSI"
                ElseIf currentFunctName = "AWMSI" Then
                    bDesiredStatistic = GetAWMSI(pFClassCursor2, blnIsPolygon)
                    strStatField = "AWMSI"
                ElseIf currentFunctName = "MPAR" Then
                    ' This ratio has area in its denominator, so it is multiplied by the divisor
                    ' instead of divided.
                    bDesiredStatistic = GetMPAR(pFClassCursor2) * AreaDivisor
                    strStatField = "MPAR"
                ElseIf currentFunctName = "MPFD" Then
                    bDesiredStatistic = GetMPFD(pFClassCursor2, blnIsPolygon)
                    strStatField = "MPFD"
                ElseIf currentFunctName = "AWMPFD" Then
                    bDesiredStatistic = GetAWMPFD(pFClassCursor2, blnIsPolygon)
                    strStatField = "AWMPFD"
                ElseIf currentFunctName = "SDI" Then
                    ' These two take the layer and class field rather than a cursor, so they see
                    ' the whole copy regardless of region.
                    bDesiredStatistic = GetSDI(pLayer, ClassField)
                    strStatField = "SDI"
                ElseIf currentFunctName = "SEI" Then
                    bDesiredStatistic = GetSEI(pLayer, ClassField)
                    strStatField = "SEI"
                ElseIf currentFunctName = "TCA" Then
                    ' TCA and CAD use the unfiltered cursor over the whole copy.
                    bDesiredStatistic = GetTLA(pFClassCursor) / AreaDivisor
                    strStatField = "TCA"
                ElseIf currentFunctName = "CAD" Then
                    bDesiredStatistic = GetCAD(pFClassCursor2, pFClassCursor)
                    strStatField = "CAD"
                ElseIf currentFunctName = "TCAI" Then
                    bDesiredStatistic = GetTCAI(pFClassCursor2)
                    strStatField = "TCAI"
                End If

                ' Each statistic lands in the column of the same name that AddOtherFields created.
                pOutputRow.Value(pOutputRow.Fields.FindField(strStatField)) = bDesiredStatistic
            Next
            ' The row is saved only after all statistics are set, so each class gets one complete
            ' row.
            pOutputRow.Store()

' Target of the skip for classes with no features; it falls through to the next class value.
NextClassValue:
        Next

        ' Removes the temporary shapefile copy once every class has been written.
        pCurrentDataset.Delete()

    End Sub
    ''' <summary>
    ''' Copies the feature class into a shapefile workspace in strDirectory, choosing a free name,
    ''' and clears read-only attributes on the copied files. It then deletes every attribute field
    ''' except geometry, ID, area and perimeter fields and the class and region fields, and returns
    ''' the copy.
    ''' </summary>
    Public Function CopyAndRemoveFields(ByRef strDirectory As String, ByRef fcOriginal As IFeatureClass, ByRef ClassField As String, ByRef RegionField As String) As IDataset
        Dim pOriginalDataset As IDataset
        Dim pNewDataset As IDataset
        Dim pTempTable2 As ITable
        Dim pNewFields As IFields
        Dim pNewFieldsEdit As IFieldsEdit
        Dim pField As IField

        Dim pFieldList(0) As IField

        Dim i As Short
        Dim j As Short
        Dim k As Short

        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pFWorkspace As IFeatureWorkspace
        Dim strDirName As String

        strDirName = strDirectory
        pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
        pFWorkspace = pWorkspaceFactory.OpenFromFile(strDirName, 0)


        pOriginalDataset = fcOriginal

        If pOriginalDataset.CanCopy = True Then
            ' If the alias name is taken, numbered names are tried. With roads.shp present,
            ' roads_1.shp, roads_2.shp and so on are checked until one does not exist.
            If File.Exists(System.IO.Path.Combine(strDirName, fcOriginal.AliasName + ".shp")) = True Then
                Dim strTempFileName As String
                strTempFileName = fcOriginal.AliasName
                ' The base is cut to 25 characters for one-digit suffixes and to 24 from suffix 10
                ' on, which keeps the name plus suffix within a fixed length.
                If Len(strTempFileName) > 25 Then strTempFileName = strTempFileName.Substring(0, 25)
                For i = 1 To 9999
                    If i = 10 And Len(strTempFileName) > 24 Then strTempFileName = strTempFileName.Substring(0, 24)
                    If File.Exists(strDirName + IO.Path.DirectorySeparatorChar + strTempFileName + "_" + i.ToString + ".shp") = False Then Exit For
                Next
                pNewDataset = pOriginalDataset.Copy(strTempFileName + "_" + i.ToString, pFWorkspace)
            Else
                pNewDataset = pOriginalDataset.Copy(fcOriginal.AliasName, pFWorkspace)
            End If
        Else
            MsgBox("There is a copy restriction on this shapefile.  Could not create a copy.", MsgBoxStyle.Critical, "Shapefile Copy Failed")
            ' In this case the function returns Nothing and no copy is made.
            Exit Function
        End If

        Dim FileExtensions(5) As String

        FileExtensions(0) = ".dbf"
        FileExtensions(1) = ".shp"
        FileExtensions(2) = ".shx"
        FileExtensions(3) = ".sbn"
        FileExtensions(4) = ".sbx"
        FileExtensions(5) = ".prj"

        ' The six shapefile component files of the copy are set to normal attributes when present,
        ' so a read-only source does not leave an undeletable or uneditable copy.
        For k = 0 To UBound(FileExtensions)
            If File.Exists(strDirName + IO.Path.DirectorySeparatorChar + pNewDataset.Name + FileExtensions(k)) = True Then
                File.SetAttributes(strDirName + IO.Path.DirectorySeparatorChar + pNewDataset.Name + FileExtensions(k), FileAttributes.Normal)
            End If
        Next

        ' initialize the new table to be created
        pTempTable2 = CType(pNewDataset, ITable)

        ' now get the fields collection from 
        ' the output table so we can add our fields
        ReDim pFieldList(0)
        pNewFields = pTempTable2.Fields
        pNewFieldsEdit = pNewFields

        For j = 0 To pNewFields.FieldCount - 1
            pField = pNewFields.Field(j)

            ' Names are compared in upper case, so matching ignores case. Each Case with an empty
            ' body keeps that field, and only Case Else marks a field for deletion.
            Select Case UCase(pField.Name)
                Case "SHAPE"
                Case "FID"
                Case "FD"
                Case "AREA"
                Case "PERIMETER"
                Case "PATCH_AREA"
                Case "CORE_AREA"
                Case UCase(ClassField)
                Case UCase(RegionField)
                Case Else
                    pFieldList(UBound(pFieldList)) = pField
                    ReDim Preserve pFieldList(UBound(pFieldList) + 1)
            End Select
        Next
        If UBound(pFieldList) > 0 Then ReDim Preserve pFieldList(UBound(pFieldList) - 1)

        ' An empty first slot means no field was marked, so nothing is deleted.
        If Not pFieldList(0) Is Nothing Then
            For j = 0 To UBound(pFieldList)
                pTempTable2.DeleteField(pFieldList(j))
            Next
        End If
        CopyAndRemoveFields = pNewDataset
    End Function


    ''' <summary>
    ''' Both option handlers act only for the button that became checked. They enable the class
    ''' label and combo exactly when class mode is chosen, which ignores the event raised by the
    ''' button being unchecked.
    ''' </summary>
    Private Sub optClass_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optClass.CheckedChanged
        If eventSender.Checked Then
            lblClass.Enabled = optClass.Checked
            cboClass.Enabled = optClass.Checked
        End If

    End Sub

    Private Sub optLandscape_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optLandscape.CheckedChanged
        If eventSender.Checked Then
            lblClass.Enabled = optClass.Checked
            cboClass.Enabled = optClass.Checked
        End If

    End Sub


    ''' <summary>
    ''' Clicking the path box opens the save dialog and shows the chosen path.
    ''' </summary>
    Private Sub txtTableName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableName.Click
        GetSaveLocation()
        txtTableName.Text = cmnDlgSave.FileName
    End Sub
    ''' <summary>
    ''' Asks for a .dbf path and confirms before an existing file is chosen. The path is only stored
    ''' in the text box here; the file is written later by CreateOutputTable.
    ''' </summary>
    Sub GetSaveLocation(Optional ByRef blnOverwrite As Boolean = False)
        cmnDlgSave.OverwritePrompt = True
        cmnDlgSave.Filter = "DBase IV(*.dbf)|*.dbf"
        cmnDlgSave.ShowDialog()
        txtTableName.Text = cmnDlgSave.FileName
    End Sub

    ''' <summary>
    ''' Builds the output schema (RunDate string, an optional region column of the given type, and a
    ''' Class string) and creates the dBase table at TableLocation. An existing file there is
    ''' deleted first. Returns Nothing if the existing file cannot be opened or deleted.
    ''' </summary>
    Private Function CreateOutputTable(ByRef TableLocation As String, ByRef RegionFieldName As String, ByRef RegionFieldType As ESRI.ArcGIS.Geodatabase.esriFieldType) As ITable
        Dim pNewFields As IFields
        Dim pNewFieldsEdit As IFieldsEdit
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pTable As ITable   'the new table to be returned
        Dim pDataset As IDataset
        Dim strPath As String
        Dim strTableName As String
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pFWorkspace As IFeatureWorkspace

        pNewFields = New Fields                     'create the fields collection
        pNewFieldsEdit = pNewFields
        pField = New Field                          'create the RunDate field
        pFieldEdit = pField
        With pFieldEdit         'assign values to field properties
            .Name = "RunDate"
            .Type = esriFieldType.esriFieldTypeString
            .Precision = 25
        End With
        pNewFieldsEdit.AddField(pField)             'add the RunDate field

        ' Landscape runs pass an empty name, so their tables have no region column.
        If Not RegionFieldName = "" Then
            pField = New Field                          'create the RegionField
            pFieldEdit = pField
            With pFieldEdit         'assign values to field properties
                .Name = RegionFieldName
                .Type = RegionFieldType
                .Precision = 40
            End With
            pNewFieldsEdit.AddField(pField)             'add the region field
        End If

        pField = New Field                          'create the Class
        pFieldEdit = pField
        With pFieldEdit             'assign values to field properties
            .Name = "Class"
            .Type = esriFieldType.esriFieldTypeString
            .Precision = 40
        End With
        pNewFieldsEdit.AddField(pField)             'add the Class field 

        If File.Exists(TableLocation) = True Then
            strPath = System.IO.Path.GetDirectoryName(TableLocation)
            strTableName = Mid(TableLocation, InStrRev(TableLocation, IO.Path.DirectorySeparatorChar) + 1)
            pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
            pFWorkspace = pWorkspaceFactory.OpenFromFile(strPath, 0)
            ' Opening the existing file is guarded so that a table locked elsewhere gives a
            ' message, not an exception. Normal error handling resumes right after.
            On Error Resume Next
            pTable = pFWorkspace.OpenTable(strTableName)
            If Err.Number <> 0 Then
                MsgBox("Cannot access " + TableLocation + vbNewLine + "File may be opened somewhere else", MsgBoxStyle.Exclamation, "File Access Error")
                Exit Function
            End If
            On Error GoTo 0
            pDataset = CType(pTable, IDataset)
            If pDataset.CanDelete Then
                pDataset.Delete()
            Else
                MsgBox("Cannot delete " + TableLocation, MsgBoxStyle.Exclamation, "Cannot Overwrite File")
                Exit Function
            End If
            ' The table is created under the file name without its extension: stats.dbf becomes
            ' stats.
            pTable = pFWorkspace.CreateTable(strTableName.Substring(0, InStrRev(strTableName, ".") - 1), pNewFields, Nothing, Nothing, "")
        Else
            strPath = System.IO.Path.GetDirectoryName(TableLocation)
            strTableName = Mid(TableLocation, InStrRev(TableLocation, IO.Path.DirectorySeparatorChar) + 1)
            pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
            pFWorkspace = pWorkspaceFactory.OpenFromFile(strPath, 0)
            pTable = pFWorkspace.CreateTable(strTableName.Substring(0, InStrRev(strTableName, ".") - 1), pNewFields, Nothing, Nothing, "")
        End If

        CreateOutputTable = pTable

    End Function


    ''' <summary>
    ''' Adds a single-precision column (precision 30, scale 16) for each statistic name the table
    ''' does not already have. Existing columns are left as they are, so appended runs add nothing
    ''' new.
    ''' </summary>
    Private Function AddOtherFields(ByRef TargetTable As ITable, ByRef FieldList() As String)
        Dim pField As IField
        Dim sFieldName As String
        Dim pFieldType As esriFieldType
        Dim i As Short
        Dim lPrecision As Short
        Dim lScale As Short
        Dim pFieldEdit As IFieldEdit

        For i = 0 To UBound(FieldList)
            pFieldType = esriFieldType.esriFieldTypeSingle
            lPrecision = 30
            lScale = 16
            sFieldName = FieldList(i)
            If TargetTable.FindField(sFieldName) = -1 Then
                pField = New Field                          'create the Field
                pFieldEdit = pField
                With pFieldEdit         'assign values to field properties
                    .Name = sFieldName
                    .Type = pFieldType
                    .Precision = lPrecision
                    .Scale = lScale
                End With
                TargetTable.AddField(pField)             'add the field 
            End If
        Next i


    End Function

    ''' <summary>
    ''' Opens an existing output table for appending. If the file is missing it shows a message and
    ''' returns Nothing.
    ''' </summary>
    Private Function GetOutputTable(ByRef TableFileName As String) As ITable
        Dim pOutputTable As ITable
        Dim pDirectoryName As String
        Dim pFWorkspace As IFeatureWorkspace
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pTableName As String

        If File.Exists(TableFileName) = True Then
            pDirectoryName = System.IO.Path.GetDirectoryName(TableFileName)
            ' As in CreateOutputTable, the name keeps its extension here, e.g. stats.dbf, and the
            ' shapefile workspace opens it by that name.
            pTableName = Mid(TableFileName, InStrRev(TableFileName, IO.Path.DirectorySeparatorChar) + 1)
            pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
            pFWorkspace = pWorkspaceFactory.OpenFromFile(pDirectoryName, 0)
            pOutputTable = pFWorkspace.OpenTable(pTableName)
        Else
            MsgBox(TableFileName + " could not be opened.", MsgBoxStyle.Critical, "frmRegionalAnalysis.GetOutputTable")
            Exit Function
        End If

        GetOutputTable = pOutputTable
    End Function

    ''' <summary>
    ''' The hook must be supplied at construction, because the Map property and every analysis step
    ''' read the document through it.
    ''' </summary>
    Public Sub New(ByVal ArcMapHook As ESRI.ArcGIS.Framework.IApplication)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_pArcMapHook = ArcMapHook
    End Sub
End Class
