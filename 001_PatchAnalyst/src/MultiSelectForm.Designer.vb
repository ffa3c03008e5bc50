<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultiSelectForm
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
	Public WithEvents lstDataSet As System.Windows.Forms.ListBox
	Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
	Public WithEvents OKButton As System.Windows.Forms.Button
	Public WithEvents lblDescription As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.lstDataSet = New System.Windows.Forms.ListBox
		Me.CancelButton_Renamed = New System.Windows.Forms.Button
		Me.OKButton = New System.Windows.Forms.Button
		Me.lblDescription = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'lstDataSet
		'
		Me.lstDataSet.Location = New System.Drawing.Point(12, 57)
		Me.lstDataSet.Name = "lstDataSet"
		Me.lstDataSet.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstDataSet.Size = New System.Drawing.Size(209, 134)
		Me.lstDataSet.TabIndex = 7
		'
		'CancelButton_Renamed
		'
		Me.CancelButton_Renamed.Location = New System.Drawing.Point(249, 53)
		Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
		Me.CancelButton_Renamed.Size = New System.Drawing.Size(81, 25)
		Me.CancelButton_Renamed.TabIndex = 5
		Me.CancelButton_Renamed.Text = "Cancel"
		'
		'OKButton
		'
		Me.OKButton.Location = New System.Drawing.Point(249, 21)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.Size = New System.Drawing.Size(81, 25)
		Me.OKButton.TabIndex = 4
		Me.OKButton.Text = "OK"
		'
		'lblDescription
		'
		Me.lblDescription.Location = New System.Drawing.Point(12, 9)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.Size = New System.Drawing.Size(209, 41)
		Me.lblDescription.TabIndex = 6
		'
		'MultiSelectForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(342, 203)
		Me.Controls.Add(Me.lstDataSet)
		Me.Controls.Add(Me.CancelButton_Renamed)
		Me.Controls.Add(Me.OKButton)
		Me.Controls.Add(Me.lblDescription)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.Name = "MultiSelectForm"
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
