''' <summary>
''' An error in the exchange with the LT51; ConnectLT51 catches it by type.
''' </summary>
Public Class LT51Exception
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
