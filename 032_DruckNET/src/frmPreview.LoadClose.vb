' Restores the preview window's layout, zoom factor and ribbon state from stored settings, and
' writes them back when the form closes. On load, the settings and menu options are applied and
' the event handlers are attached before the print job is started from the command line. If
' starting fails, the form closes at once, so the closing path runs too. On closing, the current
' state is saved unless the window is minimized, the handlers attached in Load are removed, and a
' close notice is posted.
Imports C1.Win.C1Preview
Imports System.IO
Imports System.IO.Ports
Imports System.Globalization
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports Druck.NET.modPublic
Imports Druck.NET.modData

Partial Public Class frmPreview
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can bind to these ribbon and status bar
    ''' controls.
    ''' </summary>
    Private WithEvents sbMain As C1.Win.C1Ribbon.C1StatusBar
    Private WithEvents rlblStatusBarText As C1.Win.C1Ribbon.RibbonLabel
    Private WithEvents ribbonToggleGroup1 As C1.Win.C1Ribbon.RibbonToggleGroup
    Private WithEvents rbtnViewSinglePage As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents rbtnViewContinuous As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents rbtnViewPagesFacing As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents rbtnViewPagesFacingContinuous As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents ribbonSeparator9 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents rlblZoom As C1.Win.C1Ribbon.RibbonLabel
    Private WithEvents rtbZoom As C1.Win.C1Ribbon.RibbonTrackBar
    Private WithEvents RibbonButtonInfoDruckNET As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonMenuHelp As C1.Win.C1Ribbon.RibbonMenu

    Public Property PDFName() As String
        Get
            Return _PDFName
        End Get
        Set(value As String)
            _PDFName = value
        End Set
    End Property

    '--- Load Setting from INI =====================================
    Private Sub LoadSetting_FRMStartLocationSize()
        Dim sFRMStringSize As String

        sFRMStringSize = ModBpIniNET.Calletra_Eintrag("DRUCKOPT", "FRMPreview", "")

        ModBpIniNET.LoadSettingStringToForm(Me, sFRMStringSize)

        ' Reset to 1 first, so a stored zoom value that is missing or not numeric leaves the
        ' preview at 100%.
        C1Preview.PreviewPane.ZoomFactor = 1

        Dim mycultureinfo As NumberFormatInfo = CultureInfo.GetCultureInfo("en-GB").NumberFormat
        Dim ZoomFactor As String = ModBpIniNET.Calletra_Eintrag("DRUCKOPT", "Zoomfactor", "1")
        ' Commas become dots so a value written under a comma-decimal locale still parses with the
        ' en-GB format: "1,25" becomes "1.25" and gives a zoom of 1.25.
        ZoomFactor = Replace(ZoomFactor, ",", ".")
        If IsNumeric(ZoomFactor) Then
            Dim Zoom As Double = Double.Parse(ZoomFactor, mycultureinfo)

            ' Stored values below 0.1 are raised to 0.1, so a stored "0.05" yields a zoom of 0.1.
            If Zoom >= 0.1 Then
                C1Preview.PreviewPane.ZoomFactor = Zoom
            Else
                C1Preview.PreviewPane.ZoomFactor = 0.1
            End If
        End If

        Dim RibbonMinimized As String = ModBpIniNET.Calletra_Eintrag("DRUCKOPT", "RibbonMinimized", "0")
        If IsNumeric(RibbonMinimized) Then
            ' A numeric string maps to a Boolean: "0" gives False and any other number gives True.
            _bMinimized = CBool(RibbonMinimized)
        End If
        _bSettingsRestored = False
    End Sub

    ''' <summary>
    ''' Restores the window and the options from the ini, joins the host's messages and the preview's
    ''' events, and builds the print job of the command line; when that fails, the program ends.
    ''' </summary>
    Private Sub frmPreview_Load(sender As Object, e As EventArgs) Handles Me.Load
        AddHandler Application.ThreadException, AddressOf ThreadExceptionHandler
        ' Set when the command line without the program part ends with ";C".
        ComeFromCrash = GetCommandOhnePRG().EndsWith(";C")
        LoadSetting_FRMStartLocationSize()
        fill_RibbonQat()
        ' Val turns a non-numeric entry into 0, so each option is unchecked unless its stored
        ' value is a nonzero number.
        AcrobatReaderNachPDFStartenToolStripMenuItem.Checked = CBool(Val(Calletra_Eintrag("DRUCKOPT", "STARTACROBAT", "0")))
        TextToolStripMenuItem.Checked = CBool(Val(Calletra_Eintrag("DRUCKOPT", "STARTRTF", "0")))
        XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Checked = CBool(Val(Calletra_Eintrag("DRUCKOPT", "STARTXLS", "0")))
        _ForceRestart = CBool(Val(Calletra_Eintrag("DRUCKOPT", "RestartAfterChange", "0")))
        RibbonCheckBoxRestartDruck.Checked = _ForceRestart
        ' Created before StartDruck runs, so the close notice in FormClosing is also sent when
        ' starting fails.
        clsPost = New bp_Runtime.bp_Post
        AddHandler C1Preview.ToolBars.File.Save.Click, AddressOf SaveButton_Click
        ' The thumbnail view's grandparent is treated as a TabControl so that switching tabs can
        ' be handled.
        AddHandler CType(C1Preview.PreviewThumbnailView.Parent.Parent, TabControl).SelectedIndexChanged, AddressOf TabControl_SelectedIndexChanged
        AddHandler C1Preview.PreviewOutlineView.AfterSelect, AddressOf C1Preview_PreviewOutlineView_AfterSelect
        ' On failure, Close raises FormClosing, which saves the settings and posts the close
        ' notice before the Exit Sub.
        If Not bp_RT.StartDruck(GetCommandOhnePRG()) Then
            Me.Close()
            Exit Sub
        End If
        _RtfSizeInfo = bp_RT.RtfSizeInfo
        bp_M.AllgMeterEnd()
    End Sub

    '--- Save Setting to INI =======================================
    Private Sub SaveSetting_FRMStartLocationSize()
        Dim sFRMStringSize As String

        Dim NumberFormatText As NumberFormatInfo
        Dim ZoomFactor As String

        ' Skipped while minimized, so the stored position, size and zoom keep their last visible
        ' values.
        If Me.WindowState <> FormWindowState.Minimized Then
            sFRMStringSize = ModBpIniNET.BuildSettingsStringOfForm(Me)
            ModBpIniNET.Calletra_Schreiben("DRUCKOPT", "FRMPreview", sFRMStringSize)

            NumberFormatText = CultureInfo.GetCultureInfo("en-GB").NumberFormat
            ' Uses the same en-GB format as the load path, so the value is written with a dot
            ' decimal.
            ZoomFactor = C1Preview.PreviewPane.ZoomFactor.ToString(NumberFormatText)
            ModBpIniNET.Calletra_Schreiben("DRUCKOPT", "Zoomfactor", ZoomFactor)

            ' CInt(True) is -1 in VB, which the load path reads back as True through CBool.
            ModBpIniNET.Calletra_Schreiben("DRUCKOPT", "RibbonMinimized", CInt(rbnMain.Minimized))
        End If
    End Sub

    Private Sub frmPreview_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting_FRMStartLocationSize()
        RemoveHandler C1Preview.ToolBars.File.Save.Click, AddressOf SaveButton_Click
        RemoveHandler CType(C1Preview.PreviewThumbnailView.Parent.Parent, TabControl).SelectedIndexChanged, AddressOf TabControl_SelectedIndexChanged
        ' clsPost is only created partway through Load, so it can be Nothing here.
        If clsPost IsNot Nothing Then
            clsPost.PostSend(0, "DRUCK", 0, 2, "", 0, 0, 0, False, "", "", "DRUCK_PREVIEW_CLOSE", 0, False, False)
        End If
    End Sub

End Class
