' Lists the text blocks (cBaseTextbausteine) for the editor run mode in a read-only grid, and lets
' the user create, edit and delete them. Create and edit go through the FormTextBausteineAdd
' dialog and then SaveTextBaustein. After every save or delete, Data is reloaded from
' ClassTextBausteine with the same run mode and rebound to the grid. The handler that enables edit
' and delete is attached on Load and detached on FormClosing.
Imports Qualevia.Allgemein.Base

Imports Qualevia.Allgemein.DB
Imports C1.Win.C1FlexGrid
Imports BPCoreLib

Partial Friend Class FormTextBausteine
    Inherits FormAllg

    Dim _RunMode As ClassEditorRunMode

    Public Overrides Sub DoFillFlex()
        Me.FlexAuswahl.AutoGenerateColumns = True
        Me.FlexAuswahl.DataSource = Me.Data
        Me.FlexAuswahl.AutoGenerateColumns = False
        Me.FlexAuswahl.AllowEditing = False
    End Sub

    ''' <summary>
    ''' A key (Tastenkennung) may belong to only one block. After saving, every other block in Data
    ''' with the same key has it cleared and is saved again. For example, if A already holds "F5"
    ''' and B is saved with "F5", A loses its key. An empty key skips the sweep.
    ''' </summary>
    Private Sub SaveTextBaustein(ByVal TextBaustein As cBaseTextbausteine)
        TextBaustein.Speichern()
        If TextBaustein.Tastenkennung > "" Then
            For Each txt As cBaseTextbausteine In Data.Cast(Of cBaseTextbausteine)().Where(Function(x) x.Tastenkennung = TextBaustein.Tastenkennung And x.id <> TextBaustein.ID)
                txt.Tastenkennung = ""
                txt.Speichern()
            Next
        End If
    End Sub

    Protected Overrides Sub doEdit()
        If Me.GetSelectedItem IsNot Nothing Then
            Dim f = New FormTextBausteineAdd(Me.GetSelectedItem, Data)
            f.Text = Trt("Textbaustein bearbeiten")
            ' Only OK saves; the grid is then refilled from the database so it shows the stored
            ' state.
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                SaveTextBaustein(f.GetTextBaustein)
                Me.Data = ClassTextBausteine.GetAllTextBausteine(_RunMode)
                Me.FlexAuswahl.DataSource = Me.Data
            End If
        End If
    End Sub

    Protected Overrides Sub doDelete()
        If Me.GetSelectedItem IsNot Nothing Then
            ' Only Yes deletes; No and Cancel both leave the block as it is.
            If MsgBox("Wollen Sie den Textbaustein wirklich löschen?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                Me.GetSelectedItem.Loeschen()
                Me.Data = ClassTextBausteine.GetAllTextBausteine(_RunMode)
                Me.FlexAuswahl.DataSource = Me.Data
            End If
        End If
    End Sub

    Protected Overrides Sub doNeu()
        Dim NeuerText As New cBaseTextbausteine

        Dim f = New FormTextBausteineAdd(NeuerText, Data)
        f.Text = Trt("Neuer Textbaustein")
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim tb As cBaseTextbausteine = f.GetTextBaustein

            ' In letter run mode, new blocks are stored with Modulart 1 so they belong to that
            ' mode.
            If _RunMode.IsBrief() Then
                tb.Modulart = 1
            End If

            SaveTextBaustein(tb)
            Me.Data = ClassTextBausteine.GetAllTextBausteine(_RunMode)
            Me.FlexAuswahl.DataSource = Me.Data
        End If
    End Sub

    ''' <summary>
    ''' Prefills the short text from plain Text and stores RtfText as the long text before opening
    ''' the dialog.
    ''' </summary>
    Public Sub CreateNewTextbaustein(ByVal Text As String, ByVal RtfText As Byte())
        Dim NeuerText As New cBaseTextbausteine

        ' Takes the first 60 characters, turns line breaks into spaces and collapses runs of up to
        ' four spaces, then drops the last word, which may have been cut. For example, "Sehr
        ' geehrte Damen und Herren" becomes "Sehr geehrte Damen und".
        Dim Woerter = Strings.Left(Text, 60).Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Split(" "c)
        Dim KurzText As String = String.Join(" ", Woerter.Take(Woerter.Length - 1)).Trim
        ' With a single word nothing is left, so the full, untruncated Text is used.
        If KurzText = "" Then
            KurzText = Text
        End If

        NeuerText.Kurztext = KurzText
        NeuerText.Langtext = RtfText

        Dim f = New FormTextBausteineAdd(NeuerText, Data)
        f.Text = Trt("Neuer Textbaustein")
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            NeuerText = f.GetTextBaustein

            If _RunMode.IsBrief() Then
                NeuerText.Modulart = 1
            End If

            SaveTextBaustein(NeuerText)
            Me.Data = ClassTextBausteine.GetAllTextBausteine(_RunMode)
            Me.FlexAuswahl.DataSource = Me.Data
        End If
    End Sub

    Public Overrides Sub SetVisibility()
        ' Only these three columns stay visible, matched without regard to case; unnamed columns
        ' keep their visibility.
        Dim a() As String = {"KURZTEXT", "TASTENKENNUNG", "KURZKENNUNG"}
        For Each clm As Column In FlexAuswahl.Cols
            If a.Contains(UCase(clm.Name)) Then
                clm.Visible = True
                Array.LastIndexOf(a, UCase(clm.Name))
            ElseIf clm.Name <> "" Then
                clm.Visible = False
            End If
        Next

        FlexAuswahl.Cols("KURZTEXT").Width = 400
    End Sub

    ''' <summary>
    ''' Enables edit and delete once a row with an item is selected.
    ''' </summary>
    Private Sub FlexAuswahl_RowColChange(sender As Object, e As EventArgs)
        If Me.GetSelectedItem IsNot Nothing Then
            TSBEdit.Enabled = True
            TSBDelete.Enabled = True
        End If
    End Sub

    Private Sub FormTextBausteine_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RemoveHandler FlexAuswahl.RowColChange, AddressOf FlexAuswahl_RowColChange
    End Sub

    Private Sub FormTextBausteine_Load(sender As Object, e As EventArgs) Handles Me.Load
        TSBNeu.Enabled = True
        mnuNeuToolStripMenuItem.Enabled = True
        mnuDruckvorschauToolStripMenuItem.Visible = False
        mnuBearbeitenToolStripMenuItem.Visible = False
        mnuExportierenNachToolStripMenuItem.Visible = False

        AddHandler FlexAuswahl.RowColChange, AddressOf FlexAuswahl_RowColChange

        Me.Width = 800
        Me.Height = 400
    End Sub

    Public Sub New(RunMode As ClassEditorRunMode)
        InitializeComponent()
        ' The run mode is stored before loading, because this load and every later reload filter
        ' by it.
        _RunMode = RunMode
        Data = ClassTextBausteine.GetAllTextBausteine(_RunMode)
    End Sub

End Class
