''' <summary>
''' A dialog for choosing a project filter text, an optional structure and whether finished projects
''' are hidden. The constructor fills the combo box from a list whose entries are separated by
''' character 158. It then selects the index passed in, shows the no-filter button only when a
''' filter is active, and loads the hide checkbox from the NurAktivStatus setting. Pressing Enter in
''' the combo box adds a new text both to the list and to the stored ALLGEMEIN entry, and the clear
''' button cuts both back to the first item. After the dialog closes, the caller reads
''' ChoosenFilter, ChoosenStrukturID and the three change flags.
''' </summary>
Public Class frmProjektfilter

#Region "Deklarationen"
    Private toolTip_btnFilterlisteLeeren As New ToolTip
    Private mvarChoosenFilter As String
    Private mvarProjektfilterList As String = ""
    ''' <summary>
    ''' Read by the ProjektfilterList setter, so it must be assigned before that setter runs.
    ''' </summary>
    Private mvarProFilterSelectedIndex As Integer = 0
    Private mvarProjektfilterIsOn As Boolean = False
    Private mvarListDeleted As Boolean = False
    Private mvarListChanged As Boolean = False
    Private mvarStrukturID As Integer = 0
    Private mvarChoosenStrukturID As Integer = 0
    Private mvarChkAbgeschlosseneProjekteAusblendenChanged As Boolean = False

#End Region

#Region "Properties"
    Private Property StrukturID As Integer
        Get
            StrukturID = mvarStrukturID
        End Get
        Set(value As Integer)
            mvarStrukturID = value
            ' Zero or a negative ID shows the translated no-structure text instead of a structure
            ' name.
            If value > 0 Then
                lblStrukturAuswahl.Text = GetHutBezeichnung(mvarStrukturID)
            Else
                lblStrukturAuswahl.Text = Trt("--- kein Strukturfilter ---")
            End If
        End Set
    End Property

    Private Property ProjektfilterIsOn As Boolean
        Get
            ProjektfilterIsOn = mvarProjektfilterIsOn
        End Get
        Set(value As Boolean)
            Dim blnProjektfilterIsOn = value

            mvarProjektfilterIsOn = blnProjektfilterIsOn
            ' The no-filter button takes the first list entry, so it only makes sense while a
            ' filter is active.
            If blnProjektfilterIsOn Then
                btnOkKeinProjektfilter.Visible = True
            Else
                btnOkKeinProjektfilter.Visible = False
            End If
        End Set
    End Property

    Private Property ProjektfilterList As String
        Get
            ProjektfilterList = mvarProjektfilterList
        End Get
        Set(value As String)
            Dim strProjFilter() As String
            Dim strProjFilterEintrag As String

            mvarProjektfilterList = value
            ' Splitting can give empty or blank pieces, for example from a leading separator; the
            ' loop skips these and adds the rest trimmed.
            strProjFilter = mvarProjektfilterList.Split(Chr(158))
            For Each strProjFilterEintrag In strProjFilter
                If strProjFilterEintrag.Trim <> "" Then
                    cmbProFilter.Items.Add(strProjFilterEintrag.Trim)
                End If
            Next
            ' The saved index must lie between -1 and the count of non-blank entries minus one, or
            ' setting SelectedIndex throws.
            cmbProFilter.SelectedIndex = mvarProFilterSelectedIndex
        End Set
    End Property

    Public ReadOnly Property ChoosenFilter As String
        Get
            ChoosenFilter = mvarChoosenFilter
        End Get
    End Property

    Public ReadOnly Property ListDeleted As Boolean
        Get
            ListDeleted = mvarListDeleted
        End Get
    End Property

    Public ReadOnly Property ListChanged As Boolean
        Get
            ListChanged = mvarListChanged
        End Get
    End Property

    Public ReadOnly Property ChoosenStrukturID As Integer
        Get
            ChoosenStrukturID = mvarChoosenStrukturID
        End Get
    End Property

    Public ReadOnly Property ChkAbgeschlosseneProjekteAusblendenChanged As Boolean
        Get
            ChkAbgeschlosseneProjekteAusblendenChanged = mvarChkAbgeschlosseneProjekteAusblendenChanged
        End Get
    End Property

