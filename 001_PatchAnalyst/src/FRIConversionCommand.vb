' Adds an ArcMap command that splits a species-composition text field of the selected feature
' layer into one small-integer field per species code, then fills those fields feature by feature.
' OnClick asks the user to confirm, asks for the source field, and walks an update cursor over
' every feature, taking code/digit pairs off the front of the string. The first time a code is
' seen in a run, a new field is added and its index is cached in dictFields. The cursor is then
' reopened and moved back to the current feature before writing goes on. OnClick, Map and Enabled
' all rely on the m_application handle that OnCreate stores.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports System.Collections.Generic

''' <summary>
''' Exposed to COM under the three GUIDs below so ArcMap can create the command by ProgId; a changed
''' GUID registers as a different command.
''' </summary>
<ComClass(FRIConversionCommand.ClassId, FRIConversionCommand.InterfaceId, FRIConversionCommand.EventsId), _
 ProgId("PatchAnalyst.FRIConversionCommand")> _
Public NotInheritable Class FRIConversionCommand
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "ff9fbf8e-3e2e-447c-831e-bc4c12150d19"
    Public Const InterfaceId As String = "9bdadd85-b6f2-4ca7-94ec-dd879104f599"
    Public Const EventsId As String = "79b3b2b9-ffe2-443e-afc6-7ecf574657c0"
#End Region

    ' A reference to the application object
    Private m_application As IApplication

