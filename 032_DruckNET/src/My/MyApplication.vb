Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' An exception that the program does not handle: the message is shown and the program ends.
        ''' frmPreview's thread exception handler, which takes the exceptions of the running preview,
        ''' hands them here until a restart after a crash (";C") shows its preview, so that a second
        ''' crash ends the program instead of restarting it again.
        ''' </summary>
        Friend Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs)
            MsgBox(Trt("Das Druck-Modul ist auf einen unbehandelten Fehler aufgelaufen und wird beendet.") & vbCrLf & vbCrLf & e.Exception.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, Trt("QUALEVIA Druck-Modul"))
            If e.ExitApplication Then End
        End Sub
    End Class
End Namespace
