' Manages a file of batch patch-analysis commands from a form. The current batch file path lives
' in the form's text box, and a default path is read from and written to the [PatchBatch] section
' of the shared ini file. Loading the form fills the box from the ini file, the create, load and
' set-default buttons change the box or the ini entry, and each change of the box re-runs
' EnableButtons. Run reads the batch file line by line, splits each line into a command name,
' plain values and an optional bracketed list, and hands them to a spatial statistics form or a
' core creation form. The ini and view readers both use file number 1 and the run uses 11, so
' those reads must not overlap.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports ESRI.ArcGIS.Framework

Public Class BatchForm

    ''' <summary>
    ''' Application handle set by the caller through ArcMapHook and passed to the forms the run step
    ''' creates.
    ''' </summary>
    Private m_pArcMapHook As IApplication
    Private m_saveDialog As SaveFileDialog

    Private ReadOnly Property cmnDlgSave() As SaveFileDialog
        Get
            ' Creates the save dialog on first use and then reuses it, so its filter and last file
            ' name carry over between clicks.
            If m_saveDialog Is Nothing Then
                m_saveDialog = New SaveFileDialog
            End If
            Return m_saveDialog
        End Get
    End Property

    Public Property ArcMapHook() As IApplication
        Get
            Return m_pArcMapHook
        End Get
        Set(ByVal value As IApplication)
            m_pArcMapHook = value
        End Set
    End Property

    ' Get the path to the patch batch file from the ini file
    Public Function GetPatchBatchFromINI() As String
        ' Errors are not raised here; the read after the section header is instead checked for
        ' Err.Number 62, input past end of file, which means the header was the last line.
        On Error Resume Next
        GetPatchBatchFromINI = ""

        If Not File.Exists(CommonProcesses.iniFileName) Then
            MsgBox("'" & CommonProcesses.iniFileName & "' could not be found.  Cannot continue.", MsgBoxStyle.OkOnly, "Missing system file")
            Exit Function
        End If

        FileOpen(1, CommonProcesses.iniFileName, OpenMode.Input)
        Dim LineRead As String

        'Read the ini file and assign values to the variables
        Do While Not EOF(1)
            LineRead = LineInput(1)
            ' The loop goes on after a match, so if the header appears more than once, the value
            ' under the last one is returned.
            If LineRead = "[PatchBatch]" Then
                LineRead = LineInput(1)
                If VB.Err.Number = 62 Then
                    GetPatchBatchFromINI = "" 'input past end of file, therefore PatchPath doesn't exist
                    FileClose(1)
                    Exit Function
                End If
                GetPatchBatchFromINI = LineRead
                ' Keeps the trimmed text after the first equals sign, so 'Location= C:\a.pa' gives
                ' 'C:\a.pa'; with no equals sign, InStr returns 0 and the whole trimmed line is
                ' kept.
                GetPatchBatchFromINI = Trim(Mid(GetPatchBatchFromINI, InStr(GetPatchBatchFromINI, "=", CompareMethod.Binary) + 1))
            End If
        Loop
        FileClose(1)
    End Function

    ' Store the patch path in the ini file
    Public Sub SetPatchBatchInINI(ByVal value As String)
        If Not File.Exists(CommonProcesses.iniFileName) Then
            MsgBox("'" & CommonProcesses.iniFileName & "' could not be found.  Cannot continue.", MsgBoxStyle.OkOnly, "Missing system file")
            Exit Sub
        End If
        Dim found As Object
        Dim LineRead() As String
        Dim LineCount, LoopCount As Short

        ' Reads the whole ini file into memory first, because the same file is then reopened for
        ' output, which empties it before it is rewritten.
        LineCount = 0
        FileOpen(1, CommonProcesses.iniFileName, OpenMode.Input)
        Do While Not EOF(1)
            ReDim Preserve LineRead(LineCount)
            LineRead(LineCount) = LineInput(1)
            LineCount = LineCount + 1
        Loop
        FileClose(1)
        ' Turns the count into the last index; an empty file gives -1, so the loop below writes
        ' nothing.
        LineCount = LineCount - 1
        found = False

        FileOpen(1, CommonProcesses.iniFileName, OpenMode.Output)

        For LoopCount = 0 To LineCount
            ' The header is copied and followed by a fresh Location line, and LoopCount is
            ' advanced to skip the line after the header, which is taken to be the old value. If
            ' the header is absent, the file is written back unchanged and no section is added.
            If LineRead(LoopCount) = "[PatchBatch]" Then
                PrintLine(1, LineRead(LoopCount))
                PrintLine(1, "Location=" & value)
                LoopCount = LoopCount + 1
            Else
                PrintLine(1, LineRead(LoopCount))
            End If
        Next
        FileClose(1)
    End Sub


    Private Sub cmdChangeFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        cmnDlgSave.Filter = "Patch Batch(*.pa)|*.pa"
        cmnDlgSave.ShowDialog()
        ' Whatever FileName holds after the dialog closes goes into the box and, through
        ' SetPatchBatchInINI, into the ini file as the default.
        Me.txtBatchFileName.Text = cmnDlgSave.FileName
        SetPatchBatchInINI(txtBatchFileName.Text)
    End Sub


    Private Sub cmdClearFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClearFile.Click

        ' Clearing means deleting the file and creating it again empty, so it still exists
        ' afterwards and the run, view and clear buttons stay enabled.
        If File.Exists(txtBatchFileName.Text) Then
            Dim response As MsgBoxResult = MsgBox("Are you sure you want to delete everything from the batch file" & vbCrLf & txtBatchFileName.Text, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Confirm Deletion")
            If response = MsgBoxResult.Yes Then
                If File.Exists(txtBatchFileName.Text) Then
                    File.Delete(txtBatchFileName.Text)
                End If
                Dim sw As StreamWriter = System.IO.File.CreateText(txtBatchFileName.Text)
                sw.Close()
            End If
        End If
    End Sub

    Private Sub cmdRun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRun.Click
        Dim params() As String

        If Not File.Exists(txtBatchFileName.Text) Then
            MsgBox("The batch file '" & txtBatchFileName.Text & "' could not be found.  Aborting.", MsgBoxStyle.Exclamation, "File not found")
            Exit Sub
        End If

        Dim strLine As String
        Dim functionToRun As String
        Dim arrayText As String
        Dim ArrayParamCount As Short
        Dim ptr, i As Short
        Dim paramValue() As Object

        ' An error on any line, such as too few values or a failed conversion, ends the whole run
        ' at that line, so later lines are not run.
        Try
            ' Each line is one command: a name, a space, then comma-separated values, one of which
            ' may be a bracketed list such as [1,2,3].
            FileOpen(11, txtBatchFileName.Text, OpenMode.Input)
            Do While Not EOF(11)
                strLine = LineInput(11)
                ' A line without a list passes no list, whatever the lines before it held.
                params = Nothing
                'parse out the function call
                functionToRun = Trim(strLine.Substring(0, InStr(strLine, " ")))
                ArrayParamCount = 0 'count is 0-based
                ptr = 0
                ' The list is the text between the first [ and the first ]. Its comma count gives
                ' the upper bound, so [1,2,3] gives bound 2 and params holds "1", "2" and "3",
                ' untrimmed.
                If InStr(strLine, "[") > 0 Then
                    arrayText = Mid(strLine, InStr(strLine, "[") + 1, InStr(strLine, "]") - InStr(strLine, "[") - 1)
                    While InStr(1 + ptr, arrayText, ",") > 0
                        ptr = InStr(1 + ptr, arrayText, ",")
                        ArrayParamCount = ArrayParamCount + 1
                    End While
                    params = New String(ArrayParamCount) {}
                    ptr = 0
                    For i = 0 To ArrayParamCount
                        If InStr(1 + ptr, arrayText, ",") > 0 Then
                            params(i) = Mid(arrayText, 1 + ptr, InStr(1 + ptr, arrayText, ",") - 1 - ptr)
                            ptr = InStr(1 + ptr, arrayText, ",")
                        Else
                            params(i) = Mid(arrayText, 1 + ptr)
                        End If
                    Next i
                End If
                ' Counts every comma on the line and subtracts those inside the list, leaving the
                ' upper bound of the top-level values; for 'RunSpatialStats a,b,[x,y],c' that is 4
                ' - 1 = 3, so paramValue runs from 0 to 3.
                i = 0
                ptr = 0
                While InStr(1 + ptr, strLine, ",") > 0
                    ptr = InStr(1 + ptr, strLine, ",")
                    i = i + 1
                End While
                ArrayParamCount = i - ArrayParamCount
                ReDim paramValue(ArrayParamCount)
                ' Scanning starts after the first space, so the command name is not part of any
                ' value.
                ptr = InStr(strLine, " ")
                For i = 0 To ArrayParamCount
                    If InStr(1 + ptr, strLine, ",") > 0 Then
                        ' If the next comma lies beyond the next [, the current value is the list:
                        ' the scan jumps to the first comma after ] and the slot gets the marker
                        ' <<ARRAY>>. With no [ ahead, InStr gives 0 and the difference is also
                        ' positive, so the inner test sends that case to the plain branch. In the
                        ' example, slots 0 and 1 take 'a' and 'b', slot 2 becomes <<ARRAY>>, and
                        ' slot 3 takes 'c'.
                        If InStr(1 + ptr, strLine, ",") - InStr(1 + ptr, strLine, "[") > 0 Then
                            If InStr(1 + ptr, strLine, "[") <> 0 Then
                                ptr = InStr(InStr(strLine, "]"), strLine, ",")
                                paramValue(i) = "<<ARRAY>>"
                            Else
                                paramValue(i) = Trim(Mid(strLine, 1 + ptr, InStr(1 + ptr, strLine, ",") - 1 - ptr))
                                ptr = InStr(1 + ptr, strLine, ",")
                            End If
                        Else
                            paramValue(i) = Trim(Mid(strLine, 1 + ptr, InStr(1 + ptr, strLine, ",") - 1 - ptr))
                            ptr = InStr(1 + ptr, strLine, ",")
                        End If
                    ElseIf InStr(1 + ptr, strLine, "[") > 0 Then
                        paramValue(i) = "<<ARRAY>>"
                    Else
                        paramValue(i) = Trim(Mid(strLine, 1 + ptr))
                    End If
                Next i

                ' Positions are fixed per command: RunSpatialStats takes slots 1 to 6, the parsed
                ' list in place of slot 7, and slots 8 and 9, while slot 0 is not passed;
                ' CreateCores takes slots 0 to 6. CType converts the text to Boolean, so those
                ' slots need values such as True or False. A line with any other name is skipped
                ' without a message.
                If UCase(functionToRun) = "RUNSPATIALSTATS" Then
                    Dim spatialStatsFrm As New SpatialStatisticsForm(ArcMapHook)
                    spatialStatsFrm.RunSpatialStats(CType(paramValue(1), String), CType(paramValue(2), String), CType(paramValue(3), Boolean), _
                    CType(paramValue(4), Boolean), CType(paramValue(5), String), CType(paramValue(6), Boolean), params, _
                    CType(paramValue(8), Boolean), CType(paramValue(9), Boolean))
                    spatialStatsFrm = Nothing
                ElseIf UCase(functionToRun) = "CREATECORES" Then
                    Dim coresfrm As New CreateCoresForm(m_pArcMapHook)
                    coresfrm.CreateCores(CType(paramValue(0), String), CType(paramValue(1), String), CType(paramValue(2), String), _
                    CType(paramValue(3), String), CType(paramValue(4), String), CType(paramValue(5), Boolean), _
                    CType(paramValue(6), Boolean))
                    coresfrm = Nothing
                End If
            Loop
            FileClose(11)
        Catch theEx As Exception
            ' Release file number 11 so a later run can open the batch file again.
            FileClose(11)
            MsgBox(theEx.Message)
        End Try
    End Sub

    Private Sub cmdView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdView.Click
        Dim tempLine As String
        Dim display As New MultiLineDisplayForm

        Try
            ' The file is copied into the text box one line at a time, each followed by a newline,
            ' before the read-only dialog is shown modally.
            If File.Exists(txtBatchFileName.Text) Then
                FileOpen(1, txtBatchFileName.Text, OpenMode.Input)
                display.txtDisplay.ReadOnly = True
                display.Text = "Patch Analyst - Batch Processing"
                display.txtDisplay.Text = ""
                While Not EOF(1)
                    tempLine = LineInput(1)
                    display.txtDisplay.Text = display.txtDisplay.Text & tempLine & vbNewLine
                End While
                FileClose(1)

                display.ShowDialog()
                display.Close()
            Else
                MsgBox("The batch file could not be found." & vbNewLine & "Nothing to display.", MsgBoxStyle.Exclamation, "File not found")
            End If
        Catch theEx As Exception
            ' Releases file number 1 so GetPatchBatchFromINI and later views can open it again.
            FileClose(1)
            MsgBox(theEx.Message)
        End Try

    End Sub

    Private Sub frmBatch_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Setting the text raises TextChanged, which calls EnableButtons; the explicit call also
        ' covers the case where the ini value equals the current text and no event fires.
        txtBatchFileName.Text = GetPatchBatchFromINI()
        EnableButtons()
    End Sub

    Private Sub createBatchFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles createBatchFileButton.Click
        Dim saveDialog As New SaveFileDialog
        saveDialog.Filter = "Patch Batch(*.pa)|*.pa"
        If saveDialog.ShowDialog() = DialogResult.OK Then
            ' An existing file of that name is replaced by an empty one. The label drops 'Default'
            ' because the new file is not yet the ini entry.
            If File.Exists(saveDialog.FileName) Then
                File.Delete(saveDialog.FileName)
            End If
            Dim sw As StreamWriter = System.IO.File.CreateText(saveDialog.FileName)
            sw.Close()
            txtBatchFileName.Text = saveDialog.FileName
            fileLocationLabel.Text = "Batch File Location:"
        End If
    End Sub

    Private Sub loadBatchFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles loadBatchFileButton.Click
        Dim loadDialog As New OpenFileDialog
        loadDialog.Filter = "Patch Batch(*.pa)|*.pa"
        ' Starts the dialog in the current file's folder when that file exists.
        If File.Exists(txtBatchFileName.Text) Then
            loadDialog.InitialDirectory = Path.GetDirectoryName(txtBatchFileName.Text)
        End If
        If loadDialog.ShowDialog() = DialogResult.OK Then
            txtBatchFileName.Text = loadDialog.FileName
            fileLocationLabel.Text = "Batch File Location:"
        End If
    End Sub

    Private Sub SetCurrentAsDefaultButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetCurrentAsDefaultButton.Click
        ' After the write, the box matches the ini value, so EnableButtons turns this button off.
        SetPatchBatchInINI(txtBatchFileName.Text)
        fileLocationLabel.Text = "Default Batch File Location:"
        EnableButtons()
    End Sub

    Private Sub txtBatchFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBatchFileName.TextChanged
        ' Runs on every edit of the box, and each run re-reads the ini file whenever the path
        ' exists.
        EnableButtons()
    End Sub

    Private Sub EnableButtons()
        ' Run, clear and view need an existing file; set-as-default is enabled only when the path
        ' exists and differs from the ini value.
        Me.cmdRun.Enabled = File.Exists(Me.txtBatchFileName.Text)
        Me.cmdClearFile.Enabled = File.Exists(Me.txtBatchFileName.Text)
        Me.cmdView.Enabled = File.Exists(Me.txtBatchFileName.Text)
        If File.Exists(Me.txtBatchFileName.Text) Then
            Me.SetCurrentAsDefaultButton.Enabled = Me.txtBatchFileName.Text <> GetPatchBatchFromINI()
        Else
            Me.SetCurrentAsDefaultButton.Enabled = False
        End If
    End Sub

End Class
