<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegionalStatisticsForm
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
        Me.frmAnalysis = New System.Windows.Forms.GroupBox()
        Me.txtMPI = New System.Windows.Forms.TextBox()
        Me.txtCWEDFilename = New System.Windows.Forms.TextBox()
        Me.txtBoundaryInfl = New System.Windows.Forms.TextBox()
        Me.txtBufferDistance = New System.Windows.Forms.TextBox()
        Me.cmdParams = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.lblStatus2 = New System.Windows.Forms.Label()
        Me.lblStatus1 = New System.Windows.Forms.Label()
        Me.chkVerbose = New System.Windows.Forms.CheckBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.fraAppendOverwrite = New System.Windows.Forms.Panel()
        Me.optAppend = New System.Windows.Forms.RadioButton()
        Me.optOverwrite = New System.Windows.Forms.RadioButton()
        Me.txtTableName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Frame6 = New System.Windows.Forms.GroupBox()
        Me.chkLandscape = New System.Windows.Forms.CheckBox()
        Me.chkClass = New System.Windows.Forms.CheckBox()
        Me.Frame7 = New System.Windows.Forms.GroupBox()
        Me.chkMPI = New System.Windows.Forms.CheckBox()
        Me.chkMNN = New System.Windows.Forms.CheckBox()
        Me.chkIJI = New System.Windows.Forms.CheckBox()
        Me.chkCWED = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.cboResponseLayer = New System.Windows.Forms.ComboBox()
        Me.chkCaptureResponseLayer = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.cboRegion = New System.Windows.Forms.ComboBox()
        Me.cboRegionLayer = New System.Windows.Forms.ComboBox()
        Me.cboClass = New System.Windows.Forms.ComboBox()
        Me.cboClassLayer = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.frmAnalysis.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.fraAppendOverwrite.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame6.SuspendLayout()
        Me.Frame7.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'frmAnalysis
        '
        Me.frmAnalysis.BackColor = System.Drawing.SystemColors.Control
        Me.frmAnalysis.Controls.Add(Me.txtMPI)
        Me.frmAnalysis.Controls.Add(Me.txtCWEDFilename)
        Me.frmAnalysis.Controls.Add(Me.txtBoundaryInfl)
        Me.frmAnalysis.Controls.Add(Me.txtBufferDistance)
        Me.frmAnalysis.Controls.Add(Me.cmdParams)
        Me.frmAnalysis.Controls.Add(Me.Label10)
        Me.frmAnalysis.Controls.Add(Me.Label9)
        Me.frmAnalysis.Controls.Add(Me.Label8)
        Me.frmAnalysis.Controls.Add(Me.Label7)
        Me.frmAnalysis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmAnalysis.Location = New System.Drawing.Point(12, 332)
        Me.frmAnalysis.Name = "frmAnalysis"
        Me.frmAnalysis.Padding = New System.Windows.Forms.Padding(0)
        Me.frmAnalysis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmAnalysis.Size = New System.Drawing.Size(465, 97)
        Me.frmAnalysis.TabIndex = 42
        Me.frmAnalysis.TabStop = False
        Me.frmAnalysis.Text = "Analysis Parameters"
        '
        'txtMPI
        '
        Me.txtMPI.AcceptsReturn = True
        Me.txtMPI.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.txtMPI.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMPI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMPI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMPI.Location = New System.Drawing.Point(96, 70)
        Me.txtMPI.MaxLength = 0
        Me.txtMPI.Name = "txtMPI"
        Me.txtMPI.ReadOnly = True
        Me.txtMPI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMPI.Size = New System.Drawing.Size(73, 13)
        Me.txtMPI.TabIndex = 38
        Me.txtMPI.Text = "1000000"
        '
        'txtCWEDFilename
        '
        Me.txtCWEDFilename.AcceptsReturn = True
        Me.txtCWEDFilename.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.txtCWEDFilename.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCWEDFilename.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCWEDFilename.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCWEDFilename.Location = New System.Drawing.Point(96, 18)
        Me.txtCWEDFilename.MaxLength = 0
        Me.txtCWEDFilename.Name = "txtCWEDFilename"
        Me.txtCWEDFilename.ReadOnly = True
        Me.txtCWEDFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCWEDFilename.Size = New System.Drawing.Size(361, 13)
        Me.txtCWEDFilename.TabIndex = 37
        '
        'txtBoundaryInfl
        '
        Me.txtBoundaryInfl.AcceptsReturn = True
        Me.txtBoundaryInfl.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.txtBoundaryInfl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBoundaryInfl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBoundaryInfl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBoundaryInfl.Location = New System.Drawing.Point(352, 44)
        Me.txtBoundaryInfl.MaxLength = 0
        Me.txtBoundaryInfl.Name = "txtBoundaryInfl"
        Me.txtBoundaryInfl.ReadOnly = True
        Me.txtBoundaryInfl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBoundaryInfl.Size = New System.Drawing.Size(73, 13)
        Me.txtBoundaryInfl.TabIndex = 36
        Me.txtBoundaryInfl.Text = "1"
        '
        'txtBufferDistance
        '
        Me.txtBufferDistance.AcceptsReturn = True
        Me.txtBufferDistance.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.txtBufferDistance.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBufferDistance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBufferDistance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBufferDistance.Location = New System.Drawing.Point(96, 44)
        Me.txtBufferDistance.MaxLength = 0
        Me.txtBufferDistance.Name = "txtBufferDistance"
        Me.txtBufferDistance.ReadOnly = True
        Me.txtBufferDistance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBufferDistance.Size = New System.Drawing.Size(73, 13)
        Me.txtBufferDistance.TabIndex = 35
        '
        'cmdParams
        '
        Me.cmdParams.BackColor = System.Drawing.SystemColors.Control
        Me.cmdParams.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdParams.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdParams.Location = New System.Drawing.Point(232, 68)
        Me.cmdParams.Name = "cmdParams"
        Me.cmdParams.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdParams.Size = New System.Drawing.Size(137, 22)
        Me.cmdParams.TabIndex = 34
        Me.cmdParams.Text = "Set Analysis Parameters"
        Me.cmdParams.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(232, 44)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(114, 18)
        Me.Label10.TabIndex = 42
        Me.Label10.Text = "Boundary Influence:"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(9, 46)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(97, 16)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "Buffer Distance:"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(9, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(97, 16)
        Me.Label8.TabIndex = 40
        Me.Label8.Text = "CWED file name:"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(9, 71)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(97, 16)
        Me.Label7.TabIndex = 39
        Me.Label7.Text = "MPI Threshold:"
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.lblStatus2)
        Me.Frame5.Controls.Add(Me.lblStatus1)
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(12, 436)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(290, 73)
        Me.Frame5.TabIndex = 41
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Process Status"
        '
        'lblStatus2
        '
        Me.lblStatus2.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus2.Location = New System.Drawing.Point(16, 41)
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus2.Size = New System.Drawing.Size(271, 24)
        Me.lblStatus2.TabIndex = 24
        '
        'lblStatus1
        '
        Me.lblStatus1.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus1.Location = New System.Drawing.Point(16, 24)
        Me.lblStatus1.Name = "lblStatus1"
        Me.lblStatus1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus1.Size = New System.Drawing.Size(271, 17)
        Me.lblStatus1.TabIndex = 23
        Me.lblStatus1.Text = "Waiting"
        '
        'chkVerbose
        '
        Me.chkVerbose.BackColor = System.Drawing.SystemColors.Control
        Me.chkVerbose.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkVerbose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkVerbose.Location = New System.Drawing.Point(316, 445)
        Me.chkVerbose.Name = "chkVerbose"
        Me.chkVerbose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkVerbose.Size = New System.Drawing.Size(153, 25)
        Me.chkVerbose.TabIndex = 40
        Me.chkVerbose.Text = "Verbose Error Tracking"
        Me.chkVerbose.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(396, 476)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(81, 33)
        Me.cmdOk.TabIndex = 39
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(308, 476)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 33)
        Me.cmdCancel.TabIndex = 38
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.fraAppendOverwrite)
        Me.Frame4.Controls.Add(Me.txtTableName)
        Me.Frame4.Controls.Add(Me.Label6)
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(12, 252)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(465, 73)
        Me.Frame4.TabIndex = 37
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Output"
        '
        'fraAppendOverwrite
        '
        Me.fraAppendOverwrite.BackColor = System.Drawing.SystemColors.Control
        Me.fraAppendOverwrite.Controls.Add(Me.optAppend)
        Me.fraAppendOverwrite.Controls.Add(Me.optOverwrite)
        Me.fraAppendOverwrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraAppendOverwrite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAppendOverwrite.Location = New System.Drawing.Point(384, 32)
        Me.fraAppendOverwrite.Name = "fraAppendOverwrite"
        Me.fraAppendOverwrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAppendOverwrite.Size = New System.Drawing.Size(65, 33)
        Me.fraAppendOverwrite.TabIndex = 19
        '
        'optAppend
        '
        Me.optAppend.BackColor = System.Drawing.SystemColors.Control
        Me.optAppend.Checked = True
        Me.optAppend.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAppend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAppend.Location = New System.Drawing.Point(0, 0)
        Me.optAppend.Name = "optAppend"
        Me.optAppend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAppend.Size = New System.Drawing.Size(81, 17)
        Me.optAppend.TabIndex = 21
        Me.optAppend.TabStop = True
        Me.optAppend.Text = "Append"
        Me.optAppend.UseVisualStyleBackColor = False
        '
        'optOverwrite
        '
        Me.optOverwrite.BackColor = System.Drawing.SystemColors.Control
        Me.optOverwrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.optOverwrite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optOverwrite.Location = New System.Drawing.Point(0, 16)
        Me.optOverwrite.Name = "optOverwrite"
        Me.optOverwrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optOverwrite.Size = New System.Drawing.Size(73, 17)
        Me.optOverwrite.TabIndex = 20
        Me.optOverwrite.TabStop = True
        Me.optOverwrite.Text = "Overwrite"
        Me.optOverwrite.UseVisualStyleBackColor = False
        '
        'txtTableName
        '
        Me.txtTableName.AcceptsReturn = True
        Me.txtTableName.BackColor = System.Drawing.SystemColors.Window
        Me.txtTableName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTableName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTableName.Location = New System.Drawing.Point(16, 40)
        Me.txtTableName.MaxLength = 0
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTableName.Size = New System.Drawing.Size(361, 20)
        Me.txtTableName.TabIndex = 18
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(16, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(97, 17)
        Me.Label6.TabIndex = 43
        Me.Label6.Text = "Table Name"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Frame6)
        Me.Frame3.Controls.Add(Me.Frame7)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(12, 156)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(465, 89)
        Me.Frame3.TabIndex = 36
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Options"
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Controls.Add(Me.chkLandscape)
        Me.Frame6.Controls.Add(Me.chkClass)
        Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame6.Location = New System.Drawing.Point(16, 12)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(201, 65)
        Me.Frame6.TabIndex = 30
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "Analysis level"
        '
        'chkLandscape
        '
        Me.chkLandscape.BackColor = System.Drawing.SystemColors.Control
        Me.chkLandscape.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLandscape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLandscape.Location = New System.Drawing.Point(24, 28)
        Me.chkLandscape.Name = "chkLandscape"
        Me.chkLandscape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLandscape.Size = New System.Drawing.Size(81, 17)
        Me.chkLandscape.TabIndex = 32
        Me.chkLandscape.Text = "Landscape"
        Me.chkLandscape.UseVisualStyleBackColor = False
        '
        'chkClass
        '
        Me.chkClass.BackColor = System.Drawing.SystemColors.Control
        Me.chkClass.Checked = True
        Me.chkClass.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkClass.Enabled = False
        Me.chkClass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkClass.Location = New System.Drawing.Point(128, 28)
        Me.chkClass.Name = "chkClass"
        Me.chkClass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkClass.Size = New System.Drawing.Size(57, 17)
        Me.chkClass.TabIndex = 31
        Me.chkClass.Text = "Class"
        Me.chkClass.UseVisualStyleBackColor = False
        '
        'Frame7
        '
        Me.Frame7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame7.Controls.Add(Me.chkMPI)
        Me.Frame7.Controls.Add(Me.chkMNN)
        Me.Frame7.Controls.Add(Me.chkIJI)
        Me.Frame7.Controls.Add(Me.chkCWED)
        Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame7.Location = New System.Drawing.Point(232, 12)
        Me.Frame7.Name = "Frame7"
        Me.Frame7.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame7.Size = New System.Drawing.Size(217, 65)
        Me.Frame7.TabIndex = 25
        Me.Frame7.TabStop = False
        Me.Frame7.Text = "Analysis options"
        '
        'chkMPI
        '
        Me.chkMPI.BackColor = System.Drawing.SystemColors.Control
        Me.chkMPI.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMPI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMPI.Location = New System.Drawing.Point(40, 16)
        Me.chkMPI.Name = "chkMPI"
        Me.chkMPI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMPI.Size = New System.Drawing.Size(65, 17)
        Me.chkMPI.TabIndex = 29
        Me.chkMPI.Text = "MPI"
        Me.chkMPI.UseVisualStyleBackColor = False
        '
        'chkMNN
        '
        Me.chkMNN.BackColor = System.Drawing.SystemColors.Control
        Me.chkMNN.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMNN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMNN.Location = New System.Drawing.Point(120, 40)
        Me.chkMNN.Name = "chkMNN"
        Me.chkMNN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMNN.Size = New System.Drawing.Size(65, 17)
        Me.chkMNN.TabIndex = 28
        Me.chkMNN.Text = "MNN"
        Me.chkMNN.UseVisualStyleBackColor = False
        '
        'chkIJI
        '
        Me.chkIJI.BackColor = System.Drawing.SystemColors.Control
        Me.chkIJI.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIJI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIJI.Location = New System.Drawing.Point(40, 40)
        Me.chkIJI.Name = "chkIJI"
        Me.chkIJI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIJI.Size = New System.Drawing.Size(65, 17)
        Me.chkIJI.TabIndex = 27
        Me.chkIJI.Text = "IJI"
        Me.chkIJI.UseVisualStyleBackColor = False
        '
        'chkCWED
        '
        Me.chkCWED.BackColor = System.Drawing.SystemColors.Control
        Me.chkCWED.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCWED.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCWED.Location = New System.Drawing.Point(120, 16)
        Me.chkCWED.Name = "chkCWED"
        Me.chkCWED.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCWED.Size = New System.Drawing.Size(65, 17)
        Me.chkCWED.TabIndex = 26
        Me.chkCWED.Text = "CWED"
        Me.chkCWED.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cboResponseLayer)
        Me.Frame2.Controls.Add(Me.chkCaptureResponseLayer)
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(12, 100)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(465, 49)
        Me.Frame2.TabIndex = 35
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Response layer"
        '
        'cboResponseLayer
        '
        Me.cboResponseLayer.BackColor = System.Drawing.SystemColors.Window
        Me.cboResponseLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboResponseLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResponseLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboResponseLayer.Location = New System.Drawing.Point(312, 16)
        Me.cboResponseLayer.Name = "cboResponseLayer"
        Me.cboResponseLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboResponseLayer.Size = New System.Drawing.Size(145, 21)
        Me.cboResponseLayer.TabIndex = 16
        '
        'chkCaptureResponseLayer
        '
        Me.chkCaptureResponseLayer.BackColor = System.Drawing.SystemColors.Control
        Me.chkCaptureResponseLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCaptureResponseLayer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCaptureResponseLayer.Location = New System.Drawing.Point(16, 18)
        Me.chkCaptureResponseLayer.Name = "chkCaptureResponseLayer"
        Me.chkCaptureResponseLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCaptureResponseLayer.Size = New System.Drawing.Size(145, 17)
        Me.chkCaptureResponseLayer.TabIndex = 15
        Me.chkCaptureResponseLayer.Text = "Capture Response Layer"
        Me.chkCaptureResponseLayer.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(232, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Response Layer"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cboRegion)
        Me.Frame1.Controls.Add(Me.cboRegionLayer)
        Me.Frame1.Controls.Add(Me.cboClass)
        Me.Frame1.Controls.Add(Me.cboClassLayer)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(465, 81)
        Me.Frame1.TabIndex = 34
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Landscape layers"
        '
        'cboRegion
        '
        Me.cboRegion.BackColor = System.Drawing.SystemColors.Window
        Me.cboRegion.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboRegion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRegion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboRegion.Location = New System.Drawing.Point(312, 48)
        Me.cboRegion.Name = "cboRegion"
        Me.cboRegion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboRegion.Size = New System.Drawing.Size(145, 21)
        Me.cboRegion.TabIndex = 10
        '
        'cboRegionLayer
        '
        Me.cboRegionLayer.BackColor = System.Drawing.SystemColors.Window
        Me.cboRegionLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboRegionLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRegionLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboRegionLayer.Location = New System.Drawing.Point(312, 24)
        Me.cboRegionLayer.Name = "cboRegionLayer"
        Me.cboRegionLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboRegionLayer.Size = New System.Drawing.Size(145, 21)
        Me.cboRegionLayer.TabIndex = 9
        '
        'cboClass
        '
        Me.cboClass.BackColor = System.Drawing.SystemColors.Window
        Me.cboClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClass.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboClass.Location = New System.Drawing.Point(72, 48)
        Me.cboClass.Name = "cboClass"
        Me.cboClass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboClass.Size = New System.Drawing.Size(145, 21)
        Me.cboClass.TabIndex = 8
        '
        'cboClassLayer
        '
        Me.cboClassLayer.BackColor = System.Drawing.SystemColors.Window
        Me.cboClassLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboClassLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClassLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboClassLayer.Location = New System.Drawing.Point(72, 24)
        Me.cboClassLayer.Name = "cboClassLayer"
        Me.cboClassLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboClassLayer.Size = New System.Drawing.Size(145, 21)
        Me.cboClassLayer.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(232, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Region"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(232, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Regions Layer"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Class"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Class Layer"
        '
        'RegionalStatisticsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(490, 519)
        Me.Controls.Add(Me.frmAnalysis)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.chkVerbose)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegionalStatisticsForm"
        Me.Text = "Regional Statistics"
        Me.frmAnalysis.ResumeLayout(False)
        Me.frmAnalysis.PerformLayout()
        Me.Frame5.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.fraAppendOverwrite.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame6.ResumeLayout(False)
        Me.Frame7.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents frmAnalysis As System.Windows.Forms.GroupBox
    Public WithEvents txtMPI As System.Windows.Forms.TextBox
    Public WithEvents txtCWEDFilename As System.Windows.Forms.TextBox
    Public WithEvents txtBoundaryInfl As System.Windows.Forms.TextBox
    Public WithEvents txtBufferDistance As System.Windows.Forms.TextBox
    Public WithEvents cmdParams As System.Windows.Forms.Button
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents lblStatus2 As System.Windows.Forms.Label
    Public WithEvents lblStatus1 As System.Windows.Forms.Label
    Public WithEvents chkVerbose As System.Windows.Forms.CheckBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents fraAppendOverwrite As System.Windows.Forms.Panel
    Public WithEvents optAppend As System.Windows.Forms.RadioButton
    Public WithEvents optOverwrite As System.Windows.Forms.RadioButton
    Public WithEvents txtTableName As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents chkLandscape As System.Windows.Forms.CheckBox
    Public WithEvents chkClass As System.Windows.Forms.CheckBox
    Public WithEvents Frame7 As System.Windows.Forms.GroupBox
    Public WithEvents chkMPI As System.Windows.Forms.CheckBox
    Public WithEvents chkMNN As System.Windows.Forms.CheckBox
    Public WithEvents chkIJI As System.Windows.Forms.CheckBox
    Public WithEvents chkCWED As System.Windows.Forms.CheckBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents cboResponseLayer As System.Windows.Forms.ComboBox
    Public WithEvents chkCaptureResponseLayer As System.Windows.Forms.CheckBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cboRegion As System.Windows.Forms.ComboBox
    Public WithEvents cboRegionLayer As System.Windows.Forms.ComboBox
    Public WithEvents cboClass As System.Windows.Forms.ComboBox
    Public WithEvents cboClassLayer As System.Windows.Forms.ComboBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class
