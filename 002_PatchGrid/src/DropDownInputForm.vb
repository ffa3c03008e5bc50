' Dialog whose result is lstDataSet.Text once it closes: OK leaves the chosen text in place, while
' Cancel blanks it before closing.
Option Strict Off
Option Explicit On

Public Class DropDownInputForm
	
	
    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        lstDataSet.Text = ""
        Me.Close()
    End Sub
	
	Private Sub frmDropdownInputBox_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
		' Clears the title bar each time the form loads, replacing any caption set in the
		' designer.
		Me.Text = ""
	End Sub
	
    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
