Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
''' <summary>
''' Command that writes, for each feature of the selected layer, the mean of a numeric field over
''' all features whose polygon centroids lie within a threshold distance.
''' </summary>
<ComClass(NeighbourhoodMeanCommand.ClassId, NeighbourhoodMeanCommand.InterfaceId, NeighbourhoodMeanCommand.EventsId), _
 ProgId("PatchAnalyst.NeighbourhoodMeanCommand")> _
Public NotInheritable Class NeighbourhoodMeanCommand : Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "dc36dfd6-ac3b-42e0-9aad-9cf2a81a48d5"
    Public Const InterfaceId As String = "48921cc8-d821-49b3-94e5-5fe7c44be541"
    Public Const EventsId As String = "bb2a3a00-7e47-4c2e-96d8-3055e40e88b5"
#End Region

    ' A reference to the application object
    Private m_application As IApplication

#Region "COMRegistration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As System.Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

    End Sub

    <ComVisible(False), ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As System.Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As System.Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As System.Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region

    Public Sub New()
        MyBase.m_category = ""  'localizable text 
        MyBase.m_caption = "Neighbourhood Mean" 'localizable text
        MyBase.m_message = "" ' localizable text
        MyBase.m_toolTip = "" 'localizable text 
        MyBase.m_name = "patchAnalyst_neighbourhood_mean"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")
    End Sub

    Public ReadOnly Property Map() As IMap
        Get
            Dim doc As IMxDocument = CType(m_application.Document, IMxDocument)
            Return doc.FocusMap
        End Get
    End Property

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

