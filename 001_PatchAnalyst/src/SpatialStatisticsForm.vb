Imports System.IO
Imports System.Windows.Forms

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Spatial statistics of a polygon layer by a class field, written to a dBASE table: at Class level
''' one row per class, with the landscape-wide statistics (TLA, SDI, SEI, TCA) alongside; at
''' Landscape level one row, Class "All", for the whole layer. The numbers come from the same engine
''' as Analysis by Regions, run without regions.
''' </summary>
Public Class SpatialStatisticsForm

    Dim m_pArcMapHook As ESRI.ArcGIS.Framework.IApplication
    Private m_saveDialog As System.Windows.Forms.SaveFileDialog

    Public Sub New(ByVal ArcMapHook As ESRI.ArcGIS.Framework.IApplication)
        MyBase.New()

        InitializeComponent()

        m_pArcMapHook = ArcMapHook
    End Sub

    Public ReadOnly Property Map() As IMap
        Get
            Dim pArcMxDoc As IMxDocument
            pArcMxDoc = m_pArcMapHook.Document
            Return pArcMxDoc.FocusMap
        End Get
    End Property

    Private Sub SpatialStatisticsForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer

        pEnumLayer = Map.Layers(Nothing, True)
        pLayer = pEnumLayer.Next
        While Not pLayer Is Nothing
            If TypeOf pLayer Is IFeatureLayer Then lstLayers.Items.Add(pLayer.Name)
            pLayer = pEnumLayer.Next
        End While
        txtTableName.Text = ""
    End Sub

    Private Sub lstLayers_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLayers.SelectedIndexChanged
        Call PopulateFieldListBox(FindLayerByName(Map, lstLayers.Text), cboClass)
    End Sub

    Private Sub cmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectAll.Click, cmdSelectNone.Click
        For Each ctl As Control In GetListOfControls(fraStatistics)
            If TypeOf ctl Is CheckBox Then CType(ctl, CheckBox).Checked = (eventSender Is cmdSelectAll)
        Next
    End Sub

    ''' <summary>
    ''' The names of the checked statistics, in the order of the check boxes: ED is worked out from
    ''' TE and TLA, which come before it.
    ''' </summary>
    Private Function CheckedStatistics() As String()
        Dim names As New List(Of String)
        For Each ctl As Control In GetListOfControls(fraStatistics)
            If TypeOf ctl Is CheckBox AndAlso CType(ctl, CheckBox).Checked Then names.Add(ctl.Tag)
        Next
        Return names.ToArray()
    End Function

    Private Sub txtTableName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableName.Click
        If m_saveDialog Is Nothing Then m_saveDialog = New SaveFileDialog
        m_saveDialog.OverwritePrompt = False
        m_saveDialog.Filter = "DBase IV(*.dbf)|*.dbf"
        If m_saveDialog.ShowDialog() = DialogResult.OK Then txtTableName.Text = m_saveDialog.FileName
    End Sub

    Private Function ReadyToRun() As Boolean
        If lstLayers.Text = "" Or cboClass.Text = "" Then
            MsgBox("Choose a layer and its class field", MsgBoxStyle.Exclamation, "Missing Information")
        ElseIf txtTableName.Text = "" Then
            MsgBox("No filename provided for output table", MsgBoxStyle.Exclamation, "Missing Information")
        ElseIf CheckedStatistics().Length = 0 Then
            MsgBox("Choose at least one statistic", MsgBoxStyle.Exclamation, "Missing Information")
        Else
            Return True
        End If
        Return False
    End Function

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If Not ReadyToRun() Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        RunSpatialStats(lstLayers.Text, cboClass.Text, False, False, txtTableName.Text, optAppend.Checked, _
                        CheckedStatistics(), optLandscape.Checked, chkHectares.Checked)
        Cursor.Current = Cursors.Default
        Call Add_Table_TOC(m_pArcMapHook, txtTableName.Text)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Appends the run to the batch file the ini names, in the form BatchForm reads back: the
    ''' first value is not read, the statistics are the bracketed list.
    ''' </summary>
    Private Sub cmdBatch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBatch.Click
        If Not ReadyToRun() Then Exit Sub
        Dim strPatchBatchFileName As String = New BatchForm().GetPatchBatchFromINI()
        If strPatchBatchFileName = "" Then
            MsgBox("No batch file is set.  Set one in Set and Run Batch Processes.", MsgBoxStyle.Exclamation, "Missing Information")
            Exit Sub
        End If
        FileOpen(1, strPatchBatchFileName, OpenMode.Append)
        PrintLine(1, "RunSpatialStats ArcMap, " & lstLayers.Text & ", " & cboClass.Text & ", " & False & ", " & False & ", " & txtTableName.Text & ", " & _
                  optAppend.Checked & ", [" & Join(CheckedStatistics(), ",") & "], " & optLandscape.Checked & ", " & chkHectares.Checked)
        FileClose(1)
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the statistics without the form shown, as the batch runner does. Area and Perimeter are
    ''' refreshed on the layer first, as Analysis by Regions does. Append adds to the table only
    ''' when it exists. ED is worked out from the row's TE and TLA, so those are written with it.
    ''' Landscape level runs the engine as Analysis by Regions does at its own landscape level, with
    ''' a field as the class: here a field holding "All" for every feature, so the whole layer makes
    ''' one row. That field is removed from the layer again after the run. A layer not on the map
    ''' gets no field: the two calls report it, and the batch goes on with its next line.
    ''' </summary>
    Public Sub RunSpatialStats(ByVal ThemeName As String, ByVal ClassField As String, ByVal blnRaster As Boolean, _
                ByVal blnAddNewLayerToMap As Boolean, ByVal NewTableFileName As String, ByVal blnAppend As Boolean, _
                ByVal CheckedBoxes() As String, ByVal blnLandscape As Boolean, ByVal blnAsHectares As Boolean)
        Dim pLayer As ILayer = FindLayerByName(Map, ThemeName)
        Call AddAreaAndPerimFields(pLayer, True)
        If pLayer Is Nothing Then blnLandscape = False
        Dim pFeatureClass As IFeatureClass = If(blnLandscape, CType(pLayer, IFeatureLayer).FeatureClass, Nothing)
        If Array.IndexOf(CheckedBoxes, "ED") >= 0 Then CheckedBoxes = New String() {"TLA", "TE"}.Except(CheckedBoxes).Concat(CheckedBoxes).ToArray()
        If blnLandscape Then
            ClassField = "Landscape"
            Dim pFieldEdit As IFieldEdit = New Field
            pFieldEdit.Name = ClassField
            pFieldEdit.Type = esriFieldType.esriFieldTypeString
            pFieldEdit.Length = 3
            pFeatureClass.AddField(pFieldEdit)
            Dim pCursor As IFeatureCursor = pFeatureClass.Update(Nothing, False)
            Dim pFeature As IFeature = pCursor.NextFeature
            Do While Not pFeature Is Nothing
                pFeature.Value(pFeatureClass.FindField(ClassField)) = "All"
                pCursor.UpdateFeature(pFeature)
                pFeature = pCursor.NextFeature
            Loop
        End If
        Dim regional As New RegionalAnalysisForm(m_pArcMapHook)
        regional.RunRegionalSpatialStats(m_pArcMapHook, ThemeName, ClassField, blnRaster, blnAddNewLayerToMap, NewTableFileName, _
                                         blnAppend And File.Exists(NewTableFileName), CheckedBoxes, True, blnAsHectares, "", Nothing)
        If blnLandscape Then pFeatureClass.DeleteField(pFeatureClass.Fields.Field(pFeatureClass.FindField(ClassField)))
    End Sub

End Class
