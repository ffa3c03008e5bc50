Option Strict Off
Option Explicit On

''' <summary>
''' About box: the product's name and version as the plug-in's own assembly gives them.
''' </summary>
Public Class AboutForm2

    Private Sub AboutForm2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        Dim info As New ApplicationServices.AssemblyInfo(Me.GetType().Assembly)
        Me.Text = "About " & info.ProductName
        lblProduct.Text = info.ProductName & vbNewLine & "Version " & info.Version.ToString
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
