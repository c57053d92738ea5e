' Represents one row of a cost-planning tree owned by a cKoBKBNet and derives the values the tree
' needs: the row's kind from Kennung and its type fields, its path and level in the TreeView held
' by KoBKBNetParent, element quantities and position types inherited from ancestors, and net,
' gross and VAT amounts. Most calculations walk the tree through KoBKBNetParent (GetParent, the
' node cache keyed "D" & ID, the child lists), so KoBKBNetParent must be set and the tree built
' before they are read. Quantity takeoffs (Massen) for the row are copied, imported, refreshed and
' deleted in TabMassen and TabMasHead, keyed by the row ID and a KennVon code. Text sources are
' kept as XML in TextQuelleHistory and converted to a collection and back.
Imports System.Collections.Generic
Imports System.IO
Imports Qualevia.Allgemein.DB
Imports System.Windows.Forms
Imports System.Xml

Imports BPCoreLib
Imports bp_Runtime



Public Class cKoBKBNetDetail
    Inherits cBaseBKBNetDetail

    ''' <summary>
    ''' Set to True by every method here that changes and saves stored values (SetNull,
    ''' MassenLoeschen, MassenAktualisieren, the factor deletes); nothing in this class resets it,
    ''' so callers must clear it after reacting to the change.
    ''' </summary>
    Public WertChanged As Boolean

    ''' <summary>
    ''' Owning net; almost every tree-based property dereferences it, and several (the netto/brutto
    ''' getters, GPBudgetDiffZuChilds, the ErrechnetCalc checks, the Massen methods) use it without
    ''' a null check, so it must be assigned before those are read.
    ''' </summary>
    Public KoBKBNetParent As cKoBKBNet

    Private mvarProNr As String

    ''' <summary>
    ''' Depth of a DINNR row among DINNR rows: Pfad lists only ancestors, so the count of "DINNR__"
    ''' segments plus one gives this row's position. Example: Pfad "PRONR__1;LOSNR__2;DINNR__300"
    ''' has one match, giving 2. Any other Kennung yields 0.
    ''' </summary>
    Public ReadOnly Property DINNRHierarchie() As Integer
        Get
            Dim _RetVal As Integer

            _RetVal = 0
            ' The regex pattern has no special characters, so it simply counts literal
            ' occurrences; matches cannot overlap because each segment starts after a ";".
            If Kennung = "DINNR" Then
                Dim strPattern As String = "DINNR__"
                Dim rx As New System.Text.RegularExpressions.Regex(strPattern)
                Dim Pfad As String = Me.Pfad
                _RetVal = rx.Matches(Pfad).Count + 1
            End If

            Return _RetVal
        End Get
    End Property

    Public Property ProNr() As String
        Get
            ProNr = mvarProNr
        End Get
        Set(value As String)
            mvarProNr = value
        End Set
    End Property
    ''' <summary>
    ''' The Kennung codes mark the row kind: PRONR is the project root, LOSNR a Los, BAUNR a
    ''' Bauteil, DINNR a cost group, FRENR a free entry and ELENR an element; the following
    ''' properties test these codes together with FRENRTyp, ELENRTyp and ELEEingebunden.
    ''' </summary>
    Public ReadOnly Property DetailIsROOT() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "PRONR" Then _RetVal = True

            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsLOS() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "LOSNR" Then _RetVal = True


            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsBAUTEIL() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "BAUNR" Then _RetVal = True


            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsKGorLB() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "DINNR" Then _RetVal = True


            Return _RetVal
        End Get
    End Property
    ''' <summary>
    ''' A FRENR row counts as free cost group only when FRENRTyp is Nothing or empty; every FRENR
    ''' row with a set type is handled by DetailIsPOSITION, DetailIsUEBERSCHRIFT or
    ''' DetailIsHIERARCHIE or none of them.
    ''' </summary>
    Public ReadOnly Property DetailIsFREIEKGorLB() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "FRENR" Then
                If FRENRTyp Is Nothing OrElse FRENRTyp = "" Then
                    _RetVal = True
                End If
            End If

            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsPOSITION() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "FRENR" Then
                If FRENRTyp = "POSITION" Then _RetVal = True
            End If

            Return _RetVal
        End Get
    End Property
    ''' <summary>
    ''' An ELENR row with ELEEingebunden set is the top of an element chain; its Menge is the base
    ''' that getELEMenge multiplies the factors of the rows below it with, and
    ''' GetParentELENReingebunden searches for exactly this kind of row.
    ''' </summary>
    Public ReadOnly Property DetailIsROOTELEMENT() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If ELEEingebunden Then _RetVal = True
            End If
            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsROOTELEMENT_GEBAEUDE() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If ELEEingebunden Then
                    If ELENRTyp = "GEBAEUDEELEMENT" Then
                        _RetVal = True
                    End If
                End If
            End If
            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsROOTELEMENT_MAKRO() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If ELEEingebunden Then
                    If ELENRTyp = "MAKROELEMENT" Then
                        _RetVal = True
                    End If
                End If
            End If
            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsROOTELEMENT_GROB() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If ELEEingebunden Then
                    If ELENRTyp = "GROBELEMENT" Then
                        _RetVal = True
                    End If
                End If
            End If
            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsROOTELEMENT_FEIN() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If ELEEingebunden Then
                    If ELENRTyp = "FEINELEMENT" Then
                        _RetVal = True
                    End If
                End If
            End If
            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsUEBERSCHRIFT() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "FRENR" Then
                If FRENRTyp = "UEBERSCHRIFT" Then _RetVal = True
            End If
            Return _RetVal
        End Get
    End Property

    Public ReadOnly Property DetailIsHIERARCHIE() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "FRENR" Then
                If FRENRTyp = "HIERARCHIE" Then _RetVal = True
            End If
            Return _RetVal
        End Get
    End Property
    ''' <summary>
    ''' Sub-elements are ELENR rows not flagged ELEEingebunden and of the Fein, Grob or Makro type;
    ''' GEBAEUDEELEMENT is not in this list, so a non-embedded building element is not a sub-element
    ''' here.
    ''' </summary>
    Public ReadOnly Property DetailIsSUBELEMENT() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If Not ELEEingebunden Then
                    If ELENRTyp = "FEINELEMENT" OrElse ELENRTyp = "GROBELEMENT" OrElse ELENRTyp = "MAKROELEMENT" Then
                        _RetVal = True
                    End If
                End If
            End If
            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsSUBELEMENT_FEIN() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If Not ELEEingebunden Then
                    If ELENRTyp = "FEINELEMENT" Then
                        _RetVal = True
                    End If
                End If
            End If
            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsSUBELEMENT_GROB() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If Not ELEEingebunden Then
                    If ELENRTyp = "GROBELEMENT" Then
                        _RetVal = True
                    End If
                End If
            End If
            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsSUBELEMENT_MAKRO() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If Not ELEEingebunden Then
                    If ELENRTyp = "MAKROELEMENT" Then
                        _RetVal = True
                    End If
                End If
            End If
            Return _RetVal
        End Get
    End Property
    ''' <summary>
    ''' Unlike the sub-element checks above, this and DetailIsSUBELE_UEBERSCHRIFT look at ELENRTyp
    ''' alone and ignore ELEEingebunden.
    ''' </summary>
    Public ReadOnly Property DetailIsSUBELE_POSITION() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If ELENRTyp = "POSITION" Then
                    _RetVal = True
                End If
            End If


            Return _RetVal
        End Get
    End Property
    Public ReadOnly Property DetailIsSUBELE_UEBERSCHRIFT() As Boolean
        Get
            Dim _RetVal As Boolean

            _RetVal = False
            If Kennung = "ELENR" Then
                If ELENRTyp = "UEBERSCHRIFT" Then
                    _RetVal = True
                End If
            End If


            Return _RetVal
        End Get
    End Property
    ''' <summary>
    ''' Own GPBudget minus the sum of the direct children's GPBudget, i.e. the amount not yet
    ''' distributed. Example: 1000 with children 400 and 500 gives 100; with no children the result
    ''' equals GPBudget. Negative values mean the children exceed this row.
    ''' </summary>
    Public ReadOnly Property GPBudgetDiffZuChilds() As Decimal
        Get
            Dim _Return As Decimal
            Dim mittGPBudgetChilds As Decimal
            Dim tmpBKBNetDetail As cKoBKBNetDetail
            With Me.KoBKBNetParent
                _Return = 0
                mittGPBudgetChilds = 0
                For Each tmpBKBNetDetail In .getAllDirectChildsBKBNetDetail(Me)
                    mittGPBudgetChilds = mittGPBudgetChilds + tmpBKBNetDetail.GPBudget
                Next
                _Return = Me.GPBudget - mittGPBudgetChilds
            End With
            Return _Return
        End Get
    End Property
    Public ReadOnly Property ELEMenge() As Double
        Get
            Return getELEMenge()
        End Get
    End Property

    ''' <summary>
    ''' Walks up from an ELENR row through its ELENR ancestors until it reaches one flagged
    ''' ELEEingebunden, a non-ELENR row, or the top of the tree, and returns that row only if it is
    ''' an embedded element (DetailIsROOTELEMENT). For a row that is itself embedded the loop does
    ''' not run and the row returns itself; for non-ELENR rows the result is Nothing.
    ''' </summary>
    Public Function GetParentELENReingebunden() As cKoBKBNetDetail
        Dim _Return As cKoBKBNetDetail
        Dim tmpBKBNetDetail As cKoBKBNetDetail
        _Return = Nothing
        tmpBKBNetDetail = Me
        If tmpBKBNetDetail.Kennung = "ELENR" Then
            With Me.KoBKBNetParent
                If Me.KoBKBNetParent IsNot Nothing Then
                    Do Until tmpBKBNetDetail.ELEEingebunden = True OrElse Not tmpBKBNetDetail.Kennung = "ELENR"
                        ' GetParent is called twice per step, once to test and once to move; a row
                        ' without parent ends the walk where it is.
                        If Not .GetParent(tmpBKBNetDetail) Is Nothing Then
                            tmpBKBNetDetail = .GetParent(tmpBKBNetDetail)
                        Else
                            Exit Do
                        End If
                    Loop
                End If
            End With
        End If
        If tmpBKBNetDetail.DetailIsROOTELEMENT Then
            _Return = tmpBKBNetDetail
        End If
        Return _Return
    End Function

    ''' <summary>
    ''' Effective element quantity: the product of ELEFaktor of this row and each non-embedded ELENR
    ''' ancestor, times the Menge of the embedded row where the walk stops. Example: sub-element
    ''' factor 2 under sub-element factor 3 under an embedded element with Menge 10 gives 1 * 2 * 3
    ''' * 10 = 60. An embedded row itself returns just its Menge.
    ''' </summary>
    Private Function getELEMenge() As Double
        Dim _Return As Double

        _Return = 0
        If Kennung = "ELENR" Then
            With Me.KoBKBNetParent
                If Me.KoBKBNetParent IsNot Nothing Then
                    _Return = 1
                    Dim tmpBKBNetDetail As cKoBKBNetDetail
                    tmpBKBNetDetail = Me
                    ' Stops at the first row that is embedded or not ELENR; the factor of that
                    ' stopping row is not multiplied in.
                    Do Until Not tmpBKBNetDetail.ELEEingebunden = False Or Not tmpBKBNetDetail.Kennung = "ELENR"
                        _Return = _Return * tmpBKBNetDetail.ELEFaktor
                        If Not .GetParent(tmpBKBNetDetail) Is Nothing Then
                            tmpBKBNetDetail = .GetParent(tmpBKBNetDetail)
                        Else
                            ' Reaching the tree top without finding an embedded element makes the
                            ' whole quantity 0 rather than a product of factors alone.
                            _Return = 0
                            Exit Do
                        End If
                    Loop
                    ' Menge is applied only when the walk stopped on an embedded row; if it
                    ' stopped on a non-ELENR row the result is the factor product without a base
                    ' quantity.
                    If tmpBKBNetDetail.ELEEingebunden = True Then
                        _Return = _Return * tmpBKBNetDetail.Menge
                    End If
                End If
            End With
        End If
        Return _Return
    End Function
    Public ReadOnly Property PosTypRekursiv() As String
        Get
            Return getPosTypRekursiv()
        End Get
    End Property
    ''' <summary>
    ''' Resolves the position type that governs this row: starting with its own PosTyp, it moves up
    ''' the tree until it finds a type whose OhneGP flag is set, and returns that type's PosTyp.
    ''' Unknown or missing codes are looked up as "NNN". A PRONR row, or a row without
    ''' KoBKBNetParent, returns its own PosTyp unchanged.
    ''' </summary>
    Private Function getPosTypRekursiv() As String
        Dim _Return As String
        Dim clsTMP As clsPosTyp

        _Return = PosTyp
        If Not Kennung = "PRONR" Then

            With Me.KoBKBNetParent
                If Me.KoBKBNetParent IsNot Nothing Then
                    Dim tmpBKBNetDetail As cKoBKBNetDetail

                    tmpBKBNetDetail = Me

                    Dim tmptxt As String = tmpBKBNetDetail.PosTyp
                    clsTMP = Nothing
                    If tmptxt Is Nothing Then tmptxt = "NNN"

                    ' clsKoPosTypen.Liste is expected to contain the "NNN" entry; every unknown
                    ' code falls back to it, and Item would fail without it.
                    If clsKoPosTypen.Liste.ContainsKey(tmptxt) Then
                        clsTMP = clsKoPosTypen.Liste.Item(tmptxt)
                    Else
                        clsTMP = clsKoPosTypen.Liste.Item("NNN")
                    End If

                    ' Each iteration replaces clsTMP with the parent's type, so the loop ends at
                    ' the nearest row (self included) whose type has OhneGP set.
                    Do Until clsTMP.OhneGP = True
                        tmpBKBNetDetail = .GetParent(tmpBKBNetDetail)
                        If tmpBKBNetDetail Is Nothing Then
                            ' Running out of parents before any OhneGP type or PRONR row yields
                            ' the fallback code "NNN".
                            _Return = "NNN"
                            GoTo ende
                        End If
                        ' The PRONR root stops the walk without its own type being looked up, so
                        ' the result is the type of the topmost non-root row visited.
                        If tmpBKBNetDetail.Kennung = "PRONR" Then Exit Do

                        tmptxt = tmpBKBNetDetail.PosTyp
                        If tmptxt Is Nothing Then tmptxt = "NNN"

                        If Not tmptxt Is Nothing Then
                            If clsKoPosTypen.Liste.ContainsKey(tmptxt) Then
                                clsTMP = clsKoPosTypen.Liste.Item(tmptxt)
                            Else
                                clsTMP = clsKoPosTypen.Liste.Item("NNN")
                            End If
                        End If
                    Loop

                    _Return = clsTMP.PosTyp

                End If
            End With
        End If
