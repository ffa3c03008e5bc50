<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnalysisParametersForm
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents txtBufferDistance As System.Windows.Forms.TextBox
	Public WithEvents txtBoundaryInfl As System.Windows.Forms.TextBox
	Public WithEvents txtCWEDFilename As System.Windows.Forms.TextBox
	Public WithEvents txtMPI As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.txtBufferDistance = New System.Windows.Forms.TextBox
		Me.txtBoundaryInfl = New System.Windows.Forms.TextBox
		Me.txtCWEDFilename = New System.Windows.Forms.TextBox
		Me.txtMPI = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(188, 144)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
		Me.cmdCancel.TabIndex = 21
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(76, 144)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(81, 25)
		Me.cmdOK.TabIndex = 20
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'txtBufferDistance
		'
		Me.txtBufferDistance.AcceptsReturn = True
		Me.txtBufferDistance.BackColor = System.Drawing.SystemColors.Window
		Me.txtBufferDistance.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBufferDistance.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBufferDistance.Location = New System.Drawing.Point(116, 40)
		Me.txtBufferDistance.MaxLength = 0
		Me.txtBufferDistance.Name = "txtBufferDistance"
		Me.txtBufferDistance.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBufferDistance.Size = New System.Drawing.Size(129, 20)
		Me.txtBufferDistance.TabIndex = 14
		'
		'txtBoundaryInfl
		'
		Me.txtBoundaryInfl.AcceptsReturn = True
		Me.txtBoundaryInfl.BackColor = System.Drawing.SystemColors.Window
		Me.txtBoundaryInfl.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBoundaryInfl.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBoundaryInfl.Location = New System.Drawing.Point(116, 72)
		Me.txtBoundaryInfl.MaxLength = 0
		Me.txtBoundaryInfl.Name = "txtBoundaryInfl"
		Me.txtBoundaryInfl.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBoundaryInfl.Size = New System.Drawing.Size(129, 20)
		Me.txtBoundaryInfl.TabIndex = 13
		Me.txtBoundaryInfl.Text = "1"
		'
		'txtCWEDFilename
		'
		Me.txtCWEDFilename.AcceptsReturn = True
		Me.txtCWEDFilename.BackColor = System.Drawing.SystemColors.Window
		Me.txtCWEDFilename.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCWEDFilename.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCWEDFilename.Location = New System.Drawing.Point(116, 104)
		Me.txtCWEDFilename.MaxLength = 0
		Me.txtCWEDFilename.Name = "txtCWEDFilename"
		Me.txtCWEDFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCWEDFilename.Size = New System.Drawing.Size(217, 20)
		Me.txtCWEDFilename.TabIndex = 12
		'
		'txtMPI
		'
		Me.txtMPI.AcceptsReturn = True
		Me.txtMPI.BackColor = System.Drawing.SystemColors.Window
		Me.txtMPI.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMPI.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMPI.Location = New System.Drawing.Point(116, 8)
		Me.txtMPI.MaxLength = 0
		Me.txtMPI.Name = "txtMPI"
		Me.txtMPI.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMPI.Size = New System.Drawing.Size(129, 20)
		Me.txtMPI.TabIndex = 11
		Me.txtMPI.Text = "1000000"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(260, 73)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(49, 17)
		Me.Label5.TabIndex = 19
		Me.Label5.Text = "(0.0 - 1.0)"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(12, 9)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(97, 17)
		Me.Label4.TabIndex = 18
		Me.Label4.Text = "MPI Threshold"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(12, 105)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(98, 36)
		Me.Label3.TabIndex = 17
		Me.Label3.Text = "CWED file name"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(12, 41)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(97, 17)
		Me.Label2.TabIndex = 16
		Me.Label2.Text = "Buffer Distance"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(12, 73)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(110, 32)
		Me.Label1.TabIndex = 15
		Me.Label1.Text = "Boundary Influence"
		'
		'AnalysisParametersForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(342, 178)
		Me.ControlBox = False
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.txtBufferDistance)
		Me.Controls.Add(Me.txtBoundaryInfl)
		Me.Controls.Add(Me.txtCWEDFilename)
		Me.Controls.Add(Me.txtMPI)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.Name = "AnalysisParametersForm"
		Me.Text = "Set Fragstats Parameters"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
