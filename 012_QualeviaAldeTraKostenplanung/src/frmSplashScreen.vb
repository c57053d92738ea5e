''' <summary>
''' Splash window that shows program, version, licensee and edition. Load fills the labels. The
''' program is picked by the assembly name, the version comes from the ini entry, the customer from
''' the licensing object, and the edition from license flags. A one-shot timer pulls the window to
''' the front once after loading. The mouse handlers let the borderless window be dragged, with
''' MouseDown storing the grab point that MouseMove measures against.
''' </summary>
Public NotInheritable Class frmSplashScreen

    Private Delegate Sub ChangeOpacityDelegate()

    ''' <summary>
    ''' Window class-style bit that CreateParams ORs in; it only takes effect when the window handle
    ''' is created.
    ''' </summary>
    Private Const CS_DROPSHADOW As Integer = &H20000

    Private Sub frmSplashScreen_Activated(sender As Object, e As EventArgs) Handles Me.Activated

    End Sub

    Private Sub frmSplashScreen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    'Dropshadow für das aktuelle Formular
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or CS_DROPSHADOW
            Return cp
        End Get
    End Property

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' The flag is static, so with a debugger attached cross-thread checks are off for every
        ' control in the process, not just this form.
        If Debugger.IsAttached = True Then
            Control.CheckForIllegalCrossThreadCalls = False
        End If

        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch

    End Sub

    Private Sub ChangeOpacity()
        On Error Resume Next

    End Sub

    ''' <summary>
    ''' Pointer position inside the form at the last left press; MouseMove measures drag offsets
    ''' against it.
    ''' </summary>
    Private _X_MouseMove As Integer = 0, _Y_MouseMove As Integer = 0

    Private Sub frmSplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Timer1.Enabled = True

        'CI/CD
        Dim eAppId As KonstantenNET.enumAppID = Nothing

        ' The three checks run in order, so if the name holds several keywords the last match
        ' wins; with no match eAppId stays Nothing, the enum's zero value.
        If My.Application.Info.AssemblyName.ToUpper.Contains("Kostenplanung".ToUpper) Then
            eAppId = KonstantenNET.enumAppID.BP_KPL
        End If

        If My.Application.Info.AssemblyName.ToUpper.Contains("bpEleStarter".ToUpper) Then
            eAppId = KonstantenNET.enumAppID.BP_ELEKAT
        End If
        If My.Application.Info.AssemblyName.ToUpper.Contains("AdressManager".ToUpper) Then
            eAppId = KonstantenNET.enumAppID.BP_ADR
        End If
        'CI/CD

        'Wenn wir hier ein Programm haben, .....
        Dim sAppKuerzel As String = "??"
        ' The placeholder texts go into the lookup below; the labels show whatever the two
        ' variables hold after it returns.
        Dim sAppLangtext As String = "????"

        KonstantenNET.GetAppKuerzelUndLangtextByAppId(eAppId, sAppKuerzel, sAppLangtext)

        lblAppKuerzel.Text = sAppKuerzel
        lblAppLangtext.Text = sAppLangtext

        Me.lblLicenseTo.Text = ModAllgTranNet.Trt("Lizenziert für")

        Me.lblVersion.Text = ModBpIniNET.Bechwin_Eintrag("Programm Version", "Version", "")

        Dim oBplcs As New bp_Runtime.bp_LS

        Dim ocorp As bp_Runtime.typeCorporateData = oBplcs.CorporateData_Customer
        ' Firm and name go on two lines; if both are empty only the newline remains, which Trim
        ' removes, so the edition check below sees an empty customer.
        Me.lblCorporateData_Customer.Text = ocorp.sFirm + Microsoft.VisualBasic.ControlChars.NewLine + ocorp.sName

        ocorp = Nothing
        ' The licensing object is released at once when it is a COM object, since only the copied
        ' corporate data is needed.
        If System.Runtime.InteropServices.Marshal.IsComObject(oBplcs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oBplcs)

        Me.lblEdition.Text = ModAllgTranNet.Trt("Professional-Edition")

        ' Order sets priority: student, then a positive project limit, then no license or empty
        ' customer; otherwise Professional stays. For example, a student license with
        ' MaxProjektAnzahl 5 shows Studenten-Edition.
        If modLicenseServerNET.IsStudent Then
            Me.lblEdition.Text = ModAllgTranNet.Trt("Studenten-Edition")
        ElseIf modLicenseServerNET.MaxProjektAnzahl > 0 Then
            Me.lblEdition.Text = ModAllgTranNet.Trt("Take 5-Edition")
        ElseIf modLicenseServerNET.bNO_LIZ Or Me.lblCorporateData_Customer.Text.Trim = "" Then
            Me.lblEdition.Text = ModAllgTranNet.Trt("Qualevia BIT Edition")
        End If

        If modDebug.IsDesignNET Then
            Me.lblRunMode.Text = "Runmode: DEBUG"
        Else
            Me.lblRunMode.Text = ""
        End If


    End Sub


    Private Sub frmSplashScreen_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        _X_MouseMove = e.X
        _Y_MouseMove = e.Y
        Me.Cursor = Cursors.Hand

    End Sub

    Private Sub frmSplashScreen_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub frmSplashScreen_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' e.X/e.Y are form-relative, so after each move the pointer sits at the stored grab point
    ''' again; pressing at (10,20) and moving to (15,18) shifts the form by +5 and -2.
    ''' </summary>
    Private Sub frmSplashScreen_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim newx As Integer = e.X
            Dim newy As Integer = e.Y

            Dim iXDelta As Integer = newx - _X_MouseMove

            Dim iYDelta As Integer = newy - _Y_MouseMove

            Me.Left += iXDelta

            Me.Top += iYDelta
        End If
    End Sub


    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Setting TopMost on and off raises the form once without keeping it above other windows;
        ' the timer then switches itself off, so this runs a single time.
        Me.TopLevel = True
        Me.TopMost = True
        Me.TopMost = False
        Timer1.Enabled = False
    End Sub

    Private Sub frmSplashScreen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Stops the timer so no pending tick touches a closing form.
        Timer1.Enabled = False
    End Sub

    Private Sub frmSplashScreen_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

    End Sub

End Class
