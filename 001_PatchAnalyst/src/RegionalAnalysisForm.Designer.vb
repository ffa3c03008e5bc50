<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegionalAnalysisForm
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
        Me.lstLayers = New System.Windows.Forms.ListBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cboClass = New System.Windows.Forms.ComboBox
        Me.cboRegion = New System.Windows.Forms.ComboBox
        Me.txtTableName = New System.Windows.Forms.TextBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.optClass = New System.Windows.Forms.RadioButton
        Me.optLandscape = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblClass = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstLayers
        '
        Me.lstLayers.BackColor = System.Drawing.SystemColors.Window
        Me.lstLayers.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLayers.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLayers.Location = New System.Drawing.Point(12, 30)
        Me.lstLayers.Name = "lstLayers"
        Me.lstLayers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLayers.Size = New System.Drawing.Size(287, 121)
        Me.lstLayers.TabIndex = 20
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(404, 305)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
        Me.cmdCancel.TabIndex = 26
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(404, 273)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 25)
        Me.cmdOK.TabIndex = 25
        Me.cmdOK.Text = "Run"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cboClass
        '
        Me.cboClass.BackColor = System.Drawing.SystemColors.Window
        Me.cboClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClass.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboClass.Location = New System.Drawing.Point(132, 169)
        Me.cboClass.Name = "cboClass"
        Me.cboClass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboClass.Size = New System.Drawing.Size(353, 21)
        Me.cboClass.Sorted = True
        Me.cboClass.TabIndex = 22
        '
        'cboRegion
        '
        Me.cboRegion.BackColor = System.Drawing.SystemColors.Window
        Me.cboRegion.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboRegion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRegion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboRegion.Location = New System.Drawing.Point(132, 201)
        Me.cboRegion.Name = "cboRegion"
        Me.cboRegion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboRegion.Size = New System.Drawing.Size(353, 21)
        Me.cboRegion.Sorted = True
        Me.cboRegion.TabIndex = 23
        '
        'txtTableName
        '
        Me.txtTableName.AcceptsReturn = True
        Me.txtTableName.BackColor = System.Drawing.SystemColors.Window
        Me.txtTableName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTableName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTableName.Location = New System.Drawing.Point(132, 233)
        Me.txtTableName.MaxLength = 0
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTableName.Size = New System.Drawing.Size(353, 20)
        Me.txtTableName.TabIndex = 24
        Me.txtTableName.Text = "Text1"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.lblStatus)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(12, 267)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(369, 63)
        Me.Frame2.TabIndex = 19
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Processing Status"
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus.Location = New System.Drawing.Point(16, 22)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus.Size = New System.Drawing.Size(349, 29)
        Me.lblStatus.TabIndex = 5
        Me.lblStatus.Text = "Idle"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.optClass)
        Me.Frame1.Controls.Add(Me.optLandscape)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(308, 25)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(177, 57)
        Me.Frame1.TabIndex = 21
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Analysis Level"
        '
        'optClass
        '
        Me.optClass.BackColor = System.Drawing.SystemColors.Control
        Me.optClass.Checked = True
        Me.optClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.optClass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optClass.Location = New System.Drawing.Point(112, 24)
        Me.optClass.Name = "optClass"
        Me.optClass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optClass.Size = New System.Drawing.Size(57, 17)
        Me.optClass.TabIndex = 7
        Me.optClass.TabStop = True
        Me.optClass.Text = "Class"
        Me.optClass.UseVisualStyleBackColor = False
        '
        'optLandscape
        '
        Me.optLandscape.BackColor = System.Drawing.SystemColors.Control
        Me.optLandscape.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLandscape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLandscape.Location = New System.Drawing.Point(16, 24)
        Me.optLandscape.Name = "optLandscape"
        Me.optLandscape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLandscape.Size = New System.Drawing.Size(81, 17)
        Me.optLandscape.TabIndex = 6
        Me.optLandscape.TabStop = True
        Me.optLandscape.Text = "Landscape"
        Me.optLandscape.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(12, 234)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(105, 17)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Output Table Name"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 203)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(65, 17)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Region"
        '
        'lblClass
        '
        Me.lblClass.BackColor = System.Drawing.SystemColors.Control
        Me.lblClass.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClass.Location = New System.Drawing.Point(12, 171)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClass.Size = New System.Drawing.Size(65, 17)
        Me.lblClass.TabIndex = 16
        Me.lblClass.Text = "Class"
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
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Layers"
        '
        'RegionalAnalysisForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(498, 343)
        Me.Controls.Add(Me.lstLayers)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cboClass)
        Me.Controls.Add(Me.cboRegion)
        Me.Controls.Add(Me.txtTableName)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblClass)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "RegionalAnalysisForm"
        Me.Text = "Spatial Analysis by Regions"
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents lstLayers As System.Windows.Forms.ListBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cboClass As System.Windows.Forms.ComboBox
    Public WithEvents cboRegion As System.Windows.Forms.ComboBox
    Public WithEvents txtTableName As System.Windows.Forms.TextBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents optClass As System.Windows.Forms.RadioButton
    Public WithEvents optLandscape As System.Windows.Forms.RadioButton
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblClass As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class