#End Region

    Sub New(parProjektFilterIsOn As Boolean, parProjektFilterList As String, parProjektfilterSelectedIndex As Integer, parStrukturID As Integer)

        Dim strBuffer As String

        Me.InitializeComponent()  'Windows üblich

        mvarProFilterSelectedIndex = parProjektfilterSelectedIndex
        ' Runs after mvarProFilterSelectedIndex is set because the setter selects that index once
        ' the items are added.
        ProjektfilterList = parProjektFilterList
        ProjektfilterIsOn = parProjektFilterIsOn
        StrukturID = parStrukturID

        strBuffer = Bechwin_Eintrag("Projektfilter", "NurAktivStatus", 0)
        If strBuffer <> "0" Then
            chkAbgeschlosseneProsAusbleneden.Checked = True
        Else
            chkAbgeschlosseneProsAusbleneden.Checked = False
        End If
        ' Setting Checked above can raise CheckedChanged, which sets this flag. Clearing it here
        ' means the flag reports only changes made by the user.
        mvarChkAbgeschlosseneProjekteAusblendenChanged = False

    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        'intNurAktivStatus: 0: alle anzeigen, 1: keine abgeschlossenen anzeigen
        Dim intNurAktivStatus = 0

        If chkAbgeschlosseneProsAusbleneden.Checked Then
            intNurAktivStatus = 1
        End If
        ' The hide-finished choice is saved on both OK paths but not on cancel.
        Bechwin_Schreiben("Projektfilter", "NurAktivStatus", intNurAktivStatus)

        mvarChoosenFilter = cmbProFilter.Text
        ' A value of 0 here means no structure filter; cancel reports -1 instead.
        mvarChoosenStrukturID = StrukturID

        Me.Close()
    End Sub

    Private Sub btnAbbruch_Click(sender As Object, e As EventArgs) Handles btnAbbruch.Click
        mvarChoosenFilter = ""
        ' -1 lets the caller tell a cancel apart from a confirmed choice of no structure, which is
        ' 0.
        mvarChoosenStrukturID = -1
        Me.Close()
    End Sub

    Private Sub btnOkKeinProjektfilter_Click(sender As Object, e As EventArgs) Handles btnOkKeinProjektfilter.Click
        'intNurAktivStatus: 0: alle anzeigen, 1: keine abgeschlossenen anzeigen
        Dim intNurAktivStatus = 0

        If chkAbgeschlosseneProsAusbleneden.Checked Then
            intNurAktivStatus = 1
        End If
        Bechwin_Schreiben("Projektfilter", "NurAktivStatus", intNurAktivStatus)

        ' Item 0 is used as the no-filter entry; the clear button always keeps it, so it stays
        ' available.
        mvarChoosenFilter = cmbProFilter.Items(0).ToString
        mvarChoosenStrukturID = StrukturID

        Me.Close()
    End Sub

    Private Sub btnFilterlisteLeeren_Click(sender As Object, e As EventArgs) Handles btnFilterlisteLeeren.Click
        Dim strFilterleereintrag As String

        If MsgBox(Trt("Sollen alle gespeicherten Filtereinträge gelöscht werden?"),
                  vbQuestion + vbYesNoCancel, Trt("Einträge löschen")) = vbYes Then
            ' The first item is kept while the rest of the list is removed, both in the combo box
            ' and in storage.
            strFilterleereintrag = cmbProFilter.Items(0).ToString
            cmbProFilter.Items.Clear()
            cmbProFilter.Items.Add(strFilterleereintrag)
            Bechwin_Schreiben("Projektfilter", "ALLGEMEIN", "")
            mvarListDeleted = True
            mvarListChanged = True
        End If
    End Sub

    Private Sub cmbProFilter_KeyUp(sender As Object, e As KeyEventArgs) Handles cmbProFilter.KeyUp
        Dim strProFilter As String
        Dim strProFilterList As String
        Dim blnIstEnthalten As Boolean

        If e.KeyCode = Keys.Return Then
            strProFilter = cmbProFilter.Text.Trim
            ' The wildcard-only entries and the entries starting with three dashes count as no
            ' text, so they are never stored.
            If strProFilter = "*" Or strProFilter = "**" Or strProFilter.Trim.StartsWith("---") Then
                strProFilter = ""
            End If
            If strProFilter <> "" Then
                ' Only one trailing asterisk is cut, for example "abc*" becomes "abc" and "abc**"
                ' becomes "abc*".
                If strProFilter.EndsWith("*") Then strProFilter = strProFilter.Substring(0, strProFilter.Length - 1)
            End If

            If strProFilter <> "" Then
                blnIstEnthalten = False
                ' An exact, case-sensitive match against the current items stops duplicates from
                ' being stored.
                For Each strStringvariable As String In cmbProFilter.Items
                    If strProFilter = strStringvariable Then
                        blnIstEnthalten = True
                        Exit For
                    End If
                Next

                If blnIstEnthalten = False Then
                    ' Appends to the stored list, not to mvarProjektfilterList. If the stored list
                    ' is empty, the result starts with a separator, and the constructor's blank
                    ' check skips that empty piece.
                    strProFilterList = Bechwin_Eintrag("Projektfilter", "ALLGEMEIN", "")
                    Bechwin_Schreiben("Projektfilter", "ALLGEMEIN", strProFilterList & Chr(158) & strProFilter)
                    cmbProFilter.Items.Add(strProFilter)

                    mvarListChanged = True
                End If
            End If

        End If

    End Sub

    Private Sub frmProjektfilter_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The tooltip is only set when TransForm returns True.
        If TransForm(Me, Nothing) Then
            toolTip_btnFilterlisteLeeren.SetToolTip(btnFilterlisteLeeren, Trt("Filterliste leeren"))
        End If
    End Sub

    Private Sub btnStrukturwahl_Click(sender As Object, e As EventArgs) Handles btnStrukturwahl.Click
        Dim strukturIDReturn As BPStrukturIdReturn.clsStrukturIdReturn
        Dim intStrukturID As Integer

        intStrukturID = StrukturID
        strukturIDReturn = New BPStrukturIdReturn.clsStrukturIdReturn
        ' Only a positive ID is passed to the picker, so with no current structure the picker
        ' keeps its own starting state.
        If intStrukturID > 0 Then
            strukturIDReturn.StrukturID = intStrukturID
        End If
        strukturIDReturn.NoMessage = True
        strukturIDReturn.Start_Struktur_Auswahl()
        If strukturIDReturn.OK_Pressed Then
            intStrukturID = strukturIDReturn.StrukturID
            ' The structure labelled with the translated "Projektorganisation" counts as no
            ' structure filter and is stored as 0.
            If GetHutBezeichnung(intStrukturID) = Trt("Projektorganisation") Then
                intStrukturID = 0
            End If
            ' Assigning through the property refreshes the label, so this happens only when the ID
            ' actually differs.
            If intStrukturID <> StrukturID Then
                StrukturID = intStrukturID
            End If
        End If
        strukturIDReturn = Nothing
    End Sub

    Private Sub chkAbgeschlosseneProsAusbleneden_CheckedChanged(sender As Object, e As EventArgs) Handles chkAbgeschlosseneProsAusbleneden.CheckedChanged
        ' Raised for every change, including toggling back to the first state, so a true flag does
        ' not prove the final value differs.
        mvarChkAbgeschlosseneProjekteAusblendenChanged = True
    End Sub

End Class
