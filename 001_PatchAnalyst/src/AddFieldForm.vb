' Dialog that collects a field name, type, width and decimal places, then adds a matching field to
' the feature class behind a layer. The caller must set Layer before the form is shown, because
' the Activated handler closes the form when no layer is set. Load fills the type list, and each
' type choice decides whether width and decimals can be edited. OK checks the entries, maps the
' chosen text to an esriFieldType and passes everything to AddField, closing the form only when
' that returns True.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports System.Windows.Forms

Public Class AddFieldForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Target layer set through Layer and passed to AddField, which reads FeatureClass from it, so
    ''' it has to be a feature layer.
    ''' </summary>
    Private mLayer As ILayer

    Public WriteOnly Property Layer() As ILayer
        Set(ByVal value As ILayer)
            mLayer = value
        End Set
    End Property


    ''' <summary>
    ''' Runs on every type change, including the one raised by setting SelectedIndex in Load, and
    ''' resets the width each time: Text gets a default of 50, Date gets 0 with the box locked, and
    ''' every other type gets 0.
    ''' </summary>
    Private Sub cboFieldType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFieldType.SelectedIndexChanged

        'Decimal places depends on selection
        txtDecimalPlaces.Enabled = (cboFieldType.Text = "Float" Or cboFieldType.Text = "Double")

        If cboFieldType.Text = "Date" Then
            txtWidth.Enabled = False
            txtWidth.Text = 0
        ElseIf cboFieldType.Text = "Text" Then
            txtWidth.Text = 50
            txtWidth.Enabled = True
        Else
            txtWidth.Text = 0
            txtWidth.Enabled = True
        End If
        ' Each label follows the enabled state of the box it describes.
        Label3.Enabled = txtWidth.Enabled
        Label4.Enabled = txtDecimalPlaces.Enabled
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        'Check that field name field is not empty.
        If txtFieldName.Text = "" Then
            MsgBox("No field name provided", MsgBoxStyle.OkOnly, "Missing Information")
            Exit Sub
        End If
        Dim strFieldType As String
        Dim pType As ESRI.ArcGIS.Geodatabase.esriFieldType
        strFieldType = cboFieldType.Text
        ' The case strings must match the items added in Load exactly; for example, Float becomes
        ' esriFieldTypeSingle and Long Integer becomes esriFieldTypeInteger.
        Select Case strFieldType
            Case "Short Integer"
                pType = esriFieldType.esriFieldTypeSmallInteger
            Case "Long Integer"
                pType = esriFieldType.esriFieldTypeInteger

            Case "Float"
                pType = esriFieldType.esriFieldTypeSingle
            Case "Double"
                pType = esriFieldType.esriFieldTypeDouble
            Case "Text"
                pType = esriFieldType.esriFieldTypeString
            Case "Date"
                pType = esriFieldType.esriFieldTypeDate
            Case Else
                MsgBox("Invalid field type.  Cannot continue.", MsgBoxStyle.Critical, "Bad data type")
                Exit Sub
        End Select
        ' A blank or non-numeric width or decimal box is refused here; CShort still throws for a
        ' value beyond the Short range (-32768 to 32767).
        If Not IsNumeric(txtWidth.Text) Or Not IsNumeric(txtDecimalPlaces.Text) Then
            MsgBox("Numbers are the only valid input for width and decimal places", MsgBoxStyle.OkOnly, "Bad data type")
            Exit Sub
        End If
        ' mLayer is converted to IFeatureLayer for this call, and a width entry of "50" becomes
        ' the Short 50. On False the form stays open so the user can retry.
        If Me.AddField(mLayer, txtFieldName.Text, CShort(txtWidth.Text), pType, CShort(txtDecimalPlaces.Text)) Then

            Me.Close()
        Else
            MsgBox("There was an error in adding the field to the table", MsgBoxStyle.Exclamation, "Field Not Added")
        End If
    End Sub


    ''' <summary>
    ''' Activated fires each time the form gains focus, so a missing layer is reported before any
    ''' input is used.
    ''' </summary>
    Private Sub frmAddField_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        If mLayer Is Nothing Then
            MsgBox("Target Layer not specified.  Cannot continue", MsgBoxStyle.Critical, "Error in Adding Field")

            Me.Close()
        End If

    End Sub


    Private Sub frmAddField_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        With cboFieldType
            .Items.Add("Short Integer")
            .Items.Add("Long Integer")
            .Items.Add("Float")
            .Items.Add("Double")
            .Items.Add("Text")
            .Items.Add("Date")
        End With
        ' Selecting index 0 raises SelectedIndexChanged, which sets the boxes up for Short
        ' Integer; the defaults below then set width back to 0.
        cboFieldType.SelectedIndex = 0
        'Set default values
        txtFieldName.Text = ""
        txtWidth.Text = "0"
        txtDecimalPlaces.Text = "0"

    End Sub

    ''' <summary>
    ''' Rejects names longer than 8 characters or starting with a digit, and setting Cancel keeps
    ''' focus in the box. An empty name passes here and is caught by the OK handler instead.
    ''' </summary>
    Private Sub txtFieldName_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtFieldName.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        If txtFieldName.Text.Length > 0 Then
            If txtFieldName.Text.Length > 8 Then
                MsgBox("Fieldname cannot be longer than 8 characters")
                Cancel = True
            ElseIf IsNumeric(txtFieldName.Text.Chars(0)) Then
                MsgBox("Fieldname cannot start with a number")
                Cancel = True
            End If
            eventArgs.Cancel = Cancel
        End If
    End Sub

    ''' <summary>
    ''' Builds a new Field through IFieldEdit and adds it to the layer's feature class, returning
    ''' True once that call returns. Nothing here catches errors, so a geodatabase failure arrives
    ''' as an exception rather than a False result. For Text with width 50 and 0 decimals, the field
    ''' gets Length 50, Precision 50 and Scale 0.
    ''' </summary>
    Public Function AddField(ByRef TargetLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pName As String, ByRef pWidth As Short, ByRef pType As ESRI.ArcGIS.Geodatabase.esriFieldType, Optional ByRef pDecimals As Short = 0) As Boolean
        'Adds a new field to the specfied layer.
        If TargetLayer Is Nothing Then
            Err.Raise(vbObjectError + 600, "Add Field", "Target layer not provided.")
        End If

        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit

        pFeatureClass = TargetLayer.FeatureClass
        pField = New ESRI.ArcGIS.Geodatabase.Field
        ' With Option Strict Off, the Field object is assigned to IFieldEdit without an explicit
        ' cast; the properties set below configure that same object.
        pFieldEdit = pField
        With pFieldEdit
            .Name = pName
            ' Width goes into Precision, and into Length for a text field; decimal places go
            ' into Scale.
            .Precision = pWidth
            .Length = pWidth
            .Type = pType
            .Scale = pDecimals
        End With

        pFeatureClass.AddField(pFieldEdit)
        AddField = True

    End Function

End Class
