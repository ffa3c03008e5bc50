<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateCoresForm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose() 'dispose of component object
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents chkAddLayer As System.Windows.Forms.CheckBox
    Public WithEvents progBar As System.Windows.Forms.ProgressBar
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdBatch As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtBufferSize As System.Windows.Forms.TextBox
    Public WithEvents txtFilenameOut As System.Windows.Forms.TextBox
    Public WithEvents chkDetach As System.Windows.Forms.CheckBox
    Public WithEvents cboIdField As System.Windows.Forms.ComboBox
    Public WithEvents lstLayers As System.Windows.Forms.ListBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkAddLayer = New System.Windows.Forms.CheckBox()
        Me.progBar = New System.Windows.Forms.ProgressBar()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdBatch = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtBufferSize = New System.Windows.Forms.TextBox()
        Me.txtFilenameOut = New System.Windows.Forms.TextBox()
        Me.chkDetach = New System.Windows.Forms.CheckBox()
        Me.cboIdField = New System.Windows.Forms.ComboBox()
        Me.lstLayers = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'chkAddLayer
        '
        Me.chkAddLayer.BackColor = System.Drawing.SystemColors.Control
        Me.chkAddLayer.Checked = True
        Me.chkAddLayer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAddLayer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAddLayer.Location = New System.Drawing.Point(164, 167)
        Me.chkAddLayer.Name = "chkAddLayer"
        Me.chkAddLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAddLayer.Size = New System.Drawing.Size(129, 25)
        Me.chkAddLayer.TabIndex = 27
        Me.chkAddLayer.Text = "Add layer to map"
        Me.chkAddLayer.UseVisualStyleBackColor = False
        '
        'progBar
        '
        Me.progBar.Location = New System.Drawing.Point(12, 279)
        Me.progBar.Name = "progBar"
        Me.progBar.Size = New System.Drawing.Size(281, 17)
        Me.progBar.TabIndex = 26
        Me.progBar.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(228, 303)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(65, 22)
        Me.cmdOK.TabIndex = 21
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdBatch
        '
        Me.cmdBatch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBatch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBatch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBatch.Location = New System.Drawing.Point(84, 303)
        Me.cmdBatch.Name = "cmdBatch"
        Me.cmdBatch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBatch.Size = New System.Drawing.Size(65, 22)
        Me.cmdBatch.TabIndex = 20
        Me.cmdBatch.Text = "Batch"
        Me.cmdBatch.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(156, 303)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(65, 22)
        Me.cmdCancel.TabIndex = 19
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'txtBufferSize
        '
        Me.txtBufferSize.AcceptsReturn = True
        Me.txtBufferSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtBufferSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBufferSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBufferSize.Location = New System.Drawing.Point(12, 247)
        Me.txtBufferSize.MaxLength = 0
        Me.txtBufferSize.Name = "txtBufferSize"
        Me.txtBufferSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBufferSize.Size = New System.Drawing.Size(137, 20)
        Me.txtBufferSize.TabIndex = 18
        Me.txtBufferSize.Text = "Text2"
        '
        'txtFilenameOut
        '
        Me.txtFilenameOut.AcceptsReturn = True
        Me.txtFilenameOut.BackColor = System.Drawing.SystemColors.Window
        Me.txtFilenameOut.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFilenameOut.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFilenameOut.Location = New System.Drawing.Point(12, 199)
        Me.txtFilenameOut.MaxLength = 0
        Me.txtFilenameOut.Name = "txtFilenameOut"
        Me.txtFilenameOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFilenameOut.Size = New System.Drawing.Size(281, 20)
        Me.txtFilenameOut.TabIndex = 17
        Me.txtFilenameOut.Text = "Text1"
        '
        'chkDetach
        '
        Me.chkDetach.BackColor = System.Drawing.SystemColors.Control
        Me.chkDetach.Checked = True
        Me.chkDetach.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDetach.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDetach.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDetach.Location = New System.Drawing.Point(164, 141)
        Me.chkDetach.Name = "chkDetach"
        Me.chkDetach.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDetach.Size = New System.Drawing.Size(129, 25)
        Me.chkDetach.TabIndex = 16
        Me.chkDetach.Text = "Detach multiple cores"
        Me.chkDetach.UseVisualStyleBackColor = False
        '
        'cboIdField
        '
        Me.cboIdField.BackColor = System.Drawing.SystemColors.Window
        Me.cboIdField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboIdField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIdField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboIdField.Location = New System.Drawing.Point(12, 143)
        Me.cboIdField.Name = "cboIdField"
        Me.cboIdField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboIdField.Size = New System.Drawing.Size(137, 21)
        Me.cboIdField.TabIndex = 15
        '
        'lstLayers
        '
        Me.lstLayers.BackColor = System.Drawing.SystemColors.Window
        Me.lstLayers.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLayers.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLayers.Location = New System.Drawing.Point(12, 23)
        Me.lstLayers.Name = "lstLayers"
        Me.lstLayers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLayers.Size = New System.Drawing.Size(281, 95)
        Me.lstLayers.TabIndex = 14
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(4, 231)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Buffer Size"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(4, 179)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(89, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Output File Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(4, 127)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "ID Field"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(4, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Layers"
        '
        'CreateCoresForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(306, 339)
        Me.Controls.Add(Me.chkAddLayer)
        Me.Controls.Add(Me.progBar)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdBatch)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtBufferSize)
        Me.Controls.Add(Me.txtFilenameOut)
        Me.Controls.Add(Me.chkDetach)
        Me.Controls.Add(Me.cboIdField)
        Me.Controls.Add(Me.lstLayers)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "CreateCoresForm"
        Me.Text = "Create Core Areas"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
