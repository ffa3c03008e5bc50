Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework

''' <summary>
''' Every function reads its cursor to the end, so each metric needs its own fresh cursor. Area and
''' Perimeter attribute fields are preferred over the geometry when present.
''' </summary>
Module SpatialStatisticFunctions

    ''' <summary>
    ''' Population standard deviation of patch areas, taken in one pass as sqrt(sum of squares / n -
    ''' mean squared).
    ''' </summary>
    Public Function GetPSSD(ByRef fClassCursor As IFeatureCursor) As Double
        '*************************************************************'
        'Modified: To include water bodies in dataset (i.e. a patch)
        'Date: July 26, 2005
        '*************************************************************'
        Dim pArea As IArea
        Dim pFeature As IFeature
        Dim dblArea As Double
        Dim dblI As Double = 0
        Dim lngArea As Short
        Dim dblSum As Double = 0
        Dim dblPart As Double
        Dim dblPart1 As Double
        Dim dblPart2 As Double
        Dim lngNumOfPatches As Integer

        lngNumOfPatches = 0

        ' The field lookup reads the first feature before the loop tests for Nothing, so the
        ' cursor must return at least one feature.
        pFeature = fClassCursor.NextFeature
        'Find the 'ShapeArea' index in the attribute table
        lngArea = CShort(pFeature.Fields.FindField("Area"))

        Do Until pFeature Is Nothing
            If lngArea = -1 Then 'Compute the area value from the feature
                pArea = pFeature.Shape
                dblArea = pArea.Area
                dblI = dblI + (dblArea ^ 2)
                dblSum = dblSum + dblArea
            Else
                dblI = dblI + pFeature.Value(lngArea) ^ 2
                dblSum = dblSum + pFeature.Value(lngArea)
            End If

            'Increment the number of patches
            lngNumOfPatches = lngNumOfPatches + 1

            'Get the next feature in the cursor
            pFeature = fClassCursor.NextFeature
        Loop

        If lngNumOfPatches = 0 Then 'No patches
            GetPSSD = 0
        Else
            ' Example: areas 2 and 4 give sum 6, sum of squares 20 and mean 3. Then 20 - 9 * 2 =
            ' 2, 2 / 2 = 1 and sqrt 1 = 1.
            dblPart = dblSum / lngNumOfPatches
            dblPart1 = dblPart ^ 2 * lngNumOfPatches
            dblPart2 = dblI - dblPart1
            GetPSSD = (dblPart2 / lngNumOfPatches) ^ (1 / 2)
        End If

    End Function

    ''' <summary>
    ''' Sums each feature's perimeter, so a boundary shared by two features in the cursor is counted
    ''' once for each of them.
    ''' </summary>
    Public Function GetTE(ByRef fClassCursor As IFeatureCursor) As Double
        Dim pFeature As IFeature
        Dim lngPerm As Short
        Dim pCurve As ICurve
        Dim dblTE As Double = 0

        pFeature = fClassCursor.NextFeature
        'Find the 'ShapeLength' index in the attribute table
        lngPerm = CShort(pFeature.Fields.FindField("Perimeter"))

        Do Until pFeature Is Nothing
            If lngPerm = -1 Then 'Compute the length value from the feature
                pCurve = pFeature.Shape
                dblTE = dblTE + pCurve.Length
            Else
                dblTE = dblTE + pFeature.Value(lngPerm)
            End If

            'Get the next feature in the cursor
            pFeature = fClassCursor.NextFeature
        Loop

        GetTE = dblTE

    End Function

    Public Function GetSEI(ByRef pLayer As ILayer, ByRef ClassField As String) As Double
        '***************************************************************************'
        'This function computes the Shannon's Evenness Index for the patches found in
        '   specific layer. The class field is needed so that patches can be grouped
        '   by their respective classes.
        '   SEI = SDI / log(# of classes)
        'Date:  December 2, 2005
        'FIXED: To handle strings with string delimited with single quotes. - April 9, 2007.
        '***************************************************************************'
        Dim dblSDI As Double 'Holds the Shannon's Diversity Index
        Dim Classes() As Object

        Classes = GetClassList(pLayer, ClassField)

        'SEI = SDI / log(# of classes)
        dblSDI = GetSDI(pLayer, ClassField)
        ' Divides by ln of the class count, so equal shares give exactly 1. For example, four
        ' equal classes give ln 4 / ln 4. With one class both SDI and ln 1 are zero and the Double
        ' result is NaN. GetClassList runs twice here, once directly and once inside GetSDI.
        GetSEI = dblSDI / Math.Log(UBound(Classes) + 1)

    End Function

    ''' <summary>
    ''' Shannon's Diversity Index, -sum(p * ln p), where p is each class's share of total area. It
    ''' is zero for a single class and grows with the number of classes and the evenness of their
    ''' shares.
    ''' </summary>
    Public Function GetSDI(ByRef pLayer As ILayer, ByRef ClassField As String) As Double
        '**********************************************************************************'
        'This function computes the Shannon's Diversity Index for the patches found in
        '   specific layer. The class field is needed so that patches can be grouped
        '   by their respective classes.
        'Date:  December 2, 2005
        'FIXED: To handle strings with string delimited with single quotes. - April 9, 2007.
        '***********************************************************************************'
        Dim dblAreaClass As Double 'Will hold the area for each land cover class
        Dim dblTotalArea As Double 'To hold the total of the landscape
        Dim dblPropTotal As Double 'Holds the Proportional total
        Dim dblPi As Double 'To hold the value for computing the Shannon's Diversity Index
        Dim lngI As Integer 'iteration counter
        Dim pCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim lngArea As Short 'The index for the patch area field
        Dim Classes() As Object 'To hold the distinct data values found in the class field.
        Dim blnQuoted As Boolean 'to hold a flag if the value is enclosed in quotes

        Classes = GetClassList(pLayer, ClassField)

        ' Probes the first class value unquoted and treats a Nothing cursor as a failed query. It
        ' then retries as a quoted literal. The outcome decides the quoting for every class in the
        ' loop below. If both probes fail, the message is shown and unquoted clauses are used.
        If getCursor(pLayer, ClassField & " = " & Classes(0)) Is Nothing Then
            If getCursor(pLayer, ClassField & " = '" & Replace(CStr(Classes(0)), "'", "''") & "'") Is Nothing Then
                MsgBox("Unable to search the layer.", MsgBoxStyle.Critical, "modSpatialStats - GetSDI")
            Else
                blnQuoted = True
            End If
        Else
            blnQuoted = False
        End If

        'Compute the total area
        dblTotalArea = 0
        ' The landscape total reads the Area field only, with no fallback to the geometry, so this
        ' layer must carry an Area field.
        pCursor = getCursor(pLayer, "")
        pFeature = pCursor.NextFeature

        lngArea = CShort(pFeature.Fields.FindField("Area"))
        Do While Not pFeature Is Nothing
            dblTotalArea = dblTotalArea + pFeature.Value(lngArea)
            pFeature = pCursor.NextFeature
        Loop

        dblPropTotal = 0
        'Go through each land cover class
        For lngI = 0 To UBound(Classes)
            dblAreaClass = 0
            If blnQuoted Then
                pCursor = getCursor(pLayer, ClassField & " = '" & Replace(CStr(Classes(lngI)), "'", "''") & "'")
            Else
                pCursor = getCursor(pLayer, ClassField & " = " & Classes(lngI))
            End If

            pFeature = pCursor.NextFeature

            lngArea = CShort(pFeature.Fields.FindField("Area"))
            Do While Not pFeature Is Nothing
                dblAreaClass = dblAreaClass + pFeature.Value(lngArea)
                pFeature = pCursor.NextFeature
            Loop

            ' The class share of the whole landscape. The shares add up to 1 when every feature
            ' belongs to one of the listed classes.
            dblPi = dblAreaClass / dblTotalArea
            ' ln p is zero or negative for p up to 1, so subtracting keeps the index non-negative.
            ' Example: shares 0.3 and 0.7 give -(0.3 ln 0.3 + 0.7 ln 0.7) = 0.361 + 0.250 = 0.611.
            dblPropTotal = dblPropTotal - (dblPi * Math.Log(dblPi))

        Next lngI

        GetSDI = dblPropTotal

    End Function

    ''' <summary>
    ''' Builds the list of distinct values of ClassField by selecting every feature, then repeatedly
    ''' taking a feature and subtracting all features that share its value until nothing is left
    ''' selected. This needs one pass per distinct value. Values come back as text even for numeric
    ''' fields.
    ''' </summary>
    Public Function GetClassList(ByRef pLayer As ILayer, ByRef ClassField As String) As String()
        '******************************************************************************'
        'Purpose: Create a collection of unique values found at the specified field
        '   (ClassField) in the parametered layer (pLayer).
        'Date:  December 2, 2005
        'Modified: February 11, 2014. Fixed to include selected features only.
        'Note: This has also been implemented as a common procecss. This is just
        '       a placeholder until the other modules can be modified.
        '******************************************************************************'
        Dim lngFieldIndex As Short
        Dim pFClass As IFeatureClass
        Dim pFLayer As IFeatureLayer
        Dim pQueryFilter As IQueryFilter
        Dim pFCursor As IFeatureCursor
        Dim pDict As Dictionary(Of String, String)
        Dim pFeature As IFeature
        Dim blnStringField As Boolean
        Dim Classes() As String
        Dim pField As IField
        Dim pSelectSet As ISelectionSet
        Dim blnHasSelection As Boolean
        Dim pFSelect As IFeatureSelection

        pFLayer = pLayer
        pFClass = pFLayer.FeatureClass
        pField = pFClass.Fields.Field(pFClass.FindField(ClassField))
        blnStringField = (pField.Type = esriFieldType.esriFieldTypeString)

        pFSelect = pFLayer

        If pFSelect.SelectionSet.Count = 0 Then
            blnHasSelection = False
        Else
            blnHasSelection = True
            pSelectSet = pFSelect.SelectionSet
        End If

        pQueryFilter = New QueryFilter

        'Select all features (so that will be able to capture each unique group of classes)
        pFSelect.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)

        pFCursor = getCursor(pLayer, "")
        'Get the index of the class field (ClassField)
        lngFieldIndex = CShort(pFClass.FindField(ClassField))

        'Array to store the distinct data values
        pDict = New Dictionary(Of String, String)

        pFeature = pFCursor.NextFeature
        ' Each pass removes every feature carrying the current value, so the count falls to zero
        ' after the last distinct value and the loop ends.
        Do While pFSelect.SelectionSet.Count <> 0
            If IsDBNull(pFeature.Value(lngFieldIndex)) = False AndAlso pDict.ContainsKey(pFeature.Value(lngFieldIndex)) = False Then
                pDict.Add(pFeature.Value(lngFieldIndex), pFeature.Value(lngFieldIndex))
            End If

            'Set the query
            ' A null value is no class in the list, as no where clause built from the list could
            ' find its features; they are taken off the selection with IS NULL.
            If IsDBNull(pFeature.Value(lngFieldIndex)) Then
                pQueryFilter.WhereClause = ClassField & " IS NULL"
            ElseIf blnStringField Then
                ' String values are wrapped in single quotes, with embedded quotes doubled, so a
                ' value such as O'Neil becomes 'O''Neil'.
                pQueryFilter.WhereClause = ClassField & "='" & Replace(CStr(pFeature.Value(lngFieldIndex)), "'", "''") & "'"
            Else
                pQueryFilter.WhereClause = ClassField & "=" & pFeature.Value(lngFieldIndex)
            End If

            'Remove any previously selected values.
            pFSelect.SelectFeatures(pQueryFilter, esriSelectionResultEnum.esriSelectionResultSubtract, False)

            ' The loop relies on getCursor returning only the still-selected features. Otherwise
            ' the same feature would come back on each pass and the selection test would never
            ' reach zero.
            pFCursor = getCursor(pFLayer, "")

            pFeature = pFCursor.NextFeature

        Loop

        ' When the layer had no selection on entry, it is left with an empty selection rather than
        ' the select-all made above.
        If blnHasSelection Then
            pFSelect.SelectionSet = pSelectSet
        End If
        ' The dictionary is keyed on the value, so repeated values collapse to one entry and the
        ' array length equals the number of classes found.
        ReDim Classes(pDict.Values.Count - 1)

        pDict.Values.CopyTo(Classes, 0)
        GetClassList = Classes

    End Function

    ''' <summary>
    ''' Coefficient of variation of patch areas as a percentage: standard deviation / mean * 100.
    ''' </summary>
    Public Function GetPSCoV(ByRef fClassCursor As IFeatureCursor) As Double
        '*************************************************************************'
        'Modified: To include water bodies in dataset (i.e. a patch)
        'Date: July 26, 2005
        '*************************************************************************'
        Dim pArea As IArea
        Dim pFeature As IFeature
        Dim dblArea As Double
        Dim dblI As Double = 0
        Dim lngArea As Short
        Dim dblSum As Double = 0
        Dim dblPart As Double
        Dim dblPart1 As Double
        Dim dblPart2 As Double
        Dim lngNumOfPatches As Integer

        lngNumOfPatches = 0

        pFeature = fClassCursor.NextFeature
        'Find the 'ShapeArea' index in the attribute table
        lngArea = CShort(pFeature.Fields.FindField("Area"))

        'Iterate through all the features found in the shapefile.
        Do Until pFeature Is Nothing
            If lngArea = -1 Then 'Compute the area value from the feature
                pArea = pFeature.Shape
                dblArea = pArea.Area
                dblI = dblI + (dblArea ^ 2)
                dblSum = dblSum + dblArea
            Else
                dblI = dblI + pFeature.Value(lngArea) ^ 2
                dblSum = dblSum + pFeature.Value(lngArea)
            End If

            'Increment the number of patches
            lngNumOfPatches = lngNumOfPatches + 1

            'Get the next feature in the cursor
            pFeature = fClassCursor.NextFeature
        Loop

        If lngNumOfPatches = 0 Then 'No patches
            GetPSCoV = 0
        Else
            dblPart = dblSum / lngNumOfPatches
            dblPart1 = dblPart ^ 2 * lngNumOfPatches
            dblPart2 = dblI - dblPart1
            ' With the areas 2 and 4 from the GetPSSD example, SD 1 over mean 3 gives 33.33.
            GetPSCoV = ((dblPart2 / lngNumOfPatches) ^ (1 / 2) / dblPart) * 100
        End If

    End Function

    ''' <summary>
    ''' Consumes the whole cursor only to count it.
    ''' </summary>
    Public Function GetNumOfPatches(ByRef fClassCursor As IFeatureCursor) As Integer
        Dim pFeature As IFeature
        Dim lngNumOfPatches As Integer 'holds the number of patches

        lngNumOfPatches = 0
        pFeature = fClassCursor.NextFeature
        Do Until pFeature Is Nothing
            lngNumOfPatches = lngNumOfPatches + 1
            pFeature = fClassCursor.NextFeature
        Loop

        GetNumOfPatches = lngNumOfPatches

    End Function

    ''' <summary>
    ''' Mean shape index. A stored SI field is averaged as-is when present; otherwise SI is computed
    ''' per patch.
    ''' </summary>
    Public Function GetMSI(ByRef fClassCursor As IFeatureCursor, ByRef blnAnalyzeAsVector As Boolean) As Double
        Dim pFeature As IFeature

        Dim lngIndexPerim As Short
        Dim lngIndexArea As Short
        Dim dblSI_Sum As Double = 0
        Dim dblShapeArea As Double
        Dim dblShapePerim As Double
        Dim dblSI As Double
        Dim pArea As IArea
        Dim pCurve As ICurve
        Dim lngNumOfPatches As Integer 'holds the number of patches
        Dim lngSIIndex As Short

        lngNumOfPatches = 0
        pFeature = fClassCursor.NextFeature
        lngSIIndex = CShort(pFeature.Fields.FindField("SI"))
        If lngSIIndex <> -1 Then 'We found a SI field.
            Do Until pFeature Is Nothing
                dblSI_Sum = dblSI_Sum + pFeature.Value(lngSIIndex)
                lngNumOfPatches = lngNumOfPatches + 1
                pFeature = fClassCursor.NextFeature
            Loop
            If lngNumOfPatches = 0 Then
                GetMSI = 0
            Else
                GetMSI = dblSI_Sum / lngNumOfPatches
            End If
            Exit Function
        End If

        lngIndexPerim = CShort(pFeature.Fields.FindField("Perimeter"))
        lngIndexArea = CShort(pFeature.Fields.FindField("Area"))

        Do Until pFeature Is Nothing
            'Get the perimeter
            If lngIndexPerim = -1 Then
                pCurve = pFeature.Shape
                dblShapePerim = pCurve.Length
            Else
                dblShapePerim = pFeature.Value(lngIndexPerim)
            End If

            'Get the area
            If lngIndexArea = -1 Then
                pArea = pFeature.Shape
                dblShapeArea = pArea.Area
            Else
                dblShapeArea = pFeature.Value(lngIndexArea)
            End If

            ' SI = P / (2 sqrt(pi A)), which is 1 for a circle. A square of side 10 gives 40 /
            ' 35.45 = 1.128.
            dblSI = dblShapePerim / (Math.Sqrt(Math.PI * dblShapeArea) * 2)
            dblSI_Sum = dblSI_Sum + dblSI
            lngNumOfPatches = lngNumOfPatches + 1

            pFeature = fClassCursor.NextFeature
        Loop

        If lngNumOfPatches = 0 Then
            GetMSI = 0
        Else
            GetMSI = dblSI_Sum / lngNumOfPatches
        End If

    End Function

    Public Function GetMPS(ByRef fClassCursor As IFeatureCursor) As Double
        Dim pFeature As IFeature
        Dim lngNumOfPatches As Integer 'holds the number of patches
        Dim dblSum As Double = 0
        Dim lngAreaIndex As Short
        Dim pArea As IArea


        lngNumOfPatches = 0
        pFeature = fClassCursor.NextFeature
        lngAreaIndex = CShort(pFeature.Fields.FindField("Area"))
        Do Until pFeature Is Nothing
            If lngAreaIndex = -1 Then
                pArea = pFeature.Shape
                dblSum = dblSum + pArea.Area
            Else
                dblSum = dblSum + pFeature.Value(lngAreaIndex)
            End If
            lngNumOfPatches = lngNumOfPatches + 1
            pFeature = fClassCursor.NextFeature
        Loop

        If lngNumOfPatches = 0 Then
            GetMPS = 0
        Else
            GetMPS = dblSum / lngNumOfPatches
        End If

    End Function

    Public Function GetMPFD(ByRef fClassCursor As IFeatureCursor, ByRef blnAnalyzeAsVector As Boolean) As Double
        Dim pFeature As IFeature
        Dim lngNumOfPatches As Integer 'holds the number of patches
        Dim dblSum As Double = 0
        Dim lngAreaIndex As Short
        Dim lngPerimIndex As Short
        Dim pArea As IArea
        Dim pCurve As ICurve
        Dim dblShapeArea As Double
        Dim dblShapePerim As Double
        Dim dblFD As Double
        Dim lngFDIndex As Short 'Will hold the FD index if it exists.
        Dim dblWeight As Double 'to hold the weight factor.

        lngNumOfPatches = 0
        pFeature = fClassCursor.NextFeature
        lngFDIndex = CShort(pFeature.Fields.FindField("FD"))
        If lngFDIndex <> -1 Then 'Then we have the FD field
            Do Until pFeature Is Nothing
                dblSum = dblSum + pFeature.Value(lngFDIndex)
                lngNumOfPatches = lngNumOfPatches + 1
                pFeature = fClassCursor.NextFeature
            Loop
            GetMPFD = dblSum / lngNumOfPatches
            Exit Function
        End If

        'Set the correction factor (0.25)
        If blnAnalyzeAsVector Then
            dblWeight = 1
        Else
            dblWeight = 0.25
        End If

        lngAreaIndex = CShort(pFeature.Fields.FindField("Area"))
        lngPerimIndex = CShort(pFeature.Fields.FindField("Perimeter"))
        Do Until pFeature Is Nothing
            'Get patch area
            If lngAreaIndex = -1 Then
                pArea = pFeature.Shape
                dblShapeArea = pArea.Area
            Else
                dblShapeArea = pFeature.Value(lngAreaIndex)
            End If
            'Get the patch's perimeter
            If lngPerimIndex = -1 Then
                pCurve = pFeature.Shape
                dblShapePerim = pCurve.Length
            Else
                dblShapePerim = pFeature.Value(lngPerimIndex)
            End If

            ' For areas of 1 or less, ln A is zero or negative, which would divide by zero or flip
            ' the sign, so such patches get the minimum value of 1.
            If dblShapeArea <= 1 Then
                dblFD = 1
            Else
                ' FD = 2 ln(P * w) / ln A. The raster weight 0.25 makes a square score exactly 1.
                ' A square of side s has P * 0.25 = s and A = s squared, so 2 ln s / ln(s squared)
                ' = 1. With weight 1 the same square of side 10 gives 2 ln 40 / ln 100 = 1.60.
                dblFD = (2 * Math.Log(dblShapePerim * dblWeight)) / Math.Log(dblShapeArea)
                ' Results are clamped to the range 1 to 2.
                If dblFD < 1 Then
                    dblFD = 1
                End If
                If dblFD > 2 Then
                    dblFD = 2
                End If
            End If
            dblSum = dblSum + dblFD
            lngNumOfPatches = lngNumOfPatches + 1
            pFeature = fClassCursor.NextFeature

        Loop


        GetMPFD = dblSum / lngNumOfPatches

    End Function

    Public Function GetMPE(ByRef fClassCursor As IFeatureCursor) As Double
        Dim pFeature As IFeature
        Dim lngNumOfPatches As Integer 'holds the number of patches
        Dim dblSum As Double = 0
        Dim lngPerimIndex As Short
        Dim pCurve As ICurve

        lngNumOfPatches = 0
        pFeature = fClassCursor.NextFeature
        lngPerimIndex = CShort(pFeature.Fields.FindField("Perimeter"))
        Do Until pFeature Is Nothing
            If lngPerimIndex = -1 Then
                pCurve = pFeature.Shape
                dblSum = dblSum + pCurve.Length
            Else
                dblSum = dblSum + pFeature.Value(lngPerimIndex)
            End If
            lngNumOfPatches = lngNumOfPatches + 1
            pFeature = fClassCursor.NextFeature
        Loop

        If lngNumOfPatches = 0 Then
            GetMPE = 0
        Else
            GetMPE = dblSum / lngNumOfPatches
        End If


    End Function

    Public Function GetMPAR(ByRef fClassCursor As IFeatureCursor) As Double
        Dim pFeature As IFeature
        Dim lngNumOfPatches As Integer 'holds the number of patches
        Dim dblSum As Double = 0
        Dim lngAreaIndex As Short
        Dim lngPerimIndex As Short
        Dim pArea As IArea
        Dim pCurve As ICurve
        Dim dblShapeArea As Double
        Dim dblShapePerim As Double
        Dim dblPAR As Double
        Dim lngPARIndex As Short 'Will hold the PAR index if it exists.

        lngNumOfPatches = 0
        pFeature = fClassCursor.NextFeature
        lngPARIndex = CShort(pFeature.Fields.FindField("PAR"))
        If lngPARIndex <> -1 Then 'PAR field is found.
            Do Until pFeature Is Nothing
                dblSum = dblSum + pFeature.Value(lngPARIndex)
                lngNumOfPatches = lngNumOfPatches + 1
                pFeature = fClassCursor.NextFeature
            Loop
            GetMPAR = dblSum / lngNumOfPatches
            Exit Function
        End If

        'Otherwise, compute it manually
        lngAreaIndex = CShort(pFeature.Fields.FindField("Area"))
        lngPerimIndex = CShort(pFeature.Fields.FindField("Perimeter"))
        Do Until pFeature Is Nothing
            'Get the perimeter
            If lngPerimIndex = -1 Then
                pCurve = pFeature.Shape
                dblShapePerim = pCurve.Length
            Else
                dblShapePerim = pFeature.Value(lngPerimIndex)
            End If

            'Get the patch area
            If lngAreaIndex = -1 Then
                pArea = pFeature.Shape
                dblShapeArea = pArea.Area
            Else
                dblShapeArea = pFeature.Value(lngAreaIndex)
            End If

            ' The ratio depends on map units. A square of side 10 gives 40 / 100 = 0.4, while the
            ' same square in units ten times smaller gives 0.04.
            dblPAR = dblShapePerim / dblShapeArea
            dblSum = dblSum + dblPAR
            lngNumOfPatches = lngNumOfPatches + 1
            pFeature = fClassCursor.NextFeature

        Loop


        GetMPAR = dblSum / lngNumOfPatches

    End Function

    ''' <summary>
    ''' Median patch size. The array grows by one slot per feature and is sorted before the middle
    ''' is taken.
    ''' </summary>
    Public Function GetMedPS(ByRef fClassCursor As IFeatureCursor) As Double
        Dim pFeature As IFeature
        Dim lngNumOfPatches As Integer 'holds the number of patches
        Dim lngAreaIndex As Short
        Dim pArea As IArea
        Dim vArray(0) As Object
        Dim dblSum As Double

        lngNumOfPatches = 0
        pFeature = fClassCursor.NextFeature
        lngAreaIndex = CShort(pFeature.Fields.FindField("Area"))
        Do Until pFeature Is Nothing
            ReDim Preserve vArray(lngNumOfPatches)
            If lngAreaIndex = -1 Then
                pArea = pFeature.Shape
                vArray(lngNumOfPatches) = pArea.Area
            Else
                vArray(lngNumOfPatches) = pFeature.Value(lngAreaIndex)
            End If
            lngNumOfPatches = lngNumOfPatches + 1
            pFeature = fClassCursor.NextFeature
        Loop

        Array.Sort(vArray)

        ' UBound is one less than the count, so an even UBound means an odd count. For example, 5
        ' areas give UBound 4 and the median is element 2.
        If UBound(vArray) Mod 2 = 0 Then 'odd number
            dblSum = vArray(UBound(vArray) / 2)
        Else
            ' With an even count the two middle values are averaged. For example, 4 areas give
            ' UBound 3, and Int(1.5) = 1, so elements 1 and 2 are averaged.
            dblSum = vArray(Int(UBound(vArray) / 2)) + vArray(Int(UBound(vArray) / 2) + 1)
            dblSum = dblSum / 2
        End If

        GetMedPS = dblSum

    End Function

    ''' <summary>
    ''' The landscape total comes from fLayerCursor and the perimeters from fClassCursor, so the two
    ''' may cover different feature sets. Example: perimeters summing to 400 over an area of 10,000
    ''' give 0.04 length units per area unit.
    ''' </summary>
    Public Function GetED(ByRef fClassCursor As IFeatureCursor, ByRef fLayerCursor As IFeatureCursor) As Double
        'Computes the edge density of the patches in the pFClass (feature class) in the
        '   whole landscape specified by the pFLayer (feature layer).
        '   ED = Sum(perim) / Total landscape area
        Dim pFeature As IFeature
        Dim lngAreaIndex As Short
        Dim pArea As IArea
        Dim dblTotalArea As Double
        Dim lngPerimIndex As Short
        Dim pCurve As ICurve
        Dim dblSumPerim As Double

        'Find the total landscape area
        dblTotalArea = 0
        pFeature = fLayerCursor.NextFeature
        lngAreaIndex = CShort(pFeature.Fields.FindField("Area"))
        Do Until pFeature Is Nothing
            'Get the Area at this feature and add it to the total class area
            If lngAreaIndex = -1 Then
                pArea = pFeature.Shape
                dblTotalArea = dblTotalArea + pArea.Area
            Else
                dblTotalArea = dblTotalArea + pFeature.Value(lngAreaIndex)
            End If
            pFeature = fLayerCursor.NextFeature
        Loop

        'Get the sum of the perimeter
        dblSumPerim = 0
        pFeature = fClassCursor.NextFeature
        lngPerimIndex = CShort(pFeature.Fields.FindField("Perimeter"))
        Do Until pFeature Is Nothing
            If lngPerimIndex = -1 Then
                pCurve = pFeature.Shape
                dblSumPerim = dblSumPerim + pCurve.Length
            Else
                dblSumPerim = dblSumPerim + pFeature.Value(lngPerimIndex)
            End If
            pFeature = fClassCursor.NextFeature
        Loop


        GetED = dblSumPerim / dblTotalArea

    End Function

    ''' <summary>
    ''' Returns the number of class patches per unit of total patch area, scaled by 1,000,000. With
    ''' areas in square metres this is patches per square kilometre. Returns -1 when Patch_Area is
    ''' missing.
    ''' </summary>
    Public Function GetCAD(ByRef fClassCursor As IFeatureCursor, ByRef fLayerCursor As IFeatureCursor) As Double
        Dim lngClassIndex As Short
        'Find the field holding the patch area
        lngClassIndex = CShort(fClassCursor.FindField("Patch_Area"))

        'If it is not found, then notify the user and GET OUT!
        If lngClassIndex = -1 Then
            MsgBox("There is no Patch_Area field in this shapefile." & vbCrLf & "Cannot continue", MsgBoxStyle.Critical, "Missing Field")
            GetCAD = -1
            Exit Function
        End If

        Dim pFeature As IFeature
        Dim dblTotalClassArea As Double = 0
        Dim dblCurrentArea As Double = 0
        Dim dblPreviousArea As Double = 0
        Dim lngI As Integer = 0 'Loop iterator for counting patches

        'Find the number of patches
        pFeature = fClassCursor.NextFeature
        Do Until pFeature Is Nothing
            lngI = lngI + 1
            pFeature = fClassCursor.NextFeature
        Loop

        'Sum the areas of the patches within this layer
        'Because sometimes a patch consists of pixels on different sides of the image
        'To determine the end of the patch, the patch_area is compared to that of the
        'previous pixel. If the area changes value, then the end of the patch is found.
        pFeature = fLayerCursor.NextFeature
        ' Only a change from the previous Patch_Area adds to the total, so consecutive features
        ' with equal values count once and the result depends on cursor order. For example, 5, 5,
        ' 3, 5 sums to 13. Because the previous value starts at 0, leading zero areas add nothing.
        Do Until pFeature Is Nothing
            dblCurrentArea = pFeature.Value(lngClassIndex)
            If dblPreviousArea <> dblCurrentArea Then
                dblTotalClassArea = dblTotalClassArea + dblCurrentArea
            End If
            dblPreviousArea = dblCurrentArea
            pFeature = fLayerCursor.NextFeature
        Loop

        ' Example: 12 patches over a summed area of 3,000,000 gives 12 / 3,000,000 * 1,000,000 =
        ' 4.
        GetCAD = lngI / dblTotalClassArea * 1000000

    End Function

    Public Function GetCA(ByRef fClassCursor As IFeatureCursor) As Double
        'Determine the total area for the class in the fClass layer
        Dim pArea As IArea
        Dim pFeature As IFeature
        Dim lngAreaIndex As Short
        Dim dblSumArea As Double = 0

        pFeature = fClassCursor.NextFeature
        lngAreaIndex = CShort(pFeature.Fields.FindField("Area"))
        Do Until pFeature Is Nothing
            If lngAreaIndex = -1 Then
                pArea = pFeature.Shape
                dblSumArea = dblSumArea + pArea.Area
            Else
                dblSumArea = dblSumArea + pFeature.Value(lngAreaIndex)
            End If
            pFeature = fClassCursor.NextFeature
        Loop

        GetCA = dblSumArea

    End Function

    ''' <summary>
    ''' Area-weighted mean shape index, sum(SI * A) / sum(A). Uses the SI field when present, and
    ''' takes area from the Area field or the geometry.
    ''' </summary>
    Public Function GetAWMSI(ByRef fClassCursor As IFeatureCursor, ByRef blnAnalyzeAsVector As Boolean) As Double
        Dim pArea As IArea
        Dim pCurve As ICurve

        Dim lngAreaIndex As Short 'Index for area field in shapefile
        Dim lngPerimIndex As Short 'Index for perimeter field in shapefile
        Dim dblSIs() As Double 'Shape index for each patch
        Dim dblShapePerim As Double 'Holds shape perimeter value
        Dim dblAreas() As Double 'Hold the areas of each patch
        Dim dblShapeArea As Double 'Holds shape area value
        Dim lngI As Integer 'Loop iterator
        Dim pFeature As IFeature 'Hold reference to current feature in feature cursor
        Dim dblSumAreas As Double = 0 'Hold sum of area
        Dim dblSumAWMSI As Double 'Hold sum for Equation
        Dim lngSIIndex As Short

        pFeature = fClassCursor.NextFeature
        lngAreaIndex = CShort(pFeature.Fields.FindField("Area"))
        lngSIIndex = CShort(pFeature.Fields.FindField("SI"))
        If lngSIIndex = -1 Then
            lngPerimIndex = CShort(pFeature.Fields.FindField("Perimeter"))

            'Go through each feature (patch) in the layer.
            Do Until pFeature Is Nothing

                ReDim Preserve dblSIs(lngI)
                ReDim Preserve dblAreas(lngI)

                'Get the patch area
                If lngAreaIndex = -1 Then
                    pArea = pFeature.Shape
                    dblShapeArea = pArea.Area
                Else
                    dblShapeArea = pFeature.Value(lngAreaIndex)
                End If

                'Get the patch's perimeter
                If lngPerimIndex = -1 Then
                    pCurve = pFeature.Shape
                    dblShapePerim = pCurve.Length
                Else
                    dblShapePerim = pFeature.Value(lngPerimIndex)
                End If

                'Store the shape area
                dblAreas(lngI) = dblShapeArea

                'Compute the shape index for this patch
                dblSIs(lngI) = dblShapePerim / (Math.Sqrt(Math.PI * dblAreas(lngI)) * 2)

                'Add the area to the sum of the areas
                dblSumAreas = dblSumAreas + dblAreas(lngI)

                'Get the next feature
                pFeature = fClassCursor.NextFeature

                lngI = lngI + 1
            Loop
        Else 'the SI field was found.
            Do Until pFeature Is Nothing
                'Resize the arrays
                ReDim Preserve dblSIs(lngI)
                ReDim Preserve dblAreas(lngI)

                'Get the patch area
                If lngAreaIndex = -1 Then
                    pArea = pFeature.Shape
                    dblAreas(lngI) = pArea.Area
                Else
                    dblAreas(lngI) = pFeature.Value(lngAreaIndex)
                End If

                'Store the shape index
                dblSIs(lngI) = pFeature.Value(lngSIIndex)

                'Add the area to the sum of the areas
                dblSumAreas = dblSumAreas + dblAreas(lngI)

                'get the next feature.
                pFeature = fClassCursor.NextFeature

                lngI = lngI + 1
            Loop
        End If

        'Compute the weights and then compute the AWMSI
        dblSumAWMSI = 0
        ' Weighting waits until all features are read because every weight needs the final area
        ' total.
        For lngI = 0 To UBound(dblAreas)
            ' Example: SI 1 on area 100 and SI 2 on area 300 give (100 + 600) / 400 = 1.75.
            dblSumAWMSI = dblSumAWMSI + (dblSIs(lngI) * dblAreas(lngI)) / dblSumAreas
        Next lngI

        GetAWMSI = dblSumAWMSI

    End Function

    ''' <summary>
    ''' Area-weighted mean fractal dimension, sum(FD * A) / sum(A). Uses the FD field when present.
    ''' </summary>
    Public Function GetAWMPFD(ByRef fClassCursor As IFeatureCursor, ByRef blnAnalyzeAsVector As Boolean) As Double
        Dim pArea As IArea
        Dim pCurve As ICurve

        Dim lngAreaIndex As Short 'Index for area field in shapefile
        Dim lngPerimIndex As Short 'Index for perimeter field in shapefile
        Dim dblPFDs() As Double 'Fractal dimension for each patch
        Dim dblShapePerim As Double 'Holds shape perimeter value
        Dim dblAreas() As Double 'Hold the areas of each patch
        Dim dblShapeArea As Double 'Holds shape area value
        Dim lngI As Integer 'Loop iterator
        Dim pFeature As IFeature 'Hold reference to current feature in feature cursor
        Dim dblSumAreas As Double = 0 'Hold sum of area
        Dim dblSumAWMPFD As Double 'Hold sum for Equation
        Dim lngFDIndex As Short
        Dim dblCorrectionFactor As Double

        lngI = 0
        pFeature = fClassCursor.NextFeature
        lngAreaIndex = CShort(pFeature.Fields.FindField("Area"))
        lngFDIndex = CShort(pFeature.Fields.FindField("FD"))
        If lngFDIndex = -1 Then
            'Get the correction factor
            If blnAnalyzeAsVector Then
                dblCorrectionFactor = 1
            Else
                dblCorrectionFactor = 0.25
            End If

            lngPerimIndex = CShort(pFeature.Fields.FindField("Perimeter"))

            'Go through each feature (patch) in the layer.
            Do Until pFeature Is Nothing
                'Increase the array size
                ReDim Preserve dblPFDs(lngI)
                ReDim Preserve dblAreas(lngI)

                'Get the patch area
                If lngAreaIndex = -1 Then
                    pArea = pFeature.Shape
                    dblShapeArea = pArea.Area
                Else
                    dblShapeArea = pFeature.Value(lngAreaIndex)
                End If

                'Get the perimeter
                If lngPerimIndex = -1 Then
                    pCurve = pFeature.Shape
                    dblShapePerim = pCurve.Length
                Else
                    dblShapePerim = pFeature.Value(lngPerimIndex)
                End If

                'Store the shape area
                dblAreas(lngI) = dblShapeArea
                'Compute the fractal dimension for this patch
                If dblAreas(lngI) <= 1 Then
                    dblPFDs(lngI) = 1
                Else
                    ' The same fractal dimension as GetMPFD, with its weighting, cut-off for small
                    ' areas and clamping to the range 1 to 2.
                    dblPFDs(lngI) = (2 * Math.Log(dblShapePerim * dblCorrectionFactor)) / Math.Log(dblAreas(lngI))
                    If dblPFDs(lngI) < 1 Then
                        dblPFDs(lngI) = 1
                    End If
                    If dblPFDs(lngI) > 2 Then
                        dblPFDs(lngI) = 2
                    End If
                End If
                'Add the area to the sum of the areas
                dblSumAreas = dblSumAreas + dblAreas(lngI)

                'Get the next feature
                pFeature = fClassCursor.NextFeature

                lngI = lngI + 1
            Loop
        Else 'FD field found.
            Do Until pFeature Is Nothing
                'Increase the array size
                ReDim Preserve dblPFDs(lngI)
                ReDim Preserve dblAreas(lngI)

                'Get the patch area
                If lngAreaIndex = -1 Then
                    pArea = pFeature.Shape
                    dblShapeArea = pArea.Area
                Else
                    dblShapeArea = pFeature.Value(lngAreaIndex)
                End If

                'Store the shape area
                dblAreas(lngI) = dblShapeArea

                'Store the fractal dimension
                dblPFDs(lngI) = pFeature.Value(lngFDIndex)

                'Add the area to the sum of the areas
                dblSumAreas = dblSumAreas + dblAreas(lngI)

                'Get the next feature
                pFeature = fClassCursor.NextFeature

                lngI = lngI + 1
            Loop
        End If


        'Compute the weights and then compute the AWMPFD
        dblSumAWMPFD = 0
        For lngI = 0 To UBound(dblPFDs)
            dblSumAWMPFD = dblSumAWMPFD + (dblPFDs(lngI) * dblAreas(lngI)) / dblSumAreas
        Next lngI

        GetAWMPFD = dblSumAWMPFD

    End Function

    Public Function GetTLA(ByRef fLayerCursor As IFeatureCursor) As Double
        'Determine the total area of the landscape layer
        Dim pArea As IArea
        Dim pFeature As IFeature
        Dim lngAreaIndex As Short
        Dim dblSumArea As Double = 0

        pFeature = fLayerCursor.NextFeature
        lngAreaIndex = CShort(pFeature.Fields.FindField("Area"))
        Do Until pFeature Is Nothing
            If lngAreaIndex = -1 Then
                pArea = pFeature.Shape
                dblSumArea = dblSumArea + pArea.Area
            Else
                dblSumArea = dblSumArea + pFeature.Value(lngAreaIndex)
            End If
            pFeature = fLayerCursor.NextFeature
        Loop

        GetTLA = dblSumArea

    End Function

    ''' <summary>
    ''' Total core area index: summed Core_Area as a percentage of summed Patch_Area. For example,
    ''' 250 over 1000 gives 25. Returns -1 when either field is missing.
    ''' </summary>
    Public Function GetTCAI(ByRef fClassCursor As IFeatureCursor) As Double
        Dim pFeature As IFeature
        Dim lngPatchAreaIndex As Short
        Dim lngCoreAreaIndex As Short
        Dim dblSumPatchArea As Double
        Dim dblSumCoreArea As Double

        ' The fields are checked on the cursor before any feature is read, so a missing field is
        ' reported without consuming the cursor.
        lngPatchAreaIndex = CShort(fClassCursor.FindField("Patch_Area"))
        If lngPatchAreaIndex = -1 Then
            MsgBox("There is no Patch_Area field in this shapefile." & vbCrLf & "Cannot continue", MsgBoxStyle.Critical, "Missing Field")
            GetTCAI = -1
            Exit Function
        End If

        lngCoreAreaIndex = CShort(fClassCursor.FindField("Core_Area"))
        If lngCoreAreaIndex = -1 Then
            MsgBox("There is no Core_Area field in this shapefile." & vbCrLf & "Cannot continue", MsgBoxStyle.Critical, "Missing Field")
            GetTCAI = -1
            Exit Function
        End If

        pFeature = fClassCursor.NextFeature
        Do Until pFeature Is Nothing
            dblSumPatchArea = dblSumPatchArea + pFeature.Value(lngPatchAreaIndex)
            dblSumCoreArea = dblSumCoreArea + pFeature.Value(lngCoreAreaIndex)
            pFeature = fClassCursor.NextFeature
        Loop

        GetTCAI = (dblSumCoreArea / dblSumPatchArea) * 100

    End Function

End Module