#Region "COMRegistration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As System.Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComVisible(False), ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As System.Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As System.Type)
        ' The doubled braces are literal braces, so the key reads HKEY_CLASSES_ROOT\CLSID\{guid}
        ' for this type's GUID.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As System.Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    ''' <summary>
    ''' m_name is the identifier the command is known by, while the caption is the text users see.
    ''' </summary>
    Public Sub New()
        MyBase.m_category = ""
        MyBase.m_caption = "Parse Species Composition String"
        MyBase.m_message = ""
        MyBase.m_toolTip = ""

        MyBase.m_name = "patchAnalyst_ParseFRISpecies"
    End Sub

    ''' <summary>
    ''' Needs m_application to have been set by OnCreate; before that, this property fails.
    ''' </summary>
    Public ReadOnly Property Map() As IMap
        Get
            Dim doc As IMxDocument = CType(m_application.Document, IMxDocument)
            Return CType(doc.FocusMap, IMap)
        End Get
    End Property

    ''' <summary>
    ''' With no hook, m_application stays Nothing, and every later member that reads it would fail.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Call PatchAnalyst.CommonProcesses.CheckAndSetMapUnits(m_application)

        Dim mxdoc As IBasicDocument = CType(m_application.Document, IBasicDocument)
        ' CType fails if the highlighted layer is not a feature layer; only the case of no
        ' selected layer is handled below.
        Dim currLayer As IFeatureLayer = CType(mxdoc.SelectedLayer, IFeatureLayer)

        If currLayer Is Nothing Then
            MsgBox("One layer, and only one, needs to be selected (highlighted).", MsgBoxStyle.Exclamation, "Cannot create Hexagons")
            Exit Sub
        End If

        Dim myMsg As String = "This interprets the species composition string used in many forest resource inventories" & ControlChars.NewLine
        myMsg = myMsg & "as separate variables for each species, and then adds a new variable to the table for" & ControlChars.NewLine & "each separate species."
        myMsg = myMsg & ControlChars.NewLine & ControlChars.NewLine & "In the example FRI string:   Sb8Bw1Po1" & ControlChars.NewLine & "Sb=80, Bw=10 and Po=10." & ControlChars.NewLine & "A 0 would equal 100." & ControlChars.NewLine & ControlChars.NewLine & "Continue?"

        If MsgBox(myMsg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "FRI String Conversion") = MsgBoxResult.No Then Exit Sub
        Dim theFields() As String

        theFields = CommonProcesses.GetFields(currLayer)
        ' An empty return is taken to mean no field was chosen.
        Dim fldName As String = CustomInputModule.ListInput(vbCrLf & "Choose Field Containing FRI String", theFields, "Interpret FRI String")
        If fldName = "" Then
            MsgBox("A field needs to be selected first", MsgBoxStyle.Exclamation, "Missing Field")
            Exit Sub
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim myFRI As String = ""
        Dim myWord As String = ""
        Dim i As Short = 0
        Dim dictFields As New Dictionary(Of String, Short)
        Dim speciesFldIdx As Short = 0
        Dim fldIdx As Short = 0
        Dim targetFRI As String = ""
        Dim targetValue As Short
        Dim row As Integer
        Dim pBar As frmProgress = New frmProgress(m_application.hWnd)
        Dim fc As IFeatureClass = currLayer.FeatureClass
        ' With a recycling cursor, each NextFeature reuses the same feature object, so pFeature is
        ' valid only until the next call.
        Dim cursUpdate As IFeatureCursor = fc.Update(Nothing, True)
        Dim pFeature As IFeature = cursUpdate.NextFeature
        Dim newField As ESRI.ArcGIS.Geodatabase.IField
        Dim newFieldEdit As IFieldEdit

        fldIdx = fc.FindField(fldName)
        ' The maximum is the full feature count, which matches the one step per feature taken in
        ' the loop below.
        pBar.progBar.Maximum = fc.FeatureCount(Nothing)
        Dim progAmt As Integer = 0
        ' An error anywhere stops the run with a message: features already written keep their
        ' values, the rest are skipped, and the progress form is still closed below.
        Try
            pBar.Show()
            Do Until pFeature Is Nothing
                ' A null string reads as empty, so the feature gets no species values.
                myFRI = pFeature.Value(fldIdx) & ""

                ' Takes one code/digit pair off myFRI per pass, so each code must be followed by a
                ' space and then a single digit. Trace of "Sb 8Bw 1": word "Sb", rest "8Bw 1",
                ' value 8, rest "Bw 1"; then word "Bw", rest "1", value 1, rest empty, and the
                ' loop ends.
                Do Until Len(Trim$(myFRI)) <= 0
                    ' With no space left in the string, InStr returns 0 and Mid is then called
                    ' with start 0, which raises an error that ends the run through the outer
                    ' Catch.
                    myWord = Trim(Left(myFRI, InStr(myFRI, " ")))
                    myFRI = Trim(Mid(myFRI, InStr(myFRI, " ")))
                    ' Only the one character after the code is read, so a 8 stores 8, and a
                    ' non-digit there makes CShort raise an error.
                    targetValue = CShort(Left(myFRI, 1))
                    ' A 0 digit is stored as 10, so every stored value lies from 1 to 10 and fits
                    ' the small-integer field created below.
                    If targetValue = 0 Then
                        targetValue = 10
                    End If

                    If Len(myFRI) > 1 Then
                        myFRI = Right(myFRI, Len(myFRI) - 1)
                    Else
                        'End value
                        myFRI = ""
                    End If

                    ' dictFields holds field indexes for this run only; a later run starts empty
                    ' and so adds new suffixed fields instead of reusing earlier ones.
                    If dictFields.ContainsKey(myWord) Then
                        speciesFldIdx = dictFields.Item(myWord)
                    Else
                        targetFRI = myWord
                        i = 1
                        ' Picks a name not yet in the class: if Sb and Sb_1 already exist, it
                        ' tries Sb, then Sb_1, and settles on Sb_2.
                        Do Until fc.FindField(targetFRI) = -1
                            targetFRI = myWord & "_" & i
                            i += 1
                        Loop

                        'add the field to the dataset
                        Try
                            newField = New Field
                            newFieldEdit = newField
                            newFieldEdit.Name = targetFRI
                            newFieldEdit.Type = esriFieldType.esriFieldTypeSmallInteger
                            fc.AddField(newFieldEdit)
                        Catch ex As Exception
                            ' A failure in any of these steps goes on to the outer Catch, which
                            ' reports it and stops processing.
                            Throw ex
                        End Try
                        Try
                            ' The index is looked up again after AddField rather than assumed to
                            ' be the last position.
                            speciesFldIdx = fc.FindField(newField.Name)
                        Catch ex As Exception
                            Throw ex
                        End Try
                        Try
                            Call CommonProcesses.Release(newFieldEdit)
                            Call CommonProcesses.Release(newField)
                        Catch ex As Exception
                            Throw ex
                        End Try

                        ' Keyed by the code as read from the string, not by the suffixed field
                        ' name, so the next feature with the same code reuses this field.
                        dictFields.Add(myWord, speciesFldIdx)
                        ' After the field is added, the update cursor is replaced. The current
                        ' feature's OID is kept, a new cursor is opened, and it is stepped forward
                        ' until it returns that same feature, so writing goes on from there.
                        row = pFeature.OID
                        Call CommonProcesses.Release(cursUpdate)
                        cursUpdate = fc.Update(Nothing, True)
                        pFeature = cursUpdate.NextFeature

                        Do Until pFeature.OID = row
                            pFeature = cursUpdate.NextFeature
                        Loop
                    End If
                    ' UpdateFeature runs once per code, so a feature with three codes is written
                    ' three times, and a code repeated in one string overwrites its earlier value.
                    pFeature.Value(speciesFldIdx) = targetValue
                    cursUpdate.UpdateFeature(pFeature)
                Loop
                progAmt += 1
                pBar.progBar.Value = progAmt
                pFeature = cursUpdate.NextFeature
            Loop

        Catch ex As Exception
            MsgBox("Error interpreting the FRI string" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "FRI String Conversion")
        End Try

        ' Runs whether or not an error occurred, because the Catch above does not exit the method.
        Call CommonProcesses.Release(cursUpdate)
        pBar.Close()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

#Region "BaseTool overrides"
    ''' <summary>
    ''' Replaces the m_enabled flag set in OnCreate: the command is available whenever
    ''' CommonProcesses.IsLayerSelected returns True.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return CommonProcesses.IsLayerSelected(m_application)
        End Get
    End Property
#End Region
End Class
