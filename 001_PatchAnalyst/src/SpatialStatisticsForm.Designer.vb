<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpatialStatisticsForm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents lstLayers As System.Windows.Forms.ListBox
    Public WithEvents cboClass As System.Windows.Forms.ComboBox
    Public WithEvents lblLayers As System.Windows.Forms.Label
    Public WithEvents lblClass As System.Windows.Forms.Label
    Public WithEvents fraLevel As System.Windows.Forms.GroupBox
    Public WithEvents optLandscape As System.Windows.Forms.RadioButton
    Public WithEvents optClass As System.Windows.Forms.RadioButton
    Public WithEvents fraStatistics As System.Windows.Forms.GroupBox
    Public WithEvents chkCA As System.Windows.Forms.CheckBox
    Public WithEvents chkTLA As System.Windows.Forms.CheckBox
    Public WithEvents chkNumP As System.Windows.Forms.CheckBox
    Public WithEvents chkMPS As System.Windows.Forms.CheckBox
    Public WithEvents chkMedPS As System.Windows.Forms.CheckBox
    Public WithEvents chkPSCoV As System.Windows.Forms.CheckBox
    Public WithEvents chkPSSD As System.Windows.Forms.CheckBox
    Public WithEvents chkTE As System.Windows.Forms.CheckBox
    Public WithEvents chkED As System.Windows.Forms.CheckBox
    Public WithEvents chkMPE As System.Windows.Forms.CheckBox
    Public WithEvents chkMSI As System.Windows.Forms.CheckBox
    Public WithEvents chkAWMSI As System.Windows.Forms.CheckBox
    Public WithEvents chkMPAR As System.Windows.Forms.CheckBox
    Public WithEvents chkMPFD As System.Windows.Forms.CheckBox
    Public WithEvents chkAWMPFD As System.Windows.Forms.CheckBox
    Public WithEvents chkSDI As System.Windows.Forms.CheckBox
    Public WithEvents chkSEI As System.Windows.Forms.CheckBox
    Public WithEvents chkTCA As System.Windows.Forms.CheckBox
    Public WithEvents chkCAD As System.Windows.Forms.CheckBox
    Public WithEvents chkTCAI As System.Windows.Forms.CheckBox
    Public WithEvents cmdSelectAll As System.Windows.Forms.Button
    Public WithEvents cmdSelectNone As System.Windows.Forms.Button
    Public WithEvents chkHectares As System.Windows.Forms.CheckBox
    Public WithEvents lblTableName As System.Windows.Forms.Label
    Public WithEvents txtTableName As System.Windows.Forms.TextBox
    Public WithEvents fraAppendOverwrite As System.Windows.Forms.GroupBox
    Public WithEvents optOverwrite As System.Windows.Forms.RadioButton
    Public WithEvents optAppend As System.Windows.Forms.RadioButton
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdBatch As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lstLayers = New System.Windows.Forms.ListBox()
        Me.cboClass = New System.Windows.Forms.ComboBox()
        Me.lblLayers = New System.Windows.Forms.Label()
        Me.lblClass = New System.Windows.Forms.Label()
        Me.fraLevel = New System.Windows.Forms.GroupBox()
        Me.optLandscape = New System.Windows.Forms.RadioButton()
        Me.optClass = New System.Windows.Forms.RadioButton()
        Me.fraStatistics = New System.Windows.Forms.GroupBox()
        Me.chkCA = New System.Windows.Forms.CheckBox()
        Me.chkTLA = New System.Windows.Forms.CheckBox()
        Me.chkNumP = New System.Windows.Forms.CheckBox()
        Me.chkMPS = New System.Windows.Forms.CheckBox()
        Me.chkMedPS = New System.Windows.Forms.CheckBox()
        Me.chkPSCoV = New System.Windows.Forms.CheckBox()
        Me.chkPSSD = New System.Windows.Forms.CheckBox()
        Me.chkTE = New System.Windows.Forms.CheckBox()
        Me.chkED = New System.Windows.Forms.CheckBox()
        Me.chkMPE = New System.Windows.Forms.CheckBox()
        Me.chkMSI = New System.Windows.Forms.CheckBox()
        Me.chkAWMSI = New System.Windows.Forms.CheckBox()
        Me.chkMPAR = New System.Windows.Forms.CheckBox()
        Me.chkMPFD = New System.Windows.Forms.CheckBox()
        Me.chkAWMPFD = New System.Windows.Forms.CheckBox()
        Me.chkSDI = New System.Windows.Forms.CheckBox()
        Me.chkSEI = New System.Windows.Forms.CheckBox()
        Me.chkTCA = New System.Windows.Forms.CheckBox()
        Me.chkCAD = New System.Windows.Forms.CheckBox()
        Me.chkTCAI = New System.Windows.Forms.CheckBox()
        Me.cmdSelectAll = New System.Windows.Forms.Button()
        Me.cmdSelectNone = New System.Windows.Forms.Button()
        Me.chkHectares = New System.Windows.Forms.CheckBox()
        Me.lblTableName = New System.Windows.Forms.Label()
        Me.txtTableName = New System.Windows.Forms.TextBox()
        Me.fraAppendOverwrite = New System.Windows.Forms.GroupBox()
        Me.optOverwrite = New System.Windows.Forms.RadioButton()
        Me.optAppend = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdBatch = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraLevel.SuspendLayout()
        Me.fraStatistics.SuspendLayout()
        Me.fraAppendOverwrite.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLayers
        '
        Me.lblLayers.Location = New System.Drawing.Point(12, 9)
        Me.lblLayers.Name = "lblLayers"
        Me.lblLayers.Size = New System.Drawing.Size(200, 17)
        Me.lblLayers.Text = "Layer"
        '
        'lstLayers
        '
        Me.lstLayers.Location = New System.Drawing.Point(12, 29)
        Me.lstLayers.Name = "lstLayers"
        Me.lstLayers.Size = New System.Drawing.Size(280, 82)
        Me.lstLayers.TabIndex = 0
        '
        'lblClass
        '
        Me.lblClass.Location = New System.Drawing.Point(310, 9)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.Size = New System.Drawing.Size(200, 17)
        Me.lblClass.Text = "Class field"
        '
        'cboClass
        '
        Me.cboClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClass.Location = New System.Drawing.Point(310, 29)
        Me.cboClass.Name = "cboClass"
        Me.cboClass.Size = New System.Drawing.Size(200, 21)
        Me.cboClass.TabIndex = 1
        '
        'fraLevel
        '
        Me.fraLevel.Controls.Add(Me.optLandscape)
        Me.fraLevel.Controls.Add(Me.optClass)
        Me.fraLevel.Location = New System.Drawing.Point(310, 58)
        Me.fraLevel.Name = "fraLevel"
        Me.fraLevel.Size = New System.Drawing.Size(200, 53)
        Me.fraLevel.TabIndex = 2
        Me.fraLevel.Text = "Level"
        '
        'optLandscape
        '
        Me.optLandscape.Location = New System.Drawing.Point(10, 22)
        Me.optLandscape.Name = "optLandscape"
        Me.optLandscape.Size = New System.Drawing.Size(90, 20)
        Me.optLandscape.Text = "Landscape"
        '
        'optClass
        '
        Me.optClass.Checked = True
        Me.optClass.Location = New System.Drawing.Point(110, 22)
        Me.optClass.Name = "optClass"
        Me.optClass.Size = New System.Drawing.Size(80, 20)
        Me.optClass.Text = "Class"
        '
        'fraStatistics
        '
        Me.fraStatistics.Controls.Add(Me.chkCA)
        Me.fraStatistics.Controls.Add(Me.chkTLA)
        Me.fraStatistics.Controls.Add(Me.chkNumP)
        Me.fraStatistics.Controls.Add(Me.chkMPS)
        Me.fraStatistics.Controls.Add(Me.chkMedPS)
        Me.fraStatistics.Controls.Add(Me.chkPSCoV)
        Me.fraStatistics.Controls.Add(Me.chkPSSD)
        Me.fraStatistics.Controls.Add(Me.chkTE)
        Me.fraStatistics.Controls.Add(Me.chkED)
        Me.fraStatistics.Controls.Add(Me.chkMPE)
        Me.fraStatistics.Controls.Add(Me.chkMSI)
        Me.fraStatistics.Controls.Add(Me.chkAWMSI)
        Me.fraStatistics.Controls.Add(Me.chkMPAR)
        Me.fraStatistics.Controls.Add(Me.chkMPFD)
        Me.fraStatistics.Controls.Add(Me.chkAWMPFD)
        Me.fraStatistics.Controls.Add(Me.chkSDI)
        Me.fraStatistics.Controls.Add(Me.chkSEI)
        Me.fraStatistics.Controls.Add(Me.chkTCA)
        Me.fraStatistics.Controls.Add(Me.chkCAD)
        Me.fraStatistics.Controls.Add(Me.chkTCAI)
        Me.fraStatistics.Location = New System.Drawing.Point(12, 120)
        Me.fraStatistics.Name = "fraStatistics"
        Me.fraStatistics.Size = New System.Drawing.Size(600, 245)
        Me.fraStatistics.TabIndex = 3
        Me.fraStatistics.Text = "Statistics"
        '
        'chkCA
        '
        Me.chkCA.Location = New System.Drawing.Point(12, 20)
        Me.chkCA.Name = "chkCA"
        Me.chkCA.Size = New System.Drawing.Size(285, 20)
        Me.chkCA.TabIndex = 0
        Me.chkCA.Tag = "CA"
        Me.chkCA.Text = "Class Area (CA)"
        '
        'chkTLA
        '
        Me.chkTLA.Location = New System.Drawing.Point(12, 42)
        Me.chkTLA.Name = "chkTLA"
        Me.chkTLA.Size = New System.Drawing.Size(285, 20)
        Me.chkTLA.TabIndex = 1
        Me.chkTLA.Tag = "TLA"
        Me.chkTLA.Text = "Total Landscape Area (TLA)"
        '
        'chkNumP
        '
        Me.chkNumP.Location = New System.Drawing.Point(12, 64)
        Me.chkNumP.Name = "chkNumP"
        Me.chkNumP.Size = New System.Drawing.Size(285, 20)
        Me.chkNumP.TabIndex = 2
        Me.chkNumP.Tag = "NumP"
        Me.chkNumP.Text = "Number of Patches (NumP)"
        '
        'chkMPS
        '
        Me.chkMPS.Location = New System.Drawing.Point(12, 86)
        Me.chkMPS.Name = "chkMPS"
        Me.chkMPS.Size = New System.Drawing.Size(285, 20)
        Me.chkMPS.TabIndex = 3
        Me.chkMPS.Tag = "MPS"
        Me.chkMPS.Text = "Mean Patch Size (MPS)"
        '
        'chkMedPS
        '
        Me.chkMedPS.Location = New System.Drawing.Point(12, 108)
        Me.chkMedPS.Name = "chkMedPS"
        Me.chkMedPS.Size = New System.Drawing.Size(285, 20)
        Me.chkMedPS.TabIndex = 4
        Me.chkMedPS.Tag = "MedPS"
        Me.chkMedPS.Text = "Median Patch Size (MedPS)"
        '
        'chkPSCoV
        '
        Me.chkPSCoV.Location = New System.Drawing.Point(12, 130)
        Me.chkPSCoV.Name = "chkPSCoV"
        Me.chkPSCoV.Size = New System.Drawing.Size(285, 20)
        Me.chkPSCoV.TabIndex = 5
        Me.chkPSCoV.Tag = "PSCoV"
        Me.chkPSCoV.Text = "Patch Size Coefficient of Variance (PSCoV)"
        '
        'chkPSSD
        '
        Me.chkPSSD.Location = New System.Drawing.Point(12, 152)
        Me.chkPSSD.Name = "chkPSSD"
        Me.chkPSSD.Size = New System.Drawing.Size(285, 20)
        Me.chkPSSD.TabIndex = 6
        Me.chkPSSD.Tag = "PSSD"
        Me.chkPSSD.Text = "Patch Size Standard Deviation (PSSD)"
        '
        'chkTE
        '
        Me.chkTE.Location = New System.Drawing.Point(12, 174)
        Me.chkTE.Name = "chkTE"
        Me.chkTE.Size = New System.Drawing.Size(285, 20)
        Me.chkTE.TabIndex = 7
        Me.chkTE.Tag = "TE"
        Me.chkTE.Text = "Total Edge (TE)"
        '
        'chkED
        '
        Me.chkED.Location = New System.Drawing.Point(12, 196)
        Me.chkED.Name = "chkED"
        Me.chkED.Size = New System.Drawing.Size(285, 20)
        Me.chkED.TabIndex = 8
        Me.chkED.Tag = "ED"
        Me.chkED.Text = "Edge Density (ED)"
        '
        'chkMPE
        '
        Me.chkMPE.Location = New System.Drawing.Point(12, 218)
        Me.chkMPE.Name = "chkMPE"
        Me.chkMPE.Size = New System.Drawing.Size(285, 20)
        Me.chkMPE.TabIndex = 9
        Me.chkMPE.Tag = "MPE"
        Me.chkMPE.Text = "Mean Patch Edge (MPE)"
        '
        'chkMSI
        '
        Me.chkMSI.Location = New System.Drawing.Point(300, 20)
        Me.chkMSI.Name = "chkMSI"
        Me.chkMSI.Size = New System.Drawing.Size(285, 20)
        Me.chkMSI.TabIndex = 10
        Me.chkMSI.Tag = "MSI"
        Me.chkMSI.Text = "Mean Shape Index (MSI)"
        '
        'chkAWMSI
        '
        Me.chkAWMSI.Location = New System.Drawing.Point(300, 42)
        Me.chkAWMSI.Name = "chkAWMSI"
        Me.chkAWMSI.Size = New System.Drawing.Size(285, 20)
        Me.chkAWMSI.TabIndex = 11
        Me.chkAWMSI.Tag = "AWMSI"
        Me.chkAWMSI.Text = "Area Weighted Mean Shape Index (AWMSI)"
        '
        'chkMPAR
        '
        Me.chkMPAR.Location = New System.Drawing.Point(300, 64)
        Me.chkMPAR.Name = "chkMPAR"
        Me.chkMPAR.Size = New System.Drawing.Size(285, 20)
        Me.chkMPAR.TabIndex = 12
        Me.chkMPAR.Tag = "MPAR"
        Me.chkMPAR.Text = "Mean Perimeter-Area Ratio (MPAR)"
        '
        'chkMPFD
        '
        Me.chkMPFD.Location = New System.Drawing.Point(300, 86)
        Me.chkMPFD.Name = "chkMPFD"
        Me.chkMPFD.Size = New System.Drawing.Size(285, 20)
        Me.chkMPFD.TabIndex = 13
        Me.chkMPFD.Tag = "MPFD"
        Me.chkMPFD.Text = "Mean Patch Fractal Dimension (MPFD)"
        '
        'chkAWMPFD
        '
        Me.chkAWMPFD.Location = New System.Drawing.Point(300, 108)
        Me.chkAWMPFD.Name = "chkAWMPFD"
        Me.chkAWMPFD.Size = New System.Drawing.Size(285, 20)
        Me.chkAWMPFD.TabIndex = 14
        Me.chkAWMPFD.Tag = "AWMPFD"
        Me.chkAWMPFD.Text = "Area Weighted Mean Patch Fractal Dimension (AWMPFD)"
        '
        'chkSDI
        '
        Me.chkSDI.Location = New System.Drawing.Point(300, 130)
        Me.chkSDI.Name = "chkSDI"
        Me.chkSDI.Size = New System.Drawing.Size(285, 20)
        Me.chkSDI.TabIndex = 15
        Me.chkSDI.Tag = "SDI"
        Me.chkSDI.Text = "Shannon's Diversity Index (SDI)"
        '
        'chkSEI
        '
        Me.chkSEI.Location = New System.Drawing.Point(300, 152)
        Me.chkSEI.Name = "chkSEI"
        Me.chkSEI.Size = New System.Drawing.Size(285, 20)
        Me.chkSEI.TabIndex = 16
        Me.chkSEI.Tag = "SEI"
        Me.chkSEI.Text = "Shannon's Evenness Index (SEI)"
        '
        'chkTCA
        '
        Me.chkTCA.Location = New System.Drawing.Point(300, 174)
        Me.chkTCA.Name = "chkTCA"
        Me.chkTCA.Size = New System.Drawing.Size(285, 20)
        Me.chkTCA.TabIndex = 17
        Me.chkTCA.Tag = "TCA"
        Me.chkTCA.Text = "Total Core Area (TCA)"
        '
        'chkCAD
        '
        Me.chkCAD.Location = New System.Drawing.Point(300, 196)
        Me.chkCAD.Name = "chkCAD"
        Me.chkCAD.Size = New System.Drawing.Size(285, 20)
        Me.chkCAD.TabIndex = 18
        Me.chkCAD.Tag = "CAD"
        Me.chkCAD.Text = "Core Area Density (CAD)"
        '
        'chkTCAI
        '
        Me.chkTCAI.Location = New System.Drawing.Point(300, 218)
        Me.chkTCAI.Name = "chkTCAI"
        Me.chkTCAI.Size = New System.Drawing.Size(285, 20)
        Me.chkTCAI.TabIndex = 19
        Me.chkTCAI.Tag = "TCAI"
        Me.chkTCAI.Text = "Total Core Area Index (TCAI)"
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.Location = New System.Drawing.Point(12, 372)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.Size = New System.Drawing.Size(90, 25)
        Me.cmdSelectAll.TabIndex = 4
        Me.cmdSelectAll.Text = "Select All"
        '
        'cmdSelectNone
        '
        Me.cmdSelectNone.Location = New System.Drawing.Point(108, 372)
        Me.cmdSelectNone.Name = "cmdSelectNone"
        Me.cmdSelectNone.Size = New System.Drawing.Size(90, 25)
        Me.cmdSelectNone.TabIndex = 5
        Me.cmdSelectNone.Text = "Select None"
        '
        'chkHectares
        '
        Me.chkHectares.Location = New System.Drawing.Point(310, 375)
        Me.chkHectares.Name = "chkHectares"
        Me.chkHectares.Size = New System.Drawing.Size(200, 20)
        Me.chkHectares.TabIndex = 6
        Me.chkHectares.Text = "Areas in hectares"
        '
        'lblTableName
        '
        Me.lblTableName.Location = New System.Drawing.Point(12, 410)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(120, 17)
        Me.lblTableName.Text = "Output table (.dbf)"
        '
        'txtTableName
        '
        Me.txtTableName.Location = New System.Drawing.Point(12, 430)
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.ReadOnly = True
        Me.txtTableName.Size = New System.Drawing.Size(380, 20)
        Me.txtTableName.TabIndex = 7
        '
        'fraAppendOverwrite
        '
        Me.fraAppendOverwrite.Controls.Add(Me.optOverwrite)
        Me.fraAppendOverwrite.Controls.Add(Me.optAppend)
        Me.fraAppendOverwrite.Location = New System.Drawing.Point(410, 405)
        Me.fraAppendOverwrite.Name = "fraAppendOverwrite"
        Me.fraAppendOverwrite.Size = New System.Drawing.Size(202, 48)
        Me.fraAppendOverwrite.TabIndex = 8
        Me.fraAppendOverwrite.Text = "Existing table"
        '
        'optOverwrite
        '
        Me.optOverwrite.Checked = True
        Me.optOverwrite.Location = New System.Drawing.Point(10, 20)
        Me.optOverwrite.Name = "optOverwrite"
        Me.optOverwrite.Size = New System.Drawing.Size(90, 20)
        Me.optOverwrite.Text = "Overwrite"
        '
        'optAppend
        '
        Me.optAppend.Location = New System.Drawing.Point(110, 20)
        Me.optAppend.Name = "optAppend"
        Me.optAppend.Size = New System.Drawing.Size(80, 20)
        Me.optAppend.Text = "Append"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(338, 466)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(86, 25)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "OK"
        '
        'cmdBatch
        '
        Me.cmdBatch.Location = New System.Drawing.Point(432, 466)
        Me.cmdBatch.Name = "cmdBatch"
        Me.cmdBatch.Size = New System.Drawing.Size(86, 25)
        Me.cmdBatch.TabIndex = 10
        Me.cmdBatch.Text = "Batch"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(526, 466)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(86, 25)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        '
        'SpatialStatisticsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 503)
        Me.Controls.Add(Me.lblLayers)
        Me.Controls.Add(Me.lstLayers)
        Me.Controls.Add(Me.lblClass)
        Me.Controls.Add(Me.cboClass)
        Me.Controls.Add(Me.fraLevel)
        Me.Controls.Add(Me.fraStatistics)
        Me.Controls.Add(Me.cmdSelectAll)
        Me.Controls.Add(Me.cmdSelectNone)
        Me.Controls.Add(Me.chkHectares)
        Me.Controls.Add(Me.lblTableName)
        Me.Controls.Add(Me.txtTableName)
        Me.Controls.Add(Me.fraAppendOverwrite)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdBatch)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SpatialStatisticsForm"
        Me.Text = "Spatial Statistics"
        Me.fraLevel.ResumeLayout(False)
        Me.fraStatistics.ResumeLayout(False)
        Me.fraAppendOverwrite.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
