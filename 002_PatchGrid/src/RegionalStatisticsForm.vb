' Collects a class raster and field, a region feature layer and field, an output dBASE table and a
' set of metric names, then produces per-region landscape metrics. On OK, RunGridRegionStats walks
' each distinct region value: it selects that region's features and clips the class raster to
' them. RunFragStats exports the clip to a float grid and runs the external fragstat executable,
' and the resulting .land and .class text files are parsed into rows of the output table. After
' the loop the output feeds optional zonal statistics of a response raster, histogram and
' area/edge crosstabs from CrossTab and CrossTabArea, and a join back to the regions that is
' exported as a new shapefile and added to the map. The ArcMap hook must be set before the form
' loads, because every layer lookup goes through Map. Load must run before the parameters button,
' because the parameters form is only created while the feature layer list is filled.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesFile

Public Class RegionalStatisticsForm

    ''' <summary>
    ''' The application whose document supplies Map. It is read on every layer lookup, so it must be
    ''' assigned before Load or any other member runs.
    ''' </summary>
    Property ArcMapHook() As IApplication
        Get
            Return m_pArcMapHook
        End Get
        Set(ByVal Value As IApplication)
            m_pArcMapHook = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the focus map from the hook's document on each access, so lists and lookups always
    ''' reflect whichever data frame is active at that moment; with no hook set the access throws.
    ''' </summary>
    ReadOnly Property Map() As IMap
        Get
            Dim pMxDoc As IMxDocument
            pMxDoc = m_pArcMapHook.Document
            Map = pMxDoc.FocusMap
        End Get
    End Property
    Private m_pArcMapHook As IApplication
    ''' <summary>
    ''' Parameters dialog whose four text boxes are mirrored into this form's hidden txtMPI,
    ''' txtBufferDistance, txtBoundaryInfl and txtCWEDFilename boxes, which RunGridRegionStats later
    ''' reads.
    ''' </summary>
    Private m_frmAnalysisParams As AnalysisParametersForm

    ''' <summary>
    ''' Fires on both typing and list selection, so cboClass is refilled for whatever layer name
    ''' currently matches, including partial names typed on the way.
    ''' </summary>
    Private Sub cboClassLayer_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboClassLayer.SelectedIndexChanged, cboClassLayer.TextChanged
        PopulateFieldListBox(FindLayerByName(Map, cboClassLayer.Text), cboClass)
    End Sub

    Private Sub cboRegionLayer_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboRegionLayer.SelectedIndexChanged, cboRegionLayer.TextChanged

        PopulateFieldListBox(FindLayerByName(Map, cboRegionLayer.Text), cboRegion)
    End Sub


    ''' <summary>
    ''' The response combo is only usable while capture is checked; cmdOK_Click also only demands a
    ''' response layer in that state.
    ''' </summary>
    Private Sub chkCaptureResponseLayer_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCaptureResponseLayer.CheckStateChanged

        cboResponseLayer.Enabled = chkCaptureResponseLayer.CheckState = CheckState.Checked

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and only the first missing item is reported, so the user fixes
    ''' one gap per click.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        If cboClassLayer.Text = "" Then
            MsgBox("A class layer needs to be chosen first", , "Missing Information")
        ElseIf cboClass.Text = "" Then
            MsgBox("A class field needs to be chosen first", , "Missing Information")
        ElseIf cboRegionLayer.Text = "" Then
            MsgBox("A region layer needs to be chosen first", , "Missing Information")
        ElseIf cboRegion.Text = "" Then
            MsgBox("A region needs to be chosen first", , "Missing Information")
        ElseIf txtTableName.Text = "" Then
            MsgBox("A table needs to be selected first", , "Missing Information")
        ElseIf chkCaptureResponseLayer.CheckState = CheckState.Checked And cboResponseLayer.Text = "" Then
            MsgBox("A response layer needs to be selected to continue", , "Missing Information")

        Else
            ' Builds "L", "C", "LC" or an empty string; RunGridRegionStats tests it with InStr, so
            ' order does not matter, only presence of each letter.
            Dim strClassOrLand As String = ""

            strClassOrLand = strClassOrLand & IIf(chkLandscape.CheckState = CheckState.Checked, "L", "")
            strClassOrLand = strClassOrLand & IIf(chkClass.CheckState = CheckState.Checked, "C", "")

            ' Optional metrics go first, each followed by ", ", so the string always stays a
            ' comma-space list that RunGridRegionStats strips of spaces and splits on commas.
            Dim strStatsToRun As String = ""
            If chkCWED.CheckState = CheckState.Checked Then strStatsToRun = strStatsToRun & "CWED, "
            If chkMPI.CheckState = CheckState.Checked Then strStatsToRun = strStatsToRun & "MPI, "
            If chkMNN.CheckState = CheckState.Checked Then strStatsToRun = strStatsToRun & "MNN, "
            If chkIJI.CheckState = CheckState.Checked Then strStatsToRun = strStatsToRun & "IJI, "

            ' A class-only run uses the shorter list, which leaves out the eight
            ' landscape-diversity names SDI, SEI, MSIDI, PR, PRD, SHEI, SIEI and MSIEI; landscape,
            ' both, or neither level checked all take the longer list.
            If chkClass.CheckState = CheckState.Checked And chkLandscape.CheckState = CheckState.Unchecked Then
                strStatsToRun = strStatsToRun & "CA, TLA, NumP, MPS, PSCoV, PSSD, TE, ED, MSI, AWMSI, MPFD, AWMPFD, TCA, CAD, MCA, CASD, CACoV, TCAI, CACV1, CASD1, %LAND, C%LAND, DLFD, LPI, LSI, MCAI, MCA1, NCA"

            Else
                strStatsToRun = strStatsToRun & "CA, TLA, NumP, MPS, PSCoV, PSSD, TE, ED, MSI, AWMSI, MPFD, AWMPFD, SDI, SEI, TCA, CAD, MCA, CASD, CACoV, TCAI, CACV1, CASD1, %LAND, C%LAND, DLFD, LPI, LSI, MCAI, MCA1, NCA, MSIDI, PR, PRD, SHEI, SIEI, MSIEI"
            End If

            lblStatus1.Text = "Running Grid Region Statistics"

            ' Verbose travels as the string "True" or "False" from CStr on a Boolean, and
            ' RunGridRegionStats turns it back with CBool. The validation above guarantees
            ' txtTableName is never empty here.
            Me.RunGridRegionStats(cboClassLayer.Text, cboClass.Text, cboRegionLayer.Text, cboRegion.Text, strClassOrLand, chkClass.CheckState = CheckState.Checked, strStatsToRun, txtTableName.Text, optAppend.Checked, CStr(chkVerbose.CheckState = CheckState.Checked))
            cmdCancel.Text = "Close"


            ' The table is only put in the table of contents when the run left a file at that
            ' path; a run that stopped before creating it adds nothing.
            If System.IO.File.Exists(txtTableName.Text) Then
                Add_Table_TOC(m_pArcMapHook, txtTableName.Text, True)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shows the parameters dialog modally and copies its four values back once it closes.
    ''' m_frmAnalysisParams exists only after PopulateFeatureLayersList has run, which Load does
    ''' first.
    ''' </summary>
    Private Sub cmdParams_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdParams.Click
        m_frmAnalysisParams.ShowDialog()
        txtMPI.Text = m_frmAnalysisParams.txtMPI.Text
        txtBufferDistance.Text = m_frmAnalysisParams.txtBufferDistance.Text
        txtBoundaryInfl.Text = m_frmAnalysisParams.txtBoundaryInfl.Text
        txtCWEDFilename.Text = m_frmAnalysisParams.txtCWEDFilename.Text
    End Sub


    ''' <summary>
    ''' Region layers are filled first, which also creates the parameters form. Selecting index 0
    ''' when exactly one layer exists raises SelectedIndexChanged, so the field list fills without
    ''' user action. Append and overwrite stay disabled until a table name is chosen.
    ''' </summary>
    Private Sub frmGridRegionStats_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        PopulateFeatureLayersList(cboRegionLayer)
        cboRegion.Items.Clear()
        If cboRegionLayer.Items.Count = 1 Then
            cboRegionLayer.SelectedIndex = 0
        End If
        PopulateRasterLayersList(cboClassLayer)
        cboClass.Items.Clear()
        If cboClassLayer.Items.Count = 1 Then
            cboClassLayer.SelectedIndex = 0
        End If
        PopulateRasterLayersList(cboResponseLayer)
        cboResponseLayer.Enabled = chkCaptureResponseLayer.CheckState = CheckState.Checked
        optAppend.Enabled = Not txtTableName.Text = ""
        optOverwrite.Enabled = Not txtTableName.Text = ""
    End Sub

    ''' <summary>
    ''' Lists every feature layer, including those nested in group layers because the enumeration is
    ''' recursive with no type filter. The routine also replaces the parameters form and clears the
    ''' region field list, so calling it resets those too.
    ''' </summary>
    Public Sub PopulateFeatureLayersList(ByRef cboTarget As System.Windows.Forms.ComboBox)

        Dim pLayer As ILayer
        cboTarget.Items.Clear()
        Dim pEnumLayer As IEnumLayer
        pEnumLayer = Map.Layers(Nothing, True)
        pLayer = pEnumLayer.Next
        Do Until pLayer Is Nothing
            If TypeOf pLayer Is IFeatureLayer Then
                cboTarget.Items.Add(pLayer.Name)
            End If
            pLayer = pEnumLayer.Next
        Loop


        ' A new dialog each call means any values the user set in an earlier dialog are discarded
        ' and this form's copies return to the new dialog's defaults.
        m_frmAnalysisParams = New AnalysisParametersForm
        If Not m_frmAnalysisParams Is Nothing Then
            txtMPI.Text = m_frmAnalysisParams.txtMPI.Text
            txtBufferDistance.Text = m_frmAnalysisParams.txtBufferDistance.Text
            txtBoundaryInfl.Text = m_frmAnalysisParams.txtBoundaryInfl.Text
            txtCWEDFilename.Text = m_frmAnalysisParams.txtCWEDFilename.Text
        End If

        cboRegion.Items.Clear()

    End Sub


    ''' <summary>
    ''' Only raster layers with an attribute table whose value column is a 32-bit or 16-bit integer
    ''' are offered. Rasters for which GetRasterTable gives Nothing, and float or other value types,
    ''' are left out.
    ''' </summary>
    Public Sub PopulateRasterLayersList(ByRef cboTarget As System.Windows.Forms.ComboBox)

        ' Query the dropdown menu with a list of raster layers
        Dim pEnumLayer As IEnumLayer
        Dim pTable As ITable
        Dim pLayerIndex As Short
        Dim pField As IField
        Dim pLayer As ILayer
        Dim pMap As IMap
        pMap = Map
        pEnumLayer = pMap.Layers(Nothing, True)
        cboTarget.Items.Clear()

        pLayer = pEnumLayer.Next
        Do Until pLayer Is Nothing
            If TypeOf pLayer Is IRasterLayer Then

                Dim pRasterLayer As IRasterLayer
                pRasterLayer = pLayer
                pTable = GetRasterTable(pRasterLayer.Raster)
                If pTable Is Nothing = False Then
                    ' The field name is tried as "value", "Value" and "VALUE" in that order, and
                    ' the first index found is used.
                    pLayerIndex = pTable.FindField("value")
                    If pLayerIndex = -1 Then
                        pLayerIndex = pTable.FindField("Value")
                        If pLayerIndex = -1 Then
                            pLayerIndex = pTable.FindField("VALUE")
                        End If
                    End If
                    pField = pTable.Fields.Field(pLayerIndex)
                    If pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger Then
                        cboTarget.Items.Add(pLayer.Name)
                    ElseIf pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger Then
                        cboTarget.Items.Add(pLayer.Name)
                    End If
                End If
            End If
            pLayer = pEnumLayer.Next
        Loop

        ' References are dropped explicitly so the COM objects from the enumeration are not held
        ' by this form.
        pTable = Nothing
        pEnumLayer = Nothing
        pMap = Nothing
        pLayer = Nothing
    End Sub
    ''' <summary>
    ''' Prepares and runs one fragstat job for a single raster layer. It collects parameters in a
    ''' dictionary and clears old outputs from the temp folder, then exports the raster to
    ''' frag_av.flt there. The values are passed positionally on the command line, and the call
    ''' blocks until the process exits. It returns the temp base path, to which callers append
    ''' ".land" or ".class". When the export file is missing it returns Nothing. Every call reuses
    ''' the same fixed file names, so runs must not overlap and each one overwrites the last.
    ''' </summary>
    Public Function RunFragStats(ByRef prlIn As IRasterLayer, ByRef blnMnn As Boolean, ByRef blnCwed As Boolean, ByRef blnDiag As Boolean, ByRef bufferDistance As String, ByRef MPIValue As String, ByRef BoundaryInfluence As String, ByRef CWEDFileName As String, ByRef TrackErrors As Boolean) As String

        Dim FRAGStats As New System.Collections.Generic.Dictionary(Of String, String)
        ' The executable is expected beside the add-in's own assembly in the application
        ' directory.
        FRAGStats.Add("fragstats", IO.Path.Combine(My.Application.Info.DirectoryPath, "fragstat"))

        ' The weight file entry is "$" when CWED was not requested, no file was named, or the
        ' named file does not exist; only an existing file path is passed through.
        If CWEDFileName = "" Or blnCwed = False Then
            FRAGStats.Add("wtfile", "$")
        Else
            If File.Exists(CWEDFileName) = True Then
                FRAGStats.Add("wtfile", CWEDFileName)
            Else
                MsgBox("Cannot find weight file '" & CWEDFileName & "'.  Ignoring Metric.", MsgBoxStyle.Exclamation, "Missing Information")
                FRAGStats.Add("wtfile", "$")
            End If
        End If

        Dim i As Integer
        Dim dblCellSize As Double
        Dim myRow As Integer
        Dim myCol As Integer
        Dim FreeSpace As Double
        Dim ImageSize As Double
        Dim pRasterPropsIn As IRasterProps
        Dim pRasterExportOp As IRasterExportOp
        Dim FragstatFiles As Object
        ' Deleting every earlier frag_av output first means that if fragstat fails this time, the
        ' caller's existence check on .land/.class sees nothing instead of reading a previous
        ' region's results.
        FragstatFiles = New Object() {"class", "land", "cla", "lnd", "ful", "full", "asc", "flt", "hdr"}
        Dim tmpDir As String = System.IO.Path.GetTempPath
        Dim tmpName As String = System.IO.Path.Combine(tmpDir, "frag_av")
        FRAGStats.Add("filename", tmpName)

        For i = 0 To UBound(FragstatFiles)
            If File.Exists(tmpName & "." & FragstatFiles(i)) Then
                File.Delete(tmpName & "." & FragstatFiles(i))
            End If
        Next i

        pRasterPropsIn = prlIn.Raster
        myRow = pRasterPropsIn.Height
        myCol = pRasterPropsIn.Width
        ' Uses the smaller of the two mean cell dimensions; for cells of 30 by 25 map units the
        ' resolution passed is 25.
        dblCellSize = IIf(pRasterPropsIn.MeanCellSize.X < pRasterPropsIn.MeanCellSize.Y, pRasterPropsIn.MeanCellSize.X, pRasterPropsIn.MeanCellSize.Y)

        FRAGStats.Add("rows", CStr(myRow))
        FRAGStats.Add("cols", CStr(myCol))
        FRAGStats.Add("resolution", CStr(dblCellSize))

        ' 4 bytes/pixel; 1000*1000 bytes/mb
        FreeSpace = (4.0 * myRow * myCol) / 1000 / 1000
        ImageSize = FreeSpace / 1000

        ' An empty buffer distance falls back to the cell size, so with 25-unit cells the buffer
        ' entry is "25"; Option Strict Off lets the Double go into the string dictionary.
        If bufferDistance = "" Then
            FRAGStats.Add("buffD", dblCellSize)
        Else
            FRAGStats.Add("buffD", bufferDistance)

        End If
        ' An empty MPI search distance is replaced by the literal "1000000000".
        If MPIValue = "" Then
            FRAGStats.Add("proxDist", "1000000000")
        Else
            FRAGStats.Add("proxDist", MPIValue)

        End If

        ' An empty boundary influence value becomes "1".
        If BoundaryInfluence = "" Then
            FRAGStats.Add("bwt", "1")
        Else
            FRAGStats.Add("bwt", BoundaryInfluence)
        End If

        pRasterExportOp = New RasterConversionOp

        ' The export target is the fixed temp name; the existence check below is the only sign of
        ' whether it worked.
        pRasterExportOp.ExportToFloat(prlIn.Raster, tmpName & ".flt")


        ' With verbose tracking either outcome is announced; without it a failed export exits
        ' silently. Both exits return Nothing.
        If TrackErrors Then
            If File.Exists(tmpName & ".flt") = False Then
                MsgBox("Raster was not exported to " & tmpName & ".flt.  Check available disk space", , "Conversion Failed")
                Exit Function
            Else
                MsgBox("Raster successfully exported to " & tmpName & ".flt")
            End If
        Else
            If File.Exists(tmpName & ".flt") = False Then
                Exit Function
            End If
        End If

        FRAGStats.Add("data_type", "7")
        FRAGStats.Add("NODATA_value", "-9999")
        FRAGStats.Add("max_classes", "$")
        FRAGStats.Add("id_image", "$")
        FRAGStats.Add("desc_file", "$")
        ' RunGridRegionStats always passes True here, so that caller always writes "y".
        If blnDiag = True Then
            FRAGStats.Add("diags", "y")
        Else
            FRAGStats.Add("diags", "n")
        End If
        ' The caller sets this flag when either MNN or MPI was requested.
        If blnMnn Then
            FRAGStats.Add("nndist", "y")
        Else
            FRAGStats.Add("nndist", "n")
        End If


        FRAGStats.Add("patch_stats", "NO")
        FRAGStats.Add("class_stats", "$")

        ' No names are written to the command line, so the order of these lines is what ties each
        ' value to its meaning; inserting or reordering an entry shifts every later value.
        Dim OutBuffer As String
        Dim Program As String
        ' The program path goes unquoted: Process.Start takes the file name as it is.
        Program = FRAGStats("fragstats")
        ' The input grid, output base and weight file are wrapped in double quotes so paths with
        ' spaces stay one argument; the other values are bare tokens.
        OutBuffer = Chr(34) & FRAGStats("filename") & ".flt" & Chr(34) & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & Chr(34) & FRAGStats("filename") & Chr(34) & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("resolution") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("buffD") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("data_type") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("rows") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("cols") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("NODATA_value") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("max_classes") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & Chr(34) & FRAGStats("wtfile") & Chr(34) & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("id_image") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("desc_file") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("bwt") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("diags") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("proxDist") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("nndist") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("patch_stats") & Chr(13) & Chr(10)
        OutBuffer = OutBuffer & " " & FRAGStats("class_stats")

        ' Run Fragstats
        If TrackErrors Then MsgBox(Program & " " & OutBuffer, , "FRAGSTATS command line string")
        ' The CR/LF pairs only make the verbose message box readable; removing them leaves the
        ' arguments separated by the single space that starts each entry.
        OutBuffer = Replace(OutBuffer, Chr(13) & Chr(10), "")

        ' WaitForExit blocks the form's thread until fragstat finishes, which is why callers can
        ' read its output files immediately afterwards; the UI does not repaint meanwhile.
        Dim myFragstats As New System.Diagnostics.Process
        Dim mySI As New System.Diagnostics.ProcessStartInfo(Program, OutBuffer)
        myFragstats.StartInfo = mySI
        myFragstats.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
        myFragstats.StartInfo.ErrorDialog = False
        myFragstats.Start()
        myFragstats.WaitForExit()

        ' Returns the base path without extension; callers build ".land" and ".class" names from
        ' it.
        RunFragStats = tmpName

    End Function

    ''' <summary>
    ''' Runs the whole per-region analysis and its follow-up outputs. It validates the raster, class
    ''' field, region layer and region field by name, collects distinct region values, and sets up
    ''' or opens the output table. Each region is then clipped, run through RunFragStats, and parsed
    ''' into rows. Afterwards it builds zonal statistics and crosstabs, then the join and export.
    ''' Validation failures show a message and stop before anything is written; errors inside the
    ''' region loop end the run after rows already stored. Steps after the loop each have their own
    ''' handler, so one failing does not stop the rest.
    ''' </summary>
    Public Sub RunGridRegionStats(ByRef strRasterLayer As String, ByRef strClassField As String, ByRef strRegionLayer As String, ByRef strRegionField As String, ByRef strClassOrLand As String, ByRef blnAsClass As Boolean, ByRef strStatsToRun As String, ByRef strOutputTable As String, ByRef blnAppend As Boolean, ByRef strVerbose As String)
        Dim strStatNames() As String
        Dim strMetricFiles() As String
        Dim i As Integer
        ' Expects "True" or "False" as produced by cmdOK_Click; any other text makes CBool throw
        ' before work starts.
        Dim blnVerbose As Boolean = CBool(strVerbose)

        Dim pMap As IMap
        Dim pLayer As ILayer


        pMap = Map
        Dim pEnumLayer As IEnumLayer


        ' Find the target raster layer
        lblStatus1.Text = "Checking for class layer existence"
        lblStatus2.Text = ""
        Me.Refresh()
        ' Takes the first layer whose name matches and which is a raster layer; a same-named layer
        ' of another type is passed over and the search continues.
        Dim pRasterLayer As IRasterLayer = Nothing
        pEnumLayer = pMap.Layers(Nothing, True)
        pLayer = pEnumLayer.Next
        Do Until pLayer Is Nothing
            If pLayer.Name = strRasterLayer Then
                If TypeOf pLayer Is IRasterLayer Then
                    pRasterLayer = pLayer
                    Exit Do
                End If
            End If
            pLayer = pEnumLayer.Next
        Loop
        If pRasterLayer Is Nothing Then
            MsgBox("Could not find raster layer " & strRasterLayer, MsgBoxStyle.Critical, "Missing Layer")
            Exit Sub
        End If


        ' Find the class field
        lblStatus1.Text = "Checking for class field existence"
        Me.Refresh()

        Dim pTable As ITable
        Dim ClassFieldLoc As Short
        pTable = GetRasterTable(pRasterLayer.Raster)
        ' The class field is looked up in the raster's attribute table, not in the layer's display
        ' fields.
        ClassFieldLoc = pTable.FindField(strClassField)
        If ClassFieldLoc = -1 Then
            MsgBox("Cannot find field '" & strClassField & "' in the grid.  Cannot continue.", MsgBoxStyle.Critical, "Missing Field")
            Exit Sub
        End If


        ' Find the region layer
        lblStatus1.Text = "Checking for region layer existence"
        Me.Refresh()
        Dim pFeatureLayer As IFeatureLayer = Nothing
        ' The same enumerator is reset and reused so the region search starts again from the first
        ' layer.
        pEnumLayer.Reset()
        pLayer = pEnumLayer.Next

        Do Until pLayer Is Nothing
            If pLayer.Name = strRegionLayer Then
                If TypeOf pLayer Is IFeatureLayer Then
                    pFeatureLayer = pLayer
                    Exit Do
                End If
            End If
            pLayer = pEnumLayer.Next
        Loop
        If pFeatureLayer Is Nothing Then
            MsgBox("Could not find region layer " & strRegionLayer, MsgBoxStyle.Critical, "Missing Layer")
            Exit Sub
        End If

        ' Check the field presence in region layer
        lblStatus1.Text = "Checking for region field existence"
        Me.Refresh()
        Dim pFeature As IFeature
        Dim pFeatureCursor As IFeatureCursor
        Dim pCursor As ICursor
        Dim RegionFieldLoc As Short
        ' A recycling cursor over all features, with no filter, serves both to locate the region
        ' field and to read every region value below.
        pFeatureCursor = pFeatureLayer.Search(Nothing, True)
        RegionFieldLoc = pFeatureCursor.FindField(strRegionField)
        If RegionFieldLoc = -1 Then
            MsgBox("Cannot find field '" & strRegionField & "' in the feature layer.  Cannot continue.", MsgBoxStyle.Critical, "Missing Field")
            Exit Sub
        End If


        ' Maps names used on this form to the column headers fragstat writes; any name not listed
        ' is looked up unchanged. For example a requested "NumP" is read from the "NP" column but
        ' stored in an output column named "NumP".
        Dim varMetricNameTranslation As New Dictionary(Of String, String)
        With varMetricNameTranslation
            .Add("NumP", "NP")
            .Add("TLA", "TA")
            .Add("PSCoV", "PSCV")

            .Add("MCA", "MCA2")
            .Add("CASD", "CASD2")
            .Add("CACoV", "CACV2")

            .Add("SDI", "SHDI")
            .Add("SEI", "SHEI")

        End With

        Dim j1 As Integer
        Dim strClasses() As Object
        Dim strRegions() As Object
        Dim strRegionsText As String
        ' The region field type decides both the output column type and whether region values are
        ' quoted in the per-region where clause.
        If pFeatureCursor.Fields.Field(RegionFieldLoc).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
            strRegionsText = "string"
        Else
            strRegionsText = "number"
        End If

        lblStatus1.Text = "Creating a list of region values"
        Me.Refresh()
        ' Dictionary keys keep each region value once, so a region made of several features is
        ' processed in one pass with all its features selected together.
        Dim RegionDict As New Dictionary(Of Object, Object)
        pFeature = pFeatureCursor.NextFeature
        Do Until pFeature Is Nothing
            If Not RegionDict.ContainsKey(pFeature.Value(RegionFieldLoc)) Then
                RegionDict.Add(pFeature.Value(RegionFieldLoc), pFeature.Value(RegionFieldLoc))
            End If
            pFeature = pFeatureCursor.NextFeature
        Loop
        ' With no features the array is sized to -1, which gives an empty array, and the region
        ' loop does not run at all.
        ReDim strRegions(RegionDict.Count - 1)
        RegionDict.Keys.CopyTo(strRegions, 0)

        lblStatus1.Text = "Creating a list of class values"
        Me.Refresh()
        ' Get a list of classes
        pCursor = pTable.Search(Nothing, True)
        Dim pRow As IRow
        RegionDict = New Dictionary(Of Object, Object)
        pRow = pCursor.NextRow
        Do Until pRow Is Nothing
            If Not RegionDict.ContainsKey(pRow.Value(ClassFieldLoc)) Then
                RegionDict.Add(pRow.Value(ClassFieldLoc), pRow.Value(ClassFieldLoc))
            End If
            pRow = pCursor.NextRow
        Loop
        ReDim strClasses(RegionDict.Count - 1)
        RegionDict.Keys.CopyTo(strClasses, 0)


        Dim pFeatureClass As IFeatureClass
        pFeatureClass = pFeatureLayer.FeatureClass
        Dim pFeatureSelection As IFeatureSelection
        pFeatureSelection = pFeatureLayer
        ' With nothing selected, every feature is selected first, so the per-region queries below
        ' can always combine with a non-empty baseline selection.
        If pFeatureSelection.SelectionSet.Count = 0 Then
            pFeatureSelection.SelectionSet = pFeatureClass.Select(Nothing, esriSelectionType.esriSelectionTypeIDSet, esriSelectionOption.esriSelectionOptionNormal, Nothing)
        End If
        ' This baseline set is restored after every region and is also what the final shapefile
        ' export writes.
        Dim pSelectionSet As ISelectionSet = pFeatureSelection.SelectionSet

        Dim pQF As IQueryFilter
        pQF = New QueryFilter
        Dim pFCDescriptor As IFeatureClassDescriptor
        pFCDescriptor = New FeatureClassDescriptor

        Dim pRstAnalys As IRasterAnalysisEnvironment
        pRstAnalys = New RasterAnalysis
        pRstAnalys.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pRasterLayer.Raster)
        Dim dblCellSize As Double
        pRstAnalys.GetCellSize(esriRasterEnvSettingEnum.esriRasterEnvMinOf, dblCellSize)

        pFeatureSelection.SelectionSet = pSelectionSet

        'Create the output table
        Dim strTempDir As String
        strTempDir = System.IO.Path.GetTempPath()
        lblStatus2.Text = "Setting up the output table"
        Me.Refresh()
        Dim pFields As IFields
        Dim pFieldsEdit As IFieldsEdit
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        ' The fixed columns are Name, RunDate, Run, the region field, Class, ClassProp and
        ' ClassHist. Metric columns are added later, one for each requested name found in a
        ' fragstat header.
        pFields = New Fields
        pFieldsEdit = pFields
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Name = "Name"
            .Type = esriFieldType.esriFieldTypeString
            .Length = 40
        End With
        pFieldsEdit.AddField(pField)
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Name = "RunDate"
            .Type = esriFieldType.esriFieldTypeString
            .Length = 25
        End With
        pFieldsEdit.AddField(pField)
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit

            .Name = "Run"
            .Type = esriFieldType.esriFieldTypeSmallInteger
            .Precision = 3
        End With
        pFieldsEdit.AddField(pField)
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            ' The region column takes the region field's own name and a matching type, text of
            ' length 40 or integer, so region values can be written back unchanged.
            .Name = strRegionField
            If strRegionsText = "string" Then
                .Type = esriFieldType.esriFieldTypeString
                .Length = 40
            Else
                .Type = esriFieldType.esriFieldTypeInteger
                .Precision = 40
            End If
        End With
        pFieldsEdit.AddField(pField)
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Name = "Class"
            .Type = esriFieldType.esriFieldTypeString
            .Length = 40
        End With
        pFieldsEdit.AddField(pField)
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Name = "ClassProp"
            .Type = esriFieldType.esriFieldTypeDouble
            .Precision = 8
            .Scale = 5
        End With
        pFieldsEdit.AddField(pField)
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Name = "ClassHist"
            .Type = esriFieldType.esriFieldTypeSmallInteger
            .Precision = 3
        End With
        pFieldsEdit.AddField(pField)


        Dim pOutputTable As ITable
        Dim i2 As Short = 0
        Dim RunNo As Short = 0
        Dim answer As String
        Dim strDir As String
        Dim strName As String
        Dim TableWorkspace As IWorkspaceFactory
        Dim fwksFeature As IFeatureWorkspace
        ' With no table named, the first free name in the temp folder is chosen: if Stats.dbf and
        ' Stats_1.dbf exist, the table becomes Stats_2.
        If strOutputTable = "" Then
            answer = strTempDir & IO.Path.DirectorySeparatorChar & "Stats"
            Do While File.Exists(answer & ".dbf")
                i2 = i2 + 1
                answer = strTempDir & IO.Path.DirectorySeparatorChar & "Stats_" & i2
            Loop
            i2 = 0
            strDir = strTempDir
            ' Removing the folder prefix leaves just the table name, for example "Stats_2", for
            ' CreateTable in the shapefile workspace opened on that folder.
            strName = Replace(answer, strDir & IO.Path.DirectorySeparatorChar, "")

            TableWorkspace = New ShapefileWorkspaceFactory
            fwksFeature = TableWorkspace.OpenFromFile(strDir, 0)
            pOutputTable = fwksFeature.CreateTable(Replace(strName, ".dbf", ""), pFields, Nothing, Nothing, "")
        Else
            ' A named table is split into folder and file name; the folder becomes a shapefile
            ' workspace holding the dBASE table.
            strDir = System.IO.Path.GetDirectoryName(strOutputTable)
            strName = System.IO.Path.GetFileName(strOutputTable)

            TableWorkspace = New ShapefileWorkspaceFactory
            fwksFeature = TableWorkspace.OpenFromFile(strDir, 0)
            ' An existing table that cannot be opened, for instance because it is in use, stops
            ' the run before anything is written.
            If File.Exists(strOutputTable) Then
                Try
                    pOutputTable = fwksFeature.OpenTable(strName)
                Catch ex As Exception
                    MsgBox("Cannot access " & strOutputTable & vbNewLine & "File may be opened somewhere else", MsgBoxStyle.Exclamation, "File Access Error")
                    Exit Sub
                End Try
                ' Appending keeps existing rows, adds any of the fixed columns the file lacks, and
                ' finds the highest Run already stored so this run's regions are numbered after
                ' it.
                If blnAppend Then
                    For j1 = 0 To pFields.FieldCount - 1
                        If pOutputTable.Fields.FindField(pFields.Field(j1).Name) = -1 Then
                            pOutputTable.AddField(pFields.Field(j1))
                        End If
                    Next j1
                    For j1 = 0 To pOutputTable.RowCount(Nothing) - 1
                        pRow = pOutputTable.GetRow(j1)
                        Dim RunNumber As Short
                        RunNumber = pRow.Value(pRow.Fields.FindField("Run"))
                        ' Tracks the maximum Run value; with existing runs 1 to 3 RunNo ends at 3
                        ' and the first region written here gets Run 4.
                        If RunNumber > RunNo Then RunNo = RunNumber
                    Next j1
                Else
                    ' Overwriting deletes the whole dataset and recreates it with the fixed
                    ' columns only; if it cannot be deleted the run stops.
                    Dim pTableDataset As IDataset
                    pTableDataset = pOutputTable
                    If pTableDataset.CanDelete Then
                        pTableDataset.Delete()
                    Else
                        MsgBox("Cannot delete " & strOutputTable, MsgBoxStyle.Exclamation, "Cannot Overwrite File")
                        Exit Sub
                    End If
                    ' The extension is cut at the last dot: for "stats.dbf" InStrRev gives 6 and
                    ' Substring(0, 5) yields "stats".
                    pOutputTable = fwksFeature.CreateTable(strName.Substring(0, InStrRev(strName, ".") - 1), pFields, Nothing, Nothing, "")
                End If
            Else
                pOutputTable = fwksFeature.CreateTable(strName.Substring(0, InStrRev(strName, ".") - 1), pFields, Nothing, Nothing, "")
            End If
        End If

        ' From here on pFields describes the table as actually opened, including columns kept from
        ' earlier runs.
        pFields = pOutputTable.Fields

        Dim NameLoc As Short
        Dim RunNameLoc As Short

        ' Spaces are removed before splitting, so "CWED, CA, %LAND" becomes CWED, CA and %LAND,
        ' matching both the translation keys and the header tokens.
        strStatNames = Split(Replace(strStatsToRun, " ", ""), ",")
        Dim ClassPropLoc As Integer
        Dim ClassHistLoc As Integer
        ClassPropLoc = pOutputTable.FindField("ClassProp")
        ClassHistLoc = pOutputTable.FindField("ClassHist")

        Dim Landscape As Boolean, ClassLevel As Boolean, Mnn As Boolean, CWED As Boolean
        Dim IsHeader As Boolean

        ' An empty level string leaves both flags False.
        Landscape = InStr(strClassOrLand, "L") > 0
        ClassLevel = InStr(strClassOrLand, "C") > 0
        CWED = InStr(strStatsToRun, "CWED") > 0
        ' Asking for either MNN or MPI switches on the nndist entry passed to RunFragStats.
        Mnn = InStr(strStatsToRun, "MNN") > 0 Or InStr(strStatsToRun, "MPI") > 0

        Dim FirstClass As Boolean = True

        ' A named CWED weight file that does not exist is cleared once here with a message, so
        ' RunFragStats receives an empty name and writes "$" for every region without repeating
        ' the warning.
        If File.Exists(txtCWEDFilename.Text) = False And txtCWEDFilename.Text <> "" Then
            MsgBox(txtCWEDFilename.Text & " could not be found.  Using no file instead.")
            txtCWEDFilename.Text = ""
        End If


        ' The conversion operator doubles as the raster analysis environment. Its cell size comes
        ' from the class raster, so each region grid it produces has that raster's cell size.
        Dim RasterConversionToolbox As IConversionOp
        RasterConversionToolbox = New RasterConversionOp
        pRstAnalys = RasterConversionToolbox
        pRstAnalys.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pRasterLayer.Raster)
        Dim pRasterWorkspace As IRasterWorkspace
        Dim TableWorkspace2 As IWorkspaceFactory
        TableWorkspace2 = New RasterWorkspaceFactory
        ' Per-region GRIDs are written to the temp folder through this raster workspace and
        ' deleted again after clipping.
        pRasterWorkspace = TableWorkspace2.OpenFromFile(strTempDir, 0)
        Dim pConOp As IConditionalOp
        pConOp = New RasterConditionalOp
        Dim pSchemaLock As ESRI.ArcGIS.Geodatabase.ISchemaLock
        ' TryCast leaves Nothing when the output table does not offer schema locking.
        pSchemaLock = TryCast(pOutputTable, ESRI.ArcGIS.Geodatabase.ISchemaLock)

        Dim strSearchPrimary As String
        Dim pRClipped As IRaster

        Try
            ' Loop through regions
            For i = 0 To UBound(strRegions)

                ' Querying out one region
                lblStatus1.Text = "Processing " & strRegionField & " = " & strRegions(i) & "   (" & System.Math.Round(((i) / (UBound(strRegions) + 1)) * 100, 0) & "% complete)"
                ' String region values are quoted with apostrophes doubled, so a value St. Mary's
                ' becomes REGION = 'St. Mary''s'; numeric values are appended bare.
                strSearchPrimary = strRegionField & " = "
                If strRegionsText = "string" Then
                    strSearchPrimary = strSearchPrimary & "'" & Replace("" & strRegions(i), "'", "''") & "'"
                Else
                    strSearchPrimary = strSearchPrimary & strRegions(i)
                End If
                lblStatus2.Text = "Querying out " & strRegions(i) & " from " & strRegionField
                Me.Refresh()

                pQF.WhereClause = strSearchPrimary


                ' With a baseline selection the query is ANDed with the current selection, which
                ' is the baseline because it is restored at the end of each pass; otherwise the
                ' query result replaces the selection.
                If pSelectionSet.Count > 0 Then
                    pFeatureSelection.SelectFeatures(pQF, esriSelectionResultEnum.esriSelectionResultAnd, False)
                Else
                    pFeatureSelection.SelectFeatures(pQF, esriSelectionResultEnum.esriSelectionResultNew, False)
                End If


                ' Regions with no selected features, for instance ones outside the baseline
                ' selection, are skipped without advancing RunNo.
                If pFeatureSelection.SelectionSet.Count > 0 Then


                    ' This is where the new grid gets created.
                    lblStatus2.Text = "Creating a new raster from the selected grids"
                    Me.Refresh()
                    ' The descriptor presents only the selected region features, with the region
                    ' field as the value to rasterise.
                    pFCDescriptor.CreateFromSelectionSet(pFeatureSelection.SelectionSet, Nothing, strRegionField)

                    pRstAnalys.Mask = pFCDescriptor


                    Dim pRD As IRasterDataset
                    ' GetTempFileName only supplies a unique base name; the empty file it creates
                    ' is deleted and the GRID of that name is made in the temp raster workspace.
                    Dim strTempFile As String = System.IO.Path.GetTempFileName
                    pRD = RasterConversionToolbox.ToRasterDataset(pFCDescriptor, "GRID", pRasterWorkspace, System.IO.Path.GetFileNameWithoutExtension(strTempFile))
                    File.Delete(strTempFile)

                    Dim pRNew As IRaster
                    pRNew = pRD.CreateDefaultRaster

                    ' Con keeps the class raster's value where the region grid cell is true
                    ' (non-zero) and gives NoData elsewhere, with the mask set above also limiting
                    ' the output.
                    pRClipped = pConOp.Con(pRNew, pRasterLayer.Raster)

                    ' The clipped raster's attribute table decides whether this region has any
                    ' class cells; a missing or empty table skips fragstat for the region.
                    pTable = GetRasterTable(pRClipped)
                    Dim pdsCleaning As IDataset = pRD

                    ' Each release is wrapped on its own, so a failure only shows a message and
                    ' the remaining cleanup and processing continue.
                    Try
                        Release(pRNew)
                    Catch ex As Exception
                        MsgBox("Error encountered trying to release pRNew")
                    End Try
                    ' The temporary region GRID is deleted once the clipped raster has been
                    ' derived from it.
                    If pdsCleaning.CanDelete Then
                        pdsCleaning.Delete()
                    End If
                    Try
                        Release(pdsCleaning)
                    Catch ex As Exception
                        MsgBox("Error encountered trying to release pdsCleaning")
                    End Try
                    Try
                        Release(pRD)
                    Catch ex As Exception
                        MsgBox("Error encountered trying to release prdsNew")
                    End Try

                    If pTable Is Nothing = False Then
                        If pTable.RowCount(Nothing) <> 0 Then

                            Dim pNewLayer As IRasterLayer
                            ' RunFragStats takes a layer, so the clipped raster is wrapped in a
                            ' new raster layer first.
                            pNewLayer = New RasterLayer
                            pNewLayer.CreateFromRaster(pRClipped)

                            ' Run fragstats on new grid

                            lblStatus2.Text = "Running fragstats against selection"
                            Me.Refresh()

                            ' Diagonal neighbours are always passed as True. If the export failed
                            ' and the result is Nothing, the metric paths become bare extensions
                            ' such as ".land", and the existence check below reports the failure.
                            Dim strResultsPath As String = Me.RunFragStats(pNewLayer, Mnn, CWED, True, txtBufferDistance.Text, txtMPI.Text, txtBoundaryInfl.Text, txtCWEDFilename.Text, CBool(strVerbose))

                            Try
                                Release(pRClipped)
                                Release(pNewLayer)
                            Catch ex As Exception
                                MsgBox("Error encountered trying to release some raster objects")
                            End Try
                            lblStatus2.Text = "Processing the fragstats output"
                            Me.Refresh()


                            ' RunFragStats always returns the same temp base path, so the list of
                            ' output files is built once, on the first region that reaches this
                            ' point. With L and C it holds base.land then base.class; with only C
                            ' it holds base.class.
                            If FirstClass Then
                                If Landscape Then
                                    ReDim strMetricFiles(0)
                                    strMetricFiles(0) = strResultsPath & ".land"
                                End If
                                If ClassLevel Then
                                    If Landscape Then
                                        ReDim Preserve strMetricFiles(1)
                                    Else
                                        ReDim strMetricFiles(0)

                                    End If
                                    strMetricFiles(UBound(strMetricFiles)) = strResultsPath & ".class"

                                End If
                                FirstClass = False


                            End If

                            Dim strMetricLine As String
                            Dim protoMetricColl As Dictionary(Of String, Integer)
                            Dim protoMetricArray() As String
                            Dim k As Integer ' loops through the number of metric files outputted
                            Dim intCol As Integer ' intcol is the column in the individual metric files
                            Dim CurrentCol As String

                            For k = 0 To UBound(strMetricFiles)
                                Dim IsLand As Boolean
                                ' Rows from the .land file are marked as landscape rows, which get
                                ' the class "All" and no ClassProp or ClassHist.
                                If strMetricFiles(k).EndsWith("land") Then
                                    IsLand = True
                                Else
                                    IsLand = False
                                End If


                                ' A missing output file ends the whole run; rows already stored
                                ' for earlier regions stay in the table.
                                If File.Exists(strMetricFiles(k)) = False Then
                                    If blnVerbose Then
                                        MsgBox("The raster file was exported successfully, but FRAGSTATS failed to run or successfully complete, so no FRAGSTATS output file was created.  This suggests that the file is too large, or too complex, for PC Fragstats.  Try RECLASSIFYING to set a larger cell size, and/or fewer classes ", MsgBoxStyle.Exclamation)
                                        Exit Sub
                                    Else
                                        MsgBox("The raster file was exported successfully, but FRAGSTATS failed to run or successfully complete, so no FRAGSTATS output file was created.  Select the Verbose Error Tracking box to help trace the problem", MsgBoxStyle.Exclamation)
                                        Exit Sub
                                    End If


                                End If


                                ' Each line is trimmed and split on spaces. A line whose first
                                ' token is "LID" is a header and maps column names to positions;
                                ' any other line fills protoMetricArray by position and becomes
                                ' one output row.
                                Using aReader As New StreamReader(strMetricFiles(k))
                                    Do Until aReader.EndOfStream
                                        strMetricLine = aReader.ReadLine
                                        intCol = 0
                                        strMetricLine = Trim(strMetricLine)
                                        ' Takes the text up to the first space: "LID TYPE CA"
                                        ' gives "LID", so it is a header. A line with no space
                                        ' gives an empty first token and is treated as data.
                                        IsHeader = Trim(strMetricLine.Substring(0, InStr(strMetricLine, " "))) = "LID"
                                        If IsHeader Then
                                            protoMetricColl = New Dictionary(Of String, Integer)
                                        End If
                                        ' Consumes one token per pass: for "LID  TYPE CA" the
                                        ' names LID, TYPE and CA get positions 0, 1 and 2, and
                                        ' runs of spaces are skipped because the remainder is
                                        ' trimmed.
                                        Do Until strMetricLine = ""
                                            If IsHeader Then
                                                If InStr(strMetricLine, " ") = 0 Then
                                                    protoMetricColl.Add(strMetricLine, intCol)
                                                Else
                                                    protoMetricColl.Add(Trim(strMetricLine.Substring(0, InStr(strMetricLine, " "))), intCol)
                                                End If
                                            Else
                                                If InStr(strMetricLine, " ") = 0 Then
                                                    protoMetricArray(intCol) = strMetricLine
                                                Else
                                                    protoMetricArray(intCol) = Trim(strMetricLine.Substring(0, InStr(strMetricLine, " ")))
                                                End If
                                            End If
                                            If InStr(strMetricLine, " ") = 0 Then
                                                strMetricLine = ""
                                            Else
                                                ' Mid is 1-based, so starting at the position of the
                                                ' space drops the token just read and Trim removes
                                                ' the space itself.
                                                strMetricLine = Trim(Mid(strMetricLine, InStr(strMetricLine, " ")))
                                            End If
                                            intCol = intCol + 1
                                        Loop

                                        If IsHeader Then
                                            ' The value array is sized to the header's column
                                            ' count, so data lines that follow are stored at the
                                            ' same positions as their header names.
                                            ReDim protoMetricArray(intCol - 1)
                                            ' For each requested metric found in the header under
                                            ' its translated name, a Double column named with the
                                            ' form's name is added if the table lacks it; intCol
                                            ' is reused here as the metric index.
                                            For intCol = 0 To UBound(strStatNames)
                                                If varMetricNameTranslation.ContainsKey(strStatNames(intCol)) Then
                                                    CurrentCol = varMetricNameTranslation.Item(strStatNames(intCol))
                                                Else
                                                    CurrentCol = strStatNames(intCol)
                                                End If
                                                If protoMetricColl.ContainsKey(CurrentCol) Then
                                                    RunNameLoc = pOutputTable.FindField(strStatNames(intCol))
                                                    If RunNameLoc = -1 Then
                                                        ' A failure adding a column gives the shared lock back
                                                        ' and ends the region loop with its message.
                                                        Try
                                                            ' Adding a column needs an exclusive schema lock
                                                            ' while the table is open; the lock goes back to
                                                            ' shared straight after.
                                                            pSchemaLock.ChangeSchemaLock(ESRI.ArcGIS.Geodatabase.esriSchemaLock.esriExclusiveSchemaLock)
                                                            pField = New Field
                                                            pFieldEdit = pField
                                                            With pFieldEdit
                                                                .Name = strStatNames(intCol)
                                                                .Type = esriFieldType.esriFieldTypeDouble
                                                                .Precision = 30
                                                                .Scale = 2
                                                            End With
                                                            pOutputTable.AddField(pFieldEdit)
                                                            Release(pField)
                                                            Release(pFieldEdit)
                                                            pSchemaLock.ChangeSchemaLock(ESRI.ArcGIS.Geodatabase.esriSchemaLock.esriSharedSchemaLock)
                                                        Catch ex As Exception
                                                            pSchemaLock.ChangeSchemaLock(ESRI.ArcGIS.Geodatabase.esriSchemaLock.esriSharedSchemaLock)
                                                            Throw
                                                        End Try
                                                    End If
                                                End If
                                            Next
                                        Else
                                            Dim pRow2 As IRow
                                            ' Every data line becomes a row stamped with the
                                            ' raster layer name, the current time and RunNo + 1.
                                            ' RunNo only advances after a whole region, so all
                                            ' rows of one region share a run number.
                                            pRow2 = pOutputTable.CreateRow
                                            pRow2.Value(pRow2.Fields.FindField("Name")) = strRasterLayer
                                            pRow2.Value(pRow2.Fields.FindField("Rundate")) = Now()
                                            pRow2.Value(pRow2.Fields.FindField("Run")) = RunNo + 1
                                            pRow2.Value(pRow2.Fields.FindField(strRegionField)) = strRegions(i)

                                            Dim currentClass As Object
                                            If IsLand Then
                                                ' The landscape row's class "All" later becomes the
                                                ' column "Class-All" in the crosstabs, which is why
                                                ' that name appears in the field clean-up list.
                                                pRow2.Value(pRow2.Fields.FindField("Class")) = "All"
                                            Else
                                                RunNameLoc = pRow2.Fields.FindField("Class")
                                                ' Class rows take their class from the TYPE column;
                                                ' a class file without a TYPE header throws a
                                                ' KeyNotFoundException and ends the region loop
                                                ' through the outer handler.
                                                currentClass = protoMetricArray(protoMetricColl("TYPE"))
                                                pRow2.Value(RunNameLoc) = currentClass

                                            End If

                                            ' Values are read under the translated header name and
                                            ' written to the column under the form's name. With
                                            ' "NumP" requested and NP at position 3, token 3 goes
                                            ' into column NumP.
                                            For intCol = 0 To UBound(strStatNames)
                                                If varMetricNameTranslation.ContainsKey(strStatNames(intCol)) Then
                                                    CurrentCol = varMetricNameTranslation.Item(strStatNames(intCol))
                                                Else
                                                    CurrentCol = strStatNames(intCol)
                                                End If
                                                If protoMetricColl.ContainsKey(CurrentCol) Then
                                                    RunNameLoc = pRow2.Fields.FindField(strStatNames(intCol))
                                                    currentClass = protoMetricArray(protoMetricColl(CurrentCol))
                                                    lblStatus2.Text = CurrentCol & " :: " & currentClass
                                                    Me.Refresh()
                                                    ' fragstat's "." becomes a database null; any other
                                                    ' token goes through CDbl, and text that is not a
                                                    ' number throws and ends the region loop.
                                                    If currentClass = "." Then
                                                        pRow2.Value(RunNameLoc) = System.DBNull.Value
                                                    Else
                                                        pRow2.Value(RunNameLoc) = CDbl(currentClass)

                                                    End If

                                                End If
                                            Next
                                            If Not IsLand Then
                                                ' The class proportion comes from the %LAND value
                                                ' stored above, so %LAND must be among the requested
                                                ' metrics, which both lists built in cmdOK_Click
                                                ' ensure. A %LAND of 23.5 gives 0.235.
                                                Dim ClassProp As Double = pRow2.Value(pRow2.Fields.FindField("%LAND")) / 100
                                                Dim ClassHist As Double
                                                ' Proportions fall into tenths labelled by the bin's
                                                ' midpoint percentage: 0.235 lies in (0.2, 0.3] and
                                                ' gets 25, exactly 0.1 gets 5, and 0 or anything
                                                ' above 1 gets 0.
                                                If ClassProp > 0 And ClassProp <= 0.1 Then
                                                    ClassHist = 5
                                                ElseIf ClassProp > 0.1 And ClassProp <= 0.2 Then
                                                    ClassHist = 15
                                                ElseIf ClassProp > 0.2 And ClassProp <= 0.3 Then
                                                    ClassHist = 25
                                                ElseIf ClassProp > 0.3 And ClassProp <= 0.4 Then
                                                    ClassHist = 35
                                                ElseIf ClassProp > 0.4 And ClassProp <= 0.5 Then
                                                    ClassHist = 45
                                                ElseIf ClassProp > 0.5 And ClassProp <= 0.6 Then
                                                    ClassHist = 55
                                                ElseIf ClassProp > 0.6 And ClassProp <= 0.7 Then
                                                    ClassHist = 65
                                                ElseIf ClassProp > 0.7 And ClassProp <= 0.8 Then
                                                    ClassHist = 75
                                                ElseIf ClassProp > 0.8 And ClassProp <= 0.9 Then
                                                    ClassHist = 85
                                                ElseIf ClassProp > 0.9 And ClassProp <= 1 Then
                                                    ClassHist = 95
                                                Else
                                                    ClassHist = 0
                                                End If

                                                ' ClassPropLoc and ClassHistLoc were found once on
                                                ' the output table, and new rows share its field
                                                ' order.
                                                pRow2.Value(ClassPropLoc) = ClassProp
                                                pRow2.Value(ClassHistLoc) = ClassHist

                                            End If

                                            pRow2.Store()
                                            ' The row's COM wrapper is released straight after
                                            ' storing, so rows from large files are not held until
                                            ' garbage collection.
                                            If System.Runtime.InteropServices.Marshal.IsComObject(pRow2) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pRow2)
                                            pRow2 = Nothing
                                        End If
                                    Loop
                                End Using
                            Next k
                            ' Advanced only for regions that produced output, so run numbers stay
                            ' consecutive across regions that were actually written.
                            RunNo = RunNo + 1

                        End If


                    End If ' no objects in the selection set

                End If
                ' Restoring the baseline means the next region's query is ANDed with the original
                ' selection, not with the previous region's features.
                pFeatureSelection.SelectionSet = pSelectionSet
            Next i
        Catch ex As Exception
            ' The regions after the failed one are not run, so the run ends here.
            MsgBox("Error encountered looping" & vbCrLf & ex.Message)
            Exit Sub
        End Try

        ' All done
        If blnVerbose Then
            MsgBox("Statistics table successfully created", MsgBoxStyle.Information, "Success")

        End If
        lblStatus1.Text = "Statistics table successfully created"
        lblStatus2.Text = ""
        Me.Refresh()

        ' After a run the form switches to append, so pressing OK again adds to the table instead
        ' of replacing it.
        optAppend.Checked = True
        Dim pDatasetName As IDatasetName
        Dim pDataset As IDataset
        Dim MyTable As ITable
        Dim MyCrossTable As ITable
        Dim MyCrossTable2 As ITable
        Dim MyCrossTable3 As ITable
        Dim pInputFeatureLayer As IFeatureLayer
        Dim pDisplayRelClass As IDisplayRelationshipClass
        Dim pfeatureclass2 As IFeatureClass
        ' Create a zonal statistics table here
        If chkCaptureResponseLayer.CheckState = CheckState.Checked Then
            lblStatus1.Text = "Running zonal statistics against output"
            lblStatus2.Text = ""
            Me.Refresh()
            Dim pResponseLayer As IRasterLayer
            pResponseLayer = FindLayerByName(Map, cboResponseLayer.Text)
            If pResponseLayer Is Nothing Then
                MsgBox("Could not find Response theme " & cboResponseLayer.Text, MsgBoxStyle.OkOnly, "Missing Layer")
            Else
                ' Zonal statistics use the response raster's cell size and extent. The zones come
                ' from the entire region feature class, not just the selection, keyed by the
                ' region field.
                Dim pZonalOp As IZonalOp = New RasterZonalOp
                pRstAnalys = pZonalOp
                pRstAnalys.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pResponseLayer.Raster)
                pRstAnalys.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pResponseLayer.DataFrameExtent)
                Dim pTempFC As IFeatureClass
                pTempFC = pFeatureLayer.FeatureClass
                Dim pTempDescriptor As IFeatureClassDescriptor
                pTempDescriptor = New FeatureClassDescriptor
                pTempDescriptor.Create(pTempFC, Nothing, strRegionField)
                Dim Zones As IGeoDataset
                Zones = pTempDescriptor
                MyTable = pZonalOp.ZonalStatisticsAsTable(Zones, pResponseLayer.Raster, False)


                pDataset = MyTable
                Dim ZoneTableName As String
                ' The summary table is named from the region layer and kept to 32 characters. For
                ' a layer named Watersheds it is "RgnStats-SummaryOfWATERSHEDS", 28 characters. A
                ' 17-character name exceeds the limit with the long prefix (35 characters), so the
                ' short prefix is used; at exactly 32 it is kept whole.
                ZoneTableName = "RgnStats-SummaryOf" & UCase(strRegionLayer)
                If Len(ZoneTableName) > 32 Then
                    ZoneTableName = VB.Left("RgnStats-SummOf" & UCase(strRegionLayer), 32)
                End If


                Dim pEnumDataSet As IEnumDataset
                ' Any existing dataset in the result's workspace with the same name, compared
                ' case-insensitively, is deleted first so the rename below does not collide.
                pEnumDataSet = pDataset.Workspace.Datasets(esriDatasetType.esriDTAny)

                Dim pExistingDataset As IDataset
                pExistingDataset = pEnumDataSet.Next
                Do Until pExistingDataset Is Nothing
                    If pExistingDataset.CanDelete = True Then
                        If UCase(pExistingDataset.Name) = UCase(ZoneTableName) Then
                            pExistingDataset.Delete()
                        End If
                    End If
                    pExistingDataset = pEnumDataSet.Next
                Loop

                pDataset.Rename(ZoneTableName)

            End If
        End If


        lblStatus1.Text = "Setting up cross tabs"

        ' Three crosstabs are built in turn. Any exception reports one message and skips the ones
        ' after it, though CrossTab itself traps its own errors and returns Nothing.
        Try

            lblStatus2.Text = "To show proportion of each class"
            Me.Refresh()
            ' One row per ClassHist bin and one column per class value, each cell counting output
            ' rows with that bin and class.
            MyCrossTable = CrossTab(pOutputTable, "ClassHist", "Class")
            Add_Table_TOC(m_pArcMapHook, MyCrossTable, False)
            lblStatus2.Text = "To show total area in each class"
            Me.Refresh()
            ' One row per region value and one column per class, each cell summing the CA column
            ' over matching output rows; the next call does the same for TE.
            MyCrossTable2 = CrossTabArea(pOutputTable, strRegionField, "Class", "CA", "SStatsByRgns--ClassAreaCrosstab")
            Add_Table_TOC(m_pArcMapHook, MyCrossTable2, False)
            lblStatus2.Text = "To show total edge for each class"
            Me.Refresh()
            MyCrossTable3 = CrossTabArea(pOutputTable, strRegionField, "Class", "TE", "SStatsByRgns--TotalEdgeCrosstab")
            Add_Table_TOC(m_pArcMapHook, MyCrossTable3, False)

        Catch ex As Exception
            MsgBox("error occurred trying to create crosstables")
        End Try

        Try
            'Join the crosstab to the original regions
            lblStatus1.Text = "Joining data to the regions theme"
            lblStatus2.Text = ""
            Me.Refresh()
            pInputFeatureLayer = pFeatureLayer
            Dim pInputObjectClass As IObjectClass
            pInputObjectClass = pInputFeatureLayer.FeatureClass
            Dim pMRCFactory As IMemoryRelationshipClassFactory
            pMRCFactory = New MemoryRelationshipClassFactory
            Dim pRelClass As IRelationshipClass
            ' The region feature class is related in memory to the class area crosstab on the
            ' region field, which must exist under the same name in both tables.
            pRelClass = pMRCFactory.Open("TabletoLayer", pInputObjectClass, strRegionField, MyCrossTable2, strRegionField, "forward", "backward", esriRelCardinality.esriRelCardinalityManyToMany)
            ' When a response layer was captured, the relationship is opened again against the
            ' zonal table and replaces the area crosstab relationship, so only the relationship
            ' last opened is displayed.
            If chkCaptureResponseLayer.CheckState = CheckState.Checked Then
                lblStatus1.Text = "Joining the response statistics to the regions theme"
                Me.Refresh()
                ' join the zonal stats table (from response layer) to the layer

                pRelClass = pMRCFactory.Open("TabletoLayer", pInputObjectClass, strRegionField, MyTable, strRegionField, "forward", "backward", esriRelCardinality.esriRelCardinalityManyToMany)
            End If
            pDisplayRelClass = pInputFeatureLayer
            ' A left outer join keeps every region feature, with empty joined values where no
            ' crosstab or zonal row matches.
            pDisplayRelClass.DisplayRelationshipClass(pRelClass, esriJoinType.esriLeftOuterJoin)
        Catch ex As Exception
            MsgBox("Error encountered trying to join class statistics to region theme")
        End Try

        Try

            'Make a new layer and write it to disk
            lblStatus1.Text = "Export the join to a new shapefile (join.shp)"
            Me.Refresh()
            Dim pGeoFeatureLayer As IGeoFeatureLayer
            pGeoFeatureLayer = pInputFeatureLayer
            Dim pOutputFeatureClass As IFeatureClass
            pOutputFeatureClass = pGeoFeatureLayer.DisplayFeatureClass
            Dim pOutputDataset As IDataset
            pOutputDataset = pOutputFeatureClass
            Dim pDatasetName2 As IDatasetName
            pDatasetName2 = pOutputDataset.FullName
            Dim pFeatureClassName As IFeatureClassName = New FeatureClassName
            pDatasetName = pFeatureClassName
            Dim pWorkspaceName As IWorkspaceName
            pWorkspaceName = New WorkspaceName

            ' The exported shapefile goes into the output table's folder, or the temp folder when
            ' none was named. It is called Join, then Join1, Join2 and onward until no .dbf of
            ' that name exists.
            pDatasetName.Name = "Join"
            pWorkspaceName.PathName = strDir
            Dim inumber As Integer
            inumber = 1
            Do While File.Exists(pWorkspaceName.PathName & IO.Path.DirectorySeparatorChar & pDatasetName.Name & ".dbf")
                pDatasetName.Name = "Join" & CStr(inumber)
                inumber = inumber + 1
            Loop

            pWorkspaceName.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1"
            pDatasetName.WorkspaceName = pWorkspaceName

            ' The export keeps the region feature class's feature type and geometry type.
            pFeatureClassName.FeatureType = pFeatureClass.FeatureType
            pFeatureClassName.ShapeType = pFeatureClass.ShapeType
            pFeatureClassName.ShapeFieldName = "Shape"
            Dim pExportOp As ESRI.ArcGIS.GeoDatabaseUI.IExportOperation
            pExportOp = New ESRI.ArcGIS.GeoDatabaseUI.ExportOperation
            ' Exports the joined display feature class for the baseline selection only, so regions
            ' outside an original selection are not in the new shapefile.
            pExportOp.ExportFeatureClass(pDatasetName2, Nothing, pSelectionSet, Nothing, pFeatureClassName, 0)
        Catch ex As Exception
            MsgBox("Error encountered trying to make joined table permanent")
        End Try

        lblStatus1.Text = "Loading the new join shapefile onto the map"
        Me.Refresh()


        Try

            lblStatus1.Text = "Removing the joins from the region layer"
            Me.Refresh()
            ' The join is removed from the region layer and the zonal summary table is deleted,
            ' because the exported shapefile now carries their columns.
            pDisplayRelClass.DisplayRelationshipClass(Nothing, esriJoinType.esriLeftOuterJoin)
            If pDataset Is Nothing = False Then
                If pDataset.CanDelete Then
                    pDataset.Delete()
                End If
            End If

            lblStatus1.Text = "Cleaning out unneeded fields"
            Me.Refresh()
            Dim strJunkFields() As String
            ' The columns removed from the exported shapefile depend on whether the zonal table
            ' was joined: its statistics columns plus the run bookkeeping, or the bookkeeping plus
            ' the duplicate join key. Names not present are skipped.
            If chkCaptureResponseLayer.CheckState = CheckState.Checked Then
                ReDim strJunkFields(14)
                strJunkFields(0) = "Min"
                strJunkFields(1) = "Max"
                strJunkFields(2) = "Minority"
                strJunkFields(3) = "Range"
                strJunkFields(4) = "Std"
                strJunkFields(5) = "Variety"
                strJunkFields(6) = "Majority"
                strJunkFields(7) = "Median"
                strJunkFields(8) = "Area"
                strJunkFields(9) = "Sum"
                strJunkFields(10) = "Count"
                strJunkFields(11) = "Name"
                strJunkFields(12) = "RunDate"
                strJunkFields(13) = "Class-All"
                strJunkFields(14) = "Run"
            Else
                ReDim strJunkFields(5)
                strJunkFields(0) = "Class-All"
                strJunkFields(1) = "Name"
                strJunkFields(2) = "RunDate"
                strJunkFields(3) = "Run"
                strJunkFields(4) = "oid_"
                ' The duplicate key from the crosstab carries the suffix "_1", for example ZONE_1
                ' when the region field is ZONE.
                strJunkFields(5) = strRegionField & "_1"
            End If


            ' The export wrote into the same folder fwksFeature was opened on, so the new class
            ' can be opened there by its chosen name.
            pfeatureclass2 = fwksFeature.OpenFeatureClass(pDatasetName.Name)
            pFields = pfeatureclass2.Fields
            pFieldsEdit = pFields
            For i = 0 To UBound(strJunkFields)
                NameLoc = pfeatureclass2.FindField(strJunkFields(i))
                If NameLoc <> -1 Then
                    pField = pfeatureclass2.Fields.Field(NameLoc)
                    pfeatureclass2.DeleteField(pField)
                End If
            Next i
            If chkCaptureResponseLayer.CheckState = CheckState.Checked Then
                ' Only the alias of the zonal mean column is changed, to MeanResponse; the stored
                ' column name stays Mean.
                NameLoc = pFields.FindField("Mean")
                If NameLoc <> -1 Then
                    pField = pFields.Field(NameLoc)
                    pFieldEdit = pField
                    pFieldEdit.AliasName = "MeanResponse"
                End If
            End If

        Catch ex As Exception
            MsgBox("Error encountered trying to clean up temporary systems")
        End Try

        Try
            Dim pFeatureLayer2 As IFeatureLayer
            pFeatureLayer2 = New FeatureLayer

            pFeatureLayer2.FeatureClass = pfeatureclass2
            ' The layer name records the raster, class field and region layer, so repeated runs on
            ' different inputs can be told apart in the table of contents.
            pFeatureLayer2.Name = "Regions analysis of " & strRasterLayer & " (" & strClassField & ") by " & strRegionLayer
            Map.AddLayer(pFeatureLayer2)
            ' With a response layer, the one entry is hidden.
            If chkCaptureResponseLayer.CheckState = CheckState.Checked Then
                pFeatureLayer2.Visible = False

            End If
            lblStatus1.Text = "Finished"
        Catch ex As Exception
            MsgBox("Error encountered trying to add the new layer to the map")

        End Try

    End Sub

    Private Sub optOverwrite_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optOverwrite.CheckedChanged

        ' Late-bound under Option Strict Off. The confirmation only appears when the named file
        ' exists, and answering No switches back to append.
        If eventSender.Checked Then
            If File.Exists(txtTableName.Text) Then
                If MsgBox("Are you sure you want to overwrite all the data in this file?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Confirm Overwrite") = MsgBoxResult.No Then
                    optAppend.Checked = True
                End If
            End If
        End If

    End Sub

    Private Sub txtTableName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableName.Click
        Dim MyFile As New SaveFileDialog
        With MyFile
            ' Set up the dialog box
            .Filter = "DBase IV(*.dbf)|*.dbf"
        End With

        ' After a file is chosen, append is preselected only when the file already exists. For a
        ' new file overwrite is checked, and both options are disabled because there is nothing to
        ' append to.
        If MyFile.ShowDialog() = DialogResult.OK Then
            Me.txtTableName.Text = MyFile.FileName
            optAppend.Checked = System.IO.File.Exists(txtTableName.Text)
            optOverwrite.Checked = Not optAppend.Checked
            optAppend.Enabled = System.IO.File.Exists(txtTableName.Text)
            optOverwrite.Enabled = optAppend.Enabled
        End If

    End Sub

    ''' <summary>
    ''' Collects the distinct values of the named field from the raster's attribute table into an
    ''' Object array through a GridTableOp cursor. A missing field shows a message and returns
    ''' Nothing; an empty table gives an empty array.
    ''' </summary>
    Public Function GetClassValues(ByRef RasterLayerIn As IRasterLayer, ByRef ClassName As String) As Object

        Dim pRaster As IRaster
        pRaster = RasterLayerIn.Raster
        Dim trackValues As New Dictionary(Of System.Object, Boolean)
        Dim pFromRasterOp As ESRI.ArcGIS.GeoAnalyst.IGridTableOp
        pFromRasterOp = New GridTableOp
        Dim pCursor As ICursor
        Dim pRasterDS As ESRI.ArcGIS.Geodatabase.IRasterDataset
        pRasterDS = GetRasterDSfromGeoDS(pRaster)
        pCursor = pFromRasterOp.Update(pRasterDS, Nothing, True)

        Dim ClassLoc As Short
        ClassLoc = pCursor.FindField(ClassName)
        If ClassLoc = -1 Then
            MsgBox("Cannot find " & ClassName & " field in the Grid.", MsgBoxStyle.Information, "Missing Field in Raster GetClasses")
            Exit Function
        End If
        Dim pRow As IRow
        pRow = pCursor.NextRow
        Do Until pRow Is Nothing
            If Not trackValues.ContainsKey(pRow.Value(ClassLoc)) Then
                trackValues.Add(pRow.Value(ClassLoc), True)
            End If
            pRow = pCursor.NextRow
        Loop
        Dim ClassArray() As Object
        ReDim ClassArray(trackValues.Count - 1)
        trackValues.Keys.CopyTo(ClassArray, 0)

        GetClassValues = ClassArray
    End Function

    ''' <summary>
    ''' Writes or appends the table "SStatsByRgns--HistogramTable" with one row per distinct
    ''' ClassName1 value and one integer column per distinct ClassName2 value. Each cell counts
    ''' inTable rows having both values. The table goes beside txtTableName or into the temp folder.
    ''' Any error shows one message and returns Nothing.
    ''' </summary>
    Public Function CrossTab(ByRef inTable As ITable, ByRef ClassName1 As String, ByRef ClassName2 As String) As ITable
        Try
            'Set up the table
            Dim TableName, LongName As String
            TableName = "SStatsByRgns--HistogramTable"
            Dim pNumbers As Integer
            pNumbers = inTable.RowCount(Nothing)
            Dim pQ As ICursor
            pQ = inTable.Search(Nothing, True)

            Dim ClassDict1 As New Dictionary(Of Object, Object)
            Dim ClassDict2 As New Dictionary(Of Object, Object)
            Dim ClassFieldLoc1 As Short
            Dim ClassFieldLoc2 As Short
            Dim ClassesArray1 As Object
            Dim ClassesArray2 As Object
            ClassFieldLoc1 = inTable.FindField(ClassName1)
            ClassFieldLoc2 = inTable.FindField(ClassName2)
            ' The field types decide whether the values in the per-cell where clauses are quoted.
            Dim Class1IsString As Boolean = inTable.Fields.Field(ClassFieldLoc1).Type = esriFieldType.esriFieldTypeString
            Dim Class2IsString As Boolean = inTable.Fields.Field(ClassFieldLoc2).Type = esriFieldType.esriFieldTypeString

            Dim pRow As IRow
            pRow = pQ.NextRow
            Do Until pRow Is Nothing
                If Not ClassDict1.ContainsKey(pRow.Value(ClassFieldLoc1)) Then
                    ClassDict1.Add(pRow.Value(ClassFieldLoc1), pRow.Value(ClassFieldLoc1))
                End If
                If Not ClassDict2.ContainsKey(pRow.Value(ClassFieldLoc2)) Then
                    ClassDict2.Add(pRow.Value(ClassFieldLoc2), pRow.Value(ClassFieldLoc2))
                End If
                pRow = pQ.NextRow
            Loop
            ReDim ClassesArray1(ClassDict1.Count - 1)
            ReDim ClassesArray2(ClassDict2.Count - 1)
            ClassDict1.Keys.CopyTo(ClassesArray1, 0)
            ClassDict2.Keys.CopyTo(ClassesArray2, 0)


            Dim f As IFields
            Dim fs As IFieldsEdit
            Dim fe As IFieldEdit
            Dim Field As IField
            f = New Fields
            fs = f

            Field = New Field
            fe = Field
            With fe
                .Name = "Name"
                .Type = esriFieldType.esriFieldTypeString
                .Length = 40
            End With
            fs.AddField(Field)
            Field = New Field
            fe = Field
            With fe
                .Name = "RunDate"
                .Type = esriFieldType.esriFieldTypeString
                .Length = 25
            End With
            fs.AddField(Field)
            Field = New Field
            fe = Field
            With fe
                .Name = "Run"
                .Type = esriFieldType.esriFieldTypeSmallInteger
                .Precision = 3
            End With
            fs.AddField(Field)

            Dim pClassField As IField
            pClassField = inTable.Fields.Field(ClassFieldLoc1)
            ' The row key column copies the ClassName1 field definition from the input table, so
            ' it keeps that field's name and type.
            fs.AddField(pClassField)
            Dim i As Integer
            For i = 0 To UBound(ClassesArray2)
                Field = New Field

                fe = Field
                With fe
                    ' Columns are named field, dash, value: with ClassName2 "Class" a class of 3
                    ' gives "Class-3" and the landscape class "All" gives "Class-All".
                    .Name = ClassName2 & "-" & ClassesArray2(i)
                    .Type = esriFieldType.esriFieldTypeInteger
                    .Precision = 3
                End With
                fs.AddField(Field)
            Next i
            Dim TableDir As String
            ' The crosstab is written beside the output table, or to the temp folder when no table
            ' was named. The folder is everything before the last separator.
            If txtTableName.Text = "" Then
                TableDir = IO.Path.GetTempPath()
            Else
                ' Keeps everything before the last separator: for D:\work\stats.dbf, InStrRev
                ' gives 8 and Substring(0, 7) yields D:\work.
                TableDir = txtTableName.Text.Substring(0, InStrRev(txtTableName.Text, IO.Path.DirectorySeparatorChar) - 1)
            End If
            LongName = TableName


            Dim workspaceFactory As IWorkspaceFactory
            Dim pOutputTable As ITable
            Dim RunNo As Integer
            workspaceFactory = New ShapefileWorkspaceFactory
            Dim fwksFeature As IFeatureWorkspace
            fwksFeature = workspaceFactory.OpenFromFile(TableDir, 0)

            ' A new table starts at Run 0. An existing one gains columns for any new class values,
            ' and its Run becomes the highest stored value plus one; without a Run column it stays
            ' 0.
            If IO.File.Exists(TableDir & IO.Path.DirectorySeparatorChar & LongName & ".dbf") = False Then

                pOutputTable = fwksFeature.CreateTable(LongName, f, Nothing, Nothing, "")
            Else
                pOutputTable = fwksFeature.OpenTable(LongName)
                For i = 0 To f.FieldCount - 1
                    If pOutputTable.FindField(f.Field(i).Name) = -1 Then
                        pOutputTable.AddField(f.Field(i))
                    End If
                Next i
                i = pOutputTable.FindField("Run")
                If i <> -1 Then
                    RunNo = 0

                    pQ = pOutputTable.Search(Nothing, True)

                    pRow = pQ.NextRow
                    Do Until pRow Is Nothing
                        RunNo = IIf(RunNo > pRow.Value(i), RunNo, pRow.Value(i))
                        pRow = pQ.NextRow
                    Loop
                    RunNo = RunNo + 1

                End If

            End If

            Dim NameLoc, runDateLoc, RunnoLoc, Class1Loc As Integer
            Dim Class1Name, Class2Name As String
            NameLoc = pOutputTable.FindField("Name")
            runDateLoc = pOutputTable.FindField("RunDate")
            RunnoLoc = pOutputTable.FindField("Run")
            Class1Loc = pOutputTable.FindField(ClassName1)
            Dim qf As IQueryFilter
            qf = New QueryFilter
            ' Each key value gets a fresh row stamped with the input table's alias, the time and
            ' RunNo. Each cell then comes from a count query: two output rows with ClassHist 25
            ' and class 3 put 2 in Class-3 on the row for bin 25.
            For i = 0 To UBound(ClassesArray1)
                Class1Name = CStr(ClassesArray1(i))
                pRow = pOutputTable.CreateRow
                Dim ins As IObjectClass
                ins = inTable
                pRow.Value(NameLoc) = ins.AliasName
                pRow.Value(runDateLoc) = Now()
                pRow.Value(RunnoLoc) = RunNo
                pRow.Value(Class1Loc) = Class1Name
                Dim Search1 As String
                If Class1IsString Then
                    Search1 = ClassName1 & " = " & "'" & Replace(Class1Name, "'", "''") & "'"
                Else
                    Search1 = ClassName1 & " = " & Class1Name
                End If
                For j1 As Integer = 0 To UBound(ClassesArray2)
                    Dim Class2Loc As Integer
                    Class2Name = CStr(ClassesArray2(j1))
                    Class2Loc = pRow.Fields.FindField(ClassName2 & "-" & ClassesArray2(j1))


                    Dim Search2 As String
                    If Class2IsString Then
                        Search2 = ClassName2 & " = " & "'" & Replace(Class2Name, "'", "''") & "'"
                    Else
                        Search2 = ClassName2 & " = " & Class2Name
                    End If
                    ' The two conditions are ANDed so each cell counts only rows matching both the
                    ' row key and the column value.
                    qf.WhereClause = Search1 & " AND " & Search2
                    pRow.Value(Class2Loc) = inTable.RowCount(qf)
                Next j1
                pRow.Store()
            Next i

            CrossTab = pOutputTable

        Catch ex As Exception
            MsgBox("Error Encountered. Unable to create crosstab")

        End Try
    End Function

    ''' <summary>
    ''' Builds the same row and column layout as CrossTab, but with Double columns. Each cell sums
    ''' strSumFieldName over inTable rows matching both values: CA values 10.5 and 4.0 for one
    ''' region and class give 14.5. There is no handler here, so errors reach the caller's Try.
    ''' </summary>
    Public Function CrossTabArea(ByRef inTable As ITable, ByRef ClassName1 As String, ByRef ClassName2 As String, ByRef strSumFieldName As String, ByRef strTableName As String) As ITable

        'Requires a reference column, a column of a second data set,
        'a field containing the sum of the values to be added up
        'and the name of the final table.
        'We are summing, not counting rows.
        Dim TableName, LongName As String
        TableName = strTableName
        Dim pNumbers As Integer
        pNumbers = inTable.RowCount(Nothing)
        Dim pQ As ICursor
        pQ = inTable.Search(Nothing, True)

        Dim ClassDict1 As New Dictionary(Of Object, Object)
        Dim ClassDict2 As New Dictionary(Of Object, Object)
        Dim ClassFieldLoc1 As Short
        Dim ClassFieldLoc2 As Short
        Dim ClassesArray1 As Object
        Dim ClassesArray2 As Object
        ClassFieldLoc1 = inTable.FindField(ClassName1)
        ClassFieldLoc2 = inTable.FindField(ClassName2)
        Dim Class1IsString As Boolean = inTable.Fields.Field(ClassFieldLoc1).Type = esriFieldType.esriFieldTypeString
        Dim Class2IsString As Boolean = inTable.Fields.Field(ClassFieldLoc2).Type = esriFieldType.esriFieldTypeString
        Dim SumFieldLoc As Integer
        ' The column to add up, for example CA or TE from the output table.
        SumFieldLoc = inTable.FindField(strSumFieldName)


        Dim pRow As IRow
        pRow = pQ.NextRow
        Do Until pRow Is Nothing
            If Not ClassDict1.ContainsKey(pRow.Value(ClassFieldLoc1)) Then
                ClassDict1.Add(pRow.Value(ClassFieldLoc1), pRow.Value(ClassFieldLoc1))
            End If
            If Not ClassDict2.ContainsKey(pRow.Value(ClassFieldLoc2)) Then
                ClassDict2.Add(pRow.Value(ClassFieldLoc2), pRow.Value(ClassFieldLoc2))
            End If
            pRow = pQ.NextRow
        Loop
        ReDim ClassesArray1(ClassDict1.Count - 1)
        ReDim ClassesArray2(ClassDict2.Count - 1)
        ClassDict1.Keys.CopyTo(ClassesArray1, 0)
        ClassDict2.Keys.CopyTo(ClassesArray2, 0)


        Dim f As IFields
        Dim fs As IFieldsEdit
        Dim fe As IFieldEdit
        Dim Field As IField
        f = New Fields
        fs = f

        Field = New Field
        fe = Field
        With fe
            .Name = "Name"
            .Type = esriFieldType.esriFieldTypeString
            .Length = 40
        End With
        fs.AddField(Field)
        Field = New Field
        fe = Field
        With fe
            .Name = "RunDate"
            .Type = esriFieldType.esriFieldTypeString
            .Length = 25
        End With
        fs.AddField(Field)
        Field = New Field
        fe = Field
        With fe
            .Name = "Run"
            .Type = esriFieldType.esriFieldTypeSmallInteger
            .Precision = 3
        End With
        fs.AddField(Field)

        Dim pClassField As IField
        pClassField = inTable.Fields.Field(ClassFieldLoc1)
        fs.AddField(pClassField)
        Dim i As Integer
        For i = 0 To UBound(ClassesArray2)
            Field = New Field

            fe = Field
            With fe
                .Name = ClassName2 & "-" & ClassesArray2(i)
                .Type = esriFieldType.esriFieldTypeDouble
                .Precision = 10
            End With
            fs.AddField(Field)
        Next i


        Dim TableDir As String
        If txtTableName.Text = "" Then
            TableDir = IO.Path.GetTempPath()
        Else
            TableDir = txtTableName.Text.Substring(0, InStrRev(txtTableName.Text, IO.Path.DirectorySeparatorChar) - 1)
        End If

        LongName = TableName


        Dim workspaceFactory As IWorkspaceFactory
        Dim pOutputTable As ITable
        Dim RunNo As Integer
        workspaceFactory = New ShapefileWorkspaceFactory
        Dim fwksFeature As IFeatureWorkspace
        fwksFeature = workspaceFactory.OpenFromFile(TableDir, 0)

        ' Same creation and append rule as CrossTab: a new table uses Run 0, an existing one gains
        ' missing class columns and the next Run after its highest.
        If IO.File.Exists(TableDir & IO.Path.DirectorySeparatorChar & LongName & ".dbf") = False Then

            pOutputTable = fwksFeature.CreateTable(LongName, f, Nothing, Nothing, "")
        Else
            pOutputTable = fwksFeature.OpenTable(LongName)
            For i = 0 To f.FieldCount - 1
                If pOutputTable.FindField(f.Field(i).Name) = -1 Then
                    pOutputTable.AddField(f.Field(i))
                End If
            Next i
            i = pOutputTable.FindField("Run")
            If i <> -1 Then
                RunNo = 0

                pQ = pOutputTable.Search(Nothing, True)

                pRow = pQ.NextRow
                Do Until pRow Is Nothing
                    RunNo = IIf(RunNo > pRow.Value(i), RunNo, pRow.Value(i))
                    pRow = pQ.NextRow
                Loop
                RunNo = RunNo + 1

            End If

        End If

        Dim NameLoc, runDateLoc, RunnoLoc, Class1Loc As Integer
        Dim Class1Name, Class2Name As String
        NameLoc = pOutputTable.FindField("Name")
        runDateLoc = pOutputTable.FindField("RunDate")
        RunnoLoc = pOutputTable.FindField("Run")
        Class1Loc = pOutputTable.FindField(ClassName1)
        Dim qf As IQueryFilter
        qf = New QueryFilter
        ' One query runs per cell, so the work grows with the number of row values times the
        ' number of column values.
        For i = 0 To UBound(ClassesArray1)
            Class1Name = CStr(ClassesArray1(i))
            pRow = pOutputTable.CreateRow
            Dim ins As IObjectClass
            ins = inTable
            pRow.Value(NameLoc) = ins.AliasName
            pRow.Value(runDateLoc) = Now()
            pRow.Value(RunnoLoc) = RunNo
            pRow.Value(Class1Loc) = Class1Name
            Dim Search1 As String
            If Class1IsString Then
                Search1 = ClassName1 & " = " & "'" & Replace(Class1Name, "'", "''") & "'"
            Else
                Search1 = ClassName1 & " = " & Class1Name
            End If
            For j1 As Integer = 0 To UBound(ClassesArray2)
                Dim Class2Loc As Integer
                Class2Name = CStr(ClassesArray2(j1))
                Class2Loc = pRow.Fields.FindField(ClassName2 & "-" & ClassesArray2(j1))


                Dim Search2 As String
                If Class2IsString Then
                    Search2 = ClassName2 & " = " & "'" & Replace(Class2Name, "'", "''") & "'"
                Else
                    Search2 = ClassName2 & " = " & Class2Name
                End If
                qf.WhereClause = Search1 & " AND " & Search2
                Dim pCursor2 As ICursor
                pCursor2 = inTable.Search(qf, True)
                Dim pRow2 As IRow
                pRow2 = pCursor2.NextRow
                ' Starts each cell at 0, so a pair with no matching rows is stored as 0 rather
                ' than left empty.
                Dim runningSum As Double = 0
                Do Until pRow2 Is Nothing
                    runningSum = runningSum + pRow2.Value(SumFieldLoc)
                    pRow2 = pCursor2.NextRow
                Loop

                pRow.Value(Class2Loc) = runningSum

            Next j1
            pRow.Store()

        Next i

        CrossTabArea = pOutputTable

    End Function

End Class
