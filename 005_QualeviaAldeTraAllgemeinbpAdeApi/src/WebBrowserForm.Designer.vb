<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class WebBrowserForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer = Nothing
    Friend WithEvents WebBrowser As New Microsoft.Web.WebView2.WinForms.WebView2

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(WebBrowserForm))
        WebBrowser = New Microsoft.Web.WebView2.WinForms.WebView2()
        CType(WebBrowser, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' WebBrowser
        ' 
        WebBrowser.AllowExternalDrop = True
        WebBrowser.CreationProperties = Nothing
        WebBrowser.DefaultBackgroundColor = Color.White
        WebBrowser.Dock = DockStyle.Fill
        WebBrowser.Location = New Point(0, 0)
        WebBrowser.MinimumSize = New Size(20, 20)
        WebBrowser.Name = "WebBrowser"
        WebBrowser.Size = New Size(968, 670)
        WebBrowser.TabIndex = 0
        WebBrowser.ZoomFactor = 1R
        ' 
        ' WebBrowserForm
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(968, 670)
        Controls.Add(WebBrowser)
        HelpButton = True
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        KeyPreview = True
        Name = "WebBrowserForm"
        Text = "ausschreiben.de"
        CType(WebBrowser, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

End Class
