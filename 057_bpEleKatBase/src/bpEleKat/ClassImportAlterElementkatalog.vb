' Rebuilds an element catalogue from three tables of the old catalogue database and writes the
' result back through the catalogue object passed in. Each hierarchy row becomes its own
' container, linked to its parent by ID. Content rows become containers that are attached to
' elements by element number. Price rows are then copied into those content containers through a
' DetailID map. NeueElementeListe is shared by all passes, so one element object can sit in many
' containers. At the end the tree is sorted, the stored elements are deleted, and the new tree is
' cached and saved, in that order.
Imports bpEleKatDB
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB
Namespace bpEleKat
Public Class ClassImportAlterElementkatalog
    Private _KonverterHE As InterfaceKonverterHE


    Public Sub ImportAlterElementkatalog(ByRef ElementKatalog As bpEleKatBase.bpEleKat.ClassElementKatalog)

        '-- Konvertiert einen alten Elementkatalog(datenbank) in dein aktuelles Format.
        Dim NeueElementeListe As New Collection
        ' Holds one container per hierarchy row, keyed by H_ID as a string, so the second pass can
        ' look up parents by ID.
        Dim NeueContainerListe As New Collection
        ' Maps a price row's DetailID to the content-row IDs that use it, each ID followed by
        ' Chr(158). For example, content rows 5 and 9 with DetailID 42 give key 42 with the value
        ' 5, separator, 9, separator.
        Dim ZuordnungListe As New Collection


        '-------------------------------------------------------------
        '---     HIERARCHIE EINLESEN
        Dim Hierarchie As List(Of Qualevia.Allgemein.DB.SingleDBObj) = BPDBEngine.GetObjectResultList(New bpEleKatDB.cBaseEle_Hierarchie().FullDatabaseName, GetType(bpEleKatDB.cBaseEle_Hierarchie), "", "H_Id", Nothing, Nothing)

        '--Hierachie Einlesen und in Elemente und Container umwandeln
        For Each Datensatz As bpEleKatDB.cBaseEle_Hierarchie In Hierarchie
            Dim NeuesElement As ClassInnerItem = Nothing
            Dim NeuerContainer As ClassContainer = Nothing

            '-- Wenn Nummer vorhanden und Element in Liste ist
            If Datensatz.H_Nummer IsNot Nothing AndAlso NeueElementeListe.Contains(Datensatz.H_Nummer) Then

                NeuesElement = NeueElementeListe.Item(Datensatz.H_Nummer)
            Else
                Select Case Datensatz.H_ElementTyp

                    ' Fine, coarse and macro subtypes become registered elements. Every other type
                    ' becomes a group that is not registered.
                    Case bpEleKat.ClassElementSubTyp.FeinElement, bpEleKat.ClassElementSubTyp.GrobElement, bpEleKat.ClassElementSubTyp.MakroElement

                        NeuesElement = New ClassInnerElement
                        NeuesElement.Nummer = Datensatz.H_Nummer
                        NeueElementeListe.Add(NeuesElement, NeuesElement.Nummer)
                    Case Else
                        NeuesElement = New ClassInnerGruppe
                End Select
                NeuesElement.Nummer = Datensatz.H_Nummer
                NeuesElement.Kurztext = Datensatz.H_Kurztext
                NeuesElement.Typ = Datensatz.H_ElementTyp
            End If


            ' A new container is made even for a reused element, with quantity and factor set to
            ' 1.
            NeuerContainer = New ClassContainer

            '-- Element zuordnen
            NeuerContainer.Item = NeuesElement
            NeuerContainer.Menge = 1
            NeuerContainer.Faktor = 1
            NeueContainerListe.Add(NeuerContainer, Datensatz.H_ID.ToString)

        Next


        '-- Hierarchie über Parent_ID zuordnen
        For Each Datensatz As bpEleKatDB.cBaseEle_Hierarchie In Hierarchie
            ' All containers exist before this second pass, so linking does not depend on whether
            ' a parent row comes before its child in H_Id order.
            Dim NeuerContainer As ClassContainer

            NeuerContainer = NeueContainerListe(Datensatz.H_ID.ToString)

            ' ChildKZ A marks a top-level row, whose container becomes a catalogue entry directly
            ' under the start element.
            If Datensatz.H_ChildKZ = "A" Then
                NeuerContainer.Typ = ClassElementTyp.Katalog
                ElementKatalog.StartElement.Item.Add(NeuerContainer)
            Else

                Dim TEMP_ParentID As String
                ' The parent reference is H_ChildZu with every A removed. For example, A17 becomes
                ' 17, which matches the container key of the row with H_ID 17.
                TEMP_ParentID = Datensatz.H_ChildZu.Replace("A", "")

                ' A row whose parent ID has no container is left out of the tree.
                If NeueContainerListe.Contains(TEMP_ParentID) Then
                    CType(NeueContainerListe(TEMP_ParentID), ClassContainer).Item.Add(NeuerContainer)
                End If
            End If

        Next
        NeueContainerListe = Nothing
        Hierarchie = Nothing


        '----------------------------------------------
        '-- INHALTE EINLESEN
        Dim Inhalte As List(Of Qualevia.Allgemein.DB.SingleDBObj) = BPDBEngine.GetObjectResultList(New bpEleKatDB.cBaseEle_Inhalte().FullDatabaseName, GetType(bpEleKatDB.cBaseEle_Inhalte), "", "Inh_Sortnumber", Nothing, Nothing)
        Dim NeueContainerListe2 As New Collection

        ' Content rows come sorted by Inh_Sortnumber, so the linking pass adds children to their
        ' parent elements in that order.
        For Each Datensatz As bpEleKatDB.cBaseEle_Inhalte In Inhalte
            Dim NeuesElement As ClassInnerItem = Nothing
            Dim NeuerContainer As ClassContainer = Nothing


            ' Element rows reuse or register elements by child number, position rows get a fresh
            ' unregistered object each, and T rows become headings. Rows of any other kind leave
            ' NeuesElement as Nothing and get no container.
            If Datensatz.Inh_GarlevikKZ = ClassGarlevikKz.Element AndAlso NeueElementeListe.Contains(Datensatz.Inh_ChildNr) Then
                NeuesElement = NeueElementeListe.Item(Datensatz.Inh_ChildNr)

            ElseIf Datensatz.Inh_GarlevikKZ = ClassGarlevikKz.Element Then
                NeuesElement = New ClassInnerElement
                NeuesElement.Nummer = Datensatz.Inh_ChildNr
                NeueElementeListe.Add(NeuesElement, NeuesElement.Nummer)

            ElseIf Datensatz.Inh_GarlevikKZ = ClassGarlevikKz.Position Then
                NeuesElement = New ClassInnerPosition
                NeuesElement.Nummer = Datensatz.Inh_ChildNr
            ElseIf Datensatz.Inh_GarlevikKZ = "T" Then
                NeuesElement = New ClassInnerUeberschrift
            End If

            If Datensatz.Inh_GarlevikKZ = ClassGarlevikKz.Element Or Datensatz.Inh_GarlevikKZ = ClassGarlevikKz.Position Or Datensatz.Inh_GarlevikKZ = "T" Then

                NeuerContainer = New ClassContainer

                NeuerContainer.Item = NeuesElement
                Dim TEMP As String = Datensatz.Inh_PosStatus

                ' Only these four status codes are mapped; any other code leaves PosStatus unset
                ' on the container.
                Select Case TEMP
                    Case "NNN"
                        NeuerContainer.PosStatus = ClassPosstatus.Normalposition
                    Case "NEN"
                        NeuerContainer.PosStatus = ClassPosstatus.Eventualposition
                    Case "GNN"
                        NeuerContainer.PosStatus = ClassPosstatus.Grundposition
                    Case "ANN"
                        NeuerContainer.PosStatus = ClassPosstatus.Alternativposition

                End Select


                NeuerContainer.Faktor = Datensatz.Inh_M_Faktor
                NeuerContainer.Preisspalte = Datensatz.Inh_PreisSpalte
                NeuerContainer.SortNumber = Datensatz.Inh_Sortnumber

                '-- Zuordnung ElementID - DetailID wird in ZuordnungListe gespeichert
                '-- Verknüpfung wird später mit Trennzeich Chr(158) aufgebaut.
                If Not ZuordnungListe.Contains(Datensatz.Inh_DetailID.ToString) Then
                    ZuordnungListe.Add(Datensatz.Inh_ID.ToString & Chr(158), Datensatz.Inh_DetailID.ToString)
                Else
                    Dim TEMP2 As String = ZuordnungListe.Item(Datensatz.Inh_DetailID.ToString).ToString
                    ZuordnungListe.Remove(Datensatz.Inh_DetailID.ToString)
                    ZuordnungListe.Add(TEMP2 & Datensatz.Inh_ID.ToString & Chr(158), Datensatz.Inh_DetailID.ToString)
                End If
                '-- Verknüpfung wird später mit Trennzeich Chr(158) aufgebaut.

                NeueContainerListe2.Add(NeuerContainer, Datensatz.Inh_ID.ToString)
            End If

        Next


        '-- Verknüpfung der Neuen Container nach IDs.
        For Each Datensatz As bpEleKatDB.cBaseEle_Inhalte In Inhalte
            ' A container is attached only when its parent number belongs to a registered element.
            ' Containers under groups, positions or unknown numbers stay detached.
            If NeueElementeListe.Contains(Datensatz.Inh_ParentEleNr) AndAlso (Datensatz.Inh_GarlevikKZ = ClassGarlevikKz.Element Or Datensatz.Inh_GarlevikKZ = ClassGarlevikKz.Position Or Datensatz.Inh_GarlevikKZ = "T") Then

                '-- Container anhand von elternelementnummern dem Element zuweisen
                Dim TEMP_ParentElement As ClassInnerItem
                Dim TEMP_ChildContainer As ClassContainer
                Dim TEMP_elementnummer = Datensatz.Inh_ParentEleNr
                ' Every row passing the filter above has a container under its Inh_ID, because the
                ' same kind filter decided which containers were built.
                TEMP_ChildContainer = NeueContainerListe2.Item(Datensatz.Inh_ID.ToString)
                TEMP_ParentElement = NeueElementeListe.Item(TEMP_elementnummer)
                TEMP_ParentElement.Add(TEMP_ChildContainer)
            End If
        Next

        '-- Elementliste ist jetzt ein Baum, die Container stehen alle an der Richtigen Position
        Inhalte = Nothing


        '------------------------------------
        '--- Einlesen Bbpreise 
        ' BBpreise Codierung

        Dim Codierung As Text.Encoding = System.Text.Encoding.Default

        ' Price rows are read in ID order, and only those whose ID appears as a DetailID in
        ' ZuordnungListe are used.
        Dim BBPreise As List(Of Qualevia.Allgemein.DB.SingleDBObj) = BPDBEngine.GetObjectResultList(New bpEleKatDB.cBaseElkat_Elemente().FullDatabaseName, GetType(bpEleKatDB.cBaseElkat_Elemente), "", "ID", Nothing, Nothing)

        For Each Datensatz As bpEleKatDB.cBaseElkat_Elemente In BBPreise
            If ZuordnungListe.Contains(Datensatz.ID.ToString) Then


                ' The trailing separator leaves an empty last entry, which has no container and is
                ' skipped by the Contains check.
                Dim TEMP As String() = ZuordnungListe(Datensatz.ID.ToString).ToString.Split(Chr(158))
                For Each u In TEMP
                    If NeueContainerListe2.Contains(u) Then
                        Dim PreisContainer As ClassContainer
                        PreisContainer = NeueContainerListe2.Item(u)
                        ' One price row fills every content container that referenced it,
                        ' overwriting the Preisspalte copied from the content row.
                        PreisContainer.Kurztext = Datensatz.Kurztext
                        PreisContainer.Preis = Datensatz.Preis
                        PreisContainer.GesamtPreis = Datensatz.GesamtPreis
                        PreisContainer.KG276 = Datensatz.KG276_06
                        PreisContainer.KG276_2018 = ""

                        PreisContainer.Einheit = Datensatz.Einheit
                        ' Text blobs are decoded with the system default encoding and then
                        ' converted to RTF. A Nothing blob leaves the container's field untouched.
                        If Datensatz.HinweisText IsNot Nothing Then PreisContainer.Hinweistext = _KonverterHE.HEtoRtf(Codierung.GetString(Datensatz.HinweisText))
                        If Datensatz.Komplexbeschreibung IsNot Nothing Then PreisContainer.KomplexBeschreibung = _KonverterHE.HEtoRtf(Codierung.GetString(Datensatz.Komplexbeschreibung))
                        If Datensatz.PreisHinweis IsNot Nothing Then PreisContainer.PreisHinweis = _KonverterHE.HEtoRtf(Codierung.GetString(Datensatz.PreisHinweis))
                        PreisContainer.StammId = Datensatz.StmPosID.ToString
                        PreisContainer.StammLB = Datensatz.StmLBNr
                        PreisContainer.StammTextQuelle = Datensatz.StmTextQuelle
                        PreisContainer.StammSelektionsNr = Datensatz.StmSelektion.ToString
                        PreisContainer.StammKey = Datensatz.StmKey
                        PreisContainer.Preisspalte = Datensatz.PreisSpalte
                        PreisContainer.VonPreis = Datensatz.VonPreis
                        PreisContainer.MittelPreis = Datensatz.MittelPreis
                        PreisContainer.BisPreis = Datensatz.BisPreis

                    End If
                Next
            End If
        Next

        '-- alle Elemente sortieren, wieder in DB einlesen

        ElementKatalog.StartElement.Item.SortChildrenByNummerDeep()
        ' Deletion comes before the caches are built from the new tree and saved, so the new
        ' elements are written after the old ones are removed.
        ElementKatalog.DeleteAllElementeFromDb()
        ElementKatalog.CreateElementCache(ElementKatalog.StartElement)
        ElementKatalog.CreateContainerCache()
        ElementKatalog.SaveElementeToDB()


    End Sub

    ''' <summary>
    ''' The converter is used only for the RTF conversion of price texts during the import.
    ''' </summary>
    Sub New(ByVal KonverterHE As InterfaceKonverterHE)

        _KonverterHE = KonverterHE
    End Sub

End Class
End Namespace
