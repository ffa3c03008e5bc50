<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip

        <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(Disposing)
        End Sub
	Public WithEvents progBar As System.Windows.Forms.ProgressBar
	Public WithEvents lblProgress As System.Windows.Forms.Label
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.progBar = New System.Windows.Forms.ProgressBar
            Me.lblProgress = New System.Windows.Forms.Label
            Me.SuspendLayout()
            '
            'progBar
            '
            Me.progBar.Location = New System.Drawing.Point(8, 38)
            Me.progBar.Name = "progBar"
            Me.progBar.Size = New System.Drawing.Size(289, 25)
            Me.progBar.TabIndex = 0
            '
            'lblProgress
            '
            Me.lblProgress.BackColor = System.Drawing.SystemColors.Control
            Me.lblProgress.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblProgress.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblProgress.Location = New System.Drawing.Point(8, 11)
            Me.lblProgress.Name = "lblProgress"
            Me.lblProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblProgress.Size = New System.Drawing.Size(289, 26)
            Me.lblProgress.TabIndex = 1
            Me.lblProgress.Text = "Process Progess"
            Me.lblProgress.TextAlign = System.Drawing.ContentAlignment.TopCenter
            '
            'frmProgress
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackColor = System.Drawing.SystemColors.Control
            Me.ClientSize = New System.Drawing.Size(305, 72)
            Me.Controls.Add(Me.progBar)
            Me.Controls.Add(Me.lblProgress)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.Location = New System.Drawing.Point(3, 19)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "frmProgress"
            Me.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.ShowInTaskbar = False
            Me.Text = "Processing Progress"
            Me.ResumeLayout(False)

        End Sub
    End Class
