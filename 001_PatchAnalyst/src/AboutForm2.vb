Option Strict Off
Option Explicit On

''' <summary>
''' About box: the product's name and version as the assembly gives them.
''' </summary>
Public Class AboutForm2

    Private Sub AboutForm2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        Me.Text = "About " & My.Application.Info.ProductName
        lblProduct.Text = My.Application.Info.ProductName & vbNewLine & "Version " & My.Application.Info.Version.ToString
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
