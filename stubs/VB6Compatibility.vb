' Stand-in for Microsoft.VisualBasic.Compatibility, which is not on this machine: only the
' members LT51View calls. Format hands on to Microsoft.VisualBasic.Strings.Format.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support
        ''' <summary>
        ''' As VB6 did, a string that holds a number is formatted as that number, and any other
        ''' string is given back as it is.
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If TypeOf Expression Is String Then
                If Not IsNumeric(Expression) Then Return CStr(Expression)
                Expression = CDbl(Expression)
            End If
            Return Strings.Format(Expression, Style)
        End Function
    End Module

    ''' <summary>
    ''' A string that always holds MaxChars characters: shorter values are padded with spaces,
    ''' longer ones cut.
    ''' </summary>
    Public Class FixedLengthString
        Private ReadOnly MaxChars As Integer
        Private Text As String

        Public Sub New(ByVal MaxChars As Integer)
            Me.MaxChars = MaxChars
            Value = ""
        End Sub

        Public Property Value() As String
            Get
                Return Text
            End Get
            Set(ByVal NewValue As String)
                Text = Strings.Left(If(NewValue, "") & Space(MaxChars), MaxChars)
            End Set
        End Property
    End Class

End Namespace
