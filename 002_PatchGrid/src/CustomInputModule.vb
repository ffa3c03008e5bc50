' Wraps a folder browser, a save-file dialog and a drop-down form so callers can ask the user for
' a folder, an output path or a choice from a list. Each returns an empty string when the user
' cancels or makes no choice.
Imports System.Windows.Forms
Module CustomInputModule

    Function GetDirectory(Optional ByRef Description As String = "") As String
        'Purpose: Show Directory Selector Form and return Path
        Dim FolderDIA As New FolderBrowserDialog
        If Description <> "" Then FolderDIA.Description = Description

        If FolderDIA.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return FolderDIA.SelectedPath
        Else
            Return ""
        End If
    End Function

    Function GetSaveLocation() As String
        Dim SaveFileDia As New SaveFileDialog
        SaveFileDia.Filter = "Grids |*."
        SaveFileDia.OverwritePrompt = True
        ' AddExtension is off, so the name is returned exactly as typed, which suits extensionless
        ' grid outputs.
        SaveFileDia.AddExtension = False
        If SaveFileDia.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return SaveFileDia.FileName
        Else
            Return ""
        End If
    End Function


    Function ListInput(Optional ByRef Description As String = "", Optional ByRef List As Object = Nothing, Optional ByRef Title As String = "") As String
        Dim i As Int16
        Dim selection As String
        Dim dsform As New DropDownInputForm
        ' List must be an array; the loop reads indexes 0 to UBound, so a missing list fails here.
        For i = 0 To UBound(List)
            dsform.lstDataSet.Items.Add(List(i))
        Next
        dsform.Text = IIf(Title <> "", Title, "")
        dsform.lblDescription.Text = IIf(Description <> "", Description, "")
        ' The text is cleared before showing the form, so closing it without a choice returns "".
        dsform.lstDataSet.Text = ""
        dsform.ShowDialog()
        selection = dsform.lstDataSet.Text
        dsform.Dispose()
        dsform = Nothing
        Return selection
    End Function

End Module
