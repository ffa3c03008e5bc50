Option Strict Off
Option Explicit On

''' <summary>
''' Asks for any number of items of a list. Cancel clears the selection, which is the only sign of
''' Cancel to MultiChoiceListInput.
''' </summary>
Public Class MultiSelectForm

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        lstDataSet.ClearSelected()
        Me.Close()
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
