''' <summary>
''' Sets the about box label, on load, to the product name with its assembly version on the next
''' line.
''' </summary>
Public Class frmAboutBox

    Private Sub frmAboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblAbout.Text = My.Application.Info.ProductName & vbNewLine & "Version " & My.Application.Info.Version.ToString()
    End Sub
End Class
