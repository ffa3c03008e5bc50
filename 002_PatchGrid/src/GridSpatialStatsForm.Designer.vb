<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GridSpatialStatsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.frmAnalysis = New System.Windows.Forms.GroupBox
        Me.cmdParams = New System.Windows.Forms.Button
        Me.txtBufferDistance = New System.Windows.Forms.TextBox
        Me.txtBoundaryInfl = New System.Windows.Forms.TextBox
        Me.txtCWEDFilename = New System.Windows.Forms.TextBox
        Me.txtMPI = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmdSelectBasic = New System.Windows.Forms.Button
        Me.lstLayers = New System.Windows.Forms.ListBox
        Me.fraAppendOverwrite = New System.Windows.Forms.Panel
        Me.optOverwrite = New System.Windows.Forms.RadioButton
        Me.optAppend = New System.Windows.Forms.RadioButton
        Me.fraAnalyzeBy = New System.Windows.Forms.Panel
        Me.chkClass = New System.Windows.Forms.CheckBox
        Me.chkLandscape = New System.Windows.Forms.CheckBox
        Me.fraOptions = New System.Windows.Forms.GroupBox
        Me.chkVerbose = New System.Windows.Forms.CheckBox
        Me.chkAdditionalLandscape = New System.Windows.Forms.CheckBox
        Me.chkAdditionalClass = New System.Windows.Forms.CheckBox
        Me.fraCoreAreaMetrics = New System.Windows.Forms.GroupBox
        Me.chkCACoV = New System.Windows.Forms.CheckBox
        Me.chkMCA = New System.Windows.Forms.CheckBox
        Me.chkCASD = New System.Windows.Forms.CheckBox
        Me.chkTotalCoreArea = New System.Windows.Forms.CheckBox
        Me.chkTotalCoreAreaIndex = New System.Windows.Forms.CheckBox
        Me.chkCoreAreaDensity = New System.Windows.Forms.CheckBox
        Me.fraDiversityMetrics = New System.Windows.Forms.GroupBox
        Me.chkIJI = New System.Windows.Forms.CheckBox
        Me.chkMPI = New System.Windows.Forms.CheckBox
        Me.chkMNND = New System.Windows.Forms.CheckBox
        Me.chkShannonsDiversity = New System.Windows.Forms.CheckBox
        Me.chkShannonsEvenness = New System.Windows.Forms.CheckBox
        Me.fraShapeMetrics = New System.Windows.Forms.GroupBox
        Me.chkAreaWeightedMSI = New System.Windows.Forms.CheckBox
        Me.chkMeanShapeIndex = New System.Windows.Forms.CheckBox
        Me.chkMeanPerimAreaRatio = New System.Windows.Forms.CheckBox
        Me.chkMeanPatchFractalDim = New System.Windows.Forms.CheckBox
        Me.chkAreaWeightedMPFD = New System.Windows.Forms.CheckBox
        Me.fraEdgeMetrics = New System.Windows.Forms.GroupBox
        Me.chkCWED = New System.Windows.Forms.CheckBox
        Me.chkTotalEdge = New System.Windows.Forms.CheckBox
        Me.chkEdgeDensity = New System.Windows.Forms.CheckBox
        Me.chkMeanEdge = New System.Windows.Forms.CheckBox
        Me.fraDensityAndSize = New System.Windows.Forms.GroupBox
        Me.chkMeanPatchSize = New System.Windows.Forms.CheckBox
        Me.chkNumOfPatches = New System.Windows.Forms.CheckBox
        Me.chkMedianPatchSize = New System.Windows.Forms.CheckBox
        Me.chkPatchSize_Variance = New System.Windows.Forms.CheckBox
        Me.chkPatchSize_stdDev = New System.Windows.Forms.CheckBox
        Me.chkTotalLandscapeArea = New System.Windows.Forms.CheckBox
        Me.chkClassArea = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdBatch = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSelectAll = New System.Windows.Forms.Button
        Me.cmdSelectNone = New System.Windows.Forms.Button
        Me.cboClass = New System.Windows.Forms.ComboBox
        Me.txtOutputTableName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.frmAnalysis.SuspendLayout()
        Me.fraAppendOverwrite.SuspendLayout()
        Me.fraAnalyzeBy.SuspendLayout()
        Me.fraOptions.SuspendLayout()
        Me.fraCoreAreaMetrics.SuspendLayout()
        Me.fraDiversityMetrics.SuspendLayout()
        Me.fraShapeMetrics.SuspendLayout()
        Me.fraEdgeMetrics.SuspendLayout()
        Me.fraDensityAndSize.SuspendLayout()
        Me.SuspendLayout()
        '
        'frmAnalysis
        '
        Me.frmAnalysis.BackColor = System.Drawing.SystemColors.Control
        Me.frmAnalysis.Controls.Add(Me.cmdParams)
        Me.frmAnalysis.Controls.Add(Me.txtBufferDistance)
        Me.frmAnalysis.Controls.Add(Me.txtBoundaryInfl)
        Me.frmAnalysis.Controls.Add(Me.txtCWEDFilename)
        Me.frmAnalysis.Controls.Add(Me.txtMPI)
        Me.frmAnalysis.Controls.Add(Me.Label6)
        Me.frmAnalysis.Controls.Add(Me.Label7)
        Me.frmAnalysis.Controls.Add(Me.Label8)
        Me.frmAnalysis.Controls.Add(Me.Label9)
        Me.frmAnalysis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmAnalysis.Location = New System.Drawing.Point(12, 432)
        Me.frmAnalysis.Name = "frmAnalysis"
        Me.frmAnalysis.Padding = New System.Windows.Forms.Padding(0)
        Me.frmAnalysis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmAnalysis.Size = New System.Drawing.Size(641, 65)
        Me.frmAnalysis.TabIndex = 72
        Me.frmAnalysis.TabStop = False
        Me.frmAnalysis.Text = "Analysis Parameters"
        '
        'cmdParams
        '
        Me.cmdParams.BackColor = System.Drawing.SystemColors.Control
        Me.cmdParams.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdParams.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdParams.Location = New System.Drawing.Point(440, 39)
        Me.cmdParams.Name = "cmdParams"
        Me.cmdParams.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdParams.Size = New System.Drawing.Size(137, 22)
        Me.cmdParams.TabIndex = 64
        Me.cmdParams.Text = "Set Analysis Parameters"
        Me.cmdParams.UseVisualStyleBackColor = False
        '
        'txtBufferDistance
        '
        Me.txtBufferDistance.AcceptsReturn = True
        Me.txtBufferDistance.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.txtBufferDistance.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBufferDistance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBufferDistance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBufferDistance.Location = New System.Drawing.Point(96, 43)
        Me.txtBufferDistance.MaxLength = 0
        Me.txtBufferDistance.Name = "txtBufferDistance"
        Me.txtBufferDistance.ReadOnly = True
        Me.txtBufferDistance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBufferDistance.Size = New System.Drawing.Size(73, 13)
        Me.txtBufferDistance.TabIndex = 59
        '
        'txtBoundaryInfl
        '
        Me.txtBoundaryInfl.AcceptsReturn = True
        Me.txtBoundaryInfl.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.txtBoundaryInfl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBoundaryInfl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBoundaryInfl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBoundaryInfl.Location = New System.Drawing.Point(296, 44)
        Me.txtBoundaryInfl.MaxLength = 0
        Me.txtBoundaryInfl.Name = "txtBoundaryInfl"
        Me.txtBoundaryInfl.ReadOnly = True
        Me.txtBoundaryInfl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBoundaryInfl.Size = New System.Drawing.Size(73, 13)
        Me.txtBoundaryInfl.TabIndex = 58
        Me.txtBoundaryInfl.Text = "1"
        '
        'txtCWEDFilename
        '
        Me.txtCWEDFilename.AcceptsReturn = True
        Me.txtCWEDFilename.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.txtCWEDFilename.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCWEDFilename.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCWEDFilename.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCWEDFilename.Location = New System.Drawing.Point(296, 19)
        Me.txtCWEDFilename.MaxLength = 0
        Me.txtCWEDFilename.Name = "txtCWEDFilename"
        Me.txtCWEDFilename.ReadOnly = True
        Me.txtCWEDFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCWEDFilename.Size = New System.Drawing.Size(337, 13)
        Me.txtCWEDFilename.TabIndex = 57
        '
        'txtMPI
        '
        Me.txtMPI.AcceptsReturn = True
        Me.txtMPI.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.txtMPI.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMPI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMPI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMPI.Location = New System.Drawing.Point(96, 19)
        Me.txtMPI.MaxLength = 0
        Me.txtMPI.Name = "txtMPI"
        Me.txtMPI.ReadOnly = True
        Me.txtMPI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMPI.Size = New System.Drawing.Size(73, 13)
        Me.txtMPI.TabIndex = 56
        Me.txtMPI.Text = "1000000"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(8, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 63
        Me.Label6.Text = "MPI Threshold:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(192, 19)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(88, 13)
        Me.Label7.TabIndex = 62
        Me.Label7.Text = "CWED file name:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(8, 44)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(83, 13)
        Me.Label8.TabIndex = 61
        Me.Label8.Text = "Buffer Distance:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(192, 44)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(102, 13)
        Me.Label9.TabIndex = 60
        Me.Label9.Text = "Boundary Influence:"
        '
        'cmdSelectBasic
        '
        Me.cmdSelectBasic.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectBasic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectBasic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectBasic.Location = New System.Drawing.Point(10, 508)
        Me.cmdSelectBasic.Name = "cmdSelectBasic"
        Me.cmdSelectBasic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectBasic.Size = New System.Drawing.Size(97, 25)
        Me.cmdSelectBasic.TabIndex = 71
        Me.cmdSelectBasic.Text = "Select Basic"
        Me.cmdSelectBasic.UseVisualStyleBackColor = False
        '
        'lstLayers
        '
        Me.lstLayers.BackColor = System.Drawing.SystemColors.Window
        Me.lstLayers.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLayers.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLayers.Location = New System.Drawing.Point(12, 24)
        Me.lstLayers.Name = "lstLayers"
        Me.lstLayers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLayers.Size = New System.Drawing.Size(353, 82)
        Me.lstLayers.Sorted = True
        Me.lstLayers.TabIndex = 57
        '
        'fraAppendOverwrite
        '
        Me.fraAppendOverwrite.BackColor = System.Drawing.SystemColors.Control
        Me.fraAppendOverwrite.Controls.Add(Me.optOverwrite)
        Me.fraAppendOverwrite.Controls.Add(Me.optAppend)
        Me.fraAppendOverwrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraAppendOverwrite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAppendOverwrite.Location = New System.Drawing.Point(562, 112)
        Me.fraAppendOverwrite.Name = "fraAppendOverwrite"
        Me.fraAppendOverwrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAppendOverwrite.Size = New System.Drawing.Size(105, 41)
        Me.fraAppendOverwrite.TabIndex = 65
        Me.fraAppendOverwrite.Text = "Frame9"
        '
        'optOverwrite
        '
        Me.optOverwrite.AutoSize = True
        Me.optOverwrite.BackColor = System.Drawing.SystemColors.Control
        Me.optOverwrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.optOverwrite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optOverwrite.Location = New System.Drawing.Point(16, 18)
        Me.optOverwrite.Name = "optOverwrite"
        Me.optOverwrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optOverwrite.Size = New System.Drawing.Size(70, 17)
        Me.optOverwrite.TabIndex = 5
        Me.optOverwrite.TabStop = True
        Me.optOverwrite.Text = "Overwrite"
        Me.optOverwrite.UseVisualStyleBackColor = False
        '
        'optAppend
        '
        Me.optAppend.AutoSize = True
        Me.optAppend.BackColor = System.Drawing.SystemColors.Control
        Me.optAppend.Checked = True
        Me.optAppend.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAppend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAppend.Location = New System.Drawing.Point(16, 2)
        Me.optAppend.Name = "optAppend"
        Me.optAppend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAppend.Size = New System.Drawing.Size(62, 17)
        Me.optAppend.TabIndex = 4
        Me.optAppend.TabStop = True
        Me.optAppend.Text = "Append"
        Me.optAppend.UseVisualStyleBackColor = False
        '
        'fraAnalyzeBy
        '
        Me.fraAnalyzeBy.BackColor = System.Drawing.SystemColors.Control
        Me.fraAnalyzeBy.Controls.Add(Me.chkClass)
        Me.fraAnalyzeBy.Controls.Add(Me.chkLandscape)
        Me.fraAnalyzeBy.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraAnalyzeBy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAnalyzeBy.Location = New System.Drawing.Point(474, 64)
        Me.fraAnalyzeBy.Name = "fraAnalyzeBy"
        Me.fraAnalyzeBy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAnalyzeBy.Size = New System.Drawing.Size(177, 25)
        Me.fraAnalyzeBy.TabIndex = 64
        Me.fraAnalyzeBy.Text = "Frame8"
        '
        'chkClass
        '
        Me.chkClass.BackColor = System.Drawing.SystemColors.Control
        Me.chkClass.Checked = True
        Me.chkClass.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkClass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkClass.Location = New System.Drawing.Point(104, 3)
        Me.chkClass.Name = "chkClass"
        Me.chkClass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkClass.Size = New System.Drawing.Size(65, 17)
        Me.chkClass.TabIndex = 54
        Me.chkClass.Text = "Class"
        Me.chkClass.UseVisualStyleBackColor = False
        '
        'chkLandscape
        '
        Me.chkLandscape.BackColor = System.Drawing.SystemColors.Control
        Me.chkLandscape.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLandscape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLandscape.Location = New System.Drawing.Point(3, 3)
        Me.chkLandscape.Name = "chkLandscape"
        Me.chkLandscape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLandscape.Size = New System.Drawing.Size(89, 17)
        Me.chkLandscape.TabIndex = 53
        Me.chkLandscape.Text = "Landscape"
        Me.chkLandscape.UseVisualStyleBackColor = False
        '
        'fraOptions
        '
        Me.fraOptions.BackColor = System.Drawing.SystemColors.Control
        Me.fraOptions.Controls.Add(Me.chkVerbose)
        Me.fraOptions.Controls.Add(Me.chkAdditionalLandscape)
        Me.fraOptions.Controls.Add(Me.chkAdditionalClass)
        Me.fraOptions.Controls.Add(Me.fraCoreAreaMetrics)
        Me.fraOptions.Controls.Add(Me.fraDiversityMetrics)
        Me.fraOptions.Controls.Add(Me.fraShapeMetrics)
        Me.fraOptions.Controls.Add(Me.fraEdgeMetrics)
        Me.fraOptions.Controls.Add(Me.fraDensityAndSize)
        Me.fraOptions.Controls.Add(Me.chkTotalLandscapeArea)
        Me.fraOptions.Controls.Add(Me.chkClassArea)
        Me.fraOptions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOptions.Location = New System.Drawing.Point(4, 152)
        Me.fraOptions.Name = "fraOptions"
        Me.fraOptions.Padding = New System.Windows.Forms.Padding(0)
        Me.fraOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraOptions.Size = New System.Drawing.Size(657, 349)
        Me.fraOptions.TabIndex = 63
        Me.fraOptions.TabStop = False
        Me.fraOptions.Text = "Options"
        '
        'chkVerbose
        '
        Me.chkVerbose.BackColor = System.Drawing.SystemColors.Control
        Me.chkVerbose.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkVerbose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkVerbose.Location = New System.Drawing.Point(448, 208)
        Me.chkVerbose.Name = "chkVerbose"
        Me.chkVerbose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkVerbose.Size = New System.Drawing.Size(193, 17)
        Me.chkVerbose.TabIndex = 51
        Me.chkVerbose.Text = "Verbose error tracking messages"
        Me.chkVerbose.UseVisualStyleBackColor = False
        '
        'chkAdditionalLandscape
        '
        Me.chkAdditionalLandscape.BackColor = System.Drawing.SystemColors.Control
        Me.chkAdditionalLandscape.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAdditionalLandscape.Enabled = False
        Me.chkAdditionalLandscape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAdditionalLandscape.Location = New System.Drawing.Point(448, 176)
        Me.chkAdditionalLandscape.Name = "chkAdditionalLandscape"
        Me.chkAdditionalLandscape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAdditionalLandscape.Size = New System.Drawing.Size(161, 17)
        Me.chkAdditionalLandscape.TabIndex = 50
        Me.chkAdditionalLandscape.Text = "Additional Landscape Metrics"
        Me.chkAdditionalLandscape.UseVisualStyleBackColor = False
        '
        'chkAdditionalClass
        '
        Me.chkAdditionalClass.BackColor = System.Drawing.SystemColors.Control
        Me.chkAdditionalClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAdditionalClass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAdditionalClass.Location = New System.Drawing.Point(448, 192)
        Me.chkAdditionalClass.Name = "chkAdditionalClass"
        Me.chkAdditionalClass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAdditionalClass.Size = New System.Drawing.Size(161, 17)
        Me.chkAdditionalClass.TabIndex = 49
        Me.chkAdditionalClass.Text = "Additional Class Metrics"
        Me.chkAdditionalClass.UseVisualStyleBackColor = False
        '
        'fraCoreAreaMetrics
        '
        Me.fraCoreAreaMetrics.BackColor = System.Drawing.SystemColors.Control
        Me.fraCoreAreaMetrics.Controls.Add(Me.chkCACoV)
        Me.fraCoreAreaMetrics.Controls.Add(Me.chkMCA)
        Me.fraCoreAreaMetrics.Controls.Add(Me.chkCASD)
        Me.fraCoreAreaMetrics.Controls.Add(Me.chkTotalCoreArea)
        Me.fraCoreAreaMetrics.Controls.Add(Me.chkTotalCoreAreaIndex)
        Me.fraCoreAreaMetrics.Controls.Add(Me.chkCoreAreaDensity)
        Me.fraCoreAreaMetrics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCoreAreaMetrics.Location = New System.Drawing.Point(440, 24)
        Me.fraCoreAreaMetrics.Name = "fraCoreAreaMetrics"
        Me.fraCoreAreaMetrics.Padding = New System.Windows.Forms.Padding(0)
        Me.fraCoreAreaMetrics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCoreAreaMetrics.Size = New System.Drawing.Size(209, 137)
        Me.fraCoreAreaMetrics.TabIndex = 34
        Me.fraCoreAreaMetrics.TabStop = False
        Me.fraCoreAreaMetrics.Text = "Core Area Metrics"
        '
        'chkCACoV
        '
        Me.chkCACoV.BackColor = System.Drawing.SystemColors.Control
        Me.chkCACoV.Checked = True
        Me.chkCACoV.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCACoV.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCACoV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCACoV.Location = New System.Drawing.Point(8, 88)
        Me.chkCACoV.Name = "chkCACoV"
        Me.chkCACoV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCACoV.Size = New System.Drawing.Size(185, 17)
        Me.chkCACoV.TabIndex = 48
        Me.chkCACoV.Text = "Core Area Coefficient of Variation"
        Me.chkCACoV.UseVisualStyleBackColor = False
        '
        'chkMCA
        '
        Me.chkMCA.BackColor = System.Drawing.SystemColors.Control
        Me.chkMCA.Checked = True
        Me.chkMCA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMCA.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMCA.Location = New System.Drawing.Point(8, 56)
        Me.chkMCA.Name = "chkMCA"
        Me.chkMCA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMCA.Size = New System.Drawing.Size(185, 17)
        Me.chkMCA.TabIndex = 47
        Me.chkMCA.Text = "Mean Core Area"
        Me.chkMCA.UseVisualStyleBackColor = False
        '
        'chkCASD
        '
        Me.chkCASD.BackColor = System.Drawing.SystemColors.Control
        Me.chkCASD.Checked = True
        Me.chkCASD.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCASD.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCASD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCASD.Location = New System.Drawing.Point(8, 72)
        Me.chkCASD.Name = "chkCASD"
        Me.chkCASD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCASD.Size = New System.Drawing.Size(185, 17)
        Me.chkCASD.TabIndex = 46
        Me.chkCASD.Text = "Core Area Standard Deviation"
        Me.chkCASD.UseVisualStyleBackColor = False
        '
        'chkTotalCoreArea
        '
        Me.chkTotalCoreArea.BackColor = System.Drawing.SystemColors.Control
        Me.chkTotalCoreArea.Checked = True
        Me.chkTotalCoreArea.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTotalCoreArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTotalCoreArea.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTotalCoreArea.Location = New System.Drawing.Point(8, 24)
        Me.chkTotalCoreArea.Name = "chkTotalCoreArea"
        Me.chkTotalCoreArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTotalCoreArea.Size = New System.Drawing.Size(185, 17)
        Me.chkTotalCoreArea.TabIndex = 24
        Me.chkTotalCoreArea.Text = "Total Core Area"
        Me.chkTotalCoreArea.UseVisualStyleBackColor = False
        '
        'chkTotalCoreAreaIndex
        '
        Me.chkTotalCoreAreaIndex.BackColor = System.Drawing.SystemColors.Control
        Me.chkTotalCoreAreaIndex.Checked = True
        Me.chkTotalCoreAreaIndex.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTotalCoreAreaIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTotalCoreAreaIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTotalCoreAreaIndex.Location = New System.Drawing.Point(8, 104)
        Me.chkTotalCoreAreaIndex.Name = "chkTotalCoreAreaIndex"
        Me.chkTotalCoreAreaIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTotalCoreAreaIndex.Size = New System.Drawing.Size(185, 17)
        Me.chkTotalCoreAreaIndex.TabIndex = 26
        Me.chkTotalCoreAreaIndex.Text = "Total Core Area Index"
        Me.chkTotalCoreAreaIndex.UseVisualStyleBackColor = False
        '
        'chkCoreAreaDensity
        '
        Me.chkCoreAreaDensity.BackColor = System.Drawing.SystemColors.Control
        Me.chkCoreAreaDensity.Checked = True
        Me.chkCoreAreaDensity.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCoreAreaDensity.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCoreAreaDensity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCoreAreaDensity.Location = New System.Drawing.Point(8, 40)
        Me.chkCoreAreaDensity.Name = "chkCoreAreaDensity"
        Me.chkCoreAreaDensity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCoreAreaDensity.Size = New System.Drawing.Size(185, 17)
        Me.chkCoreAreaDensity.TabIndex = 25
        Me.chkCoreAreaDensity.Text = "Core Area Density"
        Me.chkCoreAreaDensity.UseVisualStyleBackColor = False
        '
        'fraDiversityMetrics
        '
        Me.fraDiversityMetrics.BackColor = System.Drawing.SystemColors.Control
        Me.fraDiversityMetrics.Controls.Add(Me.chkIJI)
        Me.fraDiversityMetrics.Controls.Add(Me.chkMPI)
        Me.fraDiversityMetrics.Controls.Add(Me.chkMNND)
        Me.fraDiversityMetrics.Controls.Add(Me.chkShannonsDiversity)
        Me.fraDiversityMetrics.Controls.Add(Me.chkShannonsEvenness)
        Me.fraDiversityMetrics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDiversityMetrics.Location = New System.Drawing.Point(222, 170)
        Me.fraDiversityMetrics.Name = "fraDiversityMetrics"
        Me.fraDiversityMetrics.Padding = New System.Windows.Forms.Padding(0)
        Me.fraDiversityMetrics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDiversityMetrics.Size = New System.Drawing.Size(209, 105)
        Me.fraDiversityMetrics.TabIndex = 33
        Me.fraDiversityMetrics.TabStop = False
        Me.fraDiversityMetrics.Text = "Diversity Metrics"
        '
        'chkIJI
        '
        Me.chkIJI.BackColor = System.Drawing.SystemColors.Control
        Me.chkIJI.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIJI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIJI.Location = New System.Drawing.Point(8, 48)
        Me.chkIJI.Name = "chkIJI"
        Me.chkIJI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIJI.Size = New System.Drawing.Size(185, 17)
        Me.chkIJI.TabIndex = 45
        Me.chkIJI.Text = "Interpersion Juxtaposition Index"
        Me.chkIJI.UseVisualStyleBackColor = False
        '
        'chkMPI
        '
        Me.chkMPI.BackColor = System.Drawing.SystemColors.Control
        Me.chkMPI.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMPI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMPI.Location = New System.Drawing.Point(8, 32)
        Me.chkMPI.Name = "chkMPI"
        Me.chkMPI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMPI.Size = New System.Drawing.Size(185, 17)
        Me.chkMPI.TabIndex = 44
        Me.chkMPI.Text = "Mean Proximity Index"
        Me.chkMPI.UseVisualStyleBackColor = False
        '
        'chkMNND
        '
        Me.chkMNND.BackColor = System.Drawing.SystemColors.Control
        Me.chkMNND.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMNND.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMNND.Location = New System.Drawing.Point(8, 16)
        Me.chkMNND.Name = "chkMNND"
        Me.chkMNND.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMNND.Size = New System.Drawing.Size(185, 17)
        Me.chkMNND.TabIndex = 43
        Me.chkMNND.Text = "Mean Nearest Neighbour Distance"
        Me.chkMNND.UseVisualStyleBackColor = False
        '
        'chkShannonsDiversity
        '
        Me.chkShannonsDiversity.BackColor = System.Drawing.SystemColors.Control
        Me.chkShannonsDiversity.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShannonsDiversity.Enabled = False
        Me.chkShannonsDiversity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShannonsDiversity.Location = New System.Drawing.Point(8, 64)
        Me.chkShannonsDiversity.Name = "chkShannonsDiversity"
        Me.chkShannonsDiversity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShannonsDiversity.Size = New System.Drawing.Size(185, 17)
        Me.chkShannonsDiversity.TabIndex = 22
        Me.chkShannonsDiversity.Text = "Shannon's Diversity Index"
        Me.chkShannonsDiversity.UseVisualStyleBackColor = False
        '
        'chkShannonsEvenness
        '
        Me.chkShannonsEvenness.BackColor = System.Drawing.SystemColors.Control
        Me.chkShannonsEvenness.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShannonsEvenness.Enabled = False
        Me.chkShannonsEvenness.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShannonsEvenness.Location = New System.Drawing.Point(8, 80)
        Me.chkShannonsEvenness.Name = "chkShannonsEvenness"
        Me.chkShannonsEvenness.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShannonsEvenness.Size = New System.Drawing.Size(185, 17)
        Me.chkShannonsEvenness.TabIndex = 23
        Me.chkShannonsEvenness.Text = "Shannon's Evenness Index"
        Me.chkShannonsEvenness.UseVisualStyleBackColor = False
        '
        'fraShapeMetrics
        '
        Me.fraShapeMetrics.BackColor = System.Drawing.SystemColors.Control
        Me.fraShapeMetrics.Controls.Add(Me.chkAreaWeightedMSI)
        Me.fraShapeMetrics.Controls.Add(Me.chkMeanShapeIndex)
        Me.fraShapeMetrics.Controls.Add(Me.chkMeanPerimAreaRatio)
        Me.fraShapeMetrics.Controls.Add(Me.chkMeanPatchFractalDim)
        Me.fraShapeMetrics.Controls.Add(Me.chkAreaWeightedMPFD)
        Me.fraShapeMetrics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraShapeMetrics.Location = New System.Drawing.Point(224, 24)
        Me.fraShapeMetrics.Name = "fraShapeMetrics"
        Me.fraShapeMetrics.Padding = New System.Windows.Forms.Padding(0)
        Me.fraShapeMetrics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraShapeMetrics.Size = New System.Drawing.Size(209, 137)
        Me.fraShapeMetrics.TabIndex = 32
        Me.fraShapeMetrics.TabStop = False
        Me.fraShapeMetrics.Text = "Shape Metrics"
        '
        'chkAreaWeightedMSI
        '
        Me.chkAreaWeightedMSI.BackColor = System.Drawing.SystemColors.Control
        Me.chkAreaWeightedMSI.Checked = True
        Me.chkAreaWeightedMSI.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAreaWeightedMSI.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAreaWeightedMSI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAreaWeightedMSI.Location = New System.Drawing.Point(8, 40)
        Me.chkAreaWeightedMSI.Name = "chkAreaWeightedMSI"
        Me.chkAreaWeightedMSI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAreaWeightedMSI.Size = New System.Drawing.Size(185, 17)
        Me.chkAreaWeightedMSI.TabIndex = 18
        Me.chkAreaWeightedMSI.Text = "Area Weighted Mean Shape Index"
        Me.chkAreaWeightedMSI.UseVisualStyleBackColor = False
        '
        'chkMeanShapeIndex
        '
        Me.chkMeanShapeIndex.BackColor = System.Drawing.SystemColors.Control
        Me.chkMeanShapeIndex.Checked = True
        Me.chkMeanShapeIndex.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMeanShapeIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMeanShapeIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMeanShapeIndex.Location = New System.Drawing.Point(8, 24)
        Me.chkMeanShapeIndex.Name = "chkMeanShapeIndex"
        Me.chkMeanShapeIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMeanShapeIndex.Size = New System.Drawing.Size(161, 17)
        Me.chkMeanShapeIndex.TabIndex = 17
        Me.chkMeanShapeIndex.Text = "Mean Shape Index"
        Me.chkMeanShapeIndex.UseVisualStyleBackColor = False
        '
        'chkMeanPerimAreaRatio
        '
        Me.chkMeanPerimAreaRatio.BackColor = System.Drawing.SystemColors.Control
        Me.chkMeanPerimAreaRatio.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMeanPerimAreaRatio.Enabled = False
        Me.chkMeanPerimAreaRatio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMeanPerimAreaRatio.Location = New System.Drawing.Point(8, 56)
        Me.chkMeanPerimAreaRatio.Name = "chkMeanPerimAreaRatio"
        Me.chkMeanPerimAreaRatio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMeanPerimAreaRatio.Size = New System.Drawing.Size(185, 17)
        Me.chkMeanPerimAreaRatio.TabIndex = 19
        Me.chkMeanPerimAreaRatio.Text = "Mean Perimeter-Area Ratio"
        Me.chkMeanPerimAreaRatio.UseVisualStyleBackColor = False
        '
        'chkMeanPatchFractalDim
        '
        Me.chkMeanPatchFractalDim.BackColor = System.Drawing.SystemColors.Control
        Me.chkMeanPatchFractalDim.Checked = True
        Me.chkMeanPatchFractalDim.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMeanPatchFractalDim.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMeanPatchFractalDim.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMeanPatchFractalDim.Location = New System.Drawing.Point(8, 72)
        Me.chkMeanPatchFractalDim.Name = "chkMeanPatchFractalDim"
        Me.chkMeanPatchFractalDim.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMeanPatchFractalDim.Size = New System.Drawing.Size(185, 17)
        Me.chkMeanPatchFractalDim.TabIndex = 20
        Me.chkMeanPatchFractalDim.Text = "Mean Patch Fractal Dimension"
        Me.chkMeanPatchFractalDim.UseVisualStyleBackColor = False
        '
        'chkAreaWeightedMPFD
        '
        Me.chkAreaWeightedMPFD.BackColor = System.Drawing.SystemColors.Control
        Me.chkAreaWeightedMPFD.Checked = True
        Me.chkAreaWeightedMPFD.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAreaWeightedMPFD.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAreaWeightedMPFD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAreaWeightedMPFD.Location = New System.Drawing.Point(8, 90)
        Me.chkAreaWeightedMPFD.Name = "chkAreaWeightedMPFD"
        Me.chkAreaWeightedMPFD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAreaWeightedMPFD.Size = New System.Drawing.Size(185, 25)
        Me.chkAreaWeightedMPFD.TabIndex = 21
        Me.chkAreaWeightedMPFD.Text = "Area Weighted Mean Patch Fractal Dimension"
        Me.chkAreaWeightedMPFD.UseVisualStyleBackColor = False
        '
        'fraEdgeMetrics
        '
        Me.fraEdgeMetrics.BackColor = System.Drawing.SystemColors.Control
        Me.fraEdgeMetrics.Controls.Add(Me.chkCWED)
        Me.fraEdgeMetrics.Controls.Add(Me.chkTotalEdge)
        Me.fraEdgeMetrics.Controls.Add(Me.chkEdgeDensity)
        Me.fraEdgeMetrics.Controls.Add(Me.chkMeanEdge)
        Me.fraEdgeMetrics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraEdgeMetrics.Location = New System.Drawing.Point(8, 184)
        Me.fraEdgeMetrics.Name = "fraEdgeMetrics"
        Me.fraEdgeMetrics.Padding = New System.Windows.Forms.Padding(0)
        Me.fraEdgeMetrics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraEdgeMetrics.Size = New System.Drawing.Size(209, 91)
        Me.fraEdgeMetrics.TabIndex = 31
        Me.fraEdgeMetrics.TabStop = False
        Me.fraEdgeMetrics.Text = "Edge Metrics"
        '
        'chkCWED
        '
        Me.chkCWED.BackColor = System.Drawing.SystemColors.Control
        Me.chkCWED.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCWED.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCWED.Location = New System.Drawing.Point(8, 64)
        Me.chkCWED.Name = "chkCWED"
        Me.chkCWED.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCWED.Size = New System.Drawing.Size(177, 17)
        Me.chkCWED.TabIndex = 42
        Me.chkCWED.Text = "Contrast-Weighted Edge Density"
        Me.chkCWED.UseVisualStyleBackColor = False
        '
        'chkTotalEdge
        '
        Me.chkTotalEdge.BackColor = System.Drawing.SystemColors.Control
        Me.chkTotalEdge.Checked = True
        Me.chkTotalEdge.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTotalEdge.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTotalEdge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTotalEdge.Location = New System.Drawing.Point(8, 16)
        Me.chkTotalEdge.Name = "chkTotalEdge"
        Me.chkTotalEdge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTotalEdge.Size = New System.Drawing.Size(113, 17)
        Me.chkTotalEdge.TabIndex = 14
        Me.chkTotalEdge.Text = "Total Edge"
        Me.chkTotalEdge.UseVisualStyleBackColor = False
        '
        'chkEdgeDensity
        '
        Me.chkEdgeDensity.BackColor = System.Drawing.SystemColors.Control
        Me.chkEdgeDensity.Checked = True
        Me.chkEdgeDensity.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEdgeDensity.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEdgeDensity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEdgeDensity.Location = New System.Drawing.Point(8, 32)
        Me.chkEdgeDensity.Name = "chkEdgeDensity"
        Me.chkEdgeDensity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEdgeDensity.Size = New System.Drawing.Size(113, 17)
        Me.chkEdgeDensity.TabIndex = 15
        Me.chkEdgeDensity.Text = "Edge Density"
        Me.chkEdgeDensity.UseVisualStyleBackColor = False
        '
        'chkMeanEdge
        '
        Me.chkMeanEdge.BackColor = System.Drawing.SystemColors.Control
        Me.chkMeanEdge.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMeanEdge.Enabled = False
        Me.chkMeanEdge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMeanEdge.Location = New System.Drawing.Point(8, 48)
        Me.chkMeanEdge.Name = "chkMeanEdge"
        Me.chkMeanEdge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMeanEdge.Size = New System.Drawing.Size(113, 17)
        Me.chkMeanEdge.TabIndex = 16
        Me.chkMeanEdge.Text = "Mean Patch Edge"
        Me.chkMeanEdge.UseVisualStyleBackColor = False
        '
        'fraDensityAndSize
        '
        Me.fraDensityAndSize.BackColor = System.Drawing.SystemColors.Control
        Me.fraDensityAndSize.Controls.Add(Me.chkMeanPatchSize)
        Me.fraDensityAndSize.Controls.Add(Me.chkNumOfPatches)
        Me.fraDensityAndSize.Controls.Add(Me.chkMedianPatchSize)
        Me.fraDensityAndSize.Controls.Add(Me.chkPatchSize_Variance)
        Me.fraDensityAndSize.Controls.Add(Me.chkPatchSize_stdDev)
        Me.fraDensityAndSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDensityAndSize.Location = New System.Drawing.Point(8, 72)
        Me.fraDensityAndSize.Name = "fraDensityAndSize"
        Me.fraDensityAndSize.Padding = New System.Windows.Forms.Padding(0)
        Me.fraDensityAndSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDensityAndSize.Size = New System.Drawing.Size(209, 105)
        Me.fraDensityAndSize.TabIndex = 30
        Me.fraDensityAndSize.TabStop = False
        Me.fraDensityAndSize.Text = "Patch Density && Size Metrics"
        '
        'chkMeanPatchSize
        '
        Me.chkMeanPatchSize.BackColor = System.Drawing.SystemColors.Control
        Me.chkMeanPatchSize.Checked = True
        Me.chkMeanPatchSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMeanPatchSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMeanPatchSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMeanPatchSize.Location = New System.Drawing.Point(8, 32)
        Me.chkMeanPatchSize.Name = "chkMeanPatchSize"
        Me.chkMeanPatchSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMeanPatchSize.Size = New System.Drawing.Size(161, 17)
        Me.chkMeanPatchSize.TabIndex = 10
        Me.chkMeanPatchSize.Text = "Mean Patch Size"
        Me.chkMeanPatchSize.UseVisualStyleBackColor = False
        '
        'chkNumOfPatches
        '
        Me.chkNumOfPatches.BackColor = System.Drawing.SystemColors.Control
        Me.chkNumOfPatches.Checked = True
        Me.chkNumOfPatches.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNumOfPatches.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkNumOfPatches.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNumOfPatches.Location = New System.Drawing.Point(8, 16)
        Me.chkNumOfPatches.Name = "chkNumOfPatches"
        Me.chkNumOfPatches.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkNumOfPatches.Size = New System.Drawing.Size(161, 17)
        Me.chkNumOfPatches.TabIndex = 9
        Me.chkNumOfPatches.Text = "Number of Patches"
        Me.chkNumOfPatches.UseVisualStyleBackColor = False
        '
        'chkMedianPatchSize
        '
        Me.chkMedianPatchSize.BackColor = System.Drawing.SystemColors.Control
        Me.chkMedianPatchSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMedianPatchSize.Enabled = False
        Me.chkMedianPatchSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMedianPatchSize.Location = New System.Drawing.Point(8, 48)
        Me.chkMedianPatchSize.Name = "chkMedianPatchSize"
        Me.chkMedianPatchSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMedianPatchSize.Size = New System.Drawing.Size(161, 17)
        Me.chkMedianPatchSize.TabIndex = 11
        Me.chkMedianPatchSize.Text = "Median Patch Size"
        Me.chkMedianPatchSize.UseVisualStyleBackColor = False
        '
        'chkPatchSize_Variance
        '
        Me.chkPatchSize_Variance.BackColor = System.Drawing.SystemColors.Control
        Me.chkPatchSize_Variance.Checked = True
        Me.chkPatchSize_Variance.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPatchSize_Variance.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPatchSize_Variance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPatchSize_Variance.Location = New System.Drawing.Point(8, 64)
        Me.chkPatchSize_Variance.Name = "chkPatchSize_Variance"
        Me.chkPatchSize_Variance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPatchSize_Variance.Size = New System.Drawing.Size(185, 17)
        Me.chkPatchSize_Variance.TabIndex = 12
        Me.chkPatchSize_Variance.Text = "Patch Size Coefficient of Variance"
        Me.chkPatchSize_Variance.UseVisualStyleBackColor = False
        '
        'chkPatchSize_stdDev
        '
        Me.chkPatchSize_stdDev.BackColor = System.Drawing.SystemColors.Control
        Me.chkPatchSize_stdDev.Checked = True
        Me.chkPatchSize_stdDev.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPatchSize_stdDev.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPatchSize_stdDev.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPatchSize_stdDev.Location = New System.Drawing.Point(8, 80)
        Me.chkPatchSize_stdDev.Name = "chkPatchSize_stdDev"
        Me.chkPatchSize_stdDev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPatchSize_stdDev.Size = New System.Drawing.Size(185, 17)
        Me.chkPatchSize_stdDev.TabIndex = 13
        Me.chkPatchSize_stdDev.Text = "Patch Size Standard Deviation"
        Me.chkPatchSize_stdDev.UseVisualStyleBackColor = False
        '
        'chkTotalLandscapeArea
        '
        Me.chkTotalLandscapeArea.BackColor = System.Drawing.SystemColors.Control
        Me.chkTotalLandscapeArea.Checked = True
        Me.chkTotalLandscapeArea.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTotalLandscapeArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTotalLandscapeArea.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTotalLandscapeArea.Location = New System.Drawing.Point(16, 40)
        Me.chkTotalLandscapeArea.Name = "chkTotalLandscapeArea"
        Me.chkTotalLandscapeArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTotalLandscapeArea.Size = New System.Drawing.Size(161, 17)
        Me.chkTotalLandscapeArea.TabIndex = 8
        Me.chkTotalLandscapeArea.Text = "Total Landscape Area"
        Me.chkTotalLandscapeArea.UseVisualStyleBackColor = False
        '
        'chkClassArea
        '
        Me.chkClassArea.BackColor = System.Drawing.SystemColors.Control
        Me.chkClassArea.Checked = True
        Me.chkClassArea.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClassArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkClassArea.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkClassArea.Location = New System.Drawing.Point(16, 24)
        Me.chkClassArea.Name = "chkClassArea"
        Me.chkClassArea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkClassArea.Size = New System.Drawing.Size(161, 17)
        Me.chkClassArea.TabIndex = 7
        Me.chkClassArea.Text = "Class Area"
        Me.chkClassArea.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(580, 508)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 25)
        Me.cmdOK.TabIndex = 70
        Me.cmdOK.Text = "Run"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdBatch
        '
        Me.cmdBatch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBatch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBatch.Enabled = False
        Me.cmdBatch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBatch.Location = New System.Drawing.Point(405, 508)
        Me.cmdBatch.Name = "cmdBatch"
        Me.cmdBatch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBatch.Size = New System.Drawing.Size(81, 25)
        Me.cmdBatch.TabIndex = 69
        Me.cmdBatch.Text = "Batch"
        Me.cmdBatch.UseVisualStyleBackColor = False
        Me.cmdBatch.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(493, 508)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
        Me.cmdCancel.TabIndex = 68
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectAll.Location = New System.Drawing.Point(218, 508)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectAll.Size = New System.Drawing.Size(97, 25)
        Me.cmdSelectAll.TabIndex = 67
        Me.cmdSelectAll.Text = "Select All"
        Me.cmdSelectAll.UseVisualStyleBackColor = False
        '
        'cmdSelectNone
        '
        Me.cmdSelectNone.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectNone.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectNone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectNone.Location = New System.Drawing.Point(114, 508)
        Me.cmdSelectNone.Name = "cmdSelectNone"
        Me.cmdSelectNone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectNone.Size = New System.Drawing.Size(97, 25)
        Me.cmdSelectNone.TabIndex = 66
        Me.cmdSelectNone.Text = "Select None"
        Me.cmdSelectNone.UseVisualStyleBackColor = False
        '
        'cboClass
        '
        Me.cboClass.BackColor = System.Drawing.SystemColors.Window
        Me.cboClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboClass.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboClass.Location = New System.Drawing.Point(444, 24)
        Me.cboClass.Name = "cboClass"
        Me.cboClass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboClass.Size = New System.Drawing.Size(217, 21)
        Me.cboClass.TabIndex = 58
        '
        'txtOutputTableName
        '
        Me.txtOutputTableName.AcceptsReturn = True
        Me.txtOutputTableName.BackColor = System.Drawing.SystemColors.Window
        Me.txtOutputTableName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOutputTableName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOutputTableName.Location = New System.Drawing.Point(114, 120)
        Me.txtOutputTableName.MaxLength = 0
        Me.txtOutputTableName.Name = "txtOutputTableName"
        Me.txtOutputTableName.ReadOnly = True
        Me.txtOutputTableName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOutputTableName.Size = New System.Drawing.Size(443, 20)
        Me.txtOutputTableName.TabIndex = 59
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(12, 123)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 62
        Me.Label4.Text = "Output Table Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(380, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 61
        Me.Label3.Text = "Analyze By"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(380, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 60
        Me.Label2.Text = "Class"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(73, 17)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Layers"
        '
        'GridSpatialStatsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(672, 550)
        Me.Controls.Add(Me.frmAnalysis)
        Me.Controls.Add(Me.cmdSelectBasic)
        Me.Controls.Add(Me.lstLayers)
        Me.Controls.Add(Me.fraAppendOverwrite)
        Me.Controls.Add(Me.fraAnalyzeBy)
        Me.Controls.Add(Me.fraOptions)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdBatch)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSelectAll)
        Me.Controls.Add(Me.cmdSelectNone)
        Me.Controls.Add(Me.cboClass)
        Me.Controls.Add(Me.txtOutputTableName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "GridSpatialStatsForm"
        Me.Text = "GridSpatialStatsForm"
        Me.frmAnalysis.ResumeLayout(False)
        Me.frmAnalysis.PerformLayout()
        Me.fraAppendOverwrite.ResumeLayout(False)
        Me.fraAppendOverwrite.PerformLayout()
        Me.fraAnalyzeBy.ResumeLayout(False)
        Me.fraOptions.ResumeLayout(False)
        Me.fraCoreAreaMetrics.ResumeLayout(False)
        Me.fraDiversityMetrics.ResumeLayout(False)
        Me.fraShapeMetrics.ResumeLayout(False)
        Me.fraEdgeMetrics.ResumeLayout(False)
        Me.fraDensityAndSize.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents frmAnalysis As System.Windows.Forms.GroupBox
    Public WithEvents cmdParams As System.Windows.Forms.Button
    Public WithEvents txtBufferDistance As System.Windows.Forms.TextBox
    Public WithEvents txtBoundaryInfl As System.Windows.Forms.TextBox
    Public WithEvents txtCWEDFilename As System.Windows.Forms.TextBox
    Public WithEvents txtMPI As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents cmdSelectBasic As System.Windows.Forms.Button
    Public WithEvents lstLayers As System.Windows.Forms.ListBox
    Public WithEvents fraAppendOverwrite As System.Windows.Forms.Panel
    Public WithEvents optOverwrite As System.Windows.Forms.RadioButton
    Public WithEvents optAppend As System.Windows.Forms.RadioButton
    Public WithEvents fraAnalyzeBy As System.Windows.Forms.Panel
    Public WithEvents chkClass As System.Windows.Forms.CheckBox
    Public WithEvents chkLandscape As System.Windows.Forms.CheckBox
    Public WithEvents fraOptions As System.Windows.Forms.GroupBox
    Public WithEvents chkVerbose As System.Windows.Forms.CheckBox
    Public WithEvents chkAdditionalLandscape As System.Windows.Forms.CheckBox
    Public WithEvents chkAdditionalClass As System.Windows.Forms.CheckBox
    Public WithEvents fraCoreAreaMetrics As System.Windows.Forms.GroupBox
    Public WithEvents chkCACoV As System.Windows.Forms.CheckBox
    Public WithEvents chkMCA As System.Windows.Forms.CheckBox
    Public WithEvents chkCASD As System.Windows.Forms.CheckBox
    Public WithEvents chkTotalCoreArea As System.Windows.Forms.CheckBox
    Public WithEvents chkTotalCoreAreaIndex As System.Windows.Forms.CheckBox
    Public WithEvents chkCoreAreaDensity As System.Windows.Forms.CheckBox
    Public WithEvents fraDiversityMetrics As System.Windows.Forms.GroupBox
    Public WithEvents chkIJI As System.Windows.Forms.CheckBox
    Public WithEvents chkMPI As System.Windows.Forms.CheckBox
    Public WithEvents chkMNND As System.Windows.Forms.CheckBox
    Public WithEvents chkShannonsDiversity As System.Windows.Forms.CheckBox
    Public WithEvents chkShannonsEvenness As System.Windows.Forms.CheckBox
    Public WithEvents fraShapeMetrics As System.Windows.Forms.GroupBox
    Public WithEvents chkAreaWeightedMSI As System.Windows.Forms.CheckBox
    Public WithEvents chkMeanShapeIndex As System.Windows.Forms.CheckBox
    Public WithEvents chkMeanPerimAreaRatio As System.Windows.Forms.CheckBox
    Public WithEvents chkMeanPatchFractalDim As System.Windows.Forms.CheckBox
    Public WithEvents chkAreaWeightedMPFD As System.Windows.Forms.CheckBox
    Public WithEvents fraEdgeMetrics As System.Windows.Forms.GroupBox
    Public WithEvents chkCWED As System.Windows.Forms.CheckBox
    Public WithEvents chkTotalEdge As System.Windows.Forms.CheckBox
    Public WithEvents chkEdgeDensity As System.Windows.Forms.CheckBox
    Public WithEvents chkMeanEdge As System.Windows.Forms.CheckBox
    Public WithEvents fraDensityAndSize As System.Windows.Forms.GroupBox
    Public WithEvents chkMeanPatchSize As System.Windows.Forms.CheckBox
    Public WithEvents chkNumOfPatches As System.Windows.Forms.CheckBox
    Public WithEvents chkMedianPatchSize As System.Windows.Forms.CheckBox
    Public WithEvents chkPatchSize_Variance As System.Windows.Forms.CheckBox
    Public WithEvents chkPatchSize_stdDev As System.Windows.Forms.CheckBox
    Public WithEvents chkTotalLandscapeArea As System.Windows.Forms.CheckBox
    Public WithEvents chkClassArea As System.Windows.Forms.CheckBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdBatch As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdSelectAll As System.Windows.Forms.Button
    Public WithEvents cmdSelectNone As System.Windows.Forms.Button
    Public WithEvents cboClass As System.Windows.Forms.ComboBox
    Public WithEvents txtOutputTableName As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class
