Namespace My

    ''' <summary>
    ''' The start of Druck.Net.exe: the print preview is the main form, and the program ends when it
    ''' closes. The host starts it with "[PRG:]job file;mode;flag;anchor page[;C]".
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Druck.NET.frmPreview
        End Sub
    End Class
End Namespace
