Imports System.IO

''' <summary>
''' The process of one job, as the host starts Druck.Net.exe: it writes the job file and the layouts
''' when DRUCK_TEST_AUFTRAG names the job file, then runs the program's own start (My.MyApplication)
''' with this process's command line. Once the preview is shown, the job named by DRUCK_TEST_SCHRITT is
''' carried out on it the way a user does (its menu items, buttons and dialogs), and the preview is
''' closed. What the program showed the user (messages, dialogs, pages) goes to DRUCK_TEST_ERGEBNIS.
''' </summary>
Public Module Lauf
    Private schritt As String
    Private ergebnis As String
    Private WithEvents takt As Timer
    Private vorschau As Druck.NET.frmPreview
    Private gezeigt As Boolean
    Private erledigt As Boolean
    Private fertig As Boolean
    Private ReadOnly beantwortet As New List(Of Form)

    <STAThread>
    Public Sub Main(args As String())
        schritt = Environment.GetEnvironmentVariable("DRUCK_TEST_SCHRITT")
        ergebnis = Environment.GetEnvironmentVariable("DRUCK_TEST_ERGEBNIS")
        Dim auftrag As String = Environment.GetEnvironmentVariable("DRUCK_TEST_AUFTRAG")
        If auftrag <> "" Then
            Druckauftrag.LayoutAnlegen()
            Druckauftrag.AuftragAnlegen(auftrag, Environment.GetEnvironmentVariable("DRUCK_TEST_INHALT") = "1")
        End If
        takt = New Timer With {.Interval = 100}
        takt.Start()
        Druck.NET.My.MyApplication.Main(args)
    End Sub

    Private Sub Melden(zeile As String)
        If ergebnis <> "" Then File.AppendAllText(ergebnis, zeile & vbLf)
    End Sub

    Private Sub Takt_Tick(sender As Object, e As EventArgs) Handles takt.Tick
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf form Is Druck.NET.frmPreview Then
                If vorschau Is Nothing Then
                    vorschau = DirectCast(form, Druck.NET.frmPreview)
                    AddHandler vorschau.Shown, Sub() gezeigt = True
                End If
            ElseIf Not TypeOf form Is Druck.NET.frmAllgMeter AndAlso form.Visible AndAlso Not beantwortet.Contains(form) Then
                beantwortet.Add(form)
                ' Answered after this tick, so that the timer goes on answering what the answer opens.
                Dim dialog As Form = form
                form.BeginInvoke(New MethodInvoker(Sub() Antworten(dialog)))
            End If
        Next
        If fertig AndAlso Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible) = 1 Then
            fertig = False
            vorschau.Close()
        End If
        If erledigt OrElse vorschau Is Nothing Then Return
        If schritt = "AbsturzBeimLaden" Then
            erledigt = True
            vorschau.BeginInvoke(New MethodInvoker(Sub() Application.OnThreadException(New InvalidOperationException("Absturz beim Laden"))))
        ElseIf gezeigt Then
            erledigt = True
            Melden("Seiten: " & vorschau.C1Preview.PreviewPane.Pages.Count)
            ' Run after this tick, so that the timer goes on answering the dialogs that the job opens.
            vorschau.BeginInvoke(New MethodInvoker(AddressOf Ausfuehren))
        End If
    End Sub

    ''' <summary>The job of this run, on the shown preview.</summary>
    Private Sub Ausfuehren()
        Select Case schritt
            Case "Vorschau"
                Dim html As New C1.C1Preview.Export.HtmlExporter With {.Document = vorschau.C1Preview.Document, .Paginated = True}
                html.Export(Path.ChangeExtension(ergebnis, ".htm"))
            Case "Drucken"
                vorschau.DruckenToolStripMenuItem.PerformClick()
            Case "PDF"
                vorschau.SpeichernAlsPDFToolStripMenuItem.PerformClick()
            Case "RTF"
                vorschau.SpeichernAlsRTFToolStripMenuItem.PerformClick()
            Case "HTML"
                vorschau.SpeichernAlsHTMLToolStripMenuItem.PerformClick()
            Case "Rand"
                vorschau.EinstellenUntererRandToolStripMenuItem.PerformClick()
            Case "Optionen"
                vorschau.VorschauOhneDialogToolStripMenuItem.PerformClick()
                vorschau.AcrobatReaderNachPDFStartenToolStripMenuItem.PerformClick()
                vorschau.TextToolStripMenuItem.PerformClick()
                vorschau.XLSDateiNachAusgabeAnzeigenToolStripMenuItem.PerformClick()
                vorschau.RibbonCheckBoxAbstand.Checked = Not vorschau.RibbonCheckBoxAbstand.Checked
            Case "Ansicht"
                ' The zoom and view buttons as the pane's busy state leaves them; a zoom of the pane,
                ' which is not busy, then enables them again.
                Dim knoepfe = {"rbtnZoom", "rbtnZoomOnePage", "rbtnZoomTwoPages", "rbtnZoomMorePages", "rbtnViewSinglePage", "rbtnViewContinuous", "rbtnViewPagesFacing", "rbtnViewPagesFacingContinuous"}.Select(
                    Function(n) DirectCast(vorschau.GetType().GetProperty(n, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(vorschau), C1.Win.C1Ribbon.RibbonItem)).ToList()
                For Each knopf In knoepfe
                    knopf.Enabled = False
                Next
                vorschau.C1Preview.PreviewPane.ZoomFactor = 1.5
                Melden("Gesperrt: " & String.Join(" ", knoepfe.Where(Function(k) Not k.Enabled).Select(Function(k) k.Name)))
            Case "Absturz"
                Application.OnThreadException(New InvalidOperationException("Absturz"))
                Return
            Case "Aktualisieren"
                ' The host's message that its position of running number 1 changed, when the job
                ' file is gone: the part cannot be built again. Then the view is zoomed, and the
                ' preview is closed.
                File.Delete(Environment.GetEnvironmentVariable("DRUCK_TEST_AUFTRAG"))
                Dim post As New bp_Runtime.bp_Post
                post.PostSend(bp_Runtime.enumPOST_SenderType.POST_SENDER_AVA, "AVA", 0, bp_Runtime.enumPOST_ReceiverType.POST_RECEIVER_ALL, "DRUCK", 0,
                              bp_Runtime.enumPOST_MessageType.POST_MESSAGE, 0, False, "", "", "BP_UPDATEDRUCK")
                vorschau.C1Preview.PreviewPane.ZoomFactor = 1.5
                Dim zoom = DirectCast(vorschau.GetType().GetProperty("rlblZoom", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(vorschau), C1.Win.C1Ribbon.RibbonLabel)
                Melden("Nach der Aktualisierung: Vorschau " & vorschau.C1Preview.Visible & ", Fortschritt " & Application.OpenForms.OfType(Of Druck.NET.frmAllgMeter)().Any(Function(m) m.Visible) & ", Zoom " & zoom.Text)
                vorschau.Close()
                Return
        End Select
        ' The preview closes once the job's dialogs are gone.
        fertig = True
    End Sub

    ''' <summary>
    ''' Answers a dialog that the program shows: the margins get a bottom margin of 40 mm (which the
    ''' dialog cuts to 35) and a top margin of 12 mm; every other dialog and message is confirmed.
    ''' </summary>
    Private Sub Antworten(form As Form)
        Melden("Dialog " & form.GetType().Name & ": " & String.Join(" | ", Texte(form)))
        If TypeOf form Is Druck.NET.frmURand Then
            Dim rand = DirectCast(form, Druck.NET.frmURand)
            rand.txtWert.Focus()
            rand.txtWert.Text = "40"
            rand.txtWertOben.Focus()
            rand.txtWertOben.Text = "12"
            rand.cmdOK.Focus()
            rand.cmdOK.PerformClick()
        ElseIf form.AcceptButton IsNot Nothing Then
            form.AcceptButton.PerformClick()
        Else
            form.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Function Texte(control As Control) As IEnumerable(Of String)
        Dim result As New List(Of String)
        ' A message box draws its text itself: it is a field of the box.
        If control.GetType().Name = "MessageBoxForm" Then
            For Each feld In control.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(f) f.FieldType Is GetType(String))
                result.Add(CStr(feld.GetValue(control)))
            Next
        End If
        For Each child As Control In control.Controls
            If child.Text <> "" AndAlso (TypeOf child Is Label OrElse TypeOf child Is TextBox OrElse TypeOf child Is ComboBox) Then result.Add(child.Text)
            result.AddRange(Texte(child))
        Next
        Return result
    End Function
End Module
