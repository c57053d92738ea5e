<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplashScreen
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If

        Finally
            Threading.Thread.Sleep(200)
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplashScreen))
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblLicenseTo = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblEdition = New System.Windows.Forms.Label
        Me.lblAppKuerzel = New System.Windows.Forms.Label
        Me.lblAppLangtext = New System.Windows.Forms.Label
        Me.lblCorporateData_Customer = New System.Windows.Forms.Label
        Me.lblRunMode = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(171, Byte), Integer))
        Me.lblVersion.Location = New System.Drawing.Point(210, 110)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(99, 14)
        Me.lblVersion.TabIndex = 13
        Me.lblVersion.Text = "Version {0}.{1:00}"
        '
        'lblLicenseTo
        '
        Me.lblLicenseTo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblLicenseTo.AutoSize = True
        Me.lblLicenseTo.BackColor = System.Drawing.Color.Transparent
        Me.lblLicenseTo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicenseTo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(171, Byte), Integer))
        Me.lblLicenseTo.Location = New System.Drawing.Point(210, 144)
        Me.lblLicenseTo.Name = "lblLicenseTo"
        Me.lblLicenseTo.Size = New System.Drawing.Size(81, 14)
        Me.lblLicenseTo.TabIndex = 17
        Me.lblLicenseTo.Text = "Lizenziert für"
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'lblEdition
        '
        Me.lblEdition.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblEdition.AutoSize = True
        Me.lblEdition.BackColor = System.Drawing.Color.Transparent
        Me.lblEdition.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEdition.ForeColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(171, Byte), Integer))
        Me.lblEdition.Location = New System.Drawing.Point(210, 96)
        Me.lblEdition.Name = "lblEdition"
        Me.lblEdition.Size = New System.Drawing.Size(118, 14)
        Me.lblEdition.TabIndex = 18
        Me.lblEdition.Text = "Professional-Edition"
        '
        'lblAppKuerzel
        '
        Me.lblAppKuerzel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblAppKuerzel.AutoSize = True
        Me.lblAppKuerzel.BackColor = System.Drawing.Color.Transparent
        Me.lblAppKuerzel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppKuerzel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.lblAppKuerzel.Location = New System.Drawing.Point(15, 96)
        Me.lblAppKuerzel.Name = "lblAppKuerzel"
        Me.lblAppKuerzel.Size = New System.Drawing.Size(144, 22)
        Me.lblAppKuerzel.TabIndex = 19
        Me.lblAppKuerzel.Text = "APP-KUERZEL"
        '
        'lblAppLangtext
        '
        Me.lblAppLangtext.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblAppLangtext.AutoSize = True
        Me.lblAppLangtext.BackColor = System.Drawing.Color.Transparent
        Me.lblAppLangtext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppLangtext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.lblAppLangtext.Location = New System.Drawing.Point(16, 144)
        Me.lblAppLangtext.Name = "lblAppLangtext"
        Me.lblAppLangtext.Size = New System.Drawing.Size(73, 14)
        Me.lblAppLangtext.TabIndex = 20
        Me.lblAppLangtext.Text = "APP-Langtext"
        '
        'lblCorporateData_Customer
        '
        Me.lblCorporateData_Customer.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblCorporateData_Customer.AutoSize = True
        Me.lblCorporateData_Customer.BackColor = System.Drawing.Color.Transparent
        Me.lblCorporateData_Customer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCorporateData_Customer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.lblCorporateData_Customer.Location = New System.Drawing.Point(210, 158)
        Me.lblCorporateData_Customer.Name = "lblCorporateData_Customer"
        Me.lblCorporateData_Customer.Size = New System.Drawing.Size(38, 14)
        Me.lblCorporateData_Customer.TabIndex = 21
        Me.lblCorporateData_Customer.Text = "Kunde"
        '
        'lblRunMode
        '
        Me.lblRunMode.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblRunMode.AutoSize = True
        Me.lblRunMode.BackColor = System.Drawing.Color.Transparent
        Me.lblRunMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRunMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.lblRunMode.Location = New System.Drawing.Point(210, 38)
        Me.lblRunMode.Name = "lblRunMode"
        Me.lblRunMode.Size = New System.Drawing.Size(52, 14)
        Me.lblRunMode.TabIndex = 22
        Me.lblRunMode.Text = "Runmode"
        '
        'frmSplashScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Fuchsia
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(400, 256)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblRunMode)
        Me.Controls.Add(Me.lblCorporateData_Customer)
        Me.Controls.Add(Me.lblAppLangtext)
        Me.Controls.Add(Me.lblAppKuerzel)
        Me.Controls.Add(Me.lblEdition)
        Me.Controls.Add(Me.lblLicenseTo)
        Me.Controls.Add(Me.lblVersion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplashScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Fuchsia
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblLicenseTo As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblEdition As System.Windows.Forms.Label
    Friend WithEvents lblAppKuerzel As System.Windows.Forms.Label
    Friend WithEvents lblAppLangtext As System.Windows.Forms.Label
    Friend WithEvents lblCorporateData_Customer As System.Windows.Forms.Label
    Friend WithEvents lblRunMode As System.Windows.Forms.Label

End Class
