''' <summary>
''' Form whose OK button click handler simply closes the form.
''' </summary>
Public Class frmCalibrationData

    Private Sub btnCalOK_Click(sender As System.Object, e As System.EventArgs) Handles btnCalOK.Click
        Me.Close()
    End Sub
End Class
