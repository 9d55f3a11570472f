''' <summary>
''' A small window that tells the user what the program is doing; its buttons answer with their
''' DialogResult when it is shown as a dialog.
''' </summary>
Public Class frmPrompt
End Class