#Region "BaseTool overrides"
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return CommonProcesses.IsLayerSelected(m_application)
        End Get
    End Property

    Public Overrides Sub OnClick()
        Dim maxThresholdDistance As Double
        Dim centroidDist As Double
        Dim fldIndex1 As Short 'the field index for the field to do the derivation
        Dim fldIndex2 As Short 'the field index for the derived field
        Dim numFeatures As Short 'number of features included in the mean

        Dim userIn As String
        Dim addDerivationField As New AddFieldForm
        Dim fieldName1 As String
        Dim fieldName2 As String
        Dim theFields() As String

        If Map.LayerCount = 0 Then
            MsgBox("There are no layers loaded.  Cannot continue")
            Exit Sub
        End If

        If m_application Is Nothing Then
            MsgBox("Error with ArcMap hook", MsgBoxStyle.Exclamation, "Cannot Continue")
            Exit Sub
        End If

        Call PatchAnalyst.CommonProcesses.CheckAndSetMapUnits(m_application)

        Dim mxdoc As IBasicDocument = CType(m_application.Document, IBasicDocument)


        If mxdoc.SelectedLayer Is Nothing Then
            MsgBox("You need to have one, and only one, layer selected.", MsgBoxStyle.Information, "Invalid Layer Selection")
            Exit Sub
        End If

        Dim currLayer As IFeatureLayer = CType(mxdoc.SelectedLayer, IFeatureLayer)
        Dim pFC As IFeatureClass = currLayer.FeatureClass
        Dim pFeatSelection As IFeatureSelection
        Dim selSet2 As ISelectionSet2
        Dim pField As IField
        Dim mapUnits As String

        ' The unit name is used only in the distance prompt. Units not listed here leave the label
        ' empty.
        Select Case Map.MapUnits
            Case esriUnits.esriUnknownUnits
                mapUnits = "Unknown"
            Case esriUnits.esriInches
                mapUnits = "Inches"
            Case esriUnits.esriPoints
                mapUnits = "Points"
            Case esriUnits.esriFeet
                mapUnits = "Feet"
            Case esriUnits.esriYards
                mapUnits = "Yards"
            Case esriUnits.esriMiles
                mapUnits = "miles"
            Case esriUnits.esriNauticalMiles
                mapUnits = "Nautical miles"
            Case esriUnits.esriMillimeters
                mapUnits = "Millimeters"
            Case esriUnits.esriCentimeters
                mapUnits = "Centimeters"
            Case esriUnits.esriMeters
                mapUnits = "Meters"
            Case esriUnits.esriKilometers
                mapUnits = "Kilometers"
            Case esriUnits.esriDecimalDegrees
                mapUnits = "Decimal degrees"
            Case esriUnits.esriDecimeters
                mapUnits = "Decimeters"
        End Select


        '*** Choose field from which to derive  ***'
        theFields = CommonProcesses.GetFields(currLayer)
        fieldName1 = CustomInputModule.ListInput("Choose a field from which to derive a mean", theFields, "Neighbourhood Mean for " & currLayer.Name)

        If fieldName1 = "" Then Exit Sub

        pField = pFC.Fields.Field(pFC.FindField(fieldName1))

        If Not pField.Type = esriFieldType.esriFieldTypeDouble And Not pField.Type = esriFieldType.esriFieldTypeInteger And Not pField.Type = esriFieldType.esriFieldTypeSingle And Not pField.Type = esriFieldType.esriFieldTypeSmallInteger Then
            MsgBox("Derivation field must be of numeric type." & vbCrLf & "Field " & Chr(34) & fieldName1 & Chr(34) & " is not numeric.", MsgBoxStyle.Information, "Field Type Error")
            Exit Sub
        End If

        '*** Set threshold distance  ***'
        userIn = InputBox("Threshold Distance?" & vbCrLf & "Using current map units of " & mapUnits, "Neighbourhood Mean for " & currLayer.Name, 2000) 'inputBox for getting distance
        ' The prompt repeats until the entry is numeric. A blank entry, or Cancel, returns "" and
        ' ends the command.
        Do Until IsNumeric(userIn) = True Or userIn = ""
            MsgBox("Invalid entry.  Must be a number.", MsgBoxStyle.Exclamation, "Bad Data Type")
            userIn = InputBox("Threshold Distance?", "Neighbourhood Mean for " & currLayer.Name, 2000) 'inputBox for getting distance
        Loop

        If userIn = "" Then Exit Sub
        maxThresholdDistance = CDbl(userIn)  '*  Could change this if it is to be an option for the user


        '*** Choose/create field for the mean  ***'
        ReDim Preserve theFields(UBound(theFields) + 1)
        theFields(UBound(theFields)) = "<New Field>"

        '** Use a field to represent the mean contained within the radius of the pixel
        fieldName2 = CustomInputModule.ListInput("Choose a field for the mean", theFields, "Neighbourhood Mean for " & currLayer.Name)

        'The field she doesn't exist, so continue on....
        If fieldName2 = "<New Field>" Then
            'get the field index name...
            fieldName2 = pFC.Fields.Field(pFC.Fields.FieldCount - 1).Name
            'Make the new field
            addDerivationField.Layer = currLayer
            ' fieldName2 holds the name of the last field from before the dialog. If that field is
            ' still last afterwards, nothing was added and the command ends. This relies on
            ' AddFieldForm appending the new field at the end.
            addDerivationField.ShowDialog()

            If fieldName2 = pFC.Fields.Field(pFC.Fields.FieldCount - 1).Name Then Exit Sub
            fieldName2 = pFC.Fields.Field(pFC.Fields.FieldCount - 1).Name

        ElseIf fieldName2 = "" Then
            Exit Sub
        End If
        pField = pFC.Fields.Field(pFC.FindField(fieldName2))

        ' A newly created field goes through the same numeric check as a chosen one.
        If Not pField.Type = esriFieldType.esriFieldTypeDouble And Not pField.Type = esriFieldType.esriFieldTypeInteger And Not pField.Type = esriFieldType.esriFieldTypeSingle And Not pField.Type = esriFieldType.esriFieldTypeSmallInteger Then
            MsgBox("Destination field must be of numeric type." & vbCrLf & "Field " & Chr(34) & fieldName2 & Chr(34) & " is not numeric.", MsgBoxStyle.Information, "Field Type Error")
            Exit Sub
        End If

        '*** Perform derivation  ***'
        Dim pFCur As IFeatureCursor
        Dim neighbourFCur As IFeatureCursor
        Dim pFeat As IFeature
        Dim neighbourFeat As IFeature
        Dim pCent As IPoint
        Dim neighbourCent As IPoint
        Dim pArea As IArea
        Dim neighbourArea As IArea
        Dim neighbourSum As Double
        Dim pBar As frmProgress = New frmProgress(m_application.hWnd)
        fldIndex1 = pFC.FindField(fieldName1)
        fldIndex2 = pFC.FindField(fieldName2)

        pFeatSelection = currLayer
        selSet2 = pFeatSelection.SelectionSet

        ' With a selection, only the selected features are updated. Every feature in the class
        ' still counts as a neighbour, because neighbourFCur searches the whole class.
        If selSet2.Count > 0 Then
            selSet2.Update(Nothing, False, pFCur)
            pBar.Max = selSet2.Count
        Else
            pFCur = pFC.Update(Nothing, False)
            pBar.Max = pFC.FeatureCount(Nothing)
        End If


        pFeat = pFCur.NextFeature
        pBar.Value = 0

        pBar.Show()
        Do Until pFeat Is Nothing
            pArea = pFeat.Shape
            pCent = pArea.Centroid

            ' This is a full scan for each updated feature: n updated features in a class of N
            ' means n×N centroid computations.
            neighbourFCur = pFC.Search(Nothing, False)
            neighbourFeat = neighbourFCur.NextFeature

            numFeatures = 0
            neighbourSum = 0

            ' A feature's own centroid is at distance 0, so it is always in its own mean unless
            ' the threshold is negative. Example: with a threshold of 2000, an own value of 10, a
            ' neighbour at 1500 with value 20 and one at 2500 with value 50, the mean is (10+20)/2
            ' = 15.
            Do Until neighbourFeat Is Nothing
                neighbourArea = neighbourFeat.Shape
                neighbourCent = neighbourArea.Centroid

                'distance formula
                centroidDist = Math.Sqrt(((pCent.X - neighbourCent.X) * (pCent.X - neighbourCent.X)) + ((pCent.Y - neighbourCent.Y) * (pCent.Y - neighbourCent.Y)))
                ' The distance is plain Euclidean on the stored X/Y, so it is in the layer's
                ' coordinate units. With decimal degrees, the threshold is in degrees. A feature
                ' with no value (null) is left out of the mean.
                If centroidDist <= maxThresholdDistance And Not IsDBNull(neighbourFeat.Value(fldIndex1)) Then
                    ' numFeatures is a Short, so more than 32,767 features in range raises an
                    ' overflow.
                    numFeatures += 1
                    neighbourSum += neighbourFeat.Value(fldIndex1)
                End If

                neighbourFeat = neighbourFCur.NextFeature
            Loop
            Call CommonProcesses.Release(neighbourFCur)

            ' numFeatures is 0 only when nothing with a value, not even the feature itself, is
            ' within the threshold, as with a negative one. In that case 0 is written instead of
            ' dividing by zero.
            If numFeatures <> 0 Then
                pFeat.Value(fldIndex2) = neighbourSum / numFeatures 'add the mean
            Else
                pFeat.Value(fldIndex2) = 0 'add the mean
            End If
            pFCur.UpdateFeature(pFeat)

            pFeat = pFCur.NextFeature
            pBar.Value += 1
        Loop
        pBar.Close()
        Call PatchAnalyst.CommonProcesses.ShowTable(currLayer, m_application)

    End Sub

#End Region
End Class