ende:
        Return _Return
    End Function
    Public ReadOnly Property DiffBudgetSchaetz() As Decimal
        Get
            Dim _Return As Decimal
            _Return = Me.GPBudget - Me.GPSchaetz
            Return _Return
        End Get
    End Property
    ''' <summary>
    ''' When the net works in gross values (BruttoFlag) the stored GPSchaetz is gross and the net
    ''' value is derived by CalcGPNetto; otherwise the stored value already is net.
    ''' </summary>
    Public ReadOnly Property GPSchaetzNetto() As Decimal
        Get
            Dim _Return As Decimal

            If Me.KoBKBNetParent.BruttoFlag = True Then
                _Return = CalcGPNetto(Me, "GPSchaetz")
            Else
                _Return = GPSchaetz
            End If
            Return _Return
        End Get
    End Property

    ''' <summary>
    ''' Unit price net of VAT. In gross mode EP includes VAT and the VAT share EP / (100 + MWSt) *
    ''' MWSt is removed. Example: EP 119, MWSt 19 gives 119 - 119 / 119 * 19 = 100. Results are
    ''' rounded to modKoFunc.MYDigitsEP digits, halves away from zero.
    ''' </summary>
    Public ReadOnly Property EPNetto() As Decimal
        Get
            Dim _Return As Decimal

            Dim intDigits As Integer = modKoFunc.MYDigitsEP

            If Me.KoBKBNetParent.BruttoFlag = True Then
                _Return = Math.Round(CDec(Me.EP - (Me.EP / (100# + Me.MWSt) * Me.MWSt)), intDigits, MidpointRounding.AwayFromZero)
            Else
                _Return = Math.Round(Me.EP, intDigits, MidpointRounding.AwayFromZero)
            End If
            Return _Return
        End Get
    End Property
    Public ReadOnly Property EPZuschlagNetto() As Decimal
        Get
            Dim _Return As Decimal

            _Return = 0
            Dim intDigits As Integer = modKoFunc.MYDigitsEP

            If Me.KoBKBNetParent.BruttoFlag = True Then
                _Return = Math.Round(CDec(Me.EPZuschlag - (Me.EPZuschlag / (100# + Me.MWSt) * Me.MWSt)), intDigits, MidpointRounding.AwayFromZero)
            Else
                _Return = Math.Round(Me.EPZuschlag, intDigits, MidpointRounding.AwayFromZero)
            End If
            Return _Return
        End Get
    End Property
    Public ReadOnly Property ELEPreisNetto() As Decimal
        Get
            Dim _Return As Decimal

            Dim intDigits As Integer = modKoFunc.MYDigitsEP

            If Me.KoBKBNetParent.BruttoFlag = True Then
                _Return = Math.Round(CDec(Me.ELEPreis - (Me.ELEPreis / (100# + Me.MWSt) * Me.MWSt)), intDigits, MidpointRounding.AwayFromZero)
            Else
                _Return = Math.Round(Me.ELEPreis, intDigits, MidpointRounding.AwayFromZero)
            End If
            Return _Return
        End Get
    End Property

    ''' <summary>
    ''' Unit price including VAT. In net mode VAT is added as EP / 100 * MWSt, so EP 100 at MWSt 19
    ''' gives 119; in gross mode EP is only rounded. Rounding uses MYDigitsEP digits, halves away
    ''' from zero, as in the net getters.
    ''' </summary>
    Public ReadOnly Property EPBrutto() As Decimal
        Get
            Dim _Return As Decimal

            Dim intDigits As Integer = modKoFunc.MYDigitsEP

            If Me.KoBKBNetParent.BruttoFlag = True Then
                _Return = Math.Round(Me.EP, intDigits, MidpointRounding.AwayFromZero)
            Else
                _Return = Math.Round(CDec(Me.EP + (Me.EP / 100) * Me.MWSt), intDigits, MidpointRounding.AwayFromZero)
            End If
            Return _Return
        End Get

    End Property
    Public ReadOnly Property EPZuschlagBrutto() As Decimal
        Get
            Dim _Return As Decimal

            _Return = 0
            Dim intDigits As Integer = modKoFunc.MYDigitsEP

            If Me.KoBKBNetParent.BruttoFlag = True Then
                _Return = Math.Round(Me.EPZuschlag, intDigits, MidpointRounding.AwayFromZero)
            Else
                _Return = Math.Round(CDec(Me.EPZuschlag + (Me.EPZuschlag / 100) * Me.MWSt), intDigits, MidpointRounding.AwayFromZero)
            End If
            Return _Return
        End Get

    End Property
    Public ReadOnly Property ELEPreisBrutto() As Decimal
        Get
            Dim _Return As Decimal

            Dim intDigits As Integer = modKoFunc.MYDigitsEP

            If Me.KoBKBNetParent.BruttoFlag = True Then
                _Return = Math.Round(Me.ELEPreis, intDigits, MidpointRounding.AwayFromZero)
            Else
                _Return = Math.Round(CDec(Me.ELEPreis + (Me.ELEPreis / 100) * Me.MWSt), intDigits, MidpointRounding.AwayFromZero)
            End If
            Return _Return
        End Get

    End Property
    Public ReadOnly Property GPBudgetNetto() As Decimal
        Get
            Dim _Return As Decimal
            If Me.KoBKBNetParent.BruttoFlag = True Then
                _Return = CalcGPNetto(Me, "GPBudget")
            Else
                _Return = GPBudget
            End If
            Return _Return
        End Get
    End Property
    ''' <summary>
    ''' Estimated total per BGF area via GetEPproKennwert; a zero GPSchaetz short-cuts to 0 without
    ''' searching the key figures.
    ''' </summary>
    Public ReadOnly Property EPproBGF() As Decimal
        Get
            Dim _Return As Decimal

            _Return = 0
            If Me.GPSchaetz <> 0 Then
                _Return = GetEPproKennwert("BGF")
            Else
                _Return = 0
            End If
            Return _Return
        End Get
    End Property
    Public ReadOnly Property EPproBRI() As Decimal
        Get
            Dim _Return As Decimal

            _Return = 0
            If Me.GPSchaetz <> 0 Then
                _Return = GetEPproKennwert("BRI")
            Else
                _Return = 0
            End If
            Return _Return
        End Get
    End Property
    Public ReadOnly Property EPproWF() As Decimal
        Get
            Dim _Return As Decimal

            _Return = 0
            If Me.GPSchaetz <> 0 Then
                _Return = GetEPproKennwert("WF")
            Else
                _Return = 0
            End If
            Return _Return
        End Get
    End Property
    ''' <summary>
    ''' Uses HNF first and falls back to NF when the HNF result is 0, which covers both a missing
    ''' HNF key figure and an HNF quantity of 0.
    ''' </summary>
    Public ReadOnly Property EPproHNF() As Decimal
        Get
            Dim _Return As Decimal

            _Return = 0
            If Me.GPSchaetz <> 0 Then
                _Return = GetEPproKennwert("HNF")
                If _Return = 0 Then
                    _Return = GetEPproKennwert("NF")
                End If
            Else
                _Return = 0
            End If
            Return _Return
        End Get
    End Property
    ''' <summary>
    ''' Converts a gross total of the field named in parFeld ("GPBudget" or "GPSchaetz", compared
    ''' case-insensitively) to net. If no descendant with a different VAT rate carries a non-zero
    ''' value, the row's own total is converted at its own rate; otherwise the result is the sum of
    ''' its direct children converted recursively, so each subtree is converted at the level where
    ''' rates are uniform. Example: children 119 at 19% and 107 at 7% under a 19% parent give 100 +
    ''' 100 = 200.
    ''' </summary>
    Private Function CalcGPNetto(ByVal parKoBKBNetDetail As cKoBKBNetDetail, ByVal parFeld As String) As Decimal
        Dim _Return As Decimal
        Dim mittGPChilds As Decimal
        Dim pruefNettoPos As Decimal
        Dim mitEinePosMitAnderemMWSt As Boolean
        Dim tmpKoBKBNetDetail As cKoBKBNetDetail
        Dim tmpGP As Decimal
        _Return = 0

        mitEinePosMitAnderemMWSt = False
        ' The node cache is keyed "D" & ID; the detail row must be present in the cached tree,
        ' since its node is used for both the descendant scan and the child loop.
        Dim mytvn As TreeNode = parKoBKBNetDetail.KoBKBNetParent.TvDetailTreeNodeCache("D" & parKoBKBNetDetail.ID)
        Dim myChilds As New Hashtable
        parKoBKBNetDetail.KoBKBNetParent.getAllChildsBKBNetDetailRekursiv(mytvn, myChilds)

        ' Scans all descendants, not only direct children; a mismatching rate anywhere below
        ' forces the recursive path, but only if that descendant's value in the chosen field is
        ' non-zero.
        For Each mytmpTN As DictionaryEntry In myChilds
            tmpKoBKBNetDetail = CType(mytmpTN.Value, cKoBKBNetDetail)
            If tmpKoBKBNetDetail.MWSt <> parKoBKBNetDetail.MWSt Then
                Select Case parFeld.ToUpper
                    Case "GPBudget".ToUpper
                        tmpGP = tmpKoBKBNetDetail.GPBudget
                    Case "GPSchaetz".ToUpper
                        tmpGP = tmpKoBKBNetDetail.GPSchaetz
                    Case Else
                End Select

                If tmpGP <> 0 Then
                    mitEinePosMitAnderemMWSt = True
                    Exit For
                End If
            End If
        Next

        Select Case parFeld.ToUpper
            Case "GPBudget".ToUpper
                pruefNettoPos = parKoBKBNetDetail.GPBudget
            Case "GPSchaetz".ToUpper
                pruefNettoPos = parKoBKBNetDetail.GPSchaetz
            Case Else
        End Select


        If Not mitEinePosMitAnderemMWSt Then
            _Return = 0
            _Return = pruefNettoPos
            ' Net from gross at rate r is G - G / (100 + r) * r; 119 at 19 gives 100.
            _Return = _Return - ((_Return / (100 + parKoBKBNetDetail.MWSt)) * parKoBKBNetDetail.MWSt)
        Else
            ' Recursion runs over the TreeView's direct child nodes, whose Tag holds the detail
            ' object; children whose position type has OhneGP set contribute 0, and the parent's
            ' own stored total is not used on this path.
            For Each nod As TreeNode In mytvn.Nodes
                tmpKoBKBNetDetail = CType(nod.Tag, cKoBKBNetDetail)
                mittGPChilds = 0
                Dim _PosTyp As clsPosTyp

                _PosTyp = clsKoPosTypen.Liste.Item("NNN")
                If Not tmpKoBKBNetDetail.PosTyp Is Nothing AndAlso clsKoPosTypen.Liste.ContainsKey(tmpKoBKBNetDetail.PosTyp) Then
                    _PosTyp = clsKoPosTypen.Liste.Item(tmpKoBKBNetDetail.PosTyp)
                End If

                If _PosTyp.OhneGP Then
                    mittGPChilds = 0
                Else
                    mittGPChilds = CalcGPNetto(tmpKoBKBNetDetail, parFeld)
                End If
                _Return = _Return + mittGPChilds
            Next
        End If

        Return _Return
    End Function
    Public ReadOnly Property GPBudgetBrutto() As Decimal
        Get
            Dim _Return As Decimal
            If Me.KoBKBNetParent.BruttoFlag = True Then
                _Return = GPBudget
            Else
                _Return = CalcGPBrutto(Me, "GPBudget")
            End If
            Return _Return
        End Get
    End Property
    Public ReadOnly Property GPSchaetzBrutto() As Decimal
        Get
            Dim _Return As Decimal
            If Me.KoBKBNetParent.BruttoFlag = True Then
                _Return = GPSchaetz
            Else
                _Return = CalcGPBrutto(Me, "GPSchaetz")
            End If
            Return _Return
        End Get
    End Property
    ''' <summary>
    ''' Mirror of CalcGPNetto for net-to-gross: a uniform subtree is converted directly by adding G
    ''' / 100 * r (100 at 19 gives 119), while mixed rates are resolved by summing the recursively
    ''' converted direct children, again skipping OhneGP position types.
    ''' </summary>
    Private Function CalcGPBrutto(ByVal parKoBKBNetDetail As cKoBKBNetDetail, ByVal parFeld As String) As Decimal
        Dim _Return As Decimal

        Dim mittGPChilds As Decimal
        Dim pruefNettoPos As Decimal
        Dim mitEinePosMitAnderemMWSt As Boolean


        Dim tmpKoBKBNetDetail As cKoBKBNetDetail
        Dim tmpGP As Decimal

        _Return = 0

        mitEinePosMitAnderemMWSt = False
        Dim mytvn As TreeNode = parKoBKBNetDetail.KoBKBNetParent.TvDetailTreeNodeCache("D" & parKoBKBNetDetail.ID)
        Dim myChilds As New Hashtable
        parKoBKBNetDetail.KoBKBNetParent.getAllChildsBKBNetDetailRekursiv(mytvn, myChilds)

        For Each mytmpTN As DictionaryEntry In myChilds
            tmpKoBKBNetDetail = CType(mytmpTN.Value, cKoBKBNetDetail)
            If tmpKoBKBNetDetail.MWSt <> parKoBKBNetDetail.MWSt Then
                Select Case parFeld.ToUpper
                    Case "GPBudget".ToUpper
                        tmpGP = tmpKoBKBNetDetail.GPBudget
                    Case "GPSchaetz".ToUpper
                        tmpGP = tmpKoBKBNetDetail.GPSchaetz
                    Case Else
                End Select

                If tmpGP <> 0 Then
                    mitEinePosMitAnderemMWSt = True
                    Exit For
                End If
            End If
        Next

        Select Case parFeld.ToUpper
            Case "GPBudget".ToUpper
                pruefNettoPos = parKoBKBNetDetail.GPBudget
            Case "GPSchaetz".ToUpper
                pruefNettoPos = parKoBKBNetDetail.GPSchaetz
            Case Else
        End Select

        If Not mitEinePosMitAnderemMWSt Then
            _Return = 0
            _Return = pruefNettoPos
            ' Gross from net at rate r; with MWSt 0 the value passes through unchanged.
            _Return = _Return + ((_Return / 100) * parKoBKBNetDetail.MWSt)
        Else
            For Each nod As TreeNode In mytvn.Nodes
                tmpKoBKBNetDetail = CType(nod.Tag, cKoBKBNetDetail)
                mittGPChilds = 0
                Dim _PosTyp As clsPosTyp

                _PosTyp = clsKoPosTypen.Liste.Item("NNN")
                If Not tmpKoBKBNetDetail.PosTyp Is Nothing AndAlso clsKoPosTypen.Liste.ContainsKey(tmpKoBKBNetDetail.PosTyp) Then
                    _PosTyp = clsKoPosTypen.Liste.Item(tmpKoBKBNetDetail.PosTyp)
                End If

                If _PosTyp.OhneGP Then
                    mittGPChilds = 0
                Else
                    mittGPChilds = CalcGPBrutto(tmpKoBKBNetDetail, parFeld)
                End If
                _Return = _Return + mittGPChilds
            Next
        End If
        Return _Return
    End Function
    ''' <summary>
    ''' Default indexed property giving the VAT amount (gross minus net) of the field named by
    ''' parFeld; any name other than GPBudget or GPSchaetz returns 0.
    ''' </summary>
    Default Public ReadOnly Property MWStBetragNeu(ByVal parFeld As String) As Decimal
        Get
            '          GPBudgetBrutto - GPBudgetNetto 
            Dim _Return As Decimal
            Select Case parFeld.ToUpper
                Case "GPBudget".ToUpper
                    _Return = Me.GPBudgetBrutto - Me.GPBudgetNetto
                Case "GPSchaetz".ToUpper
                    _Return = Me.GPSchaetzBrutto - Me.GPSchaetzNetto
            End Select
            Return _Return
        End Get
    End Property
    ''' <summary>
    ''' Effective VAT rate in percent of the chosen field, useful when children carry different
    ''' rates. Example: gross 226 and net 200 give 26 * 100 / 200 = 13. A net value of 0 falls back
    ''' to the row's own MWSt; an unknown field name leaves both totals 0 and so also returns MWSt.
    ''' </summary>
    Public ReadOnly Property MWStTatsaechlichNeu(ByVal parFeld As String) As Double
        Get

            Dim _Return As Double
            Dim MWStBetrag As Double
            Dim GPBrutto As Double
            Dim GPNetto As Double

            Select Case parFeld.ToUpper
                Case "GPBudget".ToUpper
                    GPBrutto = Me.GPBudgetBrutto
                    GPNetto = Me.GPBudgetNetto
                Case "GPSchaetz".ToUpper
                    GPBrutto = Me.GPSchaetzBrutto
                    GPNetto = Me.GPSchaetzNetto
            End Select


            MWStBetrag = GPBrutto - GPNetto
            _Return = 0
            If GPNetto <> 0 Then
                _Return = MWStBetrag * 100 / GPNetto
            Else
                _Return = Me.MWSt
            End If
            Return _Return
        End Get
    End Property
    ''' <summary>
    ''' Share of this row's estimate in the project budget GPProjBudget, in percent; 0 when the
    ''' budget is 0 or no owning net is set.
    ''' </summary>
    Public ReadOnly Property PrzVonGP() As Double
        Get
            Dim _Return As Double
            Dim prz As Double = 0
            Dim GPSchaetzVal As Double = Me.GPSchaetz

            'Schaetzung
            If Me.KoBKBNetParent IsNot Nothing Then
                Dim GPBZProjekt As Double = Me.KoBKBNetParent.GPProjBudget
                If GPBZProjekt <> 0 Then
                    prz = GPSchaetzVal * 100 / GPBZProjekt
                End If
                _Return = prz
            Else
                _Return = 0
            End If
            Return _Return
        End Get
    End Property

    ''' <summary>
    ''' Share of this row's estimate in its parent row's estimate, in percent. A row without parent
    ''' counts as 100, a parent estimate of 0 yields 0.
    ''' </summary>
    Public ReadOnly Property PrzVonGPSchaetz() As Double
        Get
            Dim _Return As Double
            Dim prz As Double = 0
            Dim GPSchaetzVal As Double = Me.GPSchaetz

            'Schaetzung
            If Me.KoBKBNetParent IsNot Nothing Then
                Dim GPSchaetzParent As Double
                Dim ParentCol As cKoBKBNetDetail = Me.KoBKBNetParent.GetParent(Me)
                Dim tmpBKBNetDetail As cKoBKBNetDetail = ParentCol
                If tmpBKBNetDetail Is Nothing Then
                    prz = 100
                Else
                    GPSchaetzParent = tmpBKBNetDetail.GPSchaetz

                    If GPSchaetzParent <> 0 Then
                        prz = GPSchaetzVal * 100 / GPSchaetzParent
                    End If
                End If
                _Return = prz
            Else
                _Return = 0
            End If
            Return _Return
        End Get
    End Property
    ''' <summary>
    ''' Share of this row's estimate in the estimate of the first top-level tree node, in percent;
    ''' the TreeView must contain at least one node with a cKoBKBNetDetail in its Tag.
    ''' </summary>
    Public ReadOnly Property PrzVonGPSchaetzRoot() As Double
        Get
            Dim _Return As Double
            Dim prz As Double = 0
            Dim GPSchaetzVal As Double = Me.GPSchaetz

            'Schaetzung
            If Me.KoBKBNetParent IsNot Nothing Then
                Dim GPSchaetzRoot As Double
                Dim tmpBKBNetDetail As cKoBKBNetDetail = CType(KoBKBNetParent.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
                GPSchaetzRoot = tmpBKBNetDetail.GPSchaetz

                If GPSchaetzRoot <> 0 Then
                    prz = GPSchaetzVal * 100 / GPSchaetzRoot
                End If
                _Return = prz
            Else
                _Return = 0
            End If
            Return _Return
        End Get
    End Property

    ''' <summary>
    ''' True as soon as any direct child has a non-zero GPBudget, meaning the budget can be derived
    ''' from children; False when there are no children or all are 0.
    ''' </summary>
    Public ReadOnly Property GPBudgetErrechnetCalc() As Boolean
        Get
            Dim _Return As Boolean

            Dim ChildNode As cKoBKBNetDetail
            For Each ChildNode In Me.KoBKBNetParent.getAllDirectChildsBKBNetDetail(Me)
                If ChildNode.GPBudget <> 0 Then
                    _Return = True
                    GoTo ENDE
                End If
            Next
            _Return = False
ENDE:
            Return _Return
        End Get
    End Property

    ''' <summary>
    ''' Same test as GPBudgetErrechnetCalc but on the children's GPSchaetz.
    ''' </summary>
    Public ReadOnly Property GPSchaetzErrechnetCalc() As Boolean
        Get
            Dim _Return As Boolean

            Dim ChildNode As cKoBKBNetDetail
            For Each ChildNode In Me.KoBKBNetParent.getAllDirectChildsBKBNetDetail(Me)
                If ChildNode.GPSchaetz <> 0 Then
                    _Return = True
                    GoTo ENDE
                End If
            Next
            _Return = False
ENDE:
            Return _Return
        End Get
    End Property

    Public ReadOnly Property BezeichnungKennung() As String
        Get
            Return getDetailZeilenartBezByKennung(Me.Kennung)
        End Get
    End Property

    ''' <summary>
    ''' Path of the ancestors only, built by walking up the TreeNode parents and prepending
    ''' "Kennung__Nr;" for each, so the root comes first. Example: a row below LOSNR 2 below PRONR 1
    ''' gets "PRONR__1;LOSNR__2". A top-level row, or one not in the node cache, gets an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property Pfad() As String
        Get
            Dim _RetVal As String = ""
            With Me.KoBKBNetParent
                If Me.KoBKBNetParent IsNot Nothing Then
                    Dim mytvn As TreeNode = .TvDetailTreeNodeCache("D" & Me.ID)
                    If mytvn IsNot Nothing Then
                        Do While mytvn.Parent IsNot Nothing
                            mytvn = mytvn.Parent
                            Dim _blx As cKoBKBNetDetail = mytvn.Tag
                            _RetVal = _blx.Kennung & "__" & _blx.Nr & ";" & _RetVal
                        Loop
                    End If
                End If
            End With

            ' Removes the separator left after the last prepended segment.
            If _RetVal.EndsWith(";") Then _RetVal = _RetVal.Substring(0, _RetVal.Length - 1)
            Return _RetVal
        End Get
    End Property

    ''' <summary>
    ''' Zero-based TreeView depth of this row's node, found by a full-tree Find on the key "D" &amp;
    ''' ID; 0 when the node is not found or no owning net is set, which cannot be told apart from a
    ''' top-level row.
    ''' </summary>
    Public ReadOnly Property Level() As Integer
        Get
            Dim _RetVal As Integer

            _RetVal = 0
            With Me.KoBKBNetParent
                If Me.KoBKBNetParent IsNot Nothing Then
                    Dim tvnArray As TreeNode()
                    tvnArray = .TvDetailTree.Nodes.Find("D" & Me.ID, True)
                    If Not tvnArray Is Nothing AndAlso tvnArray.Length > 0 Then
                        _RetVal = tvnArray(0).Level
                    End If
                End If

            End With
            Return _RetVal
        End Get
    End Property

    ''' <summary>
    ''' Extracts the Los number and Bauteil number from the ancestor path; a missing segment leaves
    ''' the output empty. Because Pfad excludes the row itself, a LOSNR or BAUNR row does not see
    ''' its own number. Only the first occurrence of each code is used.
    ''' </summary>
    Public Sub GetLosNr_BTNr(ByRef parLosNr As String, ByRef parBTNr As String)
        Dim _LosNr As String = ""
        Dim _BTNr As String = ""
        Dim mypfad As String = Me.Pfad

        ' The final segment has no trailing ";", so one is appended for the IndexOf(";") end
        ' search to succeed on the last segment too.
        If Not mypfad.EndsWith(";") Then mypfad = mypfad & ";"

        If mypfad.Contains("LOSNR__") Then
            Dim la As Integer = mypfad.IndexOf("LOSNR__") + "LOSNR__".Length
            Dim len As Integer = mypfad.IndexOf(";", la) - la
            _LosNr = mypfad.Substring(la, len)
        End If
        If mypfad.Contains("BAUNR__") Then
            Dim la As Integer = mypfad.IndexOf("BAUNR__") + "BAUNR__".Length
            Dim len As Integer = mypfad.IndexOf(";", la) - la
            _BTNr = mypfad.Substring(la, len)
        End If

        parLosNr = _LosNr
        parBTNr = _BTNr
    End Sub
    ''' <summary>
    ''' Removes the row's takeoff, EP factor and element factor records before the base delete, so
    ''' no Massen rows remain keyed to this ID; each helper also saves the row with its flag cleared
    ''' before it is deleted.
    ''' </summary>
    Public Overrides Sub Loeschen()

        If Me.MengeKZ Then MassenLoeschen()
        If Me.EPFaktorKZ Then EPFaktorBerechnungLoeschen()
        If Me.ELEFaktorKZ Then ELEFaktorBerechnungLoeschen()

        MyBase.Loeschen()
    End Sub
    ''' <summary>
    ''' Copies a quantity takeoff from the given source (database, KennVon code, owner ID, project,
    ''' LV) onto this row under code "KSDETAIL", using this row's database, ID and the owning net's
    ''' project and ID as target; on success MengeKZ is set and the row saved.
    ''' </summary>
    Public Function MassenImportieren(ByVal parQuellFullDatabaseName As String, ByVal parQuellKennVon As String, ByVal parQuellIDVon As Integer, ByVal parQuellProjektID As Integer, ByVal parQuellLVId As Integer) As Boolean
        Dim _Return As Boolean
        Dim myZielFullDatabaseName As String = Me.FullDatabaseName
        Dim myZielKennVon As String = "KSDETAIL"
        Dim myZielIDVopn As Integer = Me.ID
        Dim myZielProjektID As Integer = Me.KoBKBNetParent.ProjektID
        Dim myZielLVId As Integer = Me.KoBKBNetParent.ID
        Dim myTotal As Double = 0

        _Return = Qualevia.AldeTra.BPMassen.clsMassen.CopyMassen(parQuellFullDatabaseName, myZielFullDatabaseName, parQuellKennVon, myZielKennVon, parQuellIDVon, myZielIDVopn, parQuellProjektID, myZielProjektID, parQuellLVId, myZielLVId, myTotal)
        If _Return Then
            Me.MengeKZ = True
            Me.Speichern()
        End If

        Return _Return
    End Function
    ''' <summary>
    ''' Same as MassenImportieren but stores the copy under "KSELEFAKTOR" and marks the row with
    ''' ELEFaktorKZ.
    ''' </summary>
    Public Function ELEFaktorBerechnungImportieren(ByVal parQuellFullDatabaseName As String, ByVal parQuellKennVon As String, ByVal parQuellIDVon As Integer, ByVal parQuellProjektID As Integer, ByVal parQuellLVId As Integer) As Boolean
        Dim _Return As Boolean

        Dim myZielFullDatabaseName As String = Me.FullDatabaseName
        Dim myZielKennVon As String = "KSELEFAKTOR"
        Dim myZielIDVopn As Integer = Me.ID
        Dim myZielProjektID As Integer = Me.KoBKBNetParent.ProjektID
        Dim myZielLVId As Integer = Me.KoBKBNetParent.ID
        Dim myTotal As Double = 0

        _Return = Qualevia.AldeTra.BPMassen.clsMassen.CopyMassen(parQuellFullDatabaseName, myZielFullDatabaseName, parQuellKennVon, myZielKennVon, parQuellIDVon, myZielIDVopn, parQuellProjektID, myZielProjektID, parQuellLVId, myZielLVId, myTotal)
        If _Return Then
            Me.ELEFaktorKZ = True
            Me.Speichern()
        End If

        Return _Return
    End Function
    ''' <summary>
    ''' Same as MassenImportieren but stores the copy under "KSEPFAKTOR" and marks the row with
    ''' EPFaktorKZ.
    ''' </summary>
    Public Function EPFaktorBerechnungImportieren(ByVal parQuellFullDatabaseName As String, ByVal parQuellKennVon As String, ByVal parQuellIDVon As Integer, ByVal parQuellProjektID As Integer, ByVal parQuellLVId As Integer) As Boolean
        Dim _Return As Boolean
        Dim myZielFullDatabaseName As String = Me.FullDatabaseName
        Dim myZielKennVon As String = "KSEPFAKTOR"
        Dim myZielIDVopn As Integer = Me.ID
        Dim myZielProjektID As Integer = Me.KoBKBNetParent.ProjektID
        Dim myZielLVId As Integer = Me.KoBKBNetParent.ID
        Dim myTotal As Double = 0

        _Return = Qualevia.AldeTra.BPMassen.clsMassen.CopyMassen(parQuellFullDatabaseName, myZielFullDatabaseName, parQuellKennVon, myZielKennVon, parQuellIDVon, myZielIDVopn, parQuellProjektID, myZielProjektID, parQuellLVId, myZielLVId, myTotal)
        If _Return Then
            Me.EPFaktorKZ = True
            Me.Speichern()
        End If

        Return _Return
    End Function
    ''' <summary>
    ''' Copies this row's "KSDETAIL" takeoff to the given target; returns False without touching the
    ''' database when the row has no takeoff (MengeKZ not set).
    ''' </summary>
    Public Function MassenKopieren(ByVal parZielFullDatabaseName As String, ByVal parZielKennVon As String, ByVal parZielIDVon As Integer, ByVal parZielProjektID As Integer, ByVal parZielLVId As Integer) As Boolean
        Dim _Return As Boolean = False
        If Me.MengeKZ Then

            Dim myQuellFullDatabaseName As String = Me.FullDatabaseName
            Dim myQuellKennVon As String = "KSDETAIL"
            Dim myQuellIDVopn As Integer = Me.ID
            Dim myQuellProjektID As Integer = Me.KoBKBNetParent.ProjektID
            Dim myQuellLVId As Integer = Me.KoBKBNetParent.ID
            Dim myTotal As Double = 0

            _Return = Qualevia.AldeTra.BPMassen.clsMassen.CopyMassen(myQuellFullDatabaseName, parZielFullDatabaseName, myQuellKennVon, parZielKennVon, myQuellIDVopn, parZielIDVon, myQuellProjektID, parZielProjektID, myQuellLVId, parZielLVId, myTotal)
        End If
        Return _Return
    End Function
    ''' <summary>
    ''' Copies this row's element factor calculation ("KSELEFAKTOR") to the target, only when
    ''' ELEFaktorKZ is set.
    ''' </summary>
    Public Function ELEFaktorMassenKopieren(ByVal parZielFullDatabaseName As String, ByVal parZielKennVon As String, ByVal parZielIDVon As Integer, ByVal parZielProjektID As Integer, ByVal parZielLVId As Integer) As Boolean
        Dim _Return As Boolean = False
        If Me.ELEFaktorKZ Then
            Dim myQuellFullDatabaseName As String = Me.FullDatabaseName
            Dim myQuellKennVon As String = "KSELEFAKTOR"
            Dim myQuellIDVopn As Integer = Me.ID
            Dim myQuellProjektID As Integer = Me.KoBKBNetParent.ProjektID
            Dim myQuellLVId As Integer = Me.KoBKBNetParent.ID
            Dim myTotal As Double = 0

            _Return = Qualevia.AldeTra.BPMassen.clsMassen.CopyMassen(myQuellFullDatabaseName, parZielFullDatabaseName, myQuellKennVon, parZielKennVon, myQuellIDVopn, parZielIDVon, myQuellProjektID, parZielProjektID, myQuellLVId, parZielLVId, myTotal)
        End If
        Return _Return
    End Function
    ''' <summary>
    ''' Copies this row's EP factor calculation ("KSEPFAKTOR") to the target, only when EPFaktorKZ
    ''' is set.
    ''' </summary>
    Public Function EPFaktorMassenKopieren(ByVal parZielFullDatabaseName As String, ByVal parZielKennVon As String, ByVal parZielIDVon As Integer, ByVal parZielProjektID As Integer, ByVal parZielLVId As Integer) As Boolean
        Dim _Return As Boolean = False
        If Me.EPFaktorKZ Then
            Dim myQuellFullDatabaseName As String = Me.FullDatabaseName
            Dim myQuellKennVon As String = "KSEPFAKTOR"
            Dim myQuellIDVopn As Integer = Me.ID
            Dim myQuellProjektID As Integer = Me.KoBKBNetParent.ProjektID
            Dim myQuellLVId As Integer = Me.KoBKBNetParent.ID
            Dim myTotal As Double = 0

            _Return = Qualevia.AldeTra.BPMassen.clsMassen.CopyMassen(myQuellFullDatabaseName, parZielFullDatabaseName, myQuellKennVon, parZielKennVon, myQuellIDVopn, parZielIDVon, myQuellProjektID, parZielProjektID, myQuellLVId, parZielLVId, myTotal)
        End If
        Return _Return
    End Function

    ''' <summary>
    ''' Deletes the detail lines in TabMassen and then the header in TabMasHead for this row's
    ''' "KSDETAIL" takeoff, clears MengeKZ and saves. Menge itself is left as it was.
    ''' </summary>
    Public Sub MassenLoeschen()
        Dim sSQL As String = ""
        ' ID is an Integer, so concatenating it directly produces a plain numeric literal in the
        ' SQL.
        sSQL = "DELETE FROM [TabMassen] WHERE [TabMassen].[IdVon] = " & Me.ID & " "
        sSQL = sSQL & "AND [TabMassen].[KennVon] = 'KSDETAIL' "
        Call BPDBEngine.SetUpNonSELECT(Me.FullDatabaseName, sSQL)

        sSQL = "DELETE FROM [TabMasHead] WHERE [TabMasHead].[IdVon] = " & Me.ID & " "
        sSQL = sSQL & "AND [TabMasHead].[KennVon] = 'KSDETAIL' "
        Call BPDBEngine.SetUpNonSELECT(Me.FullDatabaseName, sSQL)
        Me.MengeKZ = False
        Me.Speichern()
        Me.WertChanged = True
    End Sub
    ''' <summary>
    ''' Takes over a changed takeoff total: if a "KSDETAIL" header for this row has MasChanged = -1
    ''' and a non-null MasSumme, the first such header's sum becomes Menge, the row is saved, and
    ''' the changed flag is reset so the same sum is not applied twice.
    ''' </summary>
    Public Sub MassenAktualisieren()
        Dim sSQL As String = ""

        sSQL = "SELECT * FROM [TabMasHead] WHERE [TabMasHead].[IDVON] = " & Me.ID & " AND "
        sSQL = sSQL & "[TabMasHead].[KennVon] = 'KSDETAIL' AND [TabMasHead].[MasChanged] = -1 and not [TabMasHead].[MasSumme] is null "
        Dim HT As List(Of Hashtable)
        HT = BPDBEngine.SetUpSELECT(Me.FullDatabaseName, sSQL)
        If HT.Count > 0 Then
            If Not IsDBNull(HT.Item(0).Item("MASSUMME")) Then
                Menge = HT.Item(0).Item("MASSUMME")
                Me.Speichern()
                Me.WertChanged = True
                ' The Boolean False is concatenated into the SQL text, so the statement contains
                ' the literal False for MasChanged.
                sSQL = "UPDATE [TabMasHead] Set [TabMasHead].[MasChanged] = " & False & " WHERE [TabMasHead].[IDVON] = " & Me.ID & " "
                sSQL = sSQL & "AND [TabMasHead].[KennVon] = 'KSDETAIL' "
                Call BPDBEngine.SetUpNonSELECT(Me.FullDatabaseName, sSQL)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes the "KSELEFAKTOR" records of this row from TabMassen and TabMasHead, clears
    ''' ELEFaktorKZ and saves; ELEFaktor itself is not changed here.
    ''' </summary>
    Public Sub ELEFaktorBerechnungLoeschen()
        Dim sSQL As String = ""
        sSQL = "DELETE FROM [TabMassen] WHERE [TabMassen].[IdVon] = " & Me.ID & " "
        sSQL = sSQL & "AND [TabMassen].[KennVon] = 'KSELEFAKTOR' "
        Call BPDBEngine.SetUpNonSELECT(Me.FullDatabaseName, sSQL)
        sSQL = "DELETE FROM [TabMasHead] WHERE [TabMasHead].[IdVon] = " & Me.ID & " "
        sSQL = sSQL & "AND [TabMasHead].[KennVon] = 'KSELEFAKTOR' "
        Call BPDBEngine.SetUpNonSELECT(Me.FullDatabaseName, sSQL)
        Me.ELEFaktorKZ = False
        Me.Speichern()
        Me.WertChanged = True
    End Sub
    ''' <summary>
    ''' Removes the "KSEPFAKTOR" records of this row from TabMassen and TabMasHead, clears
    ''' EPFaktorKZ and saves; EPFaktor itself is not changed here.
    ''' </summary>
    Public Sub EPFaktorBerechnungLoeschen()
        Dim sSQL As String = ""
        sSQL = "DELETE FROM [TabMassen] WHERE [TabMassen].[IdVon] = " & Me.ID & " "
        sSQL = sSQL & "AND [TabMassen].[KennVon] = 'KSEPFAKTOR' "
        Call BPDBEngine.SetUpNonSELECT(Me.FullDatabaseName, sSQL)
        sSQL = "DELETE FROM [TabMasHead] WHERE [TabMasHead].[IdVon] = " & Me.ID & " "
        sSQL = sSQL & "AND [TabMasHead].[KennVon] = 'KSEPFAKTOR' "
        Call BPDBEngine.SetUpNonSELECT(Me.FullDatabaseName, sSQL)
        Me.EPFaktorKZ = False
        Me.Speichern()
        Me.WertChanged = True
    End Sub
    ''' <summary>
    ''' Display label for the row kind; unknown Kennung codes, and ELENR rows with an unlisted
    ''' ELENRTyp, keep "Unbekannt", while a FRENR row with an unlisted type becomes a free entry.
    ''' </summary>
    Private Function getDetailZeilenartBezByKennung(ByVal parKennung As String) As String
        Dim _Return As String

        _Return = "Unbekannt"
        Select Case parKennung
            Case "PRONR"
                _Return = "Projekt"
            Case "LOSNR"
                _Return = "Los"
            Case "BAUNR"
                _Return = "Bauteil"
            Case "DINNR"
                _Return = "Kostengruppe/LB"
            Case "FRENR"
                If Me.FRENRTyp = "POSITION" Then
                    _Return = "Position"
                ElseIf Me.FRENRTyp = "UEBERSCHRIFT" Then
                    _Return = "Überschrift"
                ElseIf Me.FRENRTyp = "HIERARCHIE" Then
                    _Return = "Hierrachie"
                Else
                    _Return = "Freie Eintragung"
                End If
            Case "ELENR"
                Select Case Me.ELENRTyp
                    Case "UEBERSCHRIFT"
                        _Return = "Überschrift"
                    Case "POSITION"
                        _Return = "Position"
                    Case "FEINELEMENT"
                        _Return = "Feinelement"
                    Case "GROBELEMENT"
                        _Return = "Grobelement"
                    Case "MAKROELEMENT"
                        _Return = "Makroelement"
                    Case "GEBAEUDEELEMENT"
                        _Return = "Gebäudeelement"
                End Select
        End Select

        Return _Return
    End Function

    '  leert die Zeile bei einem Objekt auf Baum bei Backspace oder Delete und setzt die Menge und  anderen Werte zu Null
    Public Sub SetNull()

        'Element  
        If Me.Kennung = "ELENR" Then
            ' Only embedded elements are reset; for sub-elements and other non-embedded ELENR rows
            ' nothing changes and nothing is saved. EP and Dimension are kept, so EPZuschlag
            ' returns to the plain EP and both factors to 1.
            If Me.ELEEingebunden Then
                Me.GPSchaetzErrechnet = False
                Me.Menge = 0
                Me.GPSchaetz = 0
                Me.ELEFaktor = 1
                Me.EPFaktor = 1
                Me.EPZuschlag = Me.EP
                Me.WertChanged = True
                Me.Speichern()
            End If
        Else
            ' EP is zeroed before EPZuschlag is copied from it, so the surcharge price also ends
            ' at 0; the order of these two lines matters.
            Me.Dimension = ""
            Me.EP = 0
            Me.EPZuschlag = Me.EP
            Me.EPFaktor = 1
            Me.GPSchaetz = 0
            Me.GPSchaetzErrechnet = False
            Me.Menge = 0
            Me.WertChanged = True
            Me.Speichern()
        End If

    End Sub
    ''' <summary>
    ''' Checks a proposed GPBudget against the sum of the direct children's budgets, returned
    ''' through parGPBudgetChilds. A negative budget passes only when the children sum to 0;
    ''' otherwise the budget must be at least the children's sum. Example: children 400 and 500,
    ''' proposal 800 gives False with 900 returned.
    ''' </summary>
    Public Function IsWertGPBudgetOK(ByVal parGPBudget As Decimal, ByRef parGPBudgetChilds As Decimal) As Boolean
        Dim _Return As Boolean
        Dim myGPBudgetChilds As Decimal
        Dim tmpBKBNetDetail As cKoBKBNetDetail
        With Me.KoBKBNetParent
            myGPBudgetChilds = 0
            For Each tmpBKBNetDetail In .getAllDirectChildsBKBNetDetail(Me)
                myGPBudgetChilds = myGPBudgetChilds + tmpBKBNetDetail.GPBudget
            Next
            parGPBudgetChilds = myGPBudgetChilds
            If parGPBudget < 0 And myGPBudgetChilds = 0 Then
                _Return = True
            Else
                If parGPBudget >= myGPBudgetChilds Then
                    _Return = True
                Else
                    _Return = False
                End If
            End If
        End With
        Return _Return
    End Function

    ''' <summary>
    ''' Divides GPSchaetz by the quantity of the key figure whose KoKenngroessenKuerzel equals the
    ''' given abbreviation, rounded to MYDigitsEP digits. Example: GPSchaetz 500000 and BGF quantity
    ''' 1000 give 500. Returns 0 without owning net, without key figure collection, when no key
    ''' figure matches, or when its quantity is 0.
    ''' </summary>
    Private Function GetEPproKennwert(ByVal parKennwertKuerzel As String) As Decimal
        Dim _Return As Decimal

        With Me.KoBKBNetParent
            _Return = 0
            If Me.KoBKBNetParent IsNot Nothing Then
                Dim myDigits As Integer = modKoFunc.MYDigitsEP
                Dim myKenngr As cKoBKBNetKenngroessen = Nothing
                If Not .KoBKBNetKenngroessenCol Is Nothing Then
                    For Each tmpKenngroessen As cKoBKBNetKenngroessen In .KoBKBNetKenngroessenCol
                        If tmpKenngroessen.KoKenngroessenKuerzel = parKennwertKuerzel Then
                            myKenngr = tmpKenngroessen
                            Exit For
                        End If
                    Next
                    If Not myKenngr Is Nothing Then
                        Dim tmpMenge As Double

                        tmpMenge = myKenngr.Menge
                        If tmpMenge <> 0 Then
                            _Return = Math.Round(CDec(Me.GPSchaetz / tmpMenge), myDigits, System.MidpointRounding.AwayFromZero)
                        End If
                    End If
                End If

            End If
        End With

        Return _Return
    End Function

    ' private ---------------------------------------------------------------------------------- 
    ' Zweck      : konvertiert den übergebenen string in sDB-konformen string  
    '              wenn leerer string übergeben wird, wird leerer sDBstring wieder übergeben   
    ' Eingabe    : Übergabestring  
    ' Ausgabe    : DB-konformer string 
    ' ------------------------------------------------ 
    Private Function FeldStr(ByVal parString As String) As String
        ' Only Nothing is mapped to ""; any other string passes through unchanged.
        FeldStr = IIf(parString Is Nothing, "", parString).ToString
    End Function
    ' ---------------------------------------------------------------------------------- 
    ' Zweck      : konvertiert den übergebenen string in sDB-konformen string 
    ' Eingabe    : Übergabestring 
    ' Ausgabe    : DB-konformer string 
    ' ------------------------------------------------ 
    Private Function GetZahlForDBInsert(ByVal parString As String) As String
        Dim myDoubleWert As Double
        Dim myLongWert As Long
        Dim retvalue As String = "0"
        If parString IsNot Nothing AndAlso IsNumeric(parString) Then
            If parString.Contains(",") OrElse parString.Contains(".") Then
                myDoubleWert = 0
                If Double.TryParse(parString, myDoubleWert) Then
                    retvalue = Str(myDoubleWert)
                End If
            Else
                myLongWert = 0
                If Long.TryParse(parString, myLongWert) Then
                    retvalue = Str(myLongWert)
                End If
            End If
            retvalue = Str(retvalue)
        End If

        Return retvalue

    End Function
    ''' <summary>
    ''' Builds the row's text source list by deserializing the XML in TextQuelleHistory as
    ''' cTextQuellenHistory and adding each of its Items. Only FRENR and ELENR rows with their type
    ''' field set are read; empty or whitespace-only history gives an empty collection.
    ''' </summary>
    Public Function GetCollectionOfTextQuellen() As Microsoft.VisualBasic.Collection
        Dim _Return As New Microsoft.VisualBasic.Collection

        ' When IsDesignNET returns False, errors are suppressed for the rest of the method, so a
        ' failing deserialization skips statements and the collection is returned with whatever
        ' had been added.
        If Not IsDesignNET() Then
            On Error Resume Next
        End If

        If Me.Kennung = "FRENR" Then
            If Not Me.FRENRTyp Is Nothing Then
                If Not IsDBNull(Me.FRENRTyp) Then
                    If Not Me.TextQuelleHistory Is Nothing Then
                        If Not IsDBNull(Me.TextQuelleHistory) Then
                            Dim tmpTextQuelleHistory As String
                            tmpTextQuelleHistory = Me.TextQuelleHistory.Trim
                            If tmpTextQuelleHistory <> "" Then
                                Dim SerializerNV As System.Xml.Serialization.XmlSerializer
                                SerializerNV = New System.Xml.Serialization.XmlSerializer(GetType(Qualevia.AldeTra.Kostenplanung.BPNetKPL.cTextQuellenHistory))
                                ' Reads the string itself as the XML document; DTD processing is
                                ' prohibited on the reader.
                                Dim context As XmlParserContext = New XmlParserContext(Nothing, Nothing, Nothing, XmlSpace.None)
                                Dim readerNV As New XmlTextReader(tmpTextQuelleHistory, XmlNodeType.Document, context)
                                readerNV.DtdProcessing = DtdProcessing.Prohibit
                                Dim myTQCol As cTextQuellenHistory = CType(SerializerNV.Deserialize(readerNV), Qualevia.AldeTra.Kostenplanung.BPNetKPL.cTextQuellenHistory)
                                If Not myTQCol.Items Is Nothing Then
                                    For Each tmpTQ As Object In myTQCol.Items
                                        _Return.Add(tmpTQ)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If Me.Kennung = "ELENR" Then
            If Not Me.ELENRTyp Is Nothing Then
                If Not IsDBNull(Me.ELENRTyp) Then
                    If Not Me.TextQuelleHistory Is Nothing Then
                        If Not IsDBNull(Me.TextQuelleHistory) Then
                            Dim tmpTextQuelleHistory As String
                            tmpTextQuelleHistory = Me.TextQuelleHistory.Trim
                            If tmpTextQuelleHistory <> "" Then
                                Dim SerializerNV As System.Xml.Serialization.XmlSerializer
                                SerializerNV = New System.Xml.Serialization.XmlSerializer(GetType(Qualevia.AldeTra.Kostenplanung.BPNetKPL.cTextQuellenHistory))
                                Dim context As XmlParserContext = New XmlParserContext(Nothing, Nothing, Nothing, XmlSpace.None)
                                Dim readerNV As New XmlTextReader(tmpTextQuelleHistory, XmlNodeType.Document, context)
                                readerNV.DtdProcessing = DtdProcessing.Prohibit
                                Dim myTQCol As cTextQuellenHistory = CType(SerializerNV.Deserialize(readerNV), Qualevia.AldeTra.Kostenplanung.BPNetKPL.cTextQuellenHistory)
                                If Not myTQCol.Items Is Nothing Then
                                    For Each tmpTQ As Object In myTQCol.Items
                                        _Return.Add(tmpTQ)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return _Return
    End Function
    ''' <summary>
    ''' Inverse of GetCollectionOfTextQuellen: wraps the collection's items in a cTextQuellenHistory
    ''' via AddTQ and serializes it to an XML string suitable for TextQuelleHistory.
    ''' </summary>
    Public Shared Function GetXMLStringOfCollectionOfTextquellen(ByVal parCollectionOfcTextQuelleXXX As Microsoft.VisualBasic.Collection) As String
        Dim colTQ As Microsoft.VisualBasic.Collection
        colTQ = parCollectionOfcTextQuelleXXX
        Dim SerializerNV As System.Xml.Serialization.XmlSerializer
        SerializerNV = New System.Xml.Serialization.XmlSerializer(GetType(Qualevia.AldeTra.Kostenplanung.BPNetKPL.cTextQuellenHistory))

        Dim myTQCol As New Qualevia.AldeTra.Kostenplanung.BPNetKPL.cTextQuellenHistory
        For Each tmpTQ As Object In colTQ
            myTQCol.AddTQ(tmpTQ)
        Next
        Dim SW As New StringWriter

        SerializerNV.Serialize(SW, myTQCol)

        ' Strips the xsi and xsd namespace declarations XmlSerializer adds to the root element,
        ' keeping the stored text shorter; deserialization does not need them.
        Return SW.ToString.Replace("xmlns:xsi=" + Chr(34) + "http://www.w3.org/2001/XMLSchema-instance" + Chr(34) + " xmlns:xsd=" + Chr(34) + "http://www.w3.org/2001/XMLSchema" + Chr(34), "")
    End Function
    ''' <summary>
    ''' For position rows (FRENR or ELENR), scans the text sources for exact cTextQuelleLB
    ''' instances; the loop does not stop, so the last one with a non-null LBDBNameOhneExt wins.
    ''' Other rows and rows without such a source return "".
    ''' </summary>
    Public Function GetLBDBNameOhneExtFromTextquelle() As String
        Dim _Return As String = ""
        Dim colTQ As Microsoft.VisualBasic.Collection
        If Me.DetailIsPOSITION OrElse Me.DetailIsSUBELE_POSITION Then
            colTQ = Me.GetCollectionOfTextQuellen
            For Each tmpTextQuelle As Object In colTQ
                If tmpTextQuelle.GetType.Equals(GetType(cTextQuelleLB)) Then
                    Dim tmpLBDBNameOhneExt As String = CType(tmpTextQuelle, cTextQuelleLB).LBDBNameOhneExt
                    If Not tmpLBDBNameOhneExt Is Nothing Then
                        _Return = tmpLBDBNameOhneExt
                    End If
                End If
            Next
        End If
        Return _Return
    End Function
    ''' <summary>
    ''' Returns LBNr when set; otherwise derives the number from the text source's LB database name
    ''' as the trimmed text before the first "_". Example: "123_Erdarbeiten" gives "123". A name
    ''' starting or ending with "_" yields nothing, and the result stays LBNr (Nothing or "").
    ''' </summary>
    Public Function GetZugeordnetenLB() As String
        Dim _Return As String
        _Return = Me.LBNr
        If _Return Is Nothing OrElse _Return = "" Then
            Dim tmp_LBDBNameOhneExt As String = Me.GetLBDBNameOhneExtFromTextquelle

            If Not tmp_LBDBNameOhneExt Is Nothing AndAlso tmp_LBDBNameOhneExt.Contains("_") Then
                'Bezeichnung aus LB füllen 
                Dim intTemp As Integer
                intTemp = tmp_LBDBNameOhneExt.IndexOf("_")
                If intTemp > 0 AndAlso intTemp < tmp_LBDBNameOhneExt.Length - 1 Then
                    _Return = tmp_LBDBNameOhneExt.Substring(0, intTemp).Trim
                End If
            End If
        End If
        Return _Return
    End Function

    ''' <summary>
    ''' Gibt aus der db-Spalte LBNr wenn gefüllt
    ''' </summary>
    Public Function GetLBNrFromProperty() As String
        ' Returns LBNr, mapping Nothing to "".
        Dim _Return As String
        _Return = ""
        If Not Me.LBNr Is Nothing Then _Return = Me.LBNr

        Return _Return
    End Function
    ''' <summary>
    ''' Gibt aus der db-Spalte LBNr wenn gefüllt
    ''' </summary>
    Public Function GetLBNrFromTextquelleLB() As String
        ' Returns LBNr when it is set and "" otherwise.
        Dim _Return As String = ""

        Dim tmp_LBDBNameOhneExt As String = Me.GetLBDBNameOhneExtFromTextquelle
        If Not Me.LBNr Is Nothing Then _Return = Me.LBNr

        Return _Return
    End Function

End Class
