<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchForm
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
	Public WithEvents cmdRun As System.Windows.Forms.Button
	Public WithEvents cmdClearFile As System.Windows.Forms.Button
	Public WithEvents txtBatchFileName As System.Windows.Forms.TextBox
	Public WithEvents cmdView As System.Windows.Forms.Button
	Public WithEvents fileLocationLabel As System.Windows.Forms.Label
    Friend WithEvents loadBatchFileButton As System.Windows.Forms.Button
    Friend WithEvents createBatchFileButton As System.Windows.Forms.Button
    Friend WithEvents SetCurrentAsDefaultButton As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdRun = New System.Windows.Forms.Button()
        Me.cmdClearFile = New System.Windows.Forms.Button()
        Me.txtBatchFileName = New System.Windows.Forms.TextBox()
        Me.cmdView = New System.Windows.Forms.Button()
        Me.fileLocationLabel = New System.Windows.Forms.Label()
        Me.loadBatchFileButton = New System.Windows.Forms.Button()
        Me.createBatchFileButton = New System.Windows.Forms.Button()
        Me.SetCurrentAsDefaultButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdRun
        '
        Me.cmdRun.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRun.Location = New System.Drawing.Point(204, 64)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRun.Size = New System.Drawing.Size(129, 33)
        Me.cmdRun.TabIndex = 9
        Me.cmdRun.Text = "Run Batch File"
        Me.cmdRun.UseVisualStyleBackColor = False
        '
        'cmdClearFile
        '
        Me.cmdClearFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClearFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearFile.Location = New System.Drawing.Point(358, 103)
        Me.cmdClearFile.Name = "cmdClearFile"
        Me.cmdClearFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClearFile.Size = New System.Drawing.Size(129, 33)
        Me.cmdClearFile.TabIndex = 8
        Me.cmdClearFile.Text = "Delete batch Contents"
        Me.cmdClearFile.UseVisualStyleBackColor = False
        '
        'txtBatchFileName
        '
        Me.txtBatchFileName.AcceptsReturn = True
        Me.txtBatchFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtBatchFileName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBatchFileName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBatchFileName.Location = New System.Drawing.Point(50, 29)
        Me.txtBatchFileName.MaxLength = 0
        Me.txtBatchFileName.Name = "txtBatchFileName"
        Me.txtBatchFileName.ReadOnly = True
        Me.txtBatchFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBatchFileName.Size = New System.Drawing.Size(437, 20)
        Me.txtBatchFileName.TabIndex = 7
        Me.txtBatchFileName.Text = "txtOutputTableName"
        '
        'cmdView
        '
        Me.cmdView.BackColor = System.Drawing.SystemColors.Control
        Me.cmdView.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdView.Location = New System.Drawing.Point(358, 64)
        Me.cmdView.Name = "cmdView"
        Me.cmdView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdView.Size = New System.Drawing.Size(129, 33)
        Me.cmdView.TabIndex = 10
        Me.cmdView.Text = "View file contents"
        Me.cmdView.UseVisualStyleBackColor = False
        '
        'fileLocationLabel
        '
        Me.fileLocationLabel.AutoSize = True
        Me.fileLocationLabel.BackColor = System.Drawing.SystemColors.Control
        Me.fileLocationLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.fileLocationLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fileLocationLabel.Location = New System.Drawing.Point(12, 9)
        Me.fileLocationLabel.Name = "fileLocationLabel"
        Me.fileLocationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fileLocationLabel.Size = New System.Drawing.Size(138, 13)
        Me.fileLocationLabel.TabIndex = 6
        Me.fileLocationLabel.Text = "Default Batch File Location:"
        '
        'loadBatchFileButton
        '
        Me.loadBatchFileButton.Location = New System.Drawing.Point(50, 64)
        Me.loadBatchFileButton.Name = "loadBatchFileButton"
        Me.loadBatchFileButton.Size = New System.Drawing.Size(129, 33)
        Me.loadBatchFileButton.TabIndex = 12
        Me.loadBatchFileButton.Text = "Load Batch File"
        Me.loadBatchFileButton.UseVisualStyleBackColor = True
        '
        'createBatchFileButton
        '
        Me.createBatchFileButton.Location = New System.Drawing.Point(50, 103)
        Me.createBatchFileButton.Name = "createBatchFileButton"
        Me.createBatchFileButton.Size = New System.Drawing.Size(129, 33)
        Me.createBatchFileButton.TabIndex = 13
        Me.createBatchFileButton.Text = "Create Batch File"
        Me.createBatchFileButton.UseVisualStyleBackColor = True
        '
        'SetCurrentAsDefaultButton
        '
        Me.SetCurrentAsDefaultButton.Location = New System.Drawing.Point(50, 142)
        Me.SetCurrentAsDefaultButton.Name = "SetCurrentAsDefaultButton"
        Me.SetCurrentAsDefaultButton.Size = New System.Drawing.Size(129, 33)
        Me.SetCurrentAsDefaultButton.TabIndex = 14
        Me.SetCurrentAsDefaultButton.Text = "Set as Default"
        Me.SetCurrentAsDefaultButton.UseVisualStyleBackColor = True
        '
        'BatchForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(525, 191)
        Me.Controls.Add(Me.SetCurrentAsDefaultButton)
        Me.Controls.Add(Me.createBatchFileButton)
        Me.Controls.Add(Me.loadBatchFileButton)
        Me.Controls.Add(Me.cmdRun)
        Me.Controls.Add(Me.cmdClearFile)
        Me.Controls.Add(Me.txtBatchFileName)
        Me.Controls.Add(Me.cmdView)
        Me.Controls.Add(Me.fileLocationLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BatchForm"
        Me.Text = "Patch Analyst - Batch Processing"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
