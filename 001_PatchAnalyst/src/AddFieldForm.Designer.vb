<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddFieldForm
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
	Public WithEvents txtDecimalPlaces As System.Windows.Forms.TextBox
	Public WithEvents txtWidth As System.Windows.Forms.TextBox
	Public WithEvents cboFieldType As System.Windows.Forms.ComboBox
	Public WithEvents txtFieldName As System.Windows.Forms.TextBox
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
		Me.txtDecimalPlaces = New System.Windows.Forms.TextBox
		Me.txtWidth = New System.Windows.Forms.TextBox
		Me.cboFieldType = New System.Windows.Forms.ComboBox
		Me.txtFieldName = New System.Windows.Forms.TextBox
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
		Me.cmdCancel.Location = New System.Drawing.Point(252, 41)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(65, 25)
		Me.cmdCancel.TabIndex = 19
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(252, 9)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(65, 25)
		Me.cmdOK.TabIndex = 18
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'txtDecimalPlaces
		'
		Me.txtDecimalPlaces.AcceptsReturn = True
		Me.txtDecimalPlaces.BackColor = System.Drawing.SystemColors.Window
		Me.txtDecimalPlaces.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDecimalPlaces.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDecimalPlaces.Location = New System.Drawing.Point(100, 105)
		Me.txtDecimalPlaces.MaxLength = 0
		Me.txtDecimalPlaces.Name = "txtDecimalPlaces"
		Me.txtDecimalPlaces.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDecimalPlaces.Size = New System.Drawing.Size(81, 20)
		Me.txtDecimalPlaces.TabIndex = 17
		Me.txtDecimalPlaces.Text = "Text1"
		'
		'txtWidth
		'
		Me.txtWidth.AcceptsReturn = True
		Me.txtWidth.BackColor = System.Drawing.SystemColors.Window
		Me.txtWidth.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtWidth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtWidth.Location = New System.Drawing.Point(100, 73)
		Me.txtWidth.MaxLength = 0
		Me.txtWidth.Name = "txtWidth"
		Me.txtWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtWidth.Size = New System.Drawing.Size(81, 20)
		Me.txtWidth.TabIndex = 16
		Me.txtWidth.Text = "Text1"
		'
		'cboFieldType
		'
		Me.cboFieldType.BackColor = System.Drawing.SystemColors.Window
		Me.cboFieldType.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboFieldType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboFieldType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboFieldType.Location = New System.Drawing.Point(100, 41)
		Me.cboFieldType.Name = "cboFieldType"
		Me.cboFieldType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboFieldType.Size = New System.Drawing.Size(129, 21)
		Me.cboFieldType.TabIndex = 15
		'
		'txtFieldName
		'
		Me.txtFieldName.AcceptsReturn = True
		Me.txtFieldName.BackColor = System.Drawing.SystemColors.Window
		Me.txtFieldName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFieldName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFieldName.Location = New System.Drawing.Point(100, 9)
		Me.txtFieldName.MaxLength = 0
		Me.txtFieldName.Name = "txtFieldName"
		Me.txtFieldName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFieldName.Size = New System.Drawing.Size(129, 20)
		Me.txtFieldName.TabIndex = 14
		Me.txtFieldName.Text = "Text1"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(12, 105)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(97, 20)
		Me.Label4.TabIndex = 13
		Me.Label4.Text = "Decimal Places:"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(12, 73)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(65, 17)
		Me.Label3.TabIndex = 12
		Me.Label3.Text = "Width:"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(12, 41)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(65, 17)
		Me.Label2.TabIndex = 11
		Me.Label2.Text = "Type:"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(12, 9)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(65, 17)
		Me.Label1.TabIndex = 10
		Me.Label1.Text = "Field Name:"
		'
		'AddFieldForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(326, 133)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.txtDecimalPlaces)
		Me.Controls.Add(Me.txtWidth)
		Me.Controls.Add(Me.cboFieldType)
		Me.Controls.Add(Me.txtFieldName)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.Name = "AddFieldForm"
		Me.Text = "New Field Definition"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
