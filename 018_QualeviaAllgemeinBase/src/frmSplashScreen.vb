' Shows a splash window describing the running application and its license. On load it picks an
' application ID from the assembly name and fills labels with that ID's code and long text, the
' translated license and edition texts, the version, the customer firm and name, and a debug
' marker. A left-button drag moves the window. A one-shot timer started in Load brings the window
' to the front on its first tick, and the window class is created with a drop shadow.
Imports System.Reflection
Public NotInheritable Class frmSplashScreen

    ''' <summary>
    ''' Cursor position inside the form at the last mouse press; MouseMove measures each drag step
    ''' from this point.
    ''' </summary>
    Private _X_MouseMove As Integer = 0
    Private _Y_MouseMove As Integer = 0

#Region "Konstruktor"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If System.Diagnostics.Debugger.IsAttached = True Then
            Control.CheckForIllegalCrossThreadCalls = False
        End If

        Me.BackgroundImageLayout = ImageLayout.Stretch
    End Sub

    Private Sub ChangeOpacity()
        On Error Resume Next
    End Sub
#End Region

#Region "Load"
    Private Sub frmSplashScreen_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Timer1.Enabled = True

        ' Starts at 0, and the checks below run in order with the last match winning. A name
        ' containing both bpEleStarter and Kostenplanung therefore ends as BP_ELEKAT. Case is
        ' ignored by upper-casing both sides.
        Dim currentAppId As KonstantenNET.enumAppID = 0

        If My.Application.Info.AssemblyName.ToUpper.Contains("Kostenplanung".ToUpper) Then
            currentAppId = KonstantenNET.enumAppID.BP_KPL
        End If
        If My.Application.Info.AssemblyName.ToUpper.Contains("bpEleStarter".ToUpper) Then
            currentAppId = KonstantenNET.enumAppID.BP_ELEKAT
        End If
        If My.Application.Info.AssemblyName.ToUpper.Contains("AdressManager".ToUpper) Then
            currentAppId = KonstantenNET.enumAppID.BP_ADR
        End If

        Dim appKuerzel As String = "??"
        Dim appLangtext As String = "????"
        KonstantenNET.GetAppKuerzelUndLangtextByAppId(currentAppId, appKuerzel, appLangtext)
        lblAppKuerzel.Text = appKuerzel
        lblAppLangtext.Text = appLangtext


        lblLicenseTo.Text = ModAllgTranNet.Trt("Lizenziert für")
        lblVersion.Text = ModBpIniNET.Calletra_Eintrag("Programm Version", "Version", "")
        Dim ls As New bp_Runtime.bp_LS

        With ls.CorporateData_Customer
            lblCorporateData_Customer.Text = .sFirm & vbNewLine & .sName
        End With
        ' Releases the COM reference at once when the object is a COM wrapper, instead of waiting
        ' for garbage collection.
        If System.Runtime.InteropServices.Marshal.IsComObject(ls) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(ls)


        ' Student comes first, then a positive MaxProjektAnzahl, then the fallback text when
        ' bNO_LIZ is set or the customer label is blank; otherwise the professional text stays.
        ' With an empty firm and name the label holds only vbNewLine, which Trim reduces to "".
        lblEdition.Text = ModAllgTranNet.Trt("Professional-Edition")
        If modLicenseServerNET.IsStudent Then
            lblEdition.Text = ModAllgTranNet.Trt("Studenten-Edition")
        Else
            If modLicenseServerNET.MaxProjektAnzahl > 0 Then
                lblEdition.Text = ModAllgTranNet.Trt("Take 5-Edition")
            Else
                If modLicenseServerNET.bNO_LIZ Or lblCorporateData_Customer.Text.Trim = "" Then
                    lblEdition.Text = ModAllgTranNet.Trt("Qualevia BIT Edition")
                End If
            End If
        End If


        If modDebug.IsDesignNET Then
            lblRunMode.Text = "Runmode: DEBUG"
        Else
            lblRunMode.Text = ""
        End If

    End Sub

#End Region

#Region "MouseDown + MouseMove, MouseLeave, MouseUp"
    Private Sub frmSplashScreen_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        _X_MouseMove = e.X
        _Y_MouseMove = e.Y
        Cursor = Cursors.Hand
    End Sub

    Private Sub frmSplashScreen_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Cursor = Cursors.Default
    End Sub

    Private Sub frmSplashScreen_MouseLeave(sender As Object, e As System.EventArgs) Handles MyBase.MouseLeave
        Cursor = Cursors.Default
    End Sub
    Private Sub frmSplashScreen_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim X_Move As Integer = e.X
            Dim Y_Move As Integer = e.Y
            ' Pressed at (10,10) and now at (15,12), the form moves 5 right and 2 down, so the
            ' cursor sits near (10,10) relative to the form again.
            Dim X_Pos As Integer = e.X - _X_MouseMove
            Dim Y_Pos As Integer = e.Y - _Y_MouseMove

            Left += X_Pos
            Top += Y_Pos
        End If

    End Sub
#End Region

#Region "Timer"
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        ' Switching TopMost on and straight off raises the window above others once without
        ' pinning it on top; disabling the timer limits this to the first tick.
        TopLevel = True
        TopMost = True
        TopMost = False

        Timer1.Enabled = False
    End Sub

#End Region


    Private Sub frmSplashScreen_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stops the timer so no tick touches the form once closing starts.
        Timer1.Enabled = False
    End Sub

#Region "Form Events"
    Private Sub frmSplashScreen_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged

    End Sub

    Private Delegate Sub ChangeOpacityDelegate()

#End Region

    Private Sub frmSplashScreen_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
    End Sub

    Private Sub frmSplashScreen_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Const CS_DROPSHADOW = &H20000
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            'Add the drop shadow flag to automatically draw 
            'shadows around Windows borders
            Dim cp As CreateParams = MyBase.CreateParams
            ' Or keeps the base class styles and adds the shadow bit; the property is read when
            ' the window handle is created.
            cp.ClassStyle = cp.ClassStyle Or CS_DROPSHADOW
            Return cp
        End Get
    End Property


End Class
