' Lets the user build, store and run attribute-assignment rules for the layer selected in ArcMap.
' Each rule pairs a value with a where clause, and running the list writes that value into a
' target field for every matching feature. Rules are grouped into named querysets held line by
' line in m_strFileContents. Import fills that array, save appends the current list as a new set,
' delete rebuilds the array without one set, and export writes chosen sets to a file. The queryset
' combo box and the rule list are rebuilt from the array after each change, and button states are
' recomputed from the list count, the list selection and the two text boxes.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing


Public Class AttributeModellingForm

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Host application. Each handler reads the document's selected layer at the moment it runs, so
    ''' the form works on whatever layer is selected when a button is pressed.
    ''' </summary>
    Private m_pArcMapHook As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' Queryset text, one entry per line. A set is a header line "'" plus its name, then
    ''' "$value|query" for its first rule and ";value|query" for later ones, with a blank line
    ''' between sets. Import, save, delete, export and both populate routines share this array.
    ''' </summary>
    Private m_strFileContents() As String
    Private m_saveDialog As System.Windows.Forms.SaveFileDialog
    Private m_openDialog As System.Windows.Forms.OpenFileDialog
    Private m_strAttributeFileName As String

    Public Sub New(ByVal arcMapHook As ESRI.ArcGIS.Framework.IApplication)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_pArcMapHook = arcMapHook

    End Sub

    ''' <summary>
    ''' The dialog is created on first use and then kept, so a filter or file name set during import
    ''' carries over to later exports.
    ''' </summary>
    Private ReadOnly Property cmnDlgSave() As System.Windows.Forms.SaveFileDialog
        Get

            If m_saveDialog Is Nothing Then
                m_saveDialog = New SaveFileDialog
            End If
            Return m_saveDialog

        End Get
    End Property
    Private ReadOnly Property cmnDlgOpen() As System.Windows.Forms.OpenFileDialog
        Get
            If m_openDialog Is Nothing Then
                m_openDialog = New System.Windows.Forms.OpenFileDialog
            End If
            Return m_openDialog
        End Get
    End Property

    ''' <summary>
    ''' Focus map of the ArcMap document; the Load handler uses its first layer when no layer is
    ''' selected.
    ''' </summary>
    Public ReadOnly Property Map() As IMap
        Get
            Dim pMxDoc As IMxDocument
            pMxDoc = m_pArcMapHook.Document
            Map = pMxDoc.FocusMap
        End Get

    End Property

    Private Sub cboCritterBox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboCritterBox.SelectedIndexChanged

        ' Loading needs a chosen queryset name.
        cmdLoad.Enabled = Not cboCritterBox.Text = ""

    End Sub

    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click

        ' An entry is the value, three spaces, then the query, and new entries go to the top.
        ' Later parsing splits at the first space, so the value must contain no spaces: "5
        ' [COVER] > 2" is value "5" and query "[COVER] > 2".
        lstQueryList.Items.Insert(0, txtAttributeValue.Text & "   " & txtQuery.Text)
        txtAttributeValue.Text = ""
        txtQuery.Text = ""
        cmdRemoveAll.Enabled = lstQueryList.Items.Count > 0
        cmdSave.Enabled = lstQueryList.Items.Count > 0
        cmdRemoveEdit.Enabled = Not lstQueryList.SelectedIndex = -1
        cmdAdd.Enabled = Not txtQuery.Text = "" And Not txtAttributeValue.Text = ""
        cmdRun.Enabled = lstQueryList.Items.Count > 0

    End Sub

    ''' <summary>
    ''' After the field dialog closes, both field lists are rebuilt from the layer. "&lt;New
    ''' Field&gt;" is put back at index 0 and the last entry is selected as the target.
    ''' </summary>
    Private Sub cmdAddNewField_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddNewField.Click

        Dim fldForm As New AddFieldForm
        Dim pDoc As IBasicDocument
        Dim pLayer As IFeatureLayer
        pDoc = m_pArcMapHook.Document
        pLayer = pDoc.SelectedLayer
        If pLayer Is Nothing Then
            MsgBox("You need to select a layer first", MsgBoxStyle.OkOnly, "Missing Information")
            Exit Sub
        Else
            fldForm.Layer = pLayer
            fldForm.ShowDialog()
            CommonProcesses.PopulateFieldListBox(pLayer, cboViewFields)
            CommonProcesses.PopulateFieldListBox(pLayer, cboTargetField)
            cboTargetField.Items.Insert(0, "<New Field>")
            cboTargetField.SelectedIndex = cboTargetField.Items.Count - 1
        End If


    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click

        ' Only the combo box is emptied; m_strFileContents keeps its sets, so a later save or
        ' import fills the box again from it.
        cboCritterBox.Items.Clear()
        cmdLoad.Enabled = False
        cmdDelete.Enabled = cboCritterBox.Items.Count > 0

    End Sub

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click

        Dim lngInd As Short
        Dim blnRemoveSector As Boolean
        Dim lngInsertInd, lngInd2 As Short
        Dim strAnimal As String

        Dim strAnimals() As String
        Dim strNewContents() As String

        ' Choose file to delete.
        ReDim strAnimals(IIf(cboCritterBox.Items.Count > 0, cboCritterBox.Items.Count - 1, 0))
        For lngInd2 = 0 To cboCritterBox.Items.Count - 1
            strAnimals(lngInd2) = cboCritterBox.Items.Item(lngInd2)
        Next
        strAnimal = ListInput("Choose queryset to delete", strAnimals, "Choose Queryset")

        ' An empty choice means the dialog was cancelled, and the contents stay as they were.
        If strAnimal = "" Then
            Exit Sub
        End If

        ' Start going through files and removing the declared ones.
        ReDim strNewContents(UBound(m_strFileContents))
        lngInsertInd = 0
        blnRemoveSector = False

        ' For each line in the pre-loaded file contents.
        For lngInd2 = 0 To UBound(m_strFileContents)

            ' Check the first character for the start of a queryset entry.
            If Mid(m_strFileContents(lngInd2), 1, 1) = "'" Then
                ' See if the queryset is for one of the animals to be deleted.
                If Mid(m_strFileContents(lngInd2), 2) = strAnimal Then
                    ' If so then skip the whole of that entry.
                    blnRemoveSector = True
                Else
                    strNewContents(lngInsertInd) = m_strFileContents(lngInd2)
                    lngInsertInd = lngInsertInd + 1
                    blnRemoveSector = False
                End If
            Else
                ' If not a start line then insert in new array.
                If Not blnRemoveSector Then
                    strNewContents(lngInsertInd) = m_strFileContents(lngInd2)
                    lngInsertInd = lngInsertInd + 1
                End If
            End If
        Next

        ' Resize back to original size before changes.
        lngInsertInd = lngInsertInd - 1
        If lngInsertInd < 0 Then
            ReDim m_strFileContents(0)
        Else
            ReDim m_strFileContents(lngInsertInd)
            For lngInd = 0 To lngInsertInd
                m_strFileContents(lngInd) = strNewContents(lngInd)
            Next
        End If

        ' Re-populate animal box.
        PopulateCritterBox()
        cmdDelete.Enabled = cboCritterBox.Items.Count > 0
        cmdLoad.Enabled = Not cboCritterBox.Text = ""

    End Sub

    Private Sub cmdExport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExport.Click

        Dim i, lngInd As Short
        Dim blnSave As Boolean
        Dim strTmpString, strString, strName As String
        Dim strCritters() As String


        ' Choose file to delete.
        ReDim strCritters(IIf(cboCritterBox.Items.Count > 0, cboCritterBox.Items.Count - 1, 0))
        For i = 0 To cboCritterBox.Items.Count - 1
            strCritters(i) = cboCritterBox.Items.Item(i)
        Next
        strCritters = MultiChoiceListInput("Choose queryset(s) to save", strCritters, "Choose Queryset(s)", True)

        ' Get filename to save to.
        On Error Resume Next
        ' Reading element 0 is only a probe: error 91 (MultiChoiceListInput returned Nothing) means
        ' no set was chosen, so nothing is written. On Error Resume Next stays in force for the rest
        ' of the routine.
        If strCritters(0) = "whatever" Then
        End If
        If Err.Number = 91 Then
            Exit Sub
        End If
        cmnDlgSave.OverwritePrompt = True
        If cmnDlgSave.ShowDialog() = DialogResult.Cancel Then Exit Sub

        ' If a file was given.
        cmnDlgOpen.FileName = cmnDlgSave.FileName

        If cmnDlgOpen.FileName = "" Then Exit Sub
        ' Output mode replaces the whole file. File number 2 stays open until the FileClose below.
        FileOpen(2, cmnDlgOpen.FileName, OpenMode.Output, OpenAccess.Write)


        ' Go through all entries in the pre-loaded file.
        For lngInd = 0 To UBound(m_strFileContents)
            strString = m_strFileContents(lngInd)
            blnSave = False

            ' Scan first character for animal start line.
            If Mid(strString, 1, 1) = "'" Then
                strTmpString = Trim(Mid(strString, 2))

                ' See if the line is for a selected line from list.
                For i = 0 To UBound(strCritters)
                    If strTmpString = strCritters(i) Then

                        ' If it is then save the line before carrying on through the file.
                        PrintLine(2, strString)
                        lngInd = lngInd + 1
                        strString = m_strFileContents(lngInd)
                        While Mid(strString, 1, 1) <> "'"
                            PrintLine(2, strString)
                            lngInd = lngInd + 1
                            If lngInd > UBound(m_strFileContents) Then
                                Exit While
                            End If
                            strString = m_strFileContents(lngInd)
                        End While

                        ' Steps back one so that the For loop's Next lands again on the header
                        ' that stopped the inner loop, letting it be checked against the chosen
                        ' names. If the inner loop stopped at a header at index 7, lngInd becomes
                        ' 6 and Next returns to 7.
                        lngInd = lngInd - 1
                        Exit For

                    End If

                Next

            End If


        Next lngInd

        FileClose(2)
        ' On Error Resume Next is still in force, so a failure while opening or writing is
        ' reported only here, after the close.
        If Err.Number <> 0 Then MsgBox("Error in writing " & cmnDlgOpen.FileName & vbCrLf & Err.Description, MsgBoxStyle.Critical, "File Access Error")

    End Sub

    Private Sub cmdImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdImport.Click

        Dim lngUbound As Short
        Dim strLine As String
        Dim strHeaders() As String

        ' File dialogue declarations.
        cmnDlgOpen.Filter = "Textfile(*.txt)|*.txt"
        cmnDlgSave.Filter = "Textfile(*.txt)|*.txt"

        ' Get a file to open.
        cmnDlgOpen.ShowDialog()
        cmnDlgSave.FileName = cmnDlgOpen.FileName
        If cmnDlgOpen.FileName = "" Then Exit Sub
        m_strAttributeFileName = cmnDlgOpen.FileName

        ' Count number of lines.
        Try
            lngUbound = 0
            FileOpen(1, cmnDlgOpen.FileName, OpenMode.Input, OpenAccess.Read)

            Do While Not EOF(1)
                strLine = LineInput(1)
                lngUbound = lngUbound + 1
            Loop
            FileClose(1)
        Catch ex As Exception
            ' A read failure releases file number 1 and stops the import. After a failure in the
            ' first pass, the array still holds its earlier contents.
            FileClose(1)
            Exit Sub
        End Try

        ' Read in file to array.
        ReDim m_strFileContents(lngUbound - 1)
        Try
            FileOpen(1, cmnDlgOpen.FileName, OpenMode.Input, OpenAccess.Read)
            lngUbound = 0
            Do While Not EOF(1)
                m_strFileContents(lngUbound) = LineInput(1)
                lngUbound = lngUbound + 1
            Loop
            FileClose(1)
        Catch ex As Exception
            FileClose(1)
            Exit Sub
        End Try

        ' Fill in forms data.
        Try
            ' GetHeaders returns Nothing when the file has no header lines. Reading element 0 then
            ' throws and is caught, so the lines are loaded but the combo box is not refreshed.
            strHeaders = GetHeaders()
            If strHeaders(0) = "<!-BAD -*- DATA-!>" Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try

        PopulateCritterBox()
        cmdLoad.Enabled = Not cboCritterBox.Text = ""
        cmdDelete.Enabled = cboCritterBox.Items.Count > 0

    End Sub

    Private Sub cmdLoad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoad.Click

        ' Without a chosen set there is nothing to load. Otherwise the rule list is filled from
        ' that set, and remove-all, save and run are enabled only if rules were found.
        If cboCritterBox.Text = "" Then Exit Sub

        PopulateQueryList()
        cmdRemoveAll.Enabled = lstQueryList.Items.Count > 0
        cmdSave.Enabled = lstQueryList.Items.Count > 0
        cmdRun.Enabled = lstQueryList.Items.Count > 0

        Exit Sub

        If Err.Number = 75 Then
            If cmnDlgOpen.FileName = "" Then
                MsgBox("No file selected     ", MsgBoxStyle.Critical, "File Access Error")
            Else
                MsgBox("Error in accessing " & cmnDlgOpen.FileName, MsgBoxStyle.Critical, "File Access Error")
            End If
        ElseIf Err.Number = 55 Then
            FileClose(1)
            FileOpen(1, cmnDlgOpen.FileName, OpenMode.Input, OpenAccess.Read)
            Err.Clear()
            Resume Next
        Else
            MsgBox("Error encountered. " & vbCrLf & Err.Description, MsgBoxStyle.Critical, "Error Encountered")
        End If

        Err.Clear()

    End Sub

    ''' <summary>
    ''' Collects the name from every line that starts with an apostrophe, trimmed and in file order.
    ''' It returns Nothing when no header exists, because the array is never dimensioned, and also
    ''' when an error is caught. Empty lines are skipped first because Chars(0) would fail on them.
    ''' </summary>
    Private Function GetHeaders() As String()

        Dim lngInd As Short
        Dim strHeaders() As String
        Dim lngHCount As Short

        lngHCount = 0

        Try
            For lngInd = 0 To UBound(m_strFileContents)
                If Not m_strFileContents(lngInd) = "" Then
                    If m_strFileContents(lngInd).Chars(0) = "'" Then
                        ' The result array grows by one slot per header.
                        ReDim Preserve strHeaders(lngHCount)
                        strHeaders(lngHCount) = Trim(Mid(m_strFileContents(lngInd), 2))
                        lngHCount = lngHCount + 1
                    End If
                End If
            Next

            GetHeaders = strHeaders

        Catch ex As Exception
            GetHeaders = Nothing
        End Try

    End Function

    Private Sub cmdRemoveAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoveAll.Click

        ' Clears only the on-screen rules; the sets in m_strFileContents are not touched.
        lstQueryList.Items.Clear()
        cmdRemoveAll.Enabled = lstQueryList.Items.Count > 0
        cmdSave.Enabled = lstQueryList.Items.Count > 0
        cmdRemoveEdit.Enabled = Not lstQueryList.SelectedIndex = -1
        cmdAdd.Enabled = Not txtQuery.Text = "" And Not txtAttributeValue.Text = ""
        cmdRun.Enabled = lstQueryList.Items.Count > 0

    End Sub

    Private Sub cmdRemoveEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoveEdit.Click

        Dim strString As String

        strString = Trim(lstQueryList.Text)
        ' InStr gives the 1-based position of the first space, which is used as the Substring
        ' length, so the cut includes that space and Trim then drops it. "5   [A] > 2" gives
        ' position 2, then "5 ", then "5". The query is the rest from that space onward, trimmed:
        ' "[A] > 2".
        txtAttributeValue.Text = Trim(strString.Substring(0, InStr(strString, " ")))
        txtQuery.Text = Trim(Mid(strString, InStr(strString, " ")))
        ' The entry leaves the list and now sits only in the text boxes, so Add is needed to put
        ' it back.
        lstQueryList.Items.RemoveAt(lstQueryList.SelectedIndex)

        cmdRemoveAll.Enabled = lstQueryList.Items.Count > 0
        cmdSave.Enabled = lstQueryList.Items.Count > 0
        cmdRemoveEdit.Enabled = Not lstQueryList.SelectedIndex = -1
        cmdAdd.Enabled = Not txtQuery.Text = "" And Not txtAttributeValue.Text = ""
        cmdRun.Enabled = lstQueryList.Items.Count > 0

    End Sub

    ''' <summary>
    ''' Renames by copying: it adds a field with the old field's type, length, precision, scale and
    ''' required flag, copies values feature by feature through an update cursor, and may then
    ''' delete the old field.
    ''' </summary>
    Private Sub cmdRenameField_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRenameField.Click

        Dim pDoc As IBasicDocument = m_pArcMapHook.Document
        Dim pLayer As IFeatureLayer = pDoc.SelectedLayer
        Dim strField, strNewName As String
        Dim lngInd As Short
        Dim strFields() As String
        Dim blnContinue, blnDeleteField As Boolean
        Dim pTable As ITable
        Dim pNewField, pOldField As IField
        Dim pNewEditField As IFieldEdit
        Dim pFeaturecls As IFeatureClass
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim pProgressFrm As frmProgress

        strFields = CommonProcesses.GetFields(pLayer)
        strField = ListInput("Select field to rename", strFields, "Rename Field")

        If strField = "" Then Exit Sub

        ' The outer loop repeats until the name is not in the layer's field list, and the inner
        ' loop repeats until the name has at most 8 characters. The prompt offers the old name,
        ' which is always in the list, so accepting it unchanged asks again. An empty or cancelled
        ' entry ends the rename with no changes.
        Do
            blnContinue = False

            Do
                strNewName = InputBox("New field name (1-8 characters)", "New Field Name", strField)
                If Len(strNewName) > 8 Then
                    MsgBox("Field name must not be greater than 8 characters", MsgBoxStyle.Information, "Field name too long")
                End If
            Loop Until Len(strNewName) <= 8

            If strNewName = "" Then
                Exit Sub
            End If

            For lngInd = 0 To UBound(strFields)
                If strFields(lngInd) = strNewName Then
                    MsgBox("Selected name already exists", MsgBoxStyle.Information, "Field Name Exists")
                    blnContinue = True
                    Exit For
                End If
            Next

        Loop Until blnContinue = False

        ' Check if user wants to delete old field.
        blnDeleteField = MsgBox("Delete old field?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Delete old field") = MsgBoxResult.Yes

        ' Add new field.
        pTable = pLayer
        ' The old field is found by name before the new field is added.
        pOldField = pTable.Fields.Field(pTable.FindField(strField))
        pNewField = New Field
        pNewEditField = pNewField
        With pNewEditField
            .Name = strNewName
            .Length = pOldField.Length
            .Precision = pOldField.Precision
            .Required = pOldField.Required
            .Type = pOldField.Type
            .Scale = pOldField.Scale
        End With
        pTable.AddField(pNewEditField)

        ' Copy over values.
        pProgressFrm = New frmProgress(Me)
        pFeaturecls = pLayer.FeatureClass
        ' The update cursor runs over every feature, since no filter is given.
        pFeatureCursor = pFeaturecls.Update(Nothing, False)
        pFeature = pFeatureCursor.NextFeature()

        ' The progress maximum is the feature count of the whole class, one step per feature.
        pProgressFrm.Max = pFeaturecls.FeatureCount(Nothing)
        pProgressFrm.Value = 0

        pProgressFrm.Show()

        Do Until pFeature Is Nothing
            With pFeature
                ' Both field indexes are looked up by name again on each feature.
                .Value(.Fields.FindField(strNewName)) = .Value(.Fields.FindField(strField))
            End With

            pFeatureCursor.UpdateFeature(pFeature)
            pFeature = pFeatureCursor.NextFeature()
            pProgressFrm.Value = pProgressFrm.Value + 1
        Loop

        ' The cursor is released before the field is deleted.
        CommonProcesses.Release(pFeatureCursor)
        pProgressFrm.Close()

        ' The old field is removed only after every value has been copied.
        If blnDeleteField Then
            pTable.DeleteField(pTable.Fields.Field(pTable.FindField(strField)))
        End If

    End Sub

    Private Sub cmdRun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRun.Click

        Dim fldForm As New AddFieldForm
        Dim pDoc As IBasicDocument
        Dim pLayer As IFeatureLayer
        Dim pFeatCls As IFeatureClass
        Dim pTable As ITable
        Dim lngInd, lngFieldCount As Short
        Dim pFeatSelect As IFeatureSelection
        Dim pQueryFilt As IQueryFilter
        Dim pCursor As ICursor
        Dim pCalc As ICalculator
        Dim strString, strField, strQuery As String
        Dim pSelections As ISelectionSet2

        pDoc = m_pArcMapHook.Document
        pLayer = pDoc.SelectedLayer
        If pLayer Is Nothing Then
            MsgBox("You need to select a layer first", MsgBoxStyle.OkOnly, "Missing Information")
            Exit Sub
        End If

        If cboTargetField.Text = "" Then
            MsgBox("You need to choose a target field first", MsgBoxStyle.Exclamation, "Missing Information")
            Exit Sub
        End If

        ' For "<New Field>", the item count before and after the dialog shows whether a field was
        ' added. If the count is unchanged, the sentinel is selected again and the run stops.
        ' Otherwise the last entry becomes the target.
        If cboTargetField.Text = "<New Field>" Then
            lngFieldCount = cboTargetField.Items.Count
            fldForm.Layer = pLayer
            fldForm.ShowDialog()
            CommonProcesses.PopulateFieldListBox(pLayer, cboViewFields)
            CommonProcesses.PopulateFieldListBox(pLayer, cboTargetField)
            cboTargetField.Items.Insert(0, "<New Field>")
            If lngFieldCount = cboTargetField.Items.Count Then
                cboTargetField.SelectedIndex = 0
                Exit Sub
            End If
            cboTargetField.SelectedIndex = cboTargetField.Items.Count - 1

        End If

        ' Check if field exists in current layer.
        If CheckFieldExistence() Then

            ' Get layer to work on.
            For lngInd = 0 To lstQueryList.Items.Count - 1
                strString = lstQueryList.Items.Item(lngInd)
                pFeatCls = pLayer.FeatureClass
                pFeatSelect = pLayer
                pSelections = pFeatSelect.SelectionSet
                If pSelections.Count = 0 Then
                    pSelections = pFeatCls.Select(Nothing, esriSelectionType.esriSelectionTypeIDSet, _
                                                  esriSelectionOption.esriSelectionOptionNormal, Nothing)
                End If

                ' Get query.
                pTable = pFeatCls
                pCalc = New Calculator
                ' The query is the text after the first space, trimmed, and the value is the text
                ' before it.
                strQuery = Trim(Mid(strString, InStr(strString, " ")))
                ' Brackets mark field names for CheckFieldExistence. The where clause gets the
                ' bare names.
                strQuery = Replace(strQuery, "[", "")
                strQuery = Replace(strQuery, "]", "")

                ' Get value.
                strField = Trim(strString.Substring(0, InStr(strString, " ")))

                ' Locate field.
                pQueryFilt = New QueryFilter
                pQueryFilt.WhereClause = strQuery
                ' The filter narrows the set to rows matching the where clause and returns an
                ' update cursor over them for the calculator.
                pSelections.Update(pQueryFilt, False, pCursor)

                ' Perform calculation.
                Cursor.Current = Cursors.WaitCursor

                With pCalc
                    .Cursor = pCursor
                    ' A text target field needs the value as a quoted string expression, while
                    ' other types take it as written. Value 5 becomes "5" in quotes for a text
                    ' field and 5 for a numeric one.
                    If pTable.Fields.Field(pTable.FindField(cboTargetField.Text)).Type = esriFieldType.esriFieldTypeString Then
                        .Expression = """" & strField & """"
                    Else
                        .Expression = strField
                    End If
                    .Field = cboTargetField.Text
                End With

                pCalc.Calculate()
                Cursor.Current = Cursors.Default

            Next lngInd

        End If

        ' After a run the cancel button reads Close and the layer's table is shown.
        cmdCancel.Text = "Close"
        CommonProcesses.ShowTable(pLayer, m_pArcMapHook)

    End Sub

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click

        Dim lngBlank, lngEnd, lngInsertInd As Short
        Dim blnBlank As Boolean
        Dim strAnimal As String
        Dim strTarget As String
        Dim strString As String
        Dim lngInd, lngParPos As Short

        ' The current list is appended to m_strFileContents as a new set. Nothing is written to
        ' disk here; export writes the file.
        strAnimal = InputBox("Name the animal for which you are saving habitat queries", "Save Animal Queries")
        If strAnimal = "" Then
            Exit Sub
        End If
        ' Before any import there are no file contents: the new set starts them.
        If m_strFileContents Is Nothing Then ReDim m_strFileContents(0)

        ' Scale new array size.
        lngEnd = UBound(m_strFileContents)
        blnBlank = Not m_strFileContents(lngEnd) = ""
        lngBlank = 1 + IIf(blnBlank, 1, 0)
        lngBlank = lngBlank + lstQueryList.Items.Count

        ReDim Preserve m_strFileContents(lngEnd + lngBlank)

        ' Save to array.
        lngInsertInd = lngEnd + 1
        If blnBlank Then
            m_strFileContents(lngInsertInd) = ""
            lngInsertInd = lngInsertInd + 1
        End If

        m_strFileContents(lngInsertInd) = "'" & strAnimal
        lngInsertInd = lngInsertInd + 1

        ' Save query list.
        For lngInd = 0 To lstQueryList.Items.Count - 1
            strTarget = lstQueryList.Items.Item(lngInd)
            ' The first space becomes the "|" separator: "5   [A] > 2" becomes "5|  [A] > 2".
            ' PopulateQueryList splits at this mark.
            strTarget = Replace(strTarget, " ", "|", , 1)

            ' Check for functions with spaces in: the spaces right before the first parenthesis
            ' go, so "ABS ([X])" is stored as "ABS([X])" and the other spaces stay.
            lngParPos = InStr(strTarget, "(")
            If lngParPos > 0 Then
                While lngParPos > 1 AndAlso Mid(strTarget, lngParPos - 1, 1) = " "
                    strTarget = strTarget.Remove(lngParPos - 2, 1)
                    lngParPos = InStr(strTarget, "(")
                End While
            End If

            strString = strTarget
            ' "$" marks the set's first rule and ";" each later one; PopulateQueryList drops
            ' either mark.
            If lngInd = 0 Then
                m_strFileContents(lngInsertInd) = "$" & strString
            Else
                m_strFileContents(lngInsertInd) = ";" & strString
            End If
            lngInsertInd = lngInsertInd + 1

        Next lngInd

        ' Re-populate animal box.
        PopulateCritterBox()
        cmdLoad.Enabled = Not cboCritterBox.Text = ""
        cmdDelete.Enabled = cboCritterBox.Items.Count > 0

    End Sub

    ''' <summary>
    ''' Clears the inputs and makes sure a layer is selected. If none is, the focus map's first
    ''' layer is selected through the contents view and read again, so the map needs at least one
    ''' layer. Buttons stay off until a set is loaded or a rule added, and the field lists are
    ''' filled with "&lt;New Field&gt;" on top and selected.
    ''' </summary>
    Private Sub frmAttributeModelling_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim pDoc As IBasicDocument
        Dim pLayer As IFeatureLayer
        Dim pMxDoc As IMxDocument
        Dim pContView As IContentsView

        txtLayer.Text = ""
        lstQueryList.Text = ""
        txtAttributeValue.Text = ""
        txtQuery.Text = ""
        txtLayer.Enabled = False

        pDoc = m_pArcMapHook.Document
        pLayer = pDoc.SelectedLayer
        If pLayer Is Nothing Then
            pMxDoc = m_pArcMapHook.Document
            pContView = pMxDoc.CurrentContentsView
            pContView.SelectedItem = Map.Layer(0)
            pMxDoc.UpdateContents()
            pLayer = pDoc.SelectedLayer
        End If
        cmdRemoveAll.Enabled = lstQueryList.Items.Count > 0
        cmdSave.Enabled = lstQueryList.Items.Count > 0
        cmdRemoveEdit.Enabled = Not lstQueryList.SelectedIndex = -1
        cmdAdd.Enabled = Not txtQuery.Text = "" And Not txtAttributeValue.Text = ""
        cmdLoad.Enabled = False
        cmdSave.Enabled = False
        cmdDelete.Enabled = False
        cmdRun.Enabled = False

        txtLayer.Text = pLayer.Name
        CommonProcesses.PopulateFieldListBox(pLayer, cboViewFields)
        CommonProcesses.PopulateFieldListBox(pLayer, cboTargetField)
        cboTargetField.Items.Insert(0, "<New Field>")
        cboTargetField.SelectedIndex = 0

    End Sub

    Private Sub lstQueryList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstQueryList.SelectedIndexChanged

        cmdRemoveEdit.Enabled = Not lstQueryList.SelectedIndex = -1

    End Sub

    Private Sub txtAttributeValue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAttributeValue.TextChanged

        cmdAdd.Enabled = Not txtQuery.Text = "" And Not txtAttributeValue.Text = ""

    End Sub

    Private Sub txtQuery_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtQuery.TextChanged

        cmdAdd.Enabled = Not txtQuery.Text = "" And Not txtAttributeValue.Text = ""

    End Sub

    ''' <summary>
    ''' Scans each list entry for "[name]" pairs from left to right and checks each name against the
    ''' selected layer's class. The first missing name is reported and the function returns False.
    ''' For "5   [A] &gt; 2 AND [B] &lt; 3", A is checked and then B. Entries with no brackets pass.
    ''' </summary>
    Private Function CheckFieldExistence() As Boolean

        Dim pDoc As IBasicDocument
        Dim pLayer As IFeatureLayer
        Dim pFeatCls As IFeatureClass
        Dim lngInd As Short
        Dim strQuery, strField As String
        Dim lngStartPos, lngEndPos As Short

        pDoc = m_pArcMapHook.Document
        pLayer = pDoc.SelectedLayer
        pFeatCls = pLayer.FeatureClass

        ' Get layer to work on.
        For lngInd = 0 To lstQueryList.Items.Count - 1
            strQuery = lstQueryList.Items.Item(lngInd)

            ' Get query.
            Do While InStr(strQuery, "[") > 0

                ' Select the attribues defined by the query on that layer.
                lngStartPos = InStr(strQuery, "[")
                lngEndPos = InStr(strQuery, "]")
                strField = Mid(strQuery, lngStartPos + 1, lngEndPos - (lngStartPos + 1))
                If pFeatCls.FindField(strField) = -1 Then
                    MsgBox("Field """ & strField & """ could not be found in the selected layer.", MsgBoxStyle.Exclamation, "Field Missing")
                    Return False
                End If
                ' The text after "]" is kept, so the next loop finds the next pair.
                strQuery = Mid(strQuery, lngEndPos + 1)

            Loop

        Next lngInd

        Return True

    End Function

    ''' <summary>
    ''' Finds the header whose text after the first character equals the combo text, untrimmed, then
    ''' lists each following line until a blank line or the end of the array. "$3|[COVER] = 2" is
    ''' shown as "3   [COVER] = 2", and file order is kept, so saving again keeps the same order.
    ''' </summary>
    Private Sub PopulateQueryList()

        Dim lngInd As Short
        Dim strLine, strEquation, strQuery As String
        Dim blnCritterFound As Boolean

        blnCritterFound = False
        lstQueryList.Items.Clear()

        ' Search for right queryset has been selected.
        For lngInd = 0 To UBound(m_strFileContents)
            strLine = m_strFileContents(lngInd)
            If Mid(strLine, 2) = cboCritterBox.Text Then
                blnCritterFound = True
                lstQueryList.Text = ""
            ElseIf blnCritterFound = True Then
                If strLine = "" Then
                    blnCritterFound = False
                    Exit For
                End If
                ' Starting at character 2 drops the "$" or ";" marker, and the position of "|"
                ' minus 2 is the value's length.
                strEquation = Mid(strLine, 2, InStr(strLine, "|") - 2)
                strQuery = Mid(strLine, InStr(strLine, "|") + 1)
                lstQueryList.Items.Add(strEquation & "   " & strQuery)
            End If
        Next lngInd

    End Sub

    ''' <summary>
    ''' Rebuilds the combo box from the header names and leaves nothing selected, so Load stays
    ''' disabled until a name is picked.
    ''' </summary>
    Private Sub PopulateCritterBox()

        Dim lngInd As Short
        Dim strHeaders() As String

        ' Populate critter box with critter names.
        On Error Resume Next
        ' When GetHeaders returns Nothing, reading element 0 raises error 91. Under Resume Next,
        ' execution then carries on into the If block, where the box is cleared and the routine
        ' returns.
        strHeaders = GetHeaders()
        If strHeaders(0) = "<!-BAD -*- DATA-!>" Then
            If Err.Number = 91 Then
                cboCritterBox.Items.Clear()
                Exit Sub
            End If
        End If

        cboCritterBox.Items.Clear()
        For lngInd = 0 To UBound(strHeaders)
            cboCritterBox.Items.Add(strHeaders(lngInd))
        Next
        cboCritterBox.SelectedIndex = -1

    End Sub


End Class
