Namespace My

    Partial Friend Class MyApplication

        ' An error that a handler leaves uncaught is shown as the handlers show theirs, and the
        ' program goes on, as Windows Forms lets it on Windows; under Mono it would end the program.
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            MsgBox(e.Exception.Message)
            e.ExitApplication = False
        End Sub

    End Class

End Namespace
