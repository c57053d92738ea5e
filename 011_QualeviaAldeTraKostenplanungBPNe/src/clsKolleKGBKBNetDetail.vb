' Defines the detail rows of a cost-planning tree and their helpers. NodeSorter orders TreeNodes
' by the cKoBKBNetDetail stored in each Tag. cKoBKBNetDetail classifies a row by Kennung and its
' type fields, converts prices between net and gross, and derives path, percentage and check
' values. Most of these calculations go through the owning cKoBKBNet in KoBKBNetParent, which
' supplies BruttoFlag, the TvDetailTree whose nodes are keyed "D" plus the detail ID, the child
' lookups and the project budget, so that owner must be set and its tree built before they are
' read. Deleting a row removes its quantity records before the base delete runs.
Imports System.Windows.Forms
Imports Qualevia.Allgemein.DB

''' <summary>
''' Orders tree nodes by sequence number first and number text second, so siblings appear in LfdNr
''' order.
''' </summary>
Public Class NodeSorter
    Implements System.Collections.IComparer

    ''' <summary>
    ''' Both arguments must be TreeNodes whose Tag is a cKoBKBNetDetail; any other Tag fails in the
    ''' casts below.
    ''' </summary>
    Public Function Compare(ByVal x As Object, _
       ByVal y As Object) As Integer _
       Implements System.Collections.IComparer.Compare
        Dim tx As TreeNode
        tx = CType(x, TreeNode)
        Dim ty As TreeNode
        ty = CType(y, TreeNode)
        Dim CTx As cKoBKBNetDetail
        CTx = CType(tx.Tag, cKoBKBNetDetail)
        Dim CTy As cKoBKBNetDetail
        CTy = CType(ty.Tag, cKoBKBNetDetail)

        ' Only the sign of the difference matters, e.g. LfdNr 3 against 5 gives -1 and 5 against 3
        ' gives 1.
        If CTx.LfdNr <> CTy.LfdNr Then

            If CTx.LfdNr - CTy.LfdNr > 0 Then
                Return 1
            Else
                Return -1
            End If
        Else
            ' Equal LfdNr falls back to a culture-sensitive comparison of Nr, e.g. "10" sorts
            ' before "9" as text.
            Return String.Compare(CTx.Nr, CTy.Nr)

        End If


    End Function

