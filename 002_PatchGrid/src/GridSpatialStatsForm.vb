' Collects a raster layer, a class field and a set of landscape-metric checkboxes, runs the
' external fragstat executable on the layer, and writes its results as rows of a dBASE table. The
' Load handler builds three lookup tables that the OK button and the run routine depend on, so no
' button works before the form has loaded. OK turns the checked boxes into statistic codes, splits
' the comma lists into single codes and removes duplicates, then calls RunGridSpatialStats. That
' routine exports the raster to a temporary float file, passes fixed positional arguments to the
' executable, waits for it to exit, and parses the .land and .class files it leaves beside the
' export. Map add and delete events refill the list of raster layers so it keeps up with the map.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.IO

Public Class GridSpatialStatsForm
    ''' <summary>
    ''' Host application. Map reads the focus map through it, and Load calls Map, so this must be
    ''' set before the form is shown.
    ''' </summary>
    Private m_pArcMapHook As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' Keys are the checkboxes that Select Basic turns on. Every value is True, and only the keys
    ''' are ever looked up.
    ''' </summary>
    Private m_BasicChecks As Dictionary(Of System.Windows.Forms.CheckBox, Boolean)
    ''' <summary>
    ''' Maps each statistic checkbox to the code, or comma-separated list of codes, that must match
    ''' a column name in the fragstat output. OK indexes this with every checked box other than the
    ''' level boxes and Add to Map, so a checked box missing from it raises KeyNotFoundException.
    ''' </summary>
    Private m_dictCheckboxes As Dictionary(Of System.Windows.Forms.CheckBox, String)
    ''' <summary>
    ''' Maps an output column code to the table field name it is stored under. Only one lookup is
    ''' done, so renames do not chain.
    ''' </summary>
    Private m_dictFldRenames As Dictionary(Of String, String)
    ''' <summary>
    ''' Created in Load and reused. Its text boxes are copied into this form's parameter boxes on
    ''' load and again each time the dialog closes.
    ''' </summary>
    Private m_frmAnalysisParams As AnalysisParametersForm
    ''' <summary>
    ''' Declared as the concrete Map class rather than IMap so that the ItemAdded and ItemDeleted
    ''' handlers can be attached.
    ''' </summary>
    Private WithEvents theMap As ESRI.ArcGIS.Carto.Map

    Public Property ArcMapHook() As ESRI.ArcGIS.Framework.IApplication
        Get
            Return m_pArcMapHook
        End Get
        Set(ByVal value As ESRI.ArcGIS.Framework.IApplication)
            m_pArcMapHook = value
        End Set
    End Property

    ''' <summary>
    ''' Recomputed on every call from the document's current focus map, so it follows a change of
    ''' active data frame. Dereferencing an unset hook raises NullReferenceException.
    ''' </summary>
    Public ReadOnly Property Map() As ESRI.ArcGIS.Carto.IMap
        Get
            Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(m_pArcMapHook.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
            Return pMxDoc.FocusMap
        End Get
    End Property

    ''' <summary>
    ''' The additional-class codes only make sense with class-level output, so unchecking Class also
    ''' clears the box. A disabled but still checked box would otherwise still be read by OK, which
    ''' tests CheckState and not Enabled.
    ''' </summary>
    Private Sub chkClass_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkClass.CheckStateChanged
        If chkClass.CheckState = CheckState.Unchecked Then
            chkAdditionalClass.Enabled = False
            chkAdditionalClass.CheckState = CheckState.Unchecked
        Else
            chkAdditionalClass.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The boxes are cleared as well as disabled because OK reads CheckState only. Without the
    ''' clearing, a disabled Shannon's box that was left checked would still be sent with a
    ''' landscape-less run.
    ''' </summary>
    Private Sub chkLandscape_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLandscape.CheckStateChanged
        If chkLandscape.CheckState = CheckState.Unchecked Then
            chkAdditionalLandscape.CheckState = CheckState.Unchecked
            chkShannonsDiversity.CheckState = CheckState.Unchecked
            chkShannonsEvenness.CheckState = CheckState.Unchecked
        End If
        chkAdditionalLandscape.Enabled = (chkLandscape.CheckState = CheckState.Checked)
        chkShannonsDiversity.Enabled = (chkLandscape.CheckState = CheckState.Checked)
        chkShannonsEvenness.Enabled = (chkLandscape.CheckState = CheckState.Checked)
    End Sub

    ''' <summary>
    ''' Cancel is the only path in this form that sets CanUnload on the shared parameter form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        m_frmAnalysisParams.CanUnload = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Unlike PopulateLayersList, this adds every layer name with no raster test.
    ''' </summary>
    Private Sub PopulateLayerList()
        Me.lstLayers.Items.Clear()
        Dim pEnumLayers As IEnumLayer
        ' A Nothing UID applies no layer-type filter, and True recurses into group layers, so
        ' nested layers are listed as well.
        pEnumLayers = Map.Layers(Nothing, True)
        Dim pLayer As ILayer = pEnumLayers.Next
        If Map.LayerCount > 0 Then
            While Not pLayer Is Nothing
                Me.lstLayers.Items.Add(pLayer.Name)
                pLayer = pEnumLayers.Next
            End While
        End If
    End Sub
    Private Sub optClass_Click()
        ' Keeps the additional-class box usable only while class-level output is chosen.
        chkAdditionalClass.Enabled = (chkClass.CheckState = CheckState.Checked)
    End Sub
    ''' <summary>
    ''' The checks run in a fixed order and the first one that fails shows its message and leaves
    ''' without running anything. The statistic list is then built, flattened and handed to
    ''' RunGridSpatialStats, and the output table is added to the map afterwards.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click


        ' The list box's Text is empty while no layer is selected.
        If lstLayers.Text = "" Then
            MsgBox("You need to a layer to analyze.", MsgBoxStyle.OkOnly, "Missing Data")
            Exit Sub
        ElseIf chkLandscape.CheckState = CheckState.Unchecked And chkClass.CheckState = CheckState.Unchecked Then
            MsgBox("You need to have at least Landscape or Class chosen to be analyzed by", MsgBoxStyle.OkOnly, "Missing Choice")
            Exit Sub
        ElseIf cboClass.Text = "" Then
            MsgBox("You need to a class to analyze by.", MsgBoxStyle.OkOnly, "Missing Data")
            Exit Sub
        ElseIf txtOutputTableName.Text = "" Then
            MsgBox("You need to choose the name of the output table first.", MsgBoxStyle.OkOnly, "Missing Data")
            Exit Sub
        End If
        ' A path that does not exist is cleared instead of stopping the run. An empty path stays
        ' empty and becomes the weight-file placeholder in the argument list.
        If Not System.IO.File.Exists(Me.txtCWEDFilename.Text) And Not Me.txtCWEDFilename.Text = "" Then
            MsgBox(Me.txtCWEDFilename.Text & " could not be found.  Using no file instead.")
            Me.txtCWEDFilename.Text = ""
        End If
        Dim bRunGridSpatialStats As Boolean
        Dim blnNoChecks As Boolean
        Dim chkControl As CheckBox
        Dim arrChosenStatistics() As String
        Dim Ctl As Control
        ' Keys are codes or comma lists taken from m_dictCheckboxes. The value is True for a
        ' checked box and False only for an unchecked Verbose box, so the "Errtrack" key is
        ' present for the lookup in the call below whenever chkVerbose is among the listed
        ' controls.
        Dim lstChosenStatistics As New Dictionary(Of String, Boolean)
        blnNoChecks = True
        Dim listControls As List(Of Control) = CommonGridProcesses.GetListOfControls(Me)
        For l As Integer = 0 To listControls.Count - 1
            Ctl = listControls.Item(l)
            If TypeOf Ctl Is CheckBox Then
                chkControl = CType(Ctl, CheckBox)
                If chkControl.CheckState = CheckState.Checked Then
                    ' The two level boxes and Add to Map have no entry in m_dictCheckboxes and are
                    ' not statistics, so they are skipped.
                    If Not Ctl.Name = "chkLandscape" And Not Ctl.Name = "chkClass" And Not Ctl.Name = "chkAddToMap" Then
                        lstChosenStatistics.Add(m_dictCheckboxes(CType(Ctl, CheckBox)), True)
                        ' A checked Verbose box also clears this flag, so checking only Verbose is
                        ' enough to pass the at-least-one-statistic test below.
                        blnNoChecks = False
                    End If
                ElseIf Ctl.Name = "chkVerbose" Then
                    lstChosenStatistics.Add(m_dictCheckboxes(CType(Ctl, CheckBox)), False)
                End If
            End If
        Next l

        If blnNoChecks Then
            MsgBox("At least one statistic must be chosen.", MsgBoxStyle.OkOnly, "Missing Choice")
            Exit Sub
        End If

        'Split the chosen statistics
        ReDim arrChosenStatistics(lstChosenStatistics.Count - 1)
        ' The keys are copied in the dictionary's enumeration order, and that order becomes the
        ' order in which fields are added to the output table.
        lstChosenStatistics.Keys.CopyTo(arrChosenStatistics, 0)

        ' Holds single codes with no duplicates. Both additional boxes share their first ten
        ' codes, and without the ContainsKey checks the second Add of a shared code would throw.
        Dim lstNewChosenStats As New Dictionary(Of String, Boolean)
        'Split the commas, so spot errors better 
        For i As Short = 0 To UBound(arrChosenStatistics)
            ' Splits a comma list one code at a time. For "CACV1,CASD1", InStr returns 6, so
            ' Substring(0, 5) gives "CACV1". Substring(6) trimmed leaves "CASD1", which has no
            ' comma, is added whole, and ends the loop.
            If InStr(arrChosenStatistics(i), ",") > 0 Then
                Dim txt As String = arrChosenStatistics(i)
                Do While Len(txt) > 0
                    If InStr(txt, ",") > 0 Then
                        txt.Remove(txt.IndexOf(","))
                        ' InStr is 1-based, so subtracting one gives the length of the text before
                        ' the comma.
                        If Not lstNewChosenStats.ContainsKey(txt.Substring(0, InStr(txt, ",") - 1)) Then
                            lstNewChosenStats.Add(txt.Substring(0, InStr(txt, ",") - 1), True)
                        End If
                        ' Because InStr is 1-based, using its result as a 0-based start index
                        ' skips past the comma itself.
                        txt = Trim(txt.Substring(InStr(txt, ",")))
                    Else
                        If Not lstNewChosenStats.ContainsKey(txt) Then
                            lstNewChosenStats.Add(txt, True)
                        End If
                        txt = ""
                    End If
                Loop
            Else
                If Not lstNewChosenStats.ContainsKey(arrChosenStatistics(i)) Then
                    lstNewChosenStats.Add(arrChosenStatistics(i), True)
                End If
            End If
        Next i
        ' The final array includes "Errtrack", because that key was added whether Verbose was
        ' checked or not. It only produces a table field if an output header has a column of that
        ' name.
        ReDim arrChosenStatistics(lstNewChosenStats.Count - 1)
        lstNewChosenStats.Keys.CopyTo(arrChosenStatistics, 0)
        Dim classlandscape As String
        ' Produces "L", "C" or "LC". RunGridSpatialStats checks this string to decide which output
        ' files it expects.
        classlandscape = IIf(chkLandscape.CheckState = CheckState.Checked, "L", "")
        classlandscape &= IIf(chkClass.CheckState = CheckState.Checked, "C", "")

        ' as8N and ConvertUnits are always passed as True from this form, so eight-neighbour
        ' diagonals are always requested from here.
        bRunGridSpatialStats = RunGridSpatialStats(lstLayers.Text, cboClass.Text, True, txtOutputTableName.Text, optAppend.Checked, _
            arrChosenStatistics, lstChosenStatistics("Errtrack"), txtBufferDistance.Text, txtMPI.Text, txtCWEDFilename.Text, txtBoundaryInfl.Text, classlandscape, True)


        ' After a run, the append and overwrite options become available only if the output table
        ' now exists on disk.
        If bRunGridSpatialStats Then
            MsgBox("Grid spatial statistics was successful.", MsgBoxStyle.Information, "Successful Execution")
            optAppend.Enabled = System.IO.File.Exists(Me.txtOutputTableName.Text)
            optOverwrite.Enabled = System.IO.File.Exists(Me.txtOutputTableName.Text)
        Else
            MsgBox("Grid spatial statistics was not successful.", MsgBoxStyle.Exclamation, "Failed Execution")
        End If
        lstChosenStatistics = Nothing
        lstNewChosenStats = Nothing
        ' The table is added to the map whether the run succeeded or not.
        CommonGridProcesses.Add_Table_TOC(Me.ArcMapHook, Me.txtOutputTableName.Text, True)
    End Sub
    Private Sub cmdParams_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdParams.Click
        ' The dialog is modal. Its values are copied back however it was closed, so cancelling it
        ' still overwrites this form's parameter boxes with whatever the dialog holds.
        m_frmAnalysisParams.ShowDialog()
        Me.txtMPI.Text = m_frmAnalysisParams.txtMPI.Text
        Me.txtBufferDistance.Text = m_frmAnalysisParams.txtBufferDistance.Text
        Me.txtBoundaryInfl.Text = m_frmAnalysisParams.txtBoundaryInfl.Text
        Me.txtCWEDFilename.Text = m_frmAnalysisParams.txtCWEDFilename.Text
    End Sub
    ''' <summary>
    ''' Only enabled boxes are checked, so boxes disabled by an unchecked level stay off. The
    ''' Verbose box is included.
    ''' </summary>
    Private Sub cmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectAll.Click

        Dim chk As CheckBox
        Dim ctl As Control

        Dim listControl As List(Of Control) = CommonGridProcesses.GetListOfControls(Me)
        For i As Integer = 0 To listControl.Count - 1
            ctl = listControl.Item(i)

            If TypeOf ctl Is CheckBox AndAlso (Not ctl.Name = "chkLandscape" And Not ctl.Name = "chkClass" And Not ctl.Name = "chkAddToMap") AndAlso ctl.Enabled Then
                chk = CType(ctl, CheckBox)
                chk.CheckState = System.Windows.Forms.CheckState.Checked

            End If
        Next i
    End Sub
    ''' <summary>
    ''' Basic boxes that are disabled, such as the Shannon's boxes while Landscape is off, keep
    ''' whatever state they already had.
    ''' </summary>
    Private Sub cmdSelectBasic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectBasic.Click

        Dim chkBox As CheckBox
        Dim ctl As Control
        Dim listControls As List(Of Control) = CommonGridProcesses.GetListOfControls(Me)
        For i As Integer = 0 To listControls.Count - 1
            ctl = listControls.Item(i)
            If TypeOf ctl Is CheckBox Then
                If m_BasicChecks.ContainsKey(CType(ctl, CheckBox)) Then
                    ' Basic boxes are checked only while enabled. Any other enabled box is
                    ' cleared, but for the level boxes and Add to Map.
                    If ctl.Enabled Then
                        chkBox = CType(ctl, CheckBox)
                        chkBox.CheckState = CheckState.Checked
                    End If
                Else
                    If ctl.Enabled And Not ctl.Name = "chkAddToMap" And Not ctl.Name = "chkLandscape" And Not ctl.Name = "chkClass" Then
                        chkBox = CType(ctl, CheckBox)
                        chkBox.CheckState = CheckState.Unchecked
                    End If
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Unlike Select All, this clears disabled boxes too, Verbose included, so no hidden checked
    ''' state survives it.
    ''' </summary>
    Private Sub cmdSelectNone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectNone.Click

        Dim chk As CheckBox
        Dim ctl As Control
        Dim listcontrol As List(Of Control) = CommonGridProcesses.GetListOfControls(Me)
        For i As Integer = 0 To listcontrol.Count - 1
            ctl = listcontrol.Item(i)
            If TypeOf ctl Is CheckBox AndAlso (Not ctl.Name = "chkLandscape" And Not ctl.Name = "chkClass" And Not ctl.Name = "chkAddToMap") Then
                chk = CType(ctl, CheckBox)
                chk.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Builds the three lookup tables that OK and RunGridSpatialStats depend on, copies the
    ''' parameter defaults, resets the output choice, attaches the map events and fills the layer
    ''' list.
    ''' </summary>
    Private Sub frmGridSpatialStats_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        m_BasicChecks = New Dictionary(Of CheckBox, Boolean)
        'When selecting basic values, add these
        m_BasicChecks.Add(Me.chkClassArea, True)
        m_BasicChecks.Add(Me.chkTotalLandscapeArea, True)
        m_BasicChecks.Add(Me.chkNumOfPatches, True)
        m_BasicChecks.Add(Me.chkMeanPatchSize, True)
        m_BasicChecks.Add(Me.chkPatchSize_Variance, True)
        m_BasicChecks.Add(Me.chkPatchSize_stdDev, True)
        m_BasicChecks.Add(Me.chkTotalEdge, True)
        m_BasicChecks.Add(Me.chkEdgeDensity, True)
        m_BasicChecks.Add(Me.chkMeanShapeIndex, True)
        m_BasicChecks.Add(Me.chkAreaWeightedMSI, True)
        m_BasicChecks.Add(Me.chkMeanPatchFractalDim, True)
        m_BasicChecks.Add(Me.chkAreaWeightedMPFD, True)
        m_BasicChecks.Add(Me.chkShannonsDiversity, True)
        m_BasicChecks.Add(Me.chkShannonsEvenness, True)
        m_BasicChecks.Add(Me.chkTotalCoreArea, True)
        m_BasicChecks.Add(Me.chkCoreAreaDensity, True)
        m_BasicChecks.Add(Me.chkMCA, True)
        m_BasicChecks.Add(Me.chkCASD, True)
        m_BasicChecks.Add(Me.chkCACoV, True)
        m_BasicChecks.Add(Me.chkTotalCoreAreaIndex, True)
        m_BasicChecks.Add(Me.chkVerbose, True)

        m_dictCheckboxes = New Dictionary(Of CheckBox, String)
        ' Codes sent for each box must match fragstat column headers exactly. Some codes carry a
        ' suffix, such as "MCA2", which the rename table turns into a shorter field name.
        m_dictCheckboxes.Add(Me.chkClassArea, "CA")
        m_dictCheckboxes.Add(Me.chkTotalLandscapeArea, "TA")
        m_dictCheckboxes.Add(Me.chkNumOfPatches, "NP")
        m_dictCheckboxes.Add(Me.chkMeanPatchSize, "MPS")
        m_dictCheckboxes.Add(Me.chkMedianPatchSize, "MedPS")
        m_dictCheckboxes.Add(Me.chkPatchSize_Variance, "PSCV")
        m_dictCheckboxes.Add(Me.chkPatchSize_stdDev, "PSSD")
        m_dictCheckboxes.Add(Me.chkTotalEdge, "TE")
        m_dictCheckboxes.Add(Me.chkEdgeDensity, "ED")
        m_dictCheckboxes.Add(Me.chkMeanEdge, "ME")
        m_dictCheckboxes.Add(Me.chkCWED, "CWED")
        m_dictCheckboxes.Add(Me.chkMeanShapeIndex, "MSI")
        m_dictCheckboxes.Add(Me.chkAreaWeightedMSI, "AWMSI")
        m_dictCheckboxes.Add(Me.chkMeanPerimAreaRatio, "MPAR")
        m_dictCheckboxes.Add(Me.chkMeanPatchFractalDim, "MPFD")
        m_dictCheckboxes.Add(Me.chkAreaWeightedMPFD, "AWMPFD")
        m_dictCheckboxes.Add(Me.chkMNND, "MNN")
        m_dictCheckboxes.Add(Me.chkMPI, "MPI")
        m_dictCheckboxes.Add(Me.chkIJI, "IJI")
        m_dictCheckboxes.Add(Me.chkShannonsDiversity, "SHDI")
        m_dictCheckboxes.Add(Me.chkShannonsEvenness, "SHEI")
        m_dictCheckboxes.Add(Me.chkTotalCoreArea, "TCA")
        m_dictCheckboxes.Add(Me.chkCoreAreaDensity, "CAD")
        m_dictCheckboxes.Add(Me.chkMCA, "MCA2")
        m_dictCheckboxes.Add(Me.chkCASD, "CASD2")
        m_dictCheckboxes.Add(Me.chkCACoV, "CACV2")
        m_dictCheckboxes.Add(Me.chkTotalCoreAreaIndex, "TCAI")
        ' The landscape list is the class list plus six more codes. OK flattens both lists and
        ' removes the overlap.
        m_dictCheckboxes.Add(Me.chkAdditionalLandscape, "CACV1,CASD1,%LAND,C%LAND,DLFD,LPI,LSI,MCAI,MCA1,NCA,MSIDI,PR,PRD,SIDI,SIEI,MSIEI")
        m_dictCheckboxes.Add(Me.chkAdditionalClass, "CACV1,CASD1,%LAND,C%LAND,DLFD,LPI,LSI,MCAI,MCA1,NCA")
        m_dictCheckboxes.Add(Me.chkVerbose, "Errtrack")

        'Dictionary of statistics that reported in FRAGSTATS with a value, but need to 
        'be renames in the GeoDatabase table with either something more meaningful or
        'a field character standard, with no more than 10 characters
        m_dictFldRenames = New Dictionary(Of String, String)
        ' Each lookup uses the raw output code. Worked through: a "SIDI" column is stored in field
        ' SHEI, while a "SHEI" column is stored in field SEI, so the two columns never share a
        ' field.
        m_dictFldRenames.Add("%LAND", "ZLAND")
        m_dictFldRenames.Add("C%LAND", "C_LAND")
        m_dictFldRenames.Add("SIDI", "SHEI")
        m_dictFldRenames.Add("MCA2", "MCA")
        m_dictFldRenames.Add("CACV2", "CACOV")
        m_dictFldRenames.Add("CASD2", "CASD")
        m_dictFldRenames.Add("TA", "TLA")
        m_dictFldRenames.Add("NP", "NUMP")
        m_dictFldRenames.Add("PSCV", "PSCOV")
        m_dictFldRenames.Add("SHDI", "SDI")
        m_dictFldRenames.Add("SHEI", "SEI")

        ' The parameter form is kept for the life of this form, so its edited values carry over
        ' between dialog openings.
        m_frmAnalysisParams = New AnalysisParametersForm
        If Not m_frmAnalysisParams Is Nothing Then
            Me.txtMPI.Text = m_frmAnalysisParams.txtMPI.Text
            Me.txtBufferDistance.Text = m_frmAnalysisParams.txtBufferDistance.Text
            Me.txtBoundaryInfl.Text = m_frmAnalysisParams.txtBoundaryInfl.Text
            Me.txtCWEDFilename.Text = m_frmAnalysisParams.txtCWEDFilename.Text
        End If
        ' Starting with no table chosen keeps append and overwrite disabled until a path to an
        ' existing file is picked.
        txtOutputTableName.Text = ""
        optAppend.Enabled = False
        optOverwrite.Enabled = False

        ' The cast requires the focus map to be an instance of the Map class. The focus map is
        ' read once here, so events come from that map only.
        theMap = CType(Me.Map, ESRI.ArcGIS.Carto.Map)

        ' Only raster layers are listed, because the run routine treats the chosen layer as a
        ' raster layer.
        PopulateLayersList()
    End Sub

    Private Sub lstLayers_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLayers.SelectedIndexChanged
        ' Refills the class-field combo with the fields of the newly selected layer, so cboClass
        ' always belongs to the current layer.
        CommonGridProcesses.PopulateFieldListBox(CommonGridProcesses.FindLayerByName(Me.Map, lstLayers.Text), cboClass)
    End Sub

    Private Sub optOverwrite_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optOverwrite.CheckedChanged
        ' eventSender is read late-bound as the radio button. Answering No switches to append,
        ' which also unchecks Overwrite.
        If eventSender.Checked Then
            If MsgBox("Are you sure you want to overwrite this file?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Confirm Overwrite") = MsgBoxResult.No Then
                Me.optAppend.Checked = True
            End If
        End If
    End Sub

    Private Sub theMap_ItemAdded(ByVal Item As Object) Handles theMap.ItemAdded
        ' Refreshing on both add and delete keeps the list from offering a layer that is no longer
        ' in the map.
        PopulateLayersList()
    End Sub

    Private Sub theMap_ItemDeleted(ByVal Item As Object) Handles theMap.ItemDeleted
        PopulateLayersList()
    End Sub
    Private Sub txtOutputTableName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOutputTableName.Click
        ' Clicking the text box is the only way this form sets the output path. Append and
        ' overwrite are enabled together, and only when the chosen file already exists.
        Dim sFileDlg As New SaveFileDialog
        'less filters than available in original program for this tool
        sFileDlg.Filter = "DBase IV(*.dbf)|*.dbf"
        If sFileDlg.ShowDialog = DialogResult.OK Then
            Me.txtOutputTableName.Text = sFileDlg.FileName
            optAppend.Enabled = System.IO.File.Exists(Me.txtOutputTableName.Text)
            optOverwrite.Enabled = optAppend.Enabled
        End If
    End Sub

#Region "CoreFunctions"
    'Purpose: Calculate spatial statistics using FRAGSTATS
    Public Overloads Function RunGridSpatialStats(ByRef strRasterLayerIn As String, ByRef strClassField As String, ByRef as8N As Boolean, ByRef outputTableName As String, ByRef blnAppend As Boolean, ByRef ChosenStats() As Object, ByRef TrackErrors As Boolean, ByRef bufferDistance As String, ByRef MPIValue As String, ByRef CWEDFileName As String, ByRef BoundaryInfluence As String, ByRef ClassLandscape As String, ByRef ConvertUnits As Boolean) As Boolean
        ' Every early Exit Function or Return False, and every caught exception, ends with False.
        ' True is set only after all expected output files have been parsed and their rows stored.
        Dim x As Short, i As Integer, j As Integer, txtLine As String
        Dim GeoTableOp As IGridTableOp
        Dim GRid As IRaster
        Dim pReclassOp As IReclassOp
        Dim pRasLayerIn As IRasterLayer
        Dim pRasExOp As IRasterExportOp
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pProp As ESRI.ArcGIS.DataSourcesRaster.IRasterProps
        Dim pNewField As IField
        Dim pRowOut As IRow
        Dim bProcessed As Boolean, cDSet As IDataset
        Dim bLand As Boolean
        Dim bUseDiagonals As Boolean
        Dim sNumClass As Integer
        Dim pOutFile As String
        Dim spaceRequiredGB As Double
        Dim envCache As Dictionary(Of String, String)
        Dim nDict As Dictionary(Of String, Integer), sList() As String
        Dim mapClasses As Dictionary(Of Object, Object)
        Dim pOutFields As IFields
        Dim newFields As IFieldsEdit, newField As IFieldEdit
        Dim cDiag As Boolean, convertedUnits As Integer
        Dim cNNDist As Boolean
        Dim txtGridSummary As String
        Dim pointerError As Integer
        Dim lFilePath As String
        Dim lFileName As String
        Dim lTableFileName As String
        Dim txtLCAList() As String
        Dim fragstatsProcess As System.Diagnostics.Process
        Dim rowsmat As Integer, colsmat As Integer, CellSizemat As Double, result As MsgBoxResult
        Dim sQ As String, sQGB As String, sQWarning As String, sQLocation As String
        Dim spaceRequired As Double
        Dim frmP As frmProgress = Nothing
        Dim pMap As IMap
        Dim runSuccessful As Boolean = False
        Dim haveLand As Boolean
        Dim haveClass As Boolean
        Dim runNumber As Integer
        Dim lastRun As Short
        Dim fieldIndex As Short
        Dim rowValue As Object

        Try
            haveLand = False
            haveClass = False      'used to confirm if any metric was selected from each of these schools, to test for empty final files
            pMap = Me.Map

            envCache = New Dictionary(Of String, String)

            ' The layer is found by its display name. If no match is found, the run stops with a
            ' message before anything is written.
            pRasLayerIn = CommonGridProcesses.FindLayerByName(Me.Map, strRasterLayerIn)
            If pRasLayerIn Is Nothing Then
                MsgBox("Could not find layer " & strRasterLayerIn, MsgBoxStyle.OkOnly, "Missing Layer")
                Return False
            End If


            GeoTableOp = New GridTableOp
            'Receives table from raster layer
            pTable = CommonGridProcesses.GetRasterTable(pRasLayerIn.Raster)
            If pTable Is Nothing Then
                MsgBox("Unable to create a table from the raster layer.  Cannot continue to Run Grid Spatial Statistics", MsgBoxStyle.Exclamation, "Cannot find table")
                Return False
            End If
            x = pTable.FindField(strClassField)
            If x = -1 Then
                MsgBox("Cannot find field '" & strClassField & "' in the grid.  Cannot continue.", MsgBoxStyle.Critical, "Missing Field")
                Return False
            End If

            ' When the class field is not VALUE, this builds a map from each raster VALUE to its
            ' class-field value. It is used later to translate the TYPE column of the class
            ' output. A repeated VALUE would make Add throw, and that error reaches the outer
            ' Catch.
            If LCase(strClassField) <> "value" Then     'Check if the chosen class field is the table's VALUE
                mapClasses = New Dictionary(Of Object, Object)
                Dim currentValue As Short = pTable.FindField("value")
                'get match of values to classes
                Try
                    pCursor = pTable.Search(Nothing, True)
                    pRow = pCursor.NextRow
                    Do While Not pRow Is Nothing
                        mapClasses.Add(pRow.Value(currentValue), pRow.Value(x))
                        pRow = pCursor.NextRow
                    Loop
                Catch ex As Exception
                    Throw ex
                End Try
            End If


            ' The factor is chosen by the map's units, and any unit not listed falls back to 1.
            If ConvertUnits Then
                Select Case pMap.MapUnits
                    Case ESRI.ArcGIS.esriSystem.esriUnits.esriMeters
                        convertedUnits = 10000
                    Case ESRI.ArcGIS.esriSystem.esriUnits.esriFeet
                        convertedUnits = 4840
                    Case ESRI.ArcGIS.esriSystem.esriUnits.esriYards
                        convertedUnits = 43560
                    Case ESRI.ArcGIS.esriSystem.esriUnits.esriMiles, ESRI.ArcGIS.esriSystem.esriUnits.esriMillimeters, ESRI.ArcGIS.esriSystem.esriUnits.esriCentimeters
                        convertedUnits = 1
                    Case Else
                        convertedUnits = 1 'Assumption
                End Select
            Else
                convertedUnits = 1
            End If
            ' A nearest-neighbour distance is requested when MNN or MPI is chosen. For
            ' {"CA","MPI"}, SearchArray returns -1 for MNN and 1 for MPI, so Not (True And False)
            ' gives True.
            cNNDist = Not (SearchArray(ChosenStats, "MNN") = -1 And SearchArray(ChosenStats, "MPI") = -1)
            cDiag = Not SearchArray(ChosenStats, "CWED") = -1
            ' cmdOK passes True, so diags is sent as "y" from this form.
            bUseDiagonals = as8N

            pReclassOp = New RasterReclassOp
            If LCase(strClassField) = "value" Then
                GRid = pRasLayerIn.Raster
            Else
                GRid = pRasLayerIn.Raster
            End If

            'assign the fragstats file location
            envCache.Add("fragstats", IO.Path.Combine(My.Application.Info.DirectoryPath, "fragstat"))

            'assign the weight file
            If CWEDFileName = "" Or cDiag = False Then
                envCache.Add("wtfile", "$")
            ElseIf System.IO.File.Exists(CWEDFileName) Then
                envCache.Add("wtfile", CWEDFileName)
            Else
                MsgBox("Cannot find weight file '" & CWEDFileName & "'.  Ignoring Metric.", MsgBoxStyle.Exclamation, "Missing Information")
                envCache.Add("wtfile", "$")
            End If

            Dim listExts() As Object = {"class", "land", "cla", "lnd", "ful", "full", "asc", "flt", "hdr"}
            ' GetTempFileName creates an empty .tmp file and returns its name. The extension is
            ' dropped to form a base path to which ".flt", ".land" and ".class" are appended.
            Dim lFilePath2 As String = System.IO.Path.GetTempPath
            Dim lFileName2 As String = System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetTempFileName)
            lFileName = System.IO.Path.Combine(lFilePath2, lFileName2)
            envCache.Add("filename", lFileName)

            For i = 0 To UBound(listExts)
                If System.IO.File.Exists(lFileName & "." & listExts(i)) Then
                    Call System.IO.File.Exists(lFileName & "." & listExts(i))
                End If
            Next i

            ' The raster is read through IRasterProps for its height, width and cell size.
            pProp = pRasLayerIn.Raster
            rowsmat = pProp.Height

            colsmat = pProp.Width

            ' The smaller of the two mean cell dimensions is used. For a 30 by 25 cell, the
            ' resolution is 25.
            CellSizemat = IIf(pProp.MeanCellSize.X < pProp.MeanCellSize.Y, pProp.MeanCellSize.X, pProp.MeanCellSize.Y)

            ' envCache holds strings, so these numbers are converted to text here and passed on
            ' exactly as formatted.
            envCache.Add("rows", rowsmat)
            envCache.Add("cols", colsmat)
            envCache.Add("resolution", CellSizemat)

            ' This assumes 4 bytes per cell for the float export. For 5000 rows by 4000 columns,
            ' that is 80,000,000 bytes, reported as 80 MB, with spaceRequiredGB 0.08 for the GB
            ' message.
            spaceRequired = ((CDbl(rowsmat) * colsmat * 4) / 1000) / 1000
            spaceRequiredGB = spaceRequired / 1000

            ' Counts the distinct VALUE entries for the summary text. If VALUE is missing,
            ' GetClassValues shows its own message and returns Nothing, and UBound then raises an
            ' error that is handled by the outer Catch.
            sNumClass = UBound(GetClassValues(pRasLayerIn, "value")) + 1

            sQ = "This operation will require " & spaceRequired & " MB of free space on the drive where your temp disk is located. "
            sQWarning = "  If the drive runs out of space, no FRAGSTATS output will be reported."

            'over 1,000 MB, the requirement is reported in GB
            sQGB = "This operation will require " & spaceRequiredGB & "GB of free space on the drive where your temp disk is located. "
            sQLocation = "  The binary image file, and raw FRAGSTATS output are located in " & lFilePath2 & _
                vbNewLine & vbNewLine & "CONTINUE?"

            txtGridSummary = "Grid has " & rowsmat & " rows and " & colsmat & " columns, " & sNumClass & " classes, and a cell size of " & CellSizemat & " ."

            ' The prompt appears only in verbose mode. Under 1000 MB the MB wording is used, so 80
            ' MB shows the MB text, while 2500 MB shows 2.5 GB. Answering No leaves with False.
            If TrackErrors Then
                If spaceRequired < 1000 Then
                    result = MsgBox(txtGridSummary & sQ & sQWarning & sQLocation, MsgBoxStyle.YesNo, "Space Requirements")
                Else
                    result = MsgBox(txtGridSummary & sQGB & sQWarning & sQLocation, MsgBoxStyle.YesNo, "Space Requirements")
                End If
                If result = MsgBoxResult.No Then MsgBox("User chose to quit") : Exit Function
            End If
            ' Empty parameter boxes fall back to fixed defaults, with the buffer defaulting to the
            ' cell size. Non-empty values are passed on without any parsing or range check.
            If bufferDistance = "" Then
                envCache.Add("buffD", CellSizemat)
            Else
                envCache.Add("buffD", bufferDistance)
            End If

            If MPIValue = "" Then
                envCache.Add("proxDist", "1000000000")
            Else
                envCache.Add("proxDist", MPIValue)
            End If
            If BoundaryInfluence = "" Then
                envCache.Add("bwt", "1")
            Else
                envCache.Add("bwt", BoundaryInfluence)
            End If

            'Export grid to a float grid
            pRasExOp = New RasterConversionOp
            ' The export must finish before the executable is started, because the executable
            ' reads this file as its first argument.
            pRasExOp.ExportToFloat(pRasLayerIn.Raster, lFileName & ".flt")

            ' Verbose mode reports the export result either way. Silent mode just returns False
            ' when the file is missing.
            If TrackErrors Then
                If System.IO.File.Exists(lFileName & ".flt") = False Then
                    MsgBox("Raster was not exported to " & lFileName & ".flt.  Check available disk space", MsgBoxStyle.OkOnly, "Conversion Failed")
                    Exit Function
                Else
                    MsgBox("Raster successfully exported to " & lFileName & ".flt", MsgBoxStyle.OkOnly)
                End If
            Else
                If System.IO.File.Exists(lFileName & ".flt") = False Then Exit Function
            End If


            ' Set image file format
            envCache.Add("data_type", "7")

            ' Set flt nodata value
            envCache.Add("NODATA_value", "-9999")

            ' These entries are sent as the "$" token.
            envCache.Add("max_classes", "$")
            envCache.Add("id_image", "$")
            envCache.Add("desc_file", "$")
            If bUseDiagonals Then
                envCache.Add("diags", "y")
            Else
                envCache.Add("diags", "n")
            End If
            If cNNDist Then
                envCache.Add("nndist", "y")
            Else
                envCache.Add("nndist", "n")
            End If
            envCache.Add("patch_stats", "NO")
            envCache.Add("class_stats", "$")


            ' Create command string for FRAGSTATS and run
            ' The program's path goes unquoted: Process.Start takes the file name as it is.
            Dim cmdLine As String = envCache.Item("fragstats")
            ' The values are positional, so their order here is the order of the arguments the
            ' executable receives. Each continuation line starts with a space, so after the
            ' newlines are removed, "\"C:\T\tmp1.flt\"" followed by " \"C:\T\tmp1\"" becomes two
            ' arguments separated by one space.
            Dim cmdString As String = Chr(34) & envCache.Item("filename") & ".flt" & Chr(34) & vbNewLine
            cmdString &= " " & Chr(34) & envCache.Item("filename") & Chr(34) & vbNewLine
            cmdString &= " " & envCache.Item("resolution") & vbNewLine
            cmdString &= " " & envCache.Item("buffD") & vbNewLine
            cmdString &= " " & envCache.Item("data_type") & vbNewLine
            cmdString &= " " & envCache.Item("rows") & vbNewLine
            cmdString &= " " & envCache.Item("cols") & vbNewLine
            cmdString &= " " & envCache.Item("NODATA_value") & vbNewLine
            cmdString &= " " & envCache.Item("max_classes") & vbNewLine
            cmdString &= " " & Chr(34) & envCache.Item("wtfile") & Chr(34) & vbNewLine
            cmdString &= " " & envCache.Item("id_image") & vbNewLine
            cmdString &= " " & envCache.Item("desc_file") & vbNewLine
            cmdString &= " " & envCache.Item("bwt") & vbNewLine
            cmdString &= " " & envCache.Item("diags") & vbNewLine
            cmdString &= " " & envCache.Item("proxDist") & vbNewLine
            cmdString &= " " & envCache.Item("nndist") & vbNewLine
            cmdString &= " " & envCache.Item("patch_stats") & vbNewLine
            cmdString &= " " & envCache.Item("class_stats")
            ' The command is shown before the newlines are removed, so each argument appears on
            ' its own line in the message.
            If TrackErrors Then MsgBox(cmdLine & " " & cmdString, MsgBoxStyle.OkOnly, "FRAGSTATS command line string")

            'This line is critical.  It removes all vbNewLine characters when populating the FRAGSTATS command window
            cmdString = Replace(cmdString, vbNewLine, "")

            ' The marquee form is shown without being modal. The UI thread then blocks in
            ' WaitForExit, and the form is closed afterwards here and again in Finally.
            frmP = New frmProgress(Me)
            frmP.lblProgress.Text = "Running Fragstats"
            frmP.Style = ProgressBarStyle.Marquee
            frmP.progBar.Visible = False

            frmP.Show()

            fragstatsProcess = New System.Diagnostics.Process
            Dim fragstatsStartInfo As New System.Diagnostics.ProcessStartInfo(cmdLine, cmdString)
            fragstatsProcess.StartInfo = fragstatsStartInfo
            fragstatsProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            ' With ErrorDialog off, a failure to start the executable raises an exception that
            ' ends in the outer Catch instead of opening a system dialog.
            fragstatsProcess.StartInfo.ErrorDialog = False

            fragstatsProcess.Start()
            ' The wait has no timeout and the exit code is not read. Success is judged only by
            ' whether the expected output files exist afterwards.
            fragstatsProcess.WaitForExit()

            frmP.Close()

            ' Only these four fixed fields exist at creation. A field for each statistic is added
            ' later, when its code is found in an output header.
            pOutFields = New Fields

            newFields = pOutFields

            pNewField = New Field
            newField = pNewField
            With newField
                .Name = "Name"
                .Type = esriFieldType.esriFieldTypeString
                .Length = 40
            End With
            newFields.AddField(pNewField)

            pNewField = New Field
            newField = pNewField
            With newField
                .Name = "RunDate"
                .Type = esriFieldType.esriFieldTypeString
                .Length = 25

            End With
            newFields.AddField(pNewField)

            pNewField = New Field
            newField = pNewField
            With newField
                .Name = "Run"
                .Type = esriFieldType.esriFieldTypeSmallInteger
                .Precision = 3

            End With
            newFields.AddField(pNewField)

            pNewField = New Field
            newField = pNewField
            With newField
                .Name = "Class"
                .Type = esriFieldType.esriFieldTypeString
                .Length = 40

            End With
            newFields.AddField(pNewField)

            runNumber = 0

            ' cmdOK never passes an empty name. In this branch, an existing Stats.dbf leads to
            ' probing Stats_1, Stats_2 and so on, so with Stats.dbf and Stats_1.dbf present the
            ' name becomes Stats_2.
            If outputTableName = "" Then
                If System.IO.File.Exists(lFilePath2 & "\Stats.dbf") Then
                    pOutFile = lFilePath2 & "\Stats"
                    Do While System.IO.File.Exists(pOutFile & ".dbf") = True
                        runNumber = runNumber + 1
                        pOutFile = lFilePath2 & "\Stats_" & runNumber
                    Loop
                    runNumber = 0

                End If

                lFilePath = IO.Path.GetDirectoryName(pOutFile)

                lTableFileName = System.IO.Path.GetFileName(pOutFile)

                ' The shapefile workspace factory opens the table's folder, where dBASE tables are
                ' read and created.
                Dim pWkspcFact As IWorkspaceFactory = New ShapefileWorkspaceFactory
                Dim pFWkspace As IFeatureWorkspace = pWkspcFact.OpenFromFile(lFilePath, 0)

                pTable = pFWkspace.CreateTable(pOutFile.Substring(0, InStrRev(pOutFile, ".") - 1), pOutFields, Nothing, Nothing, "")
            ElseIf System.IO.File.Exists(outputTableName) Then
                lFilePath = IO.Path.GetDirectoryName(outputTableName)
                lTableFileName = System.IO.Path.GetFileName(outputTableName)
                Dim pWkspcFact As IWorkspaceFactory = New ShapefileWorkspaceFactory
                Dim pFWkspace As IFeatureWorkspace = pWkspcFact.OpenFromFile(lFilePath, 0)

                Try
                    pTable = pFWkspace.OpenTable(lTableFileName)
                Catch Me_Excep As Exception
                    MsgBox("Cannot access " & outputTableName & vbNewLine & "File may be opened somewhere else", MsgBoxStyle.Exclamation, "File Access Error")
                    Exit Function
                End Try
                ' In append mode, runNumber becomes the largest Run already stored. For rows with
                ' Run 1, 1 and 2 it becomes 2, and the new rows start at 3.
                If blnAppend Then
                    For i = 0 To pTable.RowCount(Nothing) - 1
                        pRow = pTable.GetRow(i)
                        lastRun = pRow.Value(pRow.Fields.FindField("Run"))
                        If lastRun > runNumber Then runNumber = lastRun
                    Next
                Else

                    ' Overwrite deletes the whole dataset and recreates it with the base schema,
                    ' so statistic fields from the earlier table are not kept.
                    cDSet = pTable
                    If cDSet.CanDelete Then
                        cDSet.Delete()
                    Else
                        MsgBox("Cannot delete " & outputTableName, MsgBoxStyle.Exclamation, "Cannot Overwrite File")
                        Exit Function
                    End If
                    ' The name is cut at the last dot. For "stats.dbf", InStrRev gives 6 and
                    ' Substring(0, 5) gives "stats".
                    pTable = pFWkspace.CreateTable(lTableFileName.Substring(0, InStrRev(lTableFileName, ".") - 1), pOutFields, Nothing, Nothing, "")

                End If
            Else
                lFilePath = IO.Path.GetDirectoryName(outputTableName)
                lTableFileName = System.IO.Path.GetFileName(outputTableName)
                Dim pWkspcFact As IWorkspaceFactory = New ShapefileWorkspaceFactory
                Dim pFWkspace As IFeatureWorkspace = pWkspcFact.OpenFromFile(lFilePath, 0)

                pTable = pFWkspace.CreateTable(lTableFileName.Substring(0, InStrRev(lTableFileName, ".") - 1), pOutFields, Nothing, Nothing, "")

            End If

            ' These flags decide which output files must exist. A missing expected file fails the
            ' run.
            haveLand = InStr(ClassLandscape, "L") > 0
            haveClass = InStr(ClassLandscape, "C") > 0


            'test for empty fragstats file generation
            ReDim txtLCAList(0)
            If haveLand Then
                ReDim txtLCAList(0)
                txtLCAList(0) = lFileName & ".land"
            End If
            If haveClass Then
                If txtLCAList(0) = "" Then
                    txtLCAList(UBound(txtLCAList)) = lFileName & ".class"
                Else
                    ReDim Preserve txtLCAList(UBound(txtLCAList) + 1)
                    txtLCAList(UBound(txtLCAList)) = lFileName & ".class"
                End If
            End If

            For j = 0 To UBound(txtLCAList)
                'test for missing FRAGSTATS output file
                If txtLCAList(j).EndsWith("land") Then
                    bLand = True 'Land file
                Else
                    bLand = False 'Class file
                End If

                ' A missing file ends the run with False. Rows already stored from an earlier file
                ' stay in the table.
                If System.IO.File.Exists(txtLCAList(j)) = False Then
                    If TrackErrors Then
                        MsgBox("The raster file was exported successfully, but FRAGSTATS failed to run or successfully complete, so no FRAGSTATS output file was created.  This suggests that the file is too large, or too complex, for PC Fragstats.  Try RECLASSIFYING to set a larger cell size, and/or fewer classes ", MsgBoxStyle.Exclamation) : Exit Function
                    Else
                        MsgBox("The raster file was exported successfully, but FRAGSTATS failed to run or successfully complete, so no FRAGSTATS output file was created.  Select the Verbose Error Tracking box to help trace the problem", MsgBoxStyle.Exclamation) : Exit Function
                    End If

                End If

                ' Each line is trimmed and split on runs of spaces. For "CA  NP", InStr gives 3,
                ' Substring(0, 3) trimmed is "CA", and the rest trimmed is "NP". A line starting
                ' with "LID " is a header that maps each column name to its position, and every
                ' other line supplies values by position.
                Using txtReader As New StreamReader(txtLCAList(j))
                    Do While Not txtReader.EndOfStream
                        txtLine = txtReader.ReadLine
                        i = 0
                        txtLine = Trim(txtLine)
                        bProcessed = txtLine.StartsWith("LID ")

                        If bProcessed Then
                            nDict = New Dictionary(Of String, Integer) 'So catch the field errors with a dictionary
                        End If

                        Do While txtLine <> ""
                            If bProcessed Then
                                If (InStr(txtLine, " ")) = 0 Then
                                    ' Header example: "LID TYPE CA NP" gives {LID:0, TYPE:1, CA:2,
                                    ' NP:3}. A repeated column name would make Add throw.
                                    nDict.Add(txtLine, i)
                                Else
                                    nDict.Add(Trim(txtLine.Substring(0, InStr(txtLine, " "))), i)

                                End If
                            Else
                                If InStr(txtLine, " ") = 0 Then
                                    sList(i) = txtLine
                                Else
                                    ' Data example: "x 3 12.5 4" gives sList {x, 3, 12.5, 4}, so
                                    ' CA is read as sList(2) = "12.5".
                                    sList(i) = Trim(txtLine.Substring(0, InStr(txtLine, " ")))
                                End If
                            End If
                            If InStr(txtLine, " ") = 0 Then
                                txtLine = ""
                            Else
                                txtLine = Trim(txtLine.Substring(InStr(txtLine, " ")))
                            End If
                            i = i + 1
                        Loop
                        If bProcessed Then
                            'This is a way to get those values without a dictionary
                            ReDim sList(i - 1)

                            ' Adds a Double field for each chosen code found in this header, under
                            ' its renamed name if there is one. Codes absent from a file's header
                            ' get no field from that file, and fields that already exist, as when
                            ' appending, are reused.
                            For i = 0 To UBound(ChosenStats)
                                If nDict.ContainsKey(CStr((ChosenStats(i)))) Then
                                    If Me.m_dictFldRenames.ContainsKey(CStr(ChosenStats(i))) Then fieldIndex = pTable.FindField(Me.m_dictFldRenames(CStr(ChosenStats(i)))) Else fieldIndex = pTable.FindField(CStr(ChosenStats(i)))
                                    If fieldIndex = -1 Then
                                        pNewField = New Field
                                        newField = pNewField
                                        With newField
                                            If Me.m_dictFldRenames.ContainsKey(CStr(ChosenStats(i))) Then .Name = Me.m_dictFldRenames(CStr(ChosenStats(i))) Else .Name = CStr(ChosenStats(i))
                                            .Type = esriFieldType.esriFieldTypeDouble
                                            .Precision = 30
                                            .Scale = 2
                                        End With

                                        If pTable.FindField(pNewField.Name) = -1 Then pTable.AddField(pNewField)

                                    End If
                                End If

                            Next
                        End If
                        If Not bProcessed Then
                            ' Each data line becomes one new row, labelled with the layer name,
                            ' the current time as text, and this file's run number.
                            pRowOut = pTable.CreateRow

                            'Populate new spatial statistics table
                            pRowOut.Value(pRowOut.Fields.FindField("Name")) = strRasterLayerIn
                            pRowOut.Value(pRowOut.Fields.FindField("Rundate")) = Now
                            pRowOut.Value(pRowOut.Fields.FindField("Run")) = runNumber + 1
                            ' Class output carries the raster value in TYPE. When the class field
                            ' is not VALUE, that value is translated through mapClasses.
                            If bLand Then
                                pRowOut.Value(pRowOut.Fields.FindField("Class")) = "All"
                            Else
                                Dim lIndex As Short = pRowOut.Fields.FindField("Class")
                                rowValue = sList(nDict("TYPE"))
                                Try

                                    If LCase(strClassField) <> "value" Then
                                        ' mapClasses keys are boxed attribute values, and a boxed
                                        ' Short 3 does not equal a boxed Integer 3. The token "3"
                                        ' is therefore tried as Integer, then Short, then as the
                                        ' raw string.
                                        If mapClasses.ContainsKey(CType(rowValue, Integer)) Then
                                            rowValue = mapClasses(CType(rowValue, Integer))
                                        ElseIf mapClasses.ContainsKey(CType(rowValue, Short)) Then
                                            rowValue = mapClasses(CType(rowValue, Short))
                                        ElseIf mapClasses.ContainsKey(rowValue) Then
                                            rowValue = mapClasses(rowValue)
                                        Else
                                            ' An untranslatable TYPE ends the run through the
                                            ' outer Catch. Rows stored before it stay in the
                                            ' table.
                                            Throw New Exception("Unable to find key (properly typed) in valueClass dictionary")
                                        End If
                                    End If
                                Catch Me_Excep As Exception
                                    Throw Me_Excep
                                End Try

                                pRowOut.Value(lIndex) = rowValue
                            End If
                            For i = 0 To UBound(ChosenStats)
                                If nDict.ContainsKey(CStr((ChosenStats(i)))) Then

                                    If Me.m_dictFldRenames.ContainsKey(CStr(ChosenStats(i))) Then
                                        fieldIndex = pRowOut.Fields.FindField(Me.m_dictFldRenames(CStr(ChosenStats(i))))
                                    Else
                                        fieldIndex = pRowOut.Fields.FindField(CStr(ChosenStats(i)))
                                    End If
                                    rowValue = sList(nDict(CStr(ChosenStats(i))))
                                    ' A "." cell is stored as null. Any other cell goes through
                                    ' CDbl, so "12.50" is stored as 12.5, and a cell that is not
                                    ' numeric raises an error.
                                    If rowValue = "." Then
                                        pRowOut.Value(fieldIndex) = System.DBNull.Value
                                    Else
                                        pRowOut.Value(fieldIndex) = CDbl(rowValue)
                                    End If

                                End If
                            Next
                            ' Store commits the row at once, so rows written before a later
                            ' failure are kept.
                            pRowOut.Store()
                        End If
                    Loop
                End Using
                ' Each file gets its own run number. With a highest existing Run of 2 and "LC",
                ' land rows get Run 3 and class rows get Run 4.
                runNumber = runNumber + 1
            Next j

            runSuccessful = True

            If Not frmP Is Nothing Then frmP.Close()

        Catch exc As Exception
            ' When the message contains "0x", the text from there to the end is passed to GetCode.
            If exc.Message.Contains("0x") Then
                Dim pointer As String = exc.Message.Substring(exc.Message.IndexOf("0x"))
                pointerError = CommonGridProcesses.GetCode(pointer)
            End If

            MsgBox("Error encountered running spatial statistics for grid" & vbNewLine & exc.Message)
        Finally
            ' Finally runs on every path, including the early Exit Function returns, so the
            ' progress form is closed on each of them.
            If Not frmP Is Nothing Then frmP.Close()
        End Try
        Return runSuccessful
    End Function
    ''' <summary>
    ''' Linear search that returns the first matching index or -1. The = comparison is late-bound,
    ''' and for {"CA","MPI"} and "MPI" it returns 1. An empty array returns -1, and a Nothing array
    ''' makes UBound throw.
    ''' </summary>
    Public Function SearchArray(ByRef InArray As Object(), ByRef SearchValue As Object) As Integer
        Dim i As Integer = -1
        For j As Integer = 0 To UBound(InArray)
            If InArray(j) = SearchValue Then
                i = j
                Exit For
            End If
        Next j
        SearchArray = i
    End Function
    ''' <summary>
    ''' Collects the distinct values of the named field from the raster's attribute table, in
    ''' first-seen order, as an Object array. A missing field shows a message and returns Nothing.
    ''' An empty table gives a zero-length array, so a caller adding one to its UBound gets 0.
    ''' </summary>
    Public Function GetClassValues(ByRef RasterLayerIn As IRasterLayer, ByRef ClassName As String) As Object
        Dim gTableOP As IGridTableOp, i As Short, cRaster As IRaster
        Dim row As IRow, pCursor As ICursor, cDataSet As IRasterDataset
        Dim cGeoDS As IGeoDataset

        Dim retArray() As Object, classes As Dictionary(Of Object, Boolean)
        cRaster = RasterLayerIn.Raster
        classes = New Dictionary(Of Object, Boolean)
        gTableOP = New GridTableOp
        Dim TableOp As IGridTableOp = gTableOP 'TableOp interface
        cGeoDS = cRaster
        cDataSet = CommonGridProcesses.GetRasterDSfromGeoDS(cGeoDS)
        cRaster = cGeoDS
        ' The table is read through IGridTableOp.Update on the raster dataset, and only its rows
        ' are read here.
        pCursor = TableOp.Update(cDataSet, Nothing, True)
        i = pCursor.FindField(ClassName)
        If i = -1 Then
            MsgBox("Cannot find " & ClassName & " field in the Grid.", MsgBoxStyle.Information, "Missing Field in Raster GetClasses")
            GetClassValues = Nothing
            Exit Function
        End If

        'Link row name with value

        row = pCursor.NextRow
        Do While Not row Is Nothing
            ' Duplicate values are skipped, so each class appears once whatever the number of
            ' rows.
            If Not classes.ContainsKey(row.Value(i)) Then classes.Add(row.Value(i), True)
            row = pCursor.NextRow
        Loop
        ReDim retArray(classes.Count - 1)
        classes.Keys.CopyTo(retArray, 0)
        GetClassValues = retArray

    End Function

#End Region
    ''' <summary>
    ''' Lists only raster layers that can be cast to ITableFields. The cast runs under On Error
    ''' Resume Next, and a layer whose cast fails sets Err.Number and is left out.
    ''' </summary>
    Public Sub PopulateLayersList()
        Dim pEnumLayers As IEnumLayer
        pEnumLayers = Me.Map.Layers(Nothing, True)
        Dim pLayer As ILayer = pEnumLayers.Next
        Dim pFields As ITableFields
        Me.lstLayers.Items.Clear()
        While Not pLayer Is Nothing
            If TypeOf pLayer Is IRasterLayer Then
                On Error Resume Next
                ' Err is cleared before each cast so that a failure from an earlier layer cannot
                ' hide a good one.
                Err.Clear()
                pFields = pLayer
                If Err.Number = 0 Then
                    Me.lstLayers.Items.Add(pLayer.Name)
                End If
            End If
            pLayer = pEnumLayers.Next
        End While
    End Sub

End Class
