''' <summary>
''' Dialog for choosing a project filter text, an optional structure ID and whether closed projects
''' are hidden. The constructor fills the combo box from a Chr(158)-separated list, applies the
''' saved selection index, shows the no-filter OK button when a filter is active and loads the
''' checkbox from the NurAktivStatus setting. Typing a new entry and pressing Enter saves it to the
''' ALLGEMEIN list at once. After the form closes, the caller reads OkPressed, ChoosenFilter,
''' ChoosenStrukturID and the changed/deleted flags. Cancel sets ChoosenFilter to "" and
''' ChoosenStrukturID to -1, while closing by other means leaves them Nothing and 0.
''' </summary>
Public Class frmProjektfilter


    Private toolTip_btnFilterlisteLeeren As New ToolTip

    Private mvarChoosenFilter As String
    Private mvarProjektfilterList As String = ""
    ''' <summary>
    ''' The ProjektfilterList setter applies this index, so it must be set before the list is
    ''' assigned.
    ''' </summary>
    Private mvarProFilterSelectedIndex As Integer = 0
    Private mvarProjektfilterIsOn As Boolean = False
    Private mvarListDeleted As Boolean = False
    Private mvarListChanged As Boolean = False
    Private mvarStrukturID As Integer = 0
    Private mvarChoosenStrukturID As Integer = 0
    ''' <summary>
    ''' The constructor resets this after loading the checkbox, so only changes made by the user
    ''' count.
    ''' </summary>
    Private mvarChkAbgeschlosseneProjekteAusblendenChanged As Boolean = False

    Public OkPressed As Boolean = False
    ''' <summary>
    ''' Read in the Shown handler, so the caller must set it before showing the form.
    ''' </summary>
    Public MakeStrukturfilterEinstellbar As Boolean = True      'Wird vom frm aus gecheck, der frmProjektfilter aggiert


    Private Property StrukturID() As Integer
        Get
            Return mvarStrukturID
        End Get
        Set(ByVal parStrukturID As Integer)
            mvarStrukturID = parStrukturID
            ' An ID of 0 or less means no structure filter and shows the placeholder label.
            If parStrukturID > 0 Then
                lblStrukturAuswahl.Text = GetHutBezeichnung(mvarStrukturID)
            Else
                lblStrukturAuswahl.Text = Trt("--- kein Strukturfilter ---")
            End If
        End Set
    End Property

    Private Property ProjektfilterIsOn() As Boolean
        Get
            Return mvarProjektfilterIsOn
        End Get
        Set(ByVal value As Boolean)
            mvarProjektfilterIsOn = value
            If value = True Then
                btnOkKeinProjektfilter.Visible = True
            Else
                btnOkKeinProjektfilter.Visible = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter appends to the existing items and does not clear them; each entry is trimmed and
    ''' blank ones are skipped.
    ''' </summary>
    Private Property ProjektfilterList() As String
        Get
            Return mvarProjektfilterList
        End Get
        Set(ByVal Value As String)
            Dim Eintrag As String

            mvarProjektfilterList = Value

            ' For example "A" & Chr(158) & " " & Chr(158) & " B" adds only "A" and "B", so empty
            ' segments from a leading separator disappear.
            For Each Eintrag In mvarProjektfilterList.Split(Chr(158))
                If Eintrag.Trim <> "" Then
                    cmbProFilter.Items.Add(Eintrag.Trim)
                End If
            Next

            ' An index outside the item range makes the combo box throw, so the saved index must
            ' match the list passed in.
            cmbProFilter.SelectedIndex = mvarProFilterSelectedIndex

        End Set
    End Property

    Public ReadOnly Property ChoosenFilter() As String
        Get
            Return mvarChoosenFilter
        End Get
    End Property

    Public ReadOnly Property ListDeleted() As Boolean
        Get
            Return mvarListDeleted
        End Get
    End Property

    Public ReadOnly Property ListChanged() As Boolean
        Get
            Return mvarListChanged
        End Get
    End Property

    Public ReadOnly Property ChoosenStrukturID() As Integer
        Get
            Return mvarChoosenStrukturID
        End Get
    End Property

    Public ReadOnly Property ChkAbgeschlosseneProjekteAusblendenChanged() As Boolean
        Get
            Return mvarChkAbgeschlosseneProjekteAusblendenChanged
        End Get
    End Property

    Public Sub New(ByVal parProjektFilterIsOn As Boolean, ByVal parProjektFilterList As String, ByVal parProjektfilterSelectedIndex As Integer, ByVal parStrukturID As Integer)

        Dim SettingAbgeschlosseneProjekteAusblenden As String

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Order matters here: the index first, then the list that applies it, then the flag that
        ' sets the button's visibility.
        mvarProFilterSelectedIndex = parProjektfilterSelectedIndex
        ProjektfilterList = parProjektFilterList
        ProjektfilterIsOn = parProjektFilterIsOn

        StrukturID = parStrukturID

        'Füge alle Initialisierungen nach dem Aufruf InitializeComponent hinzu.
        SettingAbgeschlosseneProjekteAusblenden = Bechwin_Eintrag("Projektfilter", "NurAktivStatus", 0)

        ' Any stored value other than "0" counts as checked.
        If SettingAbgeschlosseneProjekteAusblenden <> "0" Then
            chkAbgeschlosseneProsAusbleneden.Checked = True
        Else
            chkAbgeschlosseneProsAusbleneden.Checked = False
        End If
        ' Setting Checked above can fire CheckedChanged and set the flag, so it is cleared here.
        mvarChkAbgeschlosseneProjekteAusblendenChanged = False

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim NurAktivProjekteSchreiben As Integer = 0

        OkPressed = True


        If chkAbgeschlosseneProsAusbleneden.Checked = True Then
            NurAktivProjekteSchreiben = 1
        End If

        ' The setting is written on every OK, whether or not the checkbox changed.
        Bechwin_Schreiben("Projektfilter", "NurAktivStatus", NurAktivProjekteSchreiben)

        ' Takes the combo box's current text, which can be typed text that was never added to the
        ' list.
        mvarChoosenFilter = cmbProFilter.Text
        mvarChoosenStrukturID = StrukturID

        Me.Close()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        ' Cancel leaves OkPressed False but does not undo list edits already written to the
        ' settings.
        mvarChoosenFilter = ""
        mvarChoosenStrukturID = -1
        Me.Close()
    End Sub

    Private Sub btnOkKeinProjektfilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkKeinProjektfilter.Click

        Dim NurAktivProjekteSchreiben As Integer = 0

        OkPressed = True

        If chkAbgeschlosseneProsAusbleneden.Checked = True Then
            NurAktivProjekteSchreiben = 1
        End If

        Bechwin_Schreiben("Projektfilter", "NurAktivStatus", NurAktivProjekteSchreiben)

        ' Same as OK, except the filter is always the first item, which the code treats as the
        ' no-filter entry.
        mvarChoosenFilter = cmbProFilter.Items(0).ToString
        mvarChoosenStrukturID = StrukturID
        Me.Close()
    End Sub

    Private Sub btnFilterlisteLeeren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFilterlisteLeeren.Click

        ' Only Yes clears the list; No and Cancel leave everything unchanged.
        If MsgBox(Trt("Sollen alle gespeicherten Filtereinträge gelöscht werden?"), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, Trt("Einträge löschen")) = MsgBoxResult.Yes Then
            Dim tmpKeinProFilter As String

            ' The first item is kept so the no-filter entry survives the clearing.
            tmpKeinProFilter = cmbProFilter.Items(0).ToString
            cmbProFilter.Items.Clear()
            cmbProFilter.Items.Add(tmpKeinProFilter)

            Bechwin_Schreiben("Projektfilter", "ALLGEMEIN", "")

            mvarListDeleted = True
            mvarListChanged = True
        End If
    End Sub

    Private Sub cmbProFilter_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbProFilter.KeyUp
        If e.KeyCode = Keys.Enter Then
            Dim tmpText As String = cmbProFilter.Text.Trim
            Dim Eintrag As String
            Dim Found As Boolean = False

            ' "*", "**" and text starting with "---" are discarded, so placeholders and bare
            ' wildcards are never stored.
            If tmpText = "*" Or tmpText = "**" Or tmpText.Trim.StartsWith("---") Then
                tmpText = ""
            End If

            If tmpText <> "" Then
                ' Only one trailing asterisk is removed: "abc*" becomes "abc", and "abc**" becomes
                ' "abc*".
                If tmpText.EndsWith("*") Then
                    tmpText = tmpText.Substring(0, tmpText.Length - 1)
                End If
            End If


            If tmpText <> "" Then
                'Checken, ob eintrag schon in der Combobox vorhanden ist
                For Each Eintrag In cmbProFilter.Items
                    ' The match is exact and case-sensitive, so "Abc" and "abc" are stored as
                    ' separate entries.
                    If tmpText = Eintrag Then
                        Found = True
                        Exit For
                    End If
                Next

                If Found = False Then
                    'Eintrag noch nicht in der Combobox, also noch speichern und in Combobox hinzufügen
                    Dim ProFilterIni As String

                    ' The stored list is read fresh here, not taken from mvarProjektfilterList.
                    ' After the list has been cleared, the new value begins with a separator,
                    ' which the split later skips.
                    ProFilterIni = Bechwin_Eintrag("Projektfilter", "ALLGEMEIN", "")
                    Bechwin_Schreiben("Projektfilter", "ALLGEMEIN", ProFilterIni & Chr(158) & tmpText)

                    cmbProFilter.Items.Add(tmpText)


                    mvarListChanged = True
                End If

            End If
        End If
    End Sub

    Private Sub frmProjektfilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TransForm(Me, Nothing)
        toolTip_btnFilterlisteLeeren.SetToolTip(btnFilterlisteLeeren, Trt("Filterliste leeren"))
    End Sub

    Private Sub btnStrukturwahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStrukturwahl.Click
        Dim ID As Integer = StrukturID
        Dim objStruktur As New BPStrukturIdReturn.clsStrukturIdReturn

        ' Only a positive ID is passed on to preselect a structure in the chooser.
        If ID > 0 Then
            objStruktur.StrukturID = ID
        End If

        objStruktur.NoMessage = True
        objStruktur.Start_Struktur_Auswahl()
        If objStruktur.OK_Pressed Then
            ID = objStruktur.StrukturID

            ' A selection whose label equals the translated "Projektorganisation" is mapped to 0,
            ' meaning no structure filter.
            If GetHutBezeichnung(ID) = Trt("Projektorganisation") Then
                ID = 0
            End If

            ' The setter runs only on a real change, which avoids relabelling for the same ID.
            If ID <> StrukturID Then
                StrukturID = ID
            End If
        End If

        objStruktur = Nothing
    End Sub

    Private Sub chkAbgeschlosseneProsAusbleneden_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAbgeschlosseneProsAusbleneden.CheckedChanged
        ' Set on any toggle, even if the user switches back to the original state.
        mvarChkAbgeschlosseneProjekteAusblendenChanged = True
    End Sub

    Private Sub frmProjektfilter_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Runs at Shown, so the structure controls are already built and are only hidden.
        If MakeStrukturfilterEinstellbar = False Then
            lblStrukturAuswahl.Visible = False
            lblStrukturfilter.Visible = False
            btnStrukturwahl.Visible = False
        End If
    End Sub
End Class