End Class
''' <summary>
''' A single row of the cost tree, whose kind is given by Kennung and, for FRENR and ELENR rows, by
''' FRENRTyp or ELENRTyp.
''' </summary>
Public Class cKoBKBNetDetail
    Inherits cBaseBKBNetDetail

    ''' <summary>
    ''' Set to True by MassenLoeschen and SetNull after they change and save values.
    ''' </summary>
    Public WertChanged As Boolean ' dieser wird nach OBJECT-Kopie auf FALSE gesetzt (siehe auch: clsBKBNET Import BKB

    ''' <summary>
    ''' Owning structure; the net/gross, path and child-based members dereference it without a null
    ''' check, and only PrzVonGP tolerates Nothing.
    ''' </summary>
    Public KoBKBNetParent As cKoBKBNet


    Public ReadOnly Property DetailIsROOT() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "PRONR" Then
                b = True
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsLOS() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "LOSNR" Then
                b = True
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsBAUTEIL() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "BAUNR" Then
                b = True
            End If
            Return b
        End Get
    End Property

    Public ReadOnly Property DetailIsKGorLB() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "DINNR" Then
                b = True
            End If
            Return b
        End Get
    End Property
    ''' <summary>
    ''' A FRENR row counts as a free entry only when it has no FRENRTyp at all; typed FRENR rows are
    ''' positions, headings or hierarchy rows.
    ''' </summary>
    Public ReadOnly Property DetailIsFREIEKGorLB() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "FRENR" Then
                If Me.FRENRTyp Is Nothing OrElse Me.FRENRTyp = "" Then
                    b = True
                End If
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsPOSITION() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "FRENR" Then
                If Me.FRENRTyp = "POSITION" Then
                    b = True
                End If
            End If
            Return b
        End Get
    End Property
    ''' <summary>
    ''' ELENR rows that are built into the structure (ELEEingebunden) are root elements, whatever
    ''' their ELENRTyp.
    ''' </summary>
    Public ReadOnly Property DetailIsROOTELEMENT() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then

                If Me.ELEEingebunden Then
                    b = True
                End If
            End If

            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsROOTELEMENT_GEBAEUDE() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then

                If Me.ELEEingebunden Then
                    If Me.ELENRTyp = "GEBAEUDEELEMENT" Then
                        b = True
                    End If

                End If
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsROOTELEMENT_MAKRO() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then

                If Me.ELEEingebunden Then
                    If Me.ELENRTyp = "MAKROELEMENT" Then
                        b = True
                    End If

                End If
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsROOTELEMENT_GROB() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then

                If Me.ELEEingebunden Then
                    If Me.ELENRTyp = "GROBELEMENT" Then
                        b = True
                    End If

                End If
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsROOTELEMENT_FEIN() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then

                If Me.ELEEingebunden Then
                    If Me.ELENRTyp = "FEINELEMENT" Then
                        b = True
                    End If

                End If
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsUEBERSCHRIFT() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "FRENR" Then
                If Me.FRENRTyp = "UEBERSCHRIFT" Then
                    b = True
                End If
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsHIERARCHIE() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "FRENR" Then
                If Me.FRENRTyp = "HIERARCHIE" Then
                    b = True
                End If
            End If
            Return b
        End Get
    End Property
    ''' <summary>
    ''' Counterpart of the ROOTELEMENT checks: the same three element types, but only while the row
    ''' is not yet built in.
    ''' </summary>
    Public ReadOnly Property DetailIsSUBELEMENT() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then
                ' falls nicht in Struktur eingebunden
                If Not Me.ELEEingebunden Then
                    ' nur wenn es noch nicht eingebunden ist. Deshalb die default Werte verwenden
                    If Me.ELENRTyp = "FEINELEMENT" OrElse Me.ELENRTyp = "GROBELEMENT" OrElse Me.ELENRTyp = "MAKROELEMENT" Then
                        b = True
                    End If

                End If
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsSUBELEMENT_FEIN() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then
                ' falls nicht in Struktur eingebunden
                If Not Me.ELEEingebunden Then
                    ' nur wenn es noch nicht eingebunden ist. Deshalb die default Werte verwenden
                    If Me.ELENRTyp = "FEINELEMENT" Then
                        b = True
                    End If

                End If
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsSUBELEMENT_GROB() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then
                ' falls nicht in Struktur eingebunden
                If Not Me.ELEEingebunden Then
                    ' nur wenn es noch nicht eingebunden ist. Deshalb die default Werte verwenden
                    If Me.ELENRTyp = "GROBELEMENT" Then
                        b = True
                    End If

                End If
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsSUBELEMENT_MAKRO() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then
                ' falls nicht in Struktur eingebunden
                If Not Me.ELEEingebunden Then
                    ' nur wenn es noch nicht eingebunden ist. Deshalb die default Werte verwenden
                    If Me.ELENRTyp = "MAKROELEMENT" Then
                        b = True
                    End If

                End If
            End If
            Return b
        End Get
    End Property

    ''' <summary>
    ''' Unlike the SUBELEMENT checks, this ignores ELEEingebunden and only looks at the element
    ''' type.
    ''' </summary>
    Public ReadOnly Property DetailIsSUBELE_POSITION() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then
                If Me.ELENRTyp = "POSITION" Then
                    b = True
                End If


            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DetailIsSUBELE_UEBERSCHRIFT() As Boolean
        Get
            Dim b As Boolean = False
            If Me.Kennung = "ELENR" Then
                If Me.ELENRTyp = "UEBERSCHRIFT" Then
                    b = True
                End If


            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property DiffBudgetSchaetz() As Decimal
        ' ergibt Differenz von Budget zu Schätzsumme
        Get
            Return (Me.GPBudget - Me.GPSchaetz)
        End Get
    End Property
    ''' <summary>
    ''' With BruttoFlag set the stored GPSchaetz is gross and must be converted; otherwise it is
    ''' already net.
    ''' </summary>
    Public ReadOnly Property GPSchaetzNetto() As Decimal
        Get
            Dim gp As Decimal
            If Me.KoBKBNetParent.BruttoFlag Then
                gp = CalcGPNetto(Me, "GPSchaetz")
            Else
                gp = Me.GPSchaetz
            End If
            Return gp
        End Get
    End Property
    ''' <summary>
    ''' Removes the VAT share from a gross price, e.g. EP 119 at MWSt 19 gives 119 - (119/119)*19 =
    ''' 100.
    ''' </summary>
    Public ReadOnly Property EPNetto() As Decimal
        Get
            Dim ep As Decimal
            If Me.KoBKBNetParent.BruttoFlag Then
                ep = Me.EP - (Me.EP / (100 + Me.MWSt)) * Me.MWSt
            Else
                ep = Me.EP
            End If
            Return ep
        End Get
    End Property
    ''' <summary>
    ''' Adds VAT to a net price, e.g. EP 100 at MWSt 19 gives 100 + 1*19 = 119.
    ''' </summary>
    Public ReadOnly Property EPBrutto() As Decimal
        Get
            Dim ep As Decimal
            If Me.KoBKBNetParent.BruttoFlag Then
                ep = Me.EP
            Else
                ep = Me.EP + (Me.EP / 100) * Me.MWSt
            End If
            Return ep
        End Get
    End Property
    Public ReadOnly Property GPBudgetNetto() As Decimal
        Get
            Dim gp As Decimal
            ' net ist ja kein Problem, hier nur Rekursiv prüfen, dass bei gleichem MWSt-Satz netto immer korrekt gerechnet wird
            If Me.KoBKBNetParent.BruttoFlag Then
                gp = CalcGPNetto(Me, "GPBudget")
            Else
                gp = Me.GPBudget
            End If
            Return gp
        End Get
    End Property
    ''' <summary>
    ''' Converts a gross total of GPBudget or GPSchaetz (chosen by parFeld, case-insensitive) to net
    ''' for one row and, where needed, its subtree.
    ''' </summary>
    Private Function CalcGPNetto(ByVal parKoBKBNetDetail As cKoBKBNetDetail, ByVal parFeld As String) As Decimal
        Dim gp As New Decimal
        gp = 0
        Dim had_kaufm_wert As Boolean = False


        Dim cTNode As TreeNode
        ' The row's node must exist in TvDetailTree under key "D" & ID; Find returning nothing
        ' makes the (0) index throw.
        cTNode = parKoBKBNetDetail.KoBKBNetParent.TvDetailTree.Nodes.Find("D" & parKoBKBNetDetail.ID, True)(0)
        Dim COLLOfNodes As New Hashtable
        parKoBKBNetDetail.KoBKBNetParent.getAllChildsBKBNetDetailRekursiv(cTNode, COLLOfNodes)
        ' gibt es Kindknoten mit anderem MWST? dann muss gerechnet werden
        ' gibt es eigene Werte mit anderen MWST und nicht und diese nicht 0 ist, dann rechnen, sonst nicht
        Dim GPBudget As Decimal

        ' Looks for any collected row whose rate differs from this row's rate and whose chosen
        ' value is nonzero; one such row is enough to stop the search.
        For Each d As DictionaryEntry In COLLOfNodes

            Dim cKoBKBNetDetail As cKoBKBNetDetail
            cKoBKBNetDetail = CType(d.Value, cKoBKBNetDetail)
            Dim summe As Decimal
            If cKoBKBNetDetail.MWSt <> parKoBKBNetDetail.MWSt Then
                Select Case parFeld.ToUpper
                    Case "GPBudget".ToUpper
                        summe = cKoBKBNetDetail.GPBudget
                    Case "GPSchaetz".ToUpper
                        summe = cKoBKBNetDetail.GPSchaetz
                End Select
                If summe <> 0 Then
                    had_kaufm_wert = True
                    Exit For
                End If
            End If
        Next

        Select Case parFeld.ToUpper
            Case "GPBudget".ToUpper
                GPBudget = parKoBKBNetDetail.GPBudget
            Case "GPSchaetz".ToUpper
                GPBudget = parKoBKBNetDetail.GPSchaetz
        End Select

        ' With a single effective rate the own total is converted directly, e.g. 1190 at 19 gives
        ' 1000.
        If had_kaufm_wert = False Then
            Dim ret As New Decimal
            ret = 0
            ret = GPBudget


            ret = ret - (ret / (100 + parKoBKBNetDetail.MWSt)) * parKoBKBNetDetail.MWSt

            gp = ret
        Else
            ' Mixed rates: the net value is summed from the direct child nodes, each converted
            ' with its own rate by the same rule, e.g. children 1190 at 19 and 107 at 7 give 1000
            ' + 100.
            For Each t As TreeNode In cTNode.Nodes
                gp += Me.CalcGPNetto(CType(t.Tag, cKoBKBNetDetail), parFeld)
            Next
        End If
        Return gp
    End Function
    ''' <summary>
    ''' With BruttoFlag set the stored value is already gross; otherwise it is grossed up through
    ''' CalcGPBrutto.
    ''' </summary>
    Public ReadOnly Property GPBudgetBrutto() As Decimal
        Get
            Dim gp As Decimal
            If Me.KoBKBNetParent.BruttoFlag Then
                gp = Me.GPBudget
            Else
                gp = CalcGPBrutto(Me, "GPBudget")
            End If
            Return gp
        End Get
    End Property
    Public ReadOnly Property GPSchaetzBrutto() As Decimal
        Get
            Dim gp As Decimal
            If Me.KoBKBNetParent.BruttoFlag Then
                gp = Me.GPSchaetz
            Else
                gp = CalcGPBrutto(Me, "GPSchaetz")

            End If
            Return gp
        End Get
    End Property
    ''' <summary>
    ''' Mirror of CalcGPNetto that adds VAT instead of removing it, using the same mixed-rate test
    ''' and child recursion.
    ''' </summary>
    Private Function CalcGPBrutto(ByVal parKoBKBNetDetail As cKoBKBNetDetail, ByVal parFeld As String) As Decimal
        Dim gp As New Decimal
        gp = 0

        Dim had_kaufm_wert As Boolean = False
        Dim cTNode As TreeNode
        cTNode = parKoBKBNetDetail.KoBKBNetParent.TvDetailTree.Nodes.Find("D" & parKoBKBNetDetail.ID, True)(0)
        Dim COLLOfNodes As New Hashtable
        parKoBKBNetDetail.KoBKBNetParent.getAllChildsBKBNetDetailRekursiv(cTNode, COLLOfNodes)
        ' gibt es Kindknoten mit anderem MWST? dann muss gerechnet werden
        ' gibt es eigene Werte mit anderen MWST und nicht und diese nicht 0 ist, dann rechnen, sonst nicht
        Dim GPBudget As Decimal
        Dim summe As Decimal
        For Each d As DictionaryEntry In COLLOfNodes
            Dim cKoBKBNetDetail As cKoBKBNetDetail
            cKoBKBNetDetail = CType(d.Value, cKoBKBNetDetail)
            If cKoBKBNetDetail.MWSt <> parKoBKBNetDetail.MWSt Then
                Select Case parFeld.ToUpper
                    Case "GPBudget".ToUpper
                        summe = cKoBKBNetDetail.GPBudget
                    Case "GPSchaetz".ToUpper
                        summe = cKoBKBNetDetail.GPSchaetz
                End Select
                If summe <> 0 Then
                    had_kaufm_wert = True
                    Exit For
                End If
            End If
        Next

        Select Case parFeld.ToUpper
            Case "GPBudget".ToUpper
                GPBudget = parKoBKBNetDetail.GPBudget
            Case "GPSchaetz".ToUpper
                GPBudget = parKoBKBNetDetail.GPSchaetz
        End Select

        If had_kaufm_wert = False Then
            Dim ret As New Decimal
            ret = 0
            ret = GPBudget


            ' Single-rate case, e.g. net 1000 at MWSt 19 gives 1000 + 10*19 = 1190.
            ret = ret + (ret / 100) * parKoBKBNetDetail.MWSt

            gp = ret
        Else
            For Each t As TreeNode In cTNode.Nodes
                gp += Me.CalcGPBrutto(CType(t.Tag, cKoBKBNetDetail), parFeld)
            Next
        End If
        Return gp
    End Function
    ''' <summary>
    ''' Default indexer returning the VAT amount as gross minus net for "GPBudget" or "GPSchaetz";
    ''' any other name yields 0.
    ''' </summary>
    Default Public ReadOnly Property MWStBetragNeu(ByVal parFeld As String) As Decimal
        Get
            Dim betrag As Decimal

            Select Case parFeld.ToUpper
                Case "GPBudget".ToUpper

                    betrag = Me.GPBudgetBrutto - Me.GPBudgetNetto
                Case "GPSchaetz".ToUpper
                    betrag = Me.GPSchaetzBrutto - Me.GPSchaetzNetto

            End Select
            Return betrag
        End Get
    End Property

    ''' <summary>
    ''' Effective VAT rate of the row's total, which differs from MWSt when children with other
    ''' rates are summed, e.g. gross 1126 and net 1000 give 126*100/1000 = 12.6.
    ''' </summary>
    Public ReadOnly Property MWStTatsaechlichNeu(ByVal parFeld As String) As Double
        Get

            Dim Brutto As Double
            Dim Netto As Double
            Select Case parFeld.ToUpper
                Case "GPBudget".ToUpper

                    Brutto = Me.GPBudgetBrutto
                    Netto = Me.GPBudgetNetto
                Case "GPSchaetz".ToUpper
                    Brutto = Me.GPSchaetzBrutto
                    Netto = Me.GPSchaetzNetto
            End Select
            Dim MWStBetrag As Double = Brutto - Netto

            Dim MWStatsaechlich As Double = 0
            ' A zero net total would divide by zero, so the row's nominal rate is returned
            ' instead.
            If Netto <> 0 Then
                MWStatsaechlich = MWStBetrag * 100 / Netto
            Else
                MWStatsaechlich = Me.MWSt
            End If

            Return MWStatsaechlich
        End Get
    End Property

    ''' <summary>
    ''' GPSchaetz as a percentage of the owner's GPProjBudget, e.g. 2500 of 10000 gives 25; 0
    ''' without an owner or with a zero project budget.
    ''' </summary>
    Public ReadOnly Property PrzVonGP() As Double
        Get
            Dim val As Double = 0
            Dim GPS As Double
            GPS = Me.GPSchaetz

            If Not Me.KoBKBNetParent Is Nothing Then
                Dim GPP As Double = Me.KoBKBNetParent.GPProjBudget
                If GPP <> 0 Then
                    val = GPS * 100 / GPP
                End If
                Return val
            Else
                Return 0
            End If
        End Get

    End Property
    ''' <summary>
    ''' True as soon as one direct child has a nonzero GPBudget, meaning the budget has been
    ''' distributed to children and should be computed from them.
    ''' </summary>
    Public ReadOnly Property GPBudgetErrechnetCalc() As Boolean
        Get
            Dim BStrg As Boolean = False
            ' wenn Direkte Childs umverteilten -> Betrag rechnen
            Dim c As Collection = Me.KoBKBNetParent.getAllDirectChildsBKBNetDetail(Me)
            For Each cB As cKoBKBNetDetail In c
                If cB.GPBudget <> 0 Then
                    BStrg = True
                    Exit For
                End If
            Next
            Return BStrg
        End Get
    End Property
    ''' <summary>
    ''' Same test as GPBudgetErrechnetCalc, applied to GPSchaetz of the direct children.
    ''' </summary>
    Public ReadOnly Property GPSchaetzErrechnetCalc() As Boolean
        Get
            Dim BStrg As Boolean = False
            ' wenn Direkte Childs umverteilten -> Betrag rechnen
            Dim c As Collection = Me.KoBKBNetParent.getAllDirectChildsBKBNetDetail(Me)
            For Each cB As cKoBKBNetDetail In c
                If cB.GPSchaetz <> 0 Then
                    BStrg = True
                    Exit For
                End If
            Next
            Return BStrg
        End Get
    End Property
    ''' <summary>
    ''' Display label for the row kind; ELENR rows and unknown Kennung values come back as
    ''' "Unbekannt".
    ''' </summary>
    Public ReadOnly Property BezeichnungKennung() As String
        Get

            Return getDetailZeilenartBezByKennung(Me.Kennung)
        End Get
    End Property
    ''' <summary>
    ''' einzigartiger Pfad des Elementes bestehend aus Kennung__Nr;Kennung__Nr...
    ''' in ; getrennt
    ''' </summary>
    Public ReadOnly Property Pfad() As String
        Get
            Dim ret As String = ""
            Dim c As cKoBKBNet
            c = KoBKBNetParent
            If Not c Is Nothing Then

                Dim tv As TreeNode
                ' The node must exist under key "D" & ID; otherwise the (0) index throws before
                ' the Nothing check is reached.
                tv = c.TvDetailTree.Nodes.Find("D" & Me.ID, True)(0)
                If Not tv Is Nothing Then

                    ' Moves to the parent before appending, so the row itself is not part of its
                    ' path; ancestors are prepended, giving root first, e.g. "PRONR__1;LOSNR__2".
                    While Not tv.Parent Is Nothing

                        tv = tv.Parent
                        Dim cKoBKBNetDetail As cKoBKBNetDetail
                        cKoBKBNetDetail = CType(tv.Tag, cKoBKBNetDetail)
                        ret = cKoBKBNetDetail.Kennung + "__" + cKoBKBNetDetail.Nr + ";" + ret

                    End While
                End If

            End If
            ' Removes the separator left after the last ancestor; a row without parent or owner
            ' gets an empty path.
            If ret.EndsWith(";") Then
                ret = ret.Substring(0, ret.Length - 1)
            End If
            Return ret
        End Get
    End Property
    ''' <summary>
    ''' Extracts the Los and Bauteil numbers from the row's Pfad into the ByRef arguments; a missing
    ''' segment yields an empty string.
    ''' </summary>
    Public Sub GetLosNr_BTNr(ByRef parLosNr As String, ByRef parBTNr As String)
        ' ausArtikel-Pfad Los u. BuTei bestimmen


        Dim lo As String = ""
        Dim bt As String = ""
        Dim pfad As String = Me.Pfad

        ' Guarantees a closing ";" so the last segment also has an end marker, e.g.
        ' "PRONR__1;LOSNR__02;BAUNR__A;" yields Los "02" and Bauteil "A".
        If Not pfad.EndsWith(";") Then
            pfad += ";"
        End If
        ' Only the first LOSNR segment is used if several occur.
        If pfad.Contains("LOSNR__") Then
            Dim AB As Integer = pfad.IndexOf("LOSNR__") + "LOSNR__".Length
            Dim Laenge As Integer = pfad.IndexOf(";", AB) - AB
            lo = pfad.Substring(AB, Laenge)
        End If
        If pfad.Contains("BAUNR__") Then
            Dim AB As Integer = pfad.IndexOf("BAUNR__") + "BAUNR__".Length
            Dim Laenge As Integer = pfad.IndexOf(";", AB) - AB
            bt = pfad.Substring(AB, Laenge)
        End If
        parLosNr = lo
        parBTNr = bt
    End Sub
    ''' <summary>
    ''' Quantity records are removed first, and MassenLoeschen also saves the row with MengeKZ
    ''' cleared before the base delete runs.
    ''' </summary>
    Public Overrides Sub Loeschen()
        Me.MassenLoeschen()
        MyBase.Loeschen()
    End Sub
    ''' <summary>
    ''' Deletes the quantity rows and quantity headers that point to this detail (IdVon = ID,
    ''' KennVon 'KSDETAIL'), then clears the quantity flag and saves.
    ''' </summary>
    Public Sub MassenLoeschen()
        Dim sSql As String = ""

        sSql = "DELETE FROM [TabMassen] WHERE [TabMassen].[IdVon] = " & Me.ID & " "
        sSql &= "AND [TabMassen].[KennVon] = 'KSDETAIL' "
        BPDBEngine.SetUpNonSELECT(Me.FullDatabaseName, sSql)

        sSql = "DELETE FROM [TabMasHead] WHERE [TabMasHead].[IdVon] = " & Me.ID & " "
        sSql &= "AND [TabMasHead].[KennVon] = 'KSDETAIL' "
        BPDBEngine.SetUpNonSELECT(Me.FullDatabaseName, sSql)

        ' The flag is cleared only after both deletes, so it no longer claims quantities that were
        ' just removed.
        Me.MengeKZ = False
        Me.Speichern()
        Me.WertChanged = True
    End Sub

    ''' <summary>
    ''' FRENR rows of any type other than POSITION, including headings and hierarchy rows, are
    ''' labelled as free entries.
    ''' </summary>
    Private Function getDetailZeilenartBezByKennung(ByVal parKennung As String) As String
        Dim ret As String = "Unbekannt"

        Select Case parKennung

            Case ("PRONR")
                ret = "Projekt"

            Case ("LOSNR")
                ret = "Los"

            Case ("BAUNR")
                ret = "Bauteil"

            Case ("DINNR")
                ret = "Kostengruppe/LB"

            Case ("FRENR")

                If Me.FRENRTyp = "POSITION" Then
                    ret = "Position"
                Else
                    ret = "Freie Eintragung"
                End If

        End Select
        Return ret

    End Function
    ''' <summary>
    ''' Clears unit, unit price, estimate and quantity and saves; GPBudget is left unchanged.
    ''' </summary>
    Public Sub SetNull()


        Me.Dimension = ""
        Me.EP = 0
        Me.GPSchaetz = 0
        Me.GPSchaetzErrechnet = False
        Me.Menge = 0
        Me.WertChanged = True
        Me.Speichern()


    End Sub
    ''' <summary>
    ''' Checks whether a new budget covers the sum of the direct children's GPBudget, which is also
    ''' returned through parGPBudgetChilds.
    ''' </summary>
    Public Function IsWertGPBudgetOK(ByVal parGPBudget As Decimal, ByRef parGPBudgetChilds As Decimal) As Boolean

        Dim oKoBKBNet As cKoBKBNet = Me.KoBKBNetParent

        Dim isOK As Boolean
        Dim sumEKBudgetDirektChilds As New Decimal
        sumEKBudgetDirektChilds = 0

        Dim c As Collection = oKoBKBNet.getAllDirectChildsBKBNetDetail(Me)

        For Each KoBKBNetDetail As cKoBKBNetDetail In c
            sumEKBudgetDirektChilds += KoBKBNetDetail.GPBudget

        Next
        parGPBudgetChilds = sumEKBudgetDirektChilds
        ' es gibt keine Kinder,die beide 0 sind,  dann ist das aktuelle nicht umverteilbar, da die Kinder nicht geändert werden
        If parGPBudget < 0 And sumEKBudgetDirektChilds = 0 Then
            isOK = True

            ' wenn der aktuelle größer als die Kinder ist
        ElseIf parGPBudget >= sumEKBudgetDirektChilds Then
            isOK = True
        Else
            isOK = False
        End If

        Return isOK

    End Function

    ''' <summary>
    ''' Collects the given text sources into a cTextQuellenHistory and returns it serialized as XML
    ''' text; an empty collection yields an empty history.
    ''' </summary>
    Public Shared Function GetXMLStringOfCollectionOfTextquellen(ByVal parCollectionOfcTextQuelleXXX As Collection) As String

        Dim CollectionOfcTextQuelle As Collection = parCollectionOfcTextQuelleXXX

        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(cTextQuellenHistory))

        Dim cTextQuellenHistory As New cTextQuellenHistory

        ' alle Textquellen merken
        For Each iTextQuelle As Object In CollectionOfcTextQuelle

            ' Items are passed as Object, so AddTQ decides which source types it accepts.
            cTextQuellenHistory.AddTQ(iTextQuelle)
        Next


        Dim writer As System.IO.TextWriter = New System.IO.StringWriter

        serializer.Serialize(writer, cTextQuellenHistory)

        Return writer.ToString
    End Function


End Class

''' <summary>
''' Kenngroessen entry that adds only the DeleteFromStamm flag to its base class.
''' </summary>
Public Class cKoBKBNetKenngroessen

    Inherits cBaseBKBNetKenngroessen

    ''' <summary>
    ''' Backing field for DeleteFromStamm, False until set.
    ''' </summary>
    Private mvarDeleteFromStamm As Boolean = False  'lokale Kopie zur Zuweisungals Eigenschaft

    Public Property DeleteFromStamm() As Boolean
        Get
            DeleteFromStamm = mvarDeleteFromStamm
        End Get
        Set(ByVal Value As Boolean)
            mvarDeleteFromStamm = Value
        End Set
    End Property


End Class

''' <summary>
''' Adds no members of its own to cBaseDimensionen.
''' </summary>
Public Class cKoDimensionen
    Inherits cBaseDimensionen


End Class

''' <summary>
''' Adds no members of its own to cBaseKoKenngroessen.
''' </summary>
Public Class cKoKoKenngroessen
    Inherits cBaseKoKenngroessen

End Class
