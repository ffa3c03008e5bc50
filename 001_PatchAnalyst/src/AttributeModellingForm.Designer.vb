<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AttributeModellingForm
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
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cboCritterBox = New System.Windows.Forms.ComboBox()
        Me.fraAttribModel = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdAddNewField = New System.Windows.Forms.Button()
        Me.cmdRenameField = New System.Windows.Forms.Button()
        Me.cmdRemoveAll = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdRemoveEdit = New System.Windows.Forms.Button()
        Me.cboTargetField = New System.Windows.Forms.ComboBox()
        Me.txtAttributeValue = New System.Windows.Forms.TextBox()
        Me.txtQuery = New System.Windows.Forms.TextBox()
        Me.lstQueryList = New System.Windows.Forms.ListBox()
        Me.fraEditModel = New System.Windows.Forms.GroupBox()
        Me.cmdRun = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.cmdExport = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.fraAttribSet = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLayer = New System.Windows.Forms.TextBox()
        Me.cboViewFields = New System.Windows.Forms.ComboBox()
        Me.fraFeatureTheme = New System.Windows.Forms.GroupBox()
        Me.fraAttribModel.SuspendLayout()
        Me.fraEditModel.SuspendLayout()
        Me.fraAttribSet.SuspendLayout()
        Me.fraFeatureTheme.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdLoad
        '
        Me.cmdLoad.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLoad.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLoad.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLoad.Location = New System.Drawing.Point(184, 24)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLoad.Size = New System.Drawing.Size(97, 25)
        Me.cmdLoad.TabIndex = 7
        Me.cmdLoad.Text = "Load"
        Me.cmdLoad.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(296, 24)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(97, 25)
        Me.cmdSave.TabIndex = 8
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(408, 24)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(97, 25)
        Me.cmdDelete.TabIndex = 9
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = False
        '
        'cboCritterBox
        '
        Me.cboCritterBox.BackColor = System.Drawing.SystemColors.Window
        Me.cboCritterBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboCritterBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCritterBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboCritterBox.Location = New System.Drawing.Point(16, 24)
        Me.cboCritterBox.Name = "cboCritterBox"
        Me.cboCritterBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboCritterBox.Size = New System.Drawing.Size(137, 21)
        Me.cboCritterBox.Sorted = True
        Me.cboCritterBox.TabIndex = 21
        '
        'fraAttribModel
        '
        Me.fraAttribModel.BackColor = System.Drawing.SystemColors.Control
        Me.fraAttribModel.Controls.Add(Me.cboCritterBox)
        Me.fraAttribModel.Controls.Add(Me.cmdDelete)
        Me.fraAttribModel.Controls.Add(Me.cmdSave)
        Me.fraAttribModel.Controls.Add(Me.cmdLoad)
        Me.fraAttribModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAttribModel.Location = New System.Drawing.Point(12, 124)
        Me.fraAttribModel.Name = "fraAttribModel"
        Me.fraAttribModel.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAttribModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAttribModel.Size = New System.Drawing.Size(521, 65)
        Me.fraAttribModel.TabIndex = 14
        Me.fraAttribModel.TabStop = False
        Me.fraAttribModel.Text = "Attribute Model"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(184, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(65, 17)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "<===="
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(24, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(113, 17)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Attribute Value"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(224, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(113, 17)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Query"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(24, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(113, 17)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Target Field Name"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(24, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(113, 17)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Query List"
        '
        'cmdAddNewField
        '
        Me.cmdAddNewField.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddNewField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddNewField.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddNewField.Location = New System.Drawing.Point(272, 32)
        Me.cmdAddNewField.Name = "cmdAddNewField"
        Me.cmdAddNewField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddNewField.Size = New System.Drawing.Size(89, 25)
        Me.cmdAddNewField.TabIndex = 12
        Me.cmdAddNewField.Text = "Add New Field"
        Me.cmdAddNewField.UseVisualStyleBackColor = False
        '
        'cmdRenameField
        '
        Me.cmdRenameField.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRenameField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRenameField.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRenameField.Location = New System.Drawing.Point(368, 32)
        Me.cmdRenameField.Name = "cmdRenameField"
        Me.cmdRenameField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRenameField.Size = New System.Drawing.Size(89, 25)
        Me.cmdRenameField.TabIndex = 13
        Me.cmdRenameField.Text = "Rename Field"
        Me.cmdRenameField.UseVisualStyleBackColor = False
        '
        'cmdRemoveAll
        '
        Me.cmdRemoveAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRemoveAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemoveAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemoveAll.Location = New System.Drawing.Point(408, 136)
        Me.cmdRemoveAll.Name = "cmdRemoveAll"
        Me.cmdRemoveAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemoveAll.Size = New System.Drawing.Size(89, 25)
        Me.cmdRemoveAll.TabIndex = 14
        Me.cmdRemoveAll.Text = "Remove All"
        Me.cmdRemoveAll.UseVisualStyleBackColor = False
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(408, 80)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(89, 25)
        Me.cmdAdd.TabIndex = 15
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdRemoveEdit
        '
        Me.cmdRemoveEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRemoveEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemoveEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemoveEdit.Location = New System.Drawing.Point(408, 108)
        Me.cmdRemoveEdit.Name = "cmdRemoveEdit"
        Me.cmdRemoveEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemoveEdit.Size = New System.Drawing.Size(89, 25)
        Me.cmdRemoveEdit.TabIndex = 16
        Me.cmdRemoveEdit.Text = "Remove / Edit"
        Me.cmdRemoveEdit.UseVisualStyleBackColor = False
        '
        'cboTargetField
        '
        Me.cboTargetField.BackColor = System.Drawing.SystemColors.Window
        Me.cboTargetField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTargetField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTargetField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTargetField.Location = New System.Drawing.Point(40, 32)
        Me.cboTargetField.Name = "cboTargetField"
        Me.cboTargetField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTargetField.Size = New System.Drawing.Size(209, 21)
        Me.cboTargetField.TabIndex = 22
        '
        'txtAttributeValue
        '
        Me.txtAttributeValue.AcceptsReturn = True
        Me.txtAttributeValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtAttributeValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAttributeValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAttributeValue.Location = New System.Drawing.Point(40, 184)
        Me.txtAttributeValue.MaxLength = 0
        Me.txtAttributeValue.Name = "txtAttributeValue"
        Me.txtAttributeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAttributeValue.Size = New System.Drawing.Size(129, 20)
        Me.txtAttributeValue.TabIndex = 23
        Me.txtAttributeValue.Text = "txtAttributeValue"
        '
        'txtQuery
        '
        Me.txtQuery.AcceptsReturn = True
        Me.txtQuery.BackColor = System.Drawing.SystemColors.Window
        Me.txtQuery.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtQuery.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtQuery.Location = New System.Drawing.Point(224, 184)
        Me.txtQuery.MaxLength = 0
        Me.txtQuery.Name = "txtQuery"
        Me.txtQuery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtQuery.Size = New System.Drawing.Size(257, 20)
        Me.txtQuery.TabIndex = 24
        Me.txtQuery.Text = "txtQuery"
        '
        'lstQueryList
        '
        Me.lstQueryList.BackColor = System.Drawing.SystemColors.Window
        Me.lstQueryList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstQueryList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstQueryList.Location = New System.Drawing.Point(40, 80)
        Me.lstQueryList.Name = "lstQueryList"
        Me.lstQueryList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstQueryList.Size = New System.Drawing.Size(361, 69)
        Me.lstQueryList.TabIndex = 30
        '
        'fraEditModel
        '
        Me.fraEditModel.BackColor = System.Drawing.SystemColors.Control
        Me.fraEditModel.Controls.Add(Me.lstQueryList)
        Me.fraEditModel.Controls.Add(Me.txtQuery)
        Me.fraEditModel.Controls.Add(Me.txtAttributeValue)
        Me.fraEditModel.Controls.Add(Me.cboTargetField)
        Me.fraEditModel.Controls.Add(Me.cmdRemoveEdit)
        Me.fraEditModel.Controls.Add(Me.cmdAdd)
        Me.fraEditModel.Controls.Add(Me.cmdRemoveAll)
        Me.fraEditModel.Controls.Add(Me.cmdRenameField)
        Me.fraEditModel.Controls.Add(Me.cmdAddNewField)
        Me.fraEditModel.Controls.Add(Me.Label7)
        Me.fraEditModel.Controls.Add(Me.Label6)
        Me.fraEditModel.Controls.Add(Me.Label5)
        Me.fraEditModel.Controls.Add(Me.Label4)
        Me.fraEditModel.Controls.Add(Me.Label3)
        Me.fraEditModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraEditModel.Location = New System.Drawing.Point(12, 196)
        Me.fraEditModel.Name = "fraEditModel"
        Me.fraEditModel.Padding = New System.Windows.Forms.Padding(0)
        Me.fraEditModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraEditModel.Size = New System.Drawing.Size(521, 217)
        Me.fraEditModel.TabIndex = 15
        Me.fraEditModel.TabStop = False
        Me.fraEditModel.Text = "Edit Model"
        '
        'cmdRun
        '
        Me.cmdRun.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRun.Location = New System.Drawing.Point(324, 420)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRun.Size = New System.Drawing.Size(97, 25)
        Me.cmdRun.TabIndex = 16
        Me.cmdRun.Text = "Run"
        Me.cmdRun.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(436, 420)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(97, 25)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdImport
        '
        Me.cmdImport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdImport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdImport.Location = New System.Drawing.Point(24, 24)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdImport.Size = New System.Drawing.Size(97, 25)
        Me.cmdImport.TabIndex = 4
        Me.cmdImport.Text = "Import"
        Me.cmdImport.UseVisualStyleBackColor = False
        '
        'cmdExport
        '
        Me.cmdExport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExport.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExport.Location = New System.Drawing.Point(24, 56)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExport.Size = New System.Drawing.Size(97, 25)
        Me.cmdExport.TabIndex = 5
        Me.cmdExport.Text = "Export"
        Me.cmdExport.UseVisualStyleBackColor = False
        '
        'cmdClear
        '
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClear.Location = New System.Drawing.Point(136, 56)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClear.Size = New System.Drawing.Size(97, 25)
        Me.cmdClear.TabIndex = 6
        Me.cmdClear.Text = "Clear"
        Me.cmdClear.UseVisualStyleBackColor = False
        '
        'fraAttribSet
        '
        Me.fraAttribSet.BackColor = System.Drawing.SystemColors.Control
        Me.fraAttribSet.Controls.Add(Me.cmdClear)
        Me.fraAttribSet.Controls.Add(Me.cmdExport)
        Me.fraAttribSet.Controls.Add(Me.cmdImport)
        Me.fraAttribSet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAttribSet.Location = New System.Drawing.Point(12, 12)
        Me.fraAttribSet.Name = "fraAttribSet"
        Me.fraAttribSet.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAttribSet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAttribSet.Size = New System.Drawing.Size(257, 105)
        Me.fraAttribSet.TabIndex = 12
        Me.fraAttribSet.TabStop = False
        Me.fraAttribSet.Text = "Attribute Set"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(24, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Layer"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(24, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "View Field"
        '
        'txtLayer
        '
        Me.txtLayer.AcceptsReturn = True
        Me.txtLayer.BackColor = System.Drawing.SystemColors.Window
        Me.txtLayer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLayer.Location = New System.Drawing.Point(80, 32)
        Me.txtLayer.MaxLength = 0
        Me.txtLayer.Name = "txtLayer"
        Me.txtLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLayer.Size = New System.Drawing.Size(161, 20)
        Me.txtLayer.TabIndex = 17
        Me.txtLayer.Text = "txtLayer"
        '
        'cboViewFields
        '
        Me.cboViewFields.BackColor = System.Drawing.SystemColors.Window
        Me.cboViewFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboViewFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboViewFields.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboViewFields.Location = New System.Drawing.Point(80, 56)
        Me.cboViewFields.Name = "cboViewFields"
        Me.cboViewFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboViewFields.Size = New System.Drawing.Size(161, 21)
        Me.cboViewFields.TabIndex = 20
        '
        'fraFeatureTheme
        '
        Me.fraFeatureTheme.BackColor = System.Drawing.SystemColors.Control
        Me.fraFeatureTheme.Controls.Add(Me.cboViewFields)
        Me.fraFeatureTheme.Controls.Add(Me.txtLayer)
        Me.fraFeatureTheme.Controls.Add(Me.Label2)
        Me.fraFeatureTheme.Controls.Add(Me.Label1)
        Me.fraFeatureTheme.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFeatureTheme.Location = New System.Drawing.Point(276, 12)
        Me.fraFeatureTheme.Name = "fraFeatureTheme"
        Me.fraFeatureTheme.Padding = New System.Windows.Forms.Padding(0)
        Me.fraFeatureTheme.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFeatureTheme.Size = New System.Drawing.Size(257, 105)
        Me.fraFeatureTheme.TabIndex = 13
        Me.fraFeatureTheme.TabStop = False
        Me.fraFeatureTheme.Text = "Feature Theme"
        '
        'AttributeModellingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(546, 457)
        Me.Controls.Add(Me.fraFeatureTheme)
        Me.Controls.Add(Me.fraAttribSet)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdRun)
        Me.Controls.Add(Me.fraEditModel)
        Me.Controls.Add(Me.fraAttribModel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "AttributeModellingForm"
        Me.Text = "AttributeModellingForm"
        Me.fraAttribModel.ResumeLayout(False)
        Me.fraEditModel.ResumeLayout(False)
        Me.fraEditModel.PerformLayout()
        Me.fraAttribSet.ResumeLayout(False)
        Me.fraFeatureTheme.ResumeLayout(False)
        Me.fraFeatureTheme.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdLoad As System.Windows.Forms.Button
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cboCritterBox As System.Windows.Forms.ComboBox
    Public WithEvents fraAttribModel As System.Windows.Forms.GroupBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents cmdAddNewField As System.Windows.Forms.Button
    Public WithEvents cmdRenameField As System.Windows.Forms.Button
    Public WithEvents cmdRemoveAll As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents cmdRemoveEdit As System.Windows.Forms.Button
    Public WithEvents cboTargetField As System.Windows.Forms.ComboBox
    Public WithEvents txtAttributeValue As System.Windows.Forms.TextBox
    Public WithEvents txtQuery As System.Windows.Forms.TextBox
    Public WithEvents lstQueryList As System.Windows.Forms.ListBox
    Public WithEvents fraEditModel As System.Windows.Forms.GroupBox
    Public WithEvents cmdRun As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdImport As System.Windows.Forms.Button
    Public WithEvents cmdExport As System.Windows.Forms.Button
    Public WithEvents cmdClear As System.Windows.Forms.Button
    Public WithEvents fraAttribSet As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtLayer As System.Windows.Forms.TextBox
    Public WithEvents cboViewFields As System.Windows.Forms.ComboBox
    Public WithEvents fraFeatureTheme As System.Windows.Forms.GroupBox
End Class
