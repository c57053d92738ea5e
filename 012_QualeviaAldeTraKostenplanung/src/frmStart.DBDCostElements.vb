' Lets the user pick cost elements in the external DBD or BIM element interface and turns the pick
' into a new element with child positions in the current cost estimate.
' elementDBDKostenelementeEinfBearb works out the interface scope and the parent node, creates the
' shared glob_bpDBDElemente connection when needed and calls OpenDBDGUIInterface with the ident,
' BIM key and variable string stored on the element being edited. The chosen result is handled by
' glob_bpDBDElemente_DBDElementeDataAvailable, which inserts a FEINELEMENT, adds one POSITION per
' returned position, recalculates prices and refreshes the detail grid. The text-source tags
' "DBD-KOSELE" and "DBD-BIMELE" are written on insert and compared again when an element is
' reopened. StartDBD_Wahl_V2 and EnableMe run a selection worker on its own thread while the
' window's native style keeps the form disabled, and the two string helpers read a dimension and a
' value out of a variable string.
Imports OleDbStandIn

Imports bp_Databasewrapper.BPEnumTypes
Imports bp_Databasewrapper.clsDatabasewrapper


Imports bp_Databasewrapper
Imports BPEnumTypes
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid
Imports System.Collections.ObjectModel
Imports C1.Win.Ribbon
Imports System.Dynamic

Imports System.Text

Imports Qualevia.Allgemein.BPNET_MDIEinlesen
Imports ModAllgTranNet
Imports bpDBDElemente
Imports System.Threading
Imports System.Security.Cryptography
Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL
Imports bpEleKatBase
Imports bpClsStammtext
Imports bp_dXML

Imports Qualevia.Allgemein.ControlSystem
Imports Qualevia.Allgemein.DB

Imports System.Runtime.InteropServices


Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm



    ''' <summary>
    ''' Sets or clears only the WS_DISABLED bit of the window's native style and leaves every other
    ''' style bit as it is: the bit is first masked out of the current style and then ORed back in
    ''' when enabled is False.
    ''' </summary>
    Private Sub SetNativeEnabled(enabled As Boolean)
        SetWindowLong(Me.Handle, GWL_STYLE, (GetWindowLong(Me.Handle, GWL_STYLE) And Not WS_DISABLED) Or If(enabled, 0, WS_DISABLED))
    End Sub


    ''' <summary>
    ''' Startet die DBD-Wahl in einem eigenen Thread und sperrt das Fenster,
    ''' bis der Worker über EnableMe() wieder freigibt.
    ''' </summary>
    Private Sub StartDBD_Wahl_V2()

        ' The worker gets bpDXML and two callbacks, DBDFinished and EnableMe; EnableMe is what
        ' lifts the lock that is set at the end of this method.
        Dim bpDBDWahlWorker As cDBDWahlWorker = Nothing
        ' Objekt erstellen und Parameter übergeben
        bpDBDWahlWorker = New cDBDWahlWorker(bpDXML, AddressOf DBDFinished, AddressOf EnableMe)


        ' The thread is started before the window is disabled. The order still holds because
        ' EnableMe only posts its work with BeginInvoke, and the UI thread can run that work only
        ' after this method has returned to the message loop.
        Dim workerThread As New Thread(AddressOf bpDBDWahlWorker.ThreadProc)
        workerThread.Start()

        ' Hier kein .Join(), da wir asynchron bleiben wollen

        Me.SetNativeEnabled(False)

    End Sub


    ''' <summary>
    ''' Returns the text between the second and third '=' of a variable string. Example:
    ''' "A=B=m=2.5;" loses "A=" and then "B=", which leaves "m=2.5;", and the part before its '='
    ''' gives "m". Null input and an empty part keep the default "psch". A string without a third
    ''' '=' makes Substring(0, -1) throw, so the Catch returns an empty string. A string with no '='
    ''' at all is not cut by the two skips, because IndexOf gives -1 and Substring(0) keeps the
    ''' whole text.
    ''' </summary>
    Private Function getFirstDimensionOfVariableString(parStr As String) As String

        Dim strRet As String = "psch"

        Try
            Select Case True
                Case parStr IsNot Nothing
                    ' Erstes Datum
                    parStr = parStr.Substring(parStr.IndexOf("=") + 1)

                    ' Zweites Datum
                    parStr = parStr.Substring(parStr.IndexOf("=") + 1)

                    ' das '=' Zeichen für die Dimension enfernen
                    Dim intStrPos As Integer = parStr.IndexOf("=")

                    ' Die Bemaßungstype nach der Werteangabe entfernen
                    parStr = parStr.Substring(0, intStrPos)

                    ' 'Nur den ersten Wert übergeben'
                    If parStr.Length > 0 Then
                        strRet = parStr
                    End If

            End Select
        Catch exCXCX As Exception
            strRet = ""
        End Try

        Return strRet

    End Function
    ''' <summary>
    ''' Returns the number after the third '=' and before the next ';' as a Decimal. Example:
    ''' "A=B=m=1,234.5" gets a ';' appended and is cut to "1,234.5". The comma is then dropped to
    ''' give "1234.5", and the dot becomes a comma to give "1234,5". TryParse reads that with the
    ''' current culture, which gives 1234.5 where the comma is the decimal separator.
    ''' </summary>
    Private Function getFirstDimensionValueOfVariableString(parStr As String) As Decimal

        ' The default 1 is returned for null input or an empty value part. Text that TryParse
        ' cannot read sets decRet to 0, because TryParse writes 0 on failure, and any exception
        ' also gives 0.
        Dim decRet As Decimal = 1

        Try

            Select Case True
                Case parStr IsNot Nothing

                    ' Falls kein ';' am Ende steht
                    If parStr.EndsWith(";") = False Then
                        ' The appended ';' guarantees that IndexOf(";") below finds a terminator,
                        ' so the last entry does not lead to Substring(0, -1).
                        parStr += ";"
                    End If

                    ' Erstes Datum abschneiden
                    parStr = parStr.Substring(parStr.IndexOf("=") + 1)

                    ' Zweites Datum abschneiden
                    parStr = parStr.Substring(parStr.IndexOf("=") + 1)

                    ' Wert abschneiden
                    parStr = parStr.Substring(parStr.IndexOf("=") + 1)

                    ' Die Bemaßungstype nach der Werteangabe entfernen
                    Dim intStrPos As Integer = parStr.IndexOf(";")
                    parStr = parStr.Substring(0, intStrPos)

                    If parStr.Length > 0 Then
                        ' Commas are removed as group separators and the dot becomes the decimal
                        ' comma, so the text suits a culture with a comma decimal separator. Under
                        ' a dot-decimal culture the same text is read differently.
                        parStr = parStr.Replace(",", "")
                        parStr = parStr.Replace(".", ",")
                        Decimal.TryParse(parStr, decRet)
                    End If

            End Select

        Catch exCXCX As Exception
            decRet = 0
        End Try

        Return decRet

    End Function

    ''' <summary>
    ''' Can be called from the worker thread, because the body is queued onto the UI thread with
    ''' BeginInvoke and the call returns at once. The native disabled bit is cleared first, since a
    ''' disabled window cannot take focus. After that, focus goes back to the form and the detail
    ''' grid, and the DoEvents calls let pending messages run between these steps.
    ''' </summary>
    Private Sub EnableMe()
        Me.BeginInvoke(New Action(Sub()
                                      SetNativeEnabled(True)
                                      Application.DoEvents()
                                      If Me.CanFocus Then
                                          SetFocus()
                                      End If
                                      Application.DoEvents()
                                      C1FlexGridClassicDetail.Focus()
                                      Application.DoEvents()
                                  End Sub))
    End Sub

    ''' <summary>
    ''' fügt via bpDBDElemente.DBDConnect(parWhatInterface) definierte
    ''' Kostenelemente und Positionen als KoBKBNetDetailParent-Element an definierter Stelle ein
    ''' </summary>
    Public Function elementDBDKostenelementeEinfBearb(parDBDKostenelementToBearb As cKoBKBNetDetail, parWhatInterface As String) As Integer

        ' Returns 1 only when the form is not in the cost-estimate view, in which case nothing is
        ' opened. Every other path returns 0, including the one where the Catch has shown an error
        ' box.
        Dim lngRet As Integer = 0

        ' A parameter of exactly "DBD" or "BIM" is taken over; any other value leaves the scope at
        ' "DBD".
        Dim strDBDInterfaceScope As String = "DBD"

        Select Case True
            Case parWhatInterface = "DBD", parWhatInterface = "BIM"
                strDBDInterfaceScope = parWhatInterface
        End Select

        Select Case True

            ' A text source on the element overrides the parameter: "DBD-BIMELE" (any case,
            ' through ToUpper) means BIM and every other value means DBD. The parameter therefore
            ' counts only for a null element or a null TextQuelle.
            Case parDBDKostenelementToBearb IsNot Nothing

                Dim strTextQuelle As String = parDBDKostenelementToBearb.TextQuelle

                If strTextQuelle IsNot Nothing Then

                    '****************************************************
                    '* 16.11.2019 Test, ob es sich um ein BimKompass-Element handelt und wenn ja, um was
                    Select Case True


                        Case strTextQuelle.ToUpper = "DBD-BIMELE"
                            strDBDInterfaceScope = "BIM"

                            Dim sngMenge As Single = parDBDKostenelementToBearb.Menge
                            sngMenge = parDBDKostenelementToBearb.Menge

                        Case Else
                            strDBDInterfaceScope = "DBD"
                    End Select
                    '* 16.11.2019
                    '****************************************************
                End If


        End Select


        '******************************************************************************************

        If Me.bIsKostenschaetzungView = False Then
            lngRet = 1
            Return lngRet
        End If

        If modGlobal.KoProjektAktuell IsNot Nothing Then
            If modGlobal.KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                If modGlobal.KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                    Dim aktKoBKBDetail As cKoBKBNetDetail = modGlobal.KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                End If
            End If
        End If

        ' The insert parent is the current detail, or the parent of the current detail when that
        ' detail is an element (ELENR) or a FRENR position or heading. The DataAvailable handler
        ' derives its parent by the same rule, so the result goes under the node the interface was
        ' opened for.
        Dim blIsKostItem As Boolean = False
        Dim aktKoBKBDetail2 As cKoBKBNetDetail = Nothing
        If modGlobal.KoProjektAktuell IsNot Nothing Then
            If modGlobal.KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                If modGlobal.KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                    aktKoBKBDetail2 = modGlobal.KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                    Select Case True
                        Case aktKoBKBDetail2.Kennung = "ELENR"
                            blIsKostItem = True
                        Case aktKoBKBDetail2.Kennung = "FRENR"
                            Select Case True
                                Case aktKoBKBDetail2.FRENRTyp = "POSITION"
                                    blIsKostItem = True
                                Case aktKoBKBDetail2.FRENRTyp = "UEBERSCHRIFT"
                                    blIsKostItem = True
                            End Select
                    End Select

                    If blIsKostItem = True Then
                        aktKoBKBDetail2 = modGlobal.KoProjektAktuell.KoBKBNetAktuell.GetParent(aktKoBKBDetail2)
                    End If

                End If
            End If
        End If


        Try

            ' A DBD connection is always dropped and created again, so each DBD call starts on a
            ' new connection object. For BIM, an existing object is reused whatever scope it was
            ' created with.
            If glob_bpDBDElemente IsNot Nothing Then
                If strDBDInterfaceScope = "DBD" Then
                    glob_bpDBDElemente.Disconnect()
                    glob_bpDBDElemente = Nothing
                End If
            End If

            ' With no current project, net or detail, aktKoBKBDetail2 is Nothing and this read
            ' throws, which ends in the Catch message box.
            Dim lngParID As Integer = aktKoBKBDetail2.ID

            If glob_bpDBDElemente Is Nothing Then
                ' glob_bpDBDElemente is a WithEvents field, since the handler below names it in
                ' Handles. Assigning the new connection here therefore hooks its
                ' DBDElementeDataAvailable event to glob_bpDBDElemente_DBDElementeDataAvailable.
                glob_bpDBDElemente = New bpDBDElemente.DBDConnect(strDBDInterfaceScope)
            End If

            With glob_bpDBDElemente

                ' The interface opens only under a parent with a positive ID and when DBDInstalled
                ' reports True; otherwise nothing is opened and 0 is returned.
                If glob_bpDBDElemente IsNot Nothing And lngParID > 0 Then
                    If .DBDInstalled = True Then
                        Dim strDBDIdent As String = ""
                        Dim strBIMKey As String = ""
                        Dim strVariablen As String = ""

                        Dim blNewDBDaufruf As Boolean = True

                        If parDBDKostenelementToBearb IsNot Nothing Then
                            ' For an element created through the DBD cost-element interface, the
                            ' STLB ident and the variable string come from the first text source
                            ' whose runtime type is exactly cTextQuelleSTLBBau. GetType.Equals
                            ' does not match derived types.
                            Select Case True

                                Case parDBDKostenelementToBearb.TextQuelle IsNot Nothing

                                    If parDBDKostenelementToBearb.TextQuelle.ToUpper = "DBD-KOSELE" Then

                                        Dim bpKol1 = parDBDKostenelementToBearb.GetCollectionOfTextQuellen()
                                        Dim itemTQBau As cTextQuelleSTLBBau = Nothing

                                        For Each objTQTQBau In bpKol1
                                            If objTQTQBau.GetType.Equals(GetType(cTextQuelleSTLBBau)) Then
                                                itemTQBau = DirectCast(objTQTQBau, cTextQuelleSTLBBau)
                                                Exit For
                                            End If
                                        Next

                                        If itemTQBau IsNot Nothing Then
                                            If itemTQBau.STLBIdent IsNot Nothing Then
                                                strDBDIdent = itemTQBau.STLBIdent
                                            End If

                                            If itemTQBau.STLBDBDKosEleVariablen IsNot Nothing Then
                                                strVariablen = itemTQBau.STLBDBDKosEleVariablen
                                            End If

                                        End If

                                    End If

                            End Select

                            ' A BIM element is reopened by its BIM key instead of the ident,
                            ' together with the same variable string. For any other text source,
                            ' all three strings stay empty when they are passed to the interface.
                            Select Case True

                                Case parDBDKostenelementToBearb.TextQuelle IsNot Nothing

                                    If parDBDKostenelementToBearb.TextQuelle.ToUpper = "DBD-BIMELE" Then

                                        Dim bpKol1 = parDBDKostenelementToBearb.GetCollectionOfTextQuellen()
                                        Dim itemTQBau As cTextQuelleSTLBBau = Nothing

                                        For Each objTQTQBau In bpKol1
                                            If objTQTQBau.GetType.Equals(GetType(cTextQuelleSTLBBau)) Then
                                                itemTQBau = DirectCast(objTQTQBau, cTextQuelleSTLBBau)
                                                Exit For
                                            End If
                                        Next

                                        If itemTQBau IsNot Nothing Then
                                            If itemTQBau.STLBDBDBIMKey IsNot Nothing Then
                                                strBIMKey = itemTQBau.STLBDBDBIMKey
                                            End If

                                            If itemTQBau.STLBDBDKosEleVariablen IsNot Nothing Then
                                                strVariablen = itemTQBau.STLBDBDKosEleVariablen
                                            End If

                                        End If

                                    End If

                            End Select

                        End If

                        If FunktionenNET.bIstEntwicklungNET Then ProgDebugOut("Label4: elementDBDKostenelementeEinfBearb", False)

                        ' The cursor animation is stopped while the interface is open. The restart
                        ' afterwards is followed at once by the Finally, which stops the animation
                        ' again on every path.
                        Me.EndCursorAnimation()

                        ' The returned element is not handled here but in the
                        ' DBDElementeDataAvailable handler below.
                        .OpenDBDGUIInterface(strDBDIdent, strBIMKey, strVariablen, blNewDBDaufruf)

                        Me.StartCursorAnimation(False)

                    End If
                End If

            End With

        Catch ex As Exception
            MsgBox(Trt("Fehler beim öffnen der DBD-Schnittstelle") & ":" & ControlChars.NewLine & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Trt("Kostenplanung"))
        Finally
            Me.EndCursorAnimation()

        End Try


        Return lngRet

    End Function

    ''' <summary>
    ''' Builds the cost structure for what the interface returns. With an element, it inserts a
    ''' FEINELEMENT under the parent derived as in elementDBDKostenelementeEinfBearb, replacing the
    ''' element open in frmElementDetails if there is one, and then adds the positions, recalculates
    ''' and refreshes the grid. With Nothing, it only recalculates and refreshes the element being
    ''' edited. At the end a DBD connection is disconnected.
    ''' </summary>
    Private Sub glob_bpDBDElemente_DBDElementeDataAvailable(parDBDElement As bpDBDElemente.DBDElement) Handles glob_bpDBDElemente.DBDElementeDataAvailable


        Dim strTitle As String = "DBD-Kostenelemente"

        Try

            ' The Finally stops this animation on every path, including the Exit Sub below.
            Me.StartCursorAnimation(False)

            Dim aktKoBKBDetail As cKoBKBNetDetail = Nothing
            ' aktKoBKBDetail is the element open in the details form; when it is set, it is the
            ' element that the new one replaces and then deletes.
            If Me.frmElementDetails IsNot Nothing Then
                aktKoBKBDetail = Me.frmElementDetails.ElementRoot
            End If


            ' Exit Sub inside the Try still runs the Finally but skips the Disconnect at the end,
            ' so a DBD connection stays open until the next elementDBDKostenelementeEinfBearb
            ' drops it.
            If Me.bIsKostenschaetzungView = False Then Exit Sub

            '*******************************************************
            '* AVA aktuelle Pos.data
            Dim selKoBKBDetail As cKoBKBNetDetail = Nothing
            ' selKoBKBDetail is the selected row as it stands and is used only to find the insert
            ' position; aktKoBKBDetail2 below is the parent derived from it.
            If modGlobal.KoProjektAktuell IsNot Nothing Then
                If modGlobal.KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                    If modGlobal.KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                        selKoBKBDetail = modGlobal.KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                    End If
                End If
            End If

            Dim aktKoBKBDetail2 As cKoBKBNetDetail = Nothing
            Dim blIsKostItem As Boolean = False

            If modGlobal.KoProjektAktuell IsNot Nothing Then
                If modGlobal.KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                    If modGlobal.KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                        aktKoBKBDetail2 = modGlobal.KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                        Select Case True
                            Case aktKoBKBDetail2.Kennung = "ELENR"
                                blIsKostItem = True
                            Case aktKoBKBDetail2.Kennung = "FRENR"
                                Select Case True
                                    Case aktKoBKBDetail2.FRENRTyp = "POSITION"
                                        blIsKostItem = True
                                    Case aktKoBKBDetail2.FRENRTyp = "UEBERSCHRIFT"
                                        blIsKostItem = True
                                End Select
                        End Select

                        If blIsKostItem = True Then
                            aktKoBKBDetail2 = modGlobal.KoProjektAktuell.KoBKBNetAktuell.GetParent(aktKoBKBDetail2)
                        End If

                    End If
                End If
            End If

            ' neues Element aus DBD-Elementearray erstellen
            ' zum aktuellen AVA-Element hinzufügen

            Dim lngParID As Integer = aktKoBKBDetail2.ID

            Dim objDBDElement = parDBDElement

            If objDBDElement IsNot Nothing Then

                ' Long texts for the positions are fetched here, before the loop further down
                ' reads objDBDPosition.Langtext.
                glob_bpDBDElemente.GetLangtexteOfPosCollection(objDBDElement.Positions, Me.Handle)


                ' Mensch Long Text benötigt in der Kostenplanung ggf. 12 Zeichen

                Dim ident_mensch As String = ""

                '* Typ bestimmen:
                Dim strDBDInterface As String = glob_bpDBDElemente.WhatInterface

                ' "000" marks a value that was not found. It is turned into an empty string for
                ' strDIN06Nr and strDIN18Nr but stays in the BIM ident.
                Dim strTaxDIN18 As String = "000"
                Dim strTaxDIN06 As String = "000"


                ' The ident starts with the interface name. Example for BIM: a DIN276-2018 value
                ' "330" and special id "12345678" give "BIM330-12345678". Without a DIN276-2018
                ' taxonomy the "000" marker stays, as in "BIM000-...".
                If strDBDInterface = "DBD" Then
                    ident_mensch = strDBDInterface & objDBDElement.ID & "-" & objDBDElement.getSpecialId
                Else

                    ' Wahl nach den Katalogen

                    If objDBDElement.Taxonomies IsNot Nothing Then
                        ' ka is Object, so Name and Value are bound late, at run time. The
                        ' DIN276-2018 value becomes strDIN18Nr and the DIN276 value becomes
                        ' strDIN06Nr. If a name occurs twice, the last one wins.
                        For Each ka As Object In objDBDElement.Taxonomies
                            If ka.Name.ToString = "DIN276-2018" Then
                                strTaxDIN18 = ka.Value.ToString
                            End If

                            If ka.Name.ToString = "DIN276" Then
                                strTaxDIN06 = ka.Value.ToString
                            End If
                        Next
                    End If


                    ident_mensch = strDBDInterface & strTaxDIN18 & "-" & objDBDElement.getSpecialId


                End If


                ' The ident is cut to 12 characters, so the example "BIM330-12345678" becomes
                ' "BIM330-12345".
                If ident_mensch.Length > 12 Then
                    ident_mensch = ident_mensch.Substring(0, 12)
                End If


                Dim aktuelleDB As cKoBKBNet = aktKoBKBDetail2.KoBKBNetParent


                Dim lVorgaengerID As Integer = 0
                Dim lNachfolgerID As Integer = 0

                ' After a selected heading, position or root element, the new element goes between
                ' that row and its next neighbour. When the parent itself is selected, it goes
                ' before the parent's first child with predecessor 0. In every other case both IDs
                ' stay 0.
                If selKoBKBDetail IsNot Nothing Then
                    Select Case True
                        Case selKoBKBDetail.DetailIsUEBERSCHRIFT = True, selKoBKBDetail.DetailIsPOSITION = True, selKoBKBDetail.DetailIsROOTELEMENT = True

                            Dim aktKoBKBDetail1 = selKoBKBDetail
                            Dim nachfolger1 = selKoBKBDetail.KoBKBNetParent.GetNachbarNext(aktKoBKBDetail1)

                            If aktKoBKBDetail1 IsNot Nothing Then
                                lVorgaengerID = aktKoBKBDetail1.ID
                            End If

                            If nachfolger1 IsNot Nothing Then
                                lNachfolgerID = nachfolger1.ID
                            End If

                        Case selKoBKBDetail.ID = aktKoBKBDetail2.ID

                            Dim vorfoger2 As cKoBKBNetDetail = Nothing
                            Dim nachfolger2 = selKoBKBDetail.KoBKBNetParent.GetFirstChild(selKoBKBDetail)

                            If vorfoger2 IsNot Nothing Then
                                lVorgaengerID = vorfoger2.ID
                            End If

                            If nachfolger2 IsNot Nothing Then
                                lNachfolgerID = nachfolger2.ID
                            End If

                    End Select


                End If


                ' The new element starts as a FEINELEMENT with price 0 and quantity 1, and
                ' NewCalcELE_EP runs on it once its positions are in place.
                Dim strPosTyp As String = "FEINELEMENT"
                Dim strNR As String = ident_mensch

                Dim strKurzTxt As String = objDBDElement.OutlTxt

                Dim bytLangText As Byte() = Nothing
                Dim bytLangextcontinued As Byte() = Nothing
                Dim bytPosNotizen As Byte() = Nothing
                Dim bytFiles As Byte() = Nothing

                Dim strDIN81Nr As String = ""
                Dim strDIN93Nr As String = ""

                Dim strDIN06Nr As String = ""
                If strTaxDIN06 <> "000" Then strDIN06Nr = strTaxDIN06

                Dim strDIN18Nr As String = ""
                If strTaxDIN18 <> "000" Then strDIN18Nr = strTaxDIN18


                Dim strAKSNr As String = ""
                Dim strLBNr As String = ""
                Dim strKGFreiNr As String = ""


                Dim dblEP As Decimal = 0
                Dim dblMenge As Double = 1

                Dim blTeilMenge As Boolean = True
                Dim strMngSRC As String = "NNN"
                Dim strDimension As String = "DBD"
                Dim strMeng_einheit As String = ""


                ' For BIM, the variable string gives the dimension (the text between the second
                ' and third '=') and the quantity (the number after the third '='). A null string
                ' there gives "psch" and 1. DBD elements keep the dimension "DBD" and the quantity
                ' 1.
                If Me.glob_bpDBDElemente.WhatInterface = "BIM" Then
                    strMeng_einheit = objDBDElement.GetStringOfDBDVars
                    strDimension = getFirstDimensionOfVariableString(strMeng_einheit)
                    strTitle = "DBD-BIM-Elements"
                End If


                Dim strMeng_menge As Double = 1
                If Me.glob_bpDBDElemente.WhatInterface = "BIM" Then
                    strMeng_menge = getFirstDimensionValueOfVariableString(strMeng_einheit)
                End If


                ' These are the same tag values that elementDBDKostenelementeEinfBearb compares
                ' TextQuelle against when it decides how to reopen an element.
                Dim strElementInterface = "DBD-KOSELE"
                If Me.glob_bpDBDElemente.WhatInterface = "BIM" Then
                    strElementInterface = "DBD-BIMELE"
                End If


                Dim pschTextQuellenBau As New Collection

                ' damit er im Folgecode Klartext bekommt
                Dim zedEPFaktor As Double = 1
                Dim zedBemerkung As String = ""
                Dim zedGPBudget As Decimal = 0
                Dim zedMengeKZ As Boolean = False


                Dim strNewReturnVersionMonat As String = ""
                Dim strNewReturnVersionJahr As String = ""
                Dim strNewReturnSTLBProductGUID As String = ""

                Dim strNewReturnDBDIdent As String
                Dim strNewReturnDBDBIMKey As String


                pschTextQuellenBau.Clear()


                strNewReturnDBDIdent = objDBDElement.getDBDIdent

                strNewReturnDBDBIMKey = objDBDElement.BIMKey

                ' A non-blank DBD ident yields a text source with the ident and the variable
                ' string, and a non-blank BIM key yields one with the key; one element can get
                ' both. Product GUID and version come from the current product. If that product is
                ' Nothing, they stay empty or keep what the first block set.
                If strNewReturnDBDIdent IsNot Nothing Then
                    If strNewReturnDBDIdent.Trim <> "" Then

                        Dim aktDBDProduct As DBDProduct = glob_bpDBDElemente.OutCurrentProduct

                        If aktDBDProduct IsNot Nothing Then
                            strNewReturnSTLBProductGUID = aktDBDProduct.GUID
                            strNewReturnVersionMonat = aktDBDProduct.VersionMonth
                            strNewReturnVersionJahr = aktDBDProduct.VersionYear
                        End If

                        Dim STLBDBDKosEleVariablen As String
                        STLBDBDKosEleVariablen = objDBDElement.GetStringOfDBDVars

                        Dim tmpTQ1 As New cTextQuelleSTLBBau(objDBDElement.CatalogName, strNewReturnVersionJahr, strNewReturnVersionMonat, strNewReturnDBDIdent, strNewReturnSTLBProductGUID, "", STLBDBDKosEleVariablen, "", "")
                        pschTextQuellenBau.Add(tmpTQ1)

                    End If
                End If

                If strNewReturnDBDBIMKey IsNot Nothing Then
                    If strNewReturnDBDBIMKey.Trim <> "" Then
                        Dim aktDBDProduct As DBDProduct = glob_bpDBDElemente.OutCurrentProduct
                        If aktDBDProduct IsNot Nothing Then
                            strNewReturnSTLBProductGUID = aktDBDProduct.GUID
                            strNewReturnVersionMonat = aktDBDProduct.VersionMonth
                            strNewReturnVersionJahr = aktDBDProduct.VersionYear
                        End If

                        Dim STLBDBDKosEleVariablen As String
                        STLBDBDKosEleVariablen = objDBDElement.GetStringOfDBDVars

                        Dim tmpTQ1 As New cTextQuelleSTLBBau(objDBDElement.CatalogName, strNewReturnVersionJahr, strNewReturnVersionMonat, "", strNewReturnSTLBProductGUID, "", STLBDBDKosEleVariablen, strNewReturnDBDBIMKey, "")
                        pschTextQuellenBau.Add(tmpTQ1)

                    End If
                End If


                Dim strKurzTxtNR As String = ""

                ' When an element is being replaced, its factor, remark, budget, quantity flag,
                ' number and PosTyp are carried over. Its own neighbours become the insert point
                ' and override the IDs taken from the selection, so the new element takes its
                ' place in the order.
                If aktKoBKBDetail IsNot Nothing Then

                    zedEPFaktor = aktKoBKBDetail.EPFaktor
                    zedBemerkung = aktKoBKBDetail.Bemerkung
                    zedGPBudget = aktKoBKBDetail.GPBudget

                    zedMengeKZ = aktKoBKBDetail.MengeKZ

                    strKurzTxtNR = aktKoBKBDetail.Nr

                    strMngSRC = aktKoBKBDetail.PosTyp ' übernommen

                    Dim nachbarVorher As cKoBKBNetDetail = aktKoBKBDetail.KoBKBNetParent.GetNachbarPrevious(aktKoBKBDetail)

                    Dim nachbarNachher As cKoBKBNetDetail = aktKoBKBDetail.KoBKBNetParent.GetNachbarNext(aktKoBKBDetail)

                    If nachbarVorher IsNot Nothing Then
                        lVorgaengerID = nachbarVorher.ID
                    Else
                        lVorgaengerID = 0
                    End If

                    If nachbarNachher IsNot Nothing Then
                        lNachfolgerID = nachbarNachher.ID
                    Else
                        lNachfolgerID = 0
                    End If

                End If


                Dim newCreatedchElement As cKoBKBNetDetail = Nothing

                ' dblEP is still 0 here. Rounding to 2 places away from zero would turn, for
                ' example, 12.345 into 12.35 and -12.345 into -12.35.
                dblEP = Decimal.Round(dblEP, 2, MidpointRounding.AwayFromZero)

                newCreatedchElement = aktuelleDB.insElement(lngParID, lVorgaengerID, lNachfolgerID, strPosTyp, strNR, strKurzTxt, bytLangText, bytLangextcontinued, bytPosNotizen,
                                              strDIN18Nr, strDIN06Nr, dblEP, dblMenge,
                                              blTeilMenge, strMngSRC, strDimension,
                                              strMeng_menge, pschTextQuellenBau, strElementInterface, zedEPFaktor, zedBemerkung)

                Dim blHasDetailMenge As Boolean = False

                ' zedMengeKZ can only be True when aktKoBKBDetail was set, so its ID is available
                ' here. The detailed-quantity rows with KennVon 'KSDETAIL' are moved to the new
                ' element before the old one is deleted below. Example: old ID 17 and new ID 58
                ' turn IdVon=17 into IdVon=58 in TabMasHead and in TabMassen.
                If zedMengeKZ = True Then

                    Dim inSql As String = ""

                    inSql = "UPDATE TabMasHead SET IdVon=" & newCreatedchElement.ID & " WHERE KennVon='KSDETAIL' AND IdVon=" & aktKoBKBDetail.ID
                    BPDBEngine.SetUpNonSELECT(newCreatedchElement.FullDatabaseName, inSql)

                    inSql = "UPDATE TabMassen SET IdVon=" & newCreatedchElement.ID & " WHERE KennVon='KSDETAIL' AND IdVon=" & aktKoBKBDetail.ID
                    BPDBEngine.SetUpNonSELECT(newCreatedchElement.FullDatabaseName, inSql)

                    newCreatedchElement.MengeKZ = True

                    blHasDetailMenge = True
                End If

                ' The old element is deleted only after the new one exists and its quantity rows
                ' have been moved.
                If aktKoBKBDetail IsNot Nothing Then
                    aktuelleDB.delElement(aktKoBKBDetail.ID)
                End If

                ' The old number is kept when it is non-blank and differs from the generated
                ' ident. From here on, blHasDetailMenge simply marks that the element needs
                ' saving, and a non-zero budget carried over below sets it as well.
                If strNR <> strKurzTxtNR Then
                    If strKurzTxtNR.Trim <> "" Then
                        newCreatedchElement.Nr = strKurzTxtNR
                        blHasDetailMenge = True
                    End If
                End If

                If CDbl(zedGPBudget) <> 0 Then
                    newCreatedchElement.GPBudget = zedGPBudget
                    blHasDetailMenge = True
                End If

                If blHasDetailMenge = True Then
                    newCreatedchElement.Speichern()
                End If

                ' damit  bei insELEPosition der Detailstufenstatus in newCreatedchElement
                ' erhalten bleibt (vor dem Faktor 1.0 geschützt), muss es vorher bereits
                ' gespeichert worden sein (.Speichern) - so auch geschehen

                lVorgaengerID = -1
                ' Both IDs start at -1 for the first position. After that, lVorgaengerID holds the ID
                ' of the last inserted position, so positions keep the order of
                ' objDBDElement.Positions. A failed insert leaves the predecessor unchanged.
                lNachfolgerID = -1

                ' The element values are reset to position defaults, such as quantity 0, no
                ' dimension and empty catalog numbers, before the loop fills them for each
                ' position.
                strPosTyp = "POSITION"

                strNR = ""


                strKurzTxt = ""

                bytLangText = Nothing
                bytLangextcontinued = Nothing
                bytPosNotizen = Nothing
                bytFiles = Nothing

                strDIN81Nr = ""
                strDIN93Nr = ""

                strDIN06Nr = ""
                strDIN18Nr = ""


                strAKSNr = ""
                strLBNr = ""
                strKGFreiNr = ""

                dblEP = 0
                dblMenge = 0

                blTeilMenge = True
                strMngSRC = "NNN"
                strDimension = ""

                strMeng_menge = 0

                ' damit er im Folgecode Klartext bekommt

                pschTextQuellenBau.Clear()

                Dim strTextVersionJahr As String = ""
                Dim strTextVersionMonat As String = ""
                Dim strTextProduktID As String = ""
                Dim strTextKatalog As String = ""

                Dim intPosCount As Integer = 0


                ' Each position becomes a POSITION child of the new element, in the order of
                ' objDBDElement.Positions.
                For Each objDBDPosition As DBDPosition In objDBDElement.Positions


                    intPosCount = intPosCount + 1

                    ' Numbers have four digits and a "DBD" prefix: the 1st position gets "DBD0001"
                    ' and the 250th gets "DBD0250". Every position from the 10000th on shares
                    ' "DBD9999".
                    If intPosCount < 10000 Then
                        strNR = intPosCount.ToString.PadLeft(4, "0"c)
                    Else
                        strNR = "9999"
                    End If

                    strNR = "DBD" & strNR
                    strKurzTxt = objDBDPosition.DescriptionText


                    bytLangText = Nothing
                    bytLangextcontinued = Nothing
                    bytPosNotizen = Nothing

                    ' KoBKBNet_LangText aus Elemente-String ableiten und byte() übergeben
                    If objDBDPosition.Langtext IsNot Nothing Then
                        ' The long text is turned into bytes with the platform's default encoding.
                        bytLangText = System.Text.Encoding.Default.GetBytes(objDBDPosition.Langtext)
                    End If


                    strDIN81Nr = ""
                    strDIN93Nr = ""
                    strDIN06Nr = ""
                    strDIN18Nr = ""

                    For Each objCatalog As DBDCatalog In objDBDPosition.Catalogs
                        ' Both 2006 and 2008 fill strDIN06Nr, so if a position has both, the later
                        ' catalog in the list wins.
                        Select Case objCatalog.CtlgID
                            Case "idDIN276_1981"
                                strDIN81Nr = objCatalog.CtlgCode
                            Case "idDIN276_1993"
                                strDIN93Nr = objCatalog.CtlgCode
                            Case "idDIN276_2006"
                                strDIN06Nr = objCatalog.CtlgCode
                            Case "idDIN276_2008"
                                strDIN06Nr = objCatalog.CtlgCode
                            Case "idDIN276_2018"
                                strDIN18Nr = objCatalog.CtlgCode
                        End Select

                    Next

                    strAKSNr = ""

                    strLBNr = ""
                    ' The WCtg value becomes the LB number, while the AKS and free KG numbers stay
                    ' empty.
                    If objDBDPosition.WCtg IsNot Nothing Then
                        strLBNr = objDBDPosition.WCtg
                    End If

                    strKGFreiNr = ""

                    dblEP = 0
                    ' In price and quantity the dot is turned into a comma, and the result is
                    ' parsed with the current culture. Text that does not parse gives 0, because
                    ' TryParse writes 0 on failure. Example: BasisPrice "12.50" becomes "12,50",
                    ' which reads as 12.5 under a comma-decimal culture.
                    Decimal.TryParse(Replace(objDBDPosition.BasisPrice, ".", ",").ToString, dblEP)

                    dblMenge = 0.0
                    Double.TryParse(Replace(objDBDPosition.Qty, ".", ",").ToString, dblMenge)


                    blTeilMenge = False
                    strMngSRC = "NNN"

                    ' strDimension takes the position's unit, while strMeng_menge stays 0 and
                    ' blTeilMenge stays False for positions.
                    strDimension = objDBDPosition.QU ' Unit

                    strMeng_menge = 0

                    ' damit er im Folgecode Klartext bekommt

                    pschTextQuellenBau.Clear()

                    Dim strQSTypSTLB As String = "STLB-BAU"
                    Dim STLBIdent As String = objDBDPosition.getStlbIdent()
                    ' Only a position with a non-blank STLB ident gets a text source. Version
                    ' year, month, product GUID and catalog come from the position when it has
                    ' them, and otherwise fall back to the values read from the current product
                    ' and the element. Without an ident, the source type passed to insELEPosition
                    ' is empty and the collection stays empty.
                    If STLBIdent IsNot Nothing AndAlso STLBIdent.Trim <> "" Then

                        ' Neu aus dem DBD
                        ' Berechnungsvorschrift der Menge (cpaLongText)
                        Dim STLBBerechMenge As String = objDBDPosition.QtyMathTerm

                        ' Version_year
                        strTextVersionJahr = strNewReturnVersionJahr
                        If objDBDPosition.VersionYear <> "" Then
                            strTextVersionJahr = objDBDPosition.VersionYear
                        End If


                        ' Version_month
                        strTextVersionMonat = strNewReturnVersionMonat
                        If objDBDPosition.VersionMonth <> "" Then
                            strTextVersionMonat = objDBDPosition.VersionMonth
                        End If

                        strTextProduktID = strNewReturnSTLBProductGUID
                        If objDBDPosition.ProductGUID <> "" Then strTextProduktID = objDBDPosition.ProductGUID

                        ' belegen, wenn die einzelne Position einen abw. Katalog hat
                        strTextKatalog = objDBDElement.CatalogName
                        If objDBDPosition.CatalogName <> "" Then
                            strTextKatalog = objDBDPosition.CatalogName
                        End If


                        Dim STLBIsComplete As String = ""
                        ' Only an explicit "false" (any case, surrounding spaces ignored) marks
                        ' the position as incomplete; anything else, including Nothing, leaves the
                        ' flag empty.
                        If objDBDPosition.IsComplete IsNot Nothing Then
                            If objDBDPosition.IsComplete.Trim.ToUpper = "FALSE" Then
                                STLBIsComplete = "FALSE"
                            End If
                        End If

                        If objDBDPosition.CatalogName <> "" Then
                            strTextKatalog = objDBDPosition.CatalogName
                        End If

                        Dim tmpTQPos As New cTextQuelleSTLBBau(strTextKatalog, strTextVersionJahr, strTextVersionMonat, STLBIdent, strTextProduktID, STLBBerechMenge, "", "", STLBIsComplete)
                        pschTextQuellenBau.Add(tmpTQPos)

                    Else
                        strQSTypSTLB = ""
                    End If


                    Dim neuerKDetail_El As cKoBKBNetDetail = Nothing
                    ' The price gets the same two-place rounding away from zero as the element
                    ' before it is passed on.
                    dblEP = Decimal.Round(dblEP, 2, MidpointRounding.AwayFromZero)
                    neuerKDetail_El = aktuelleDB.insELEPosition(newCreatedchElement.ID, lVorgaengerID, lNachfolgerID, strNR, strKurzTxt, bytLangText, bytLangextcontinued, bytPosNotizen, bytFiles,
                        strLBNr, strDIN18Nr, strDIN06Nr, strDIN93Nr, strDIN81Nr, strAKSNr, strKGFreiNr,
                        dblEP, dblMenge,
                        strMngSRC, strDimension,
                        pschTextQuellenBau, False, strQSTypSTLB)

                    If neuerKDetail_El IsNot Nothing Then
                        lVorgaengerID = neuerKDetail_El.ID
                    End If

                Next objDBDPosition

                ' Runs only after all positions are inserted. The next lines derive EPZuschlag as
                ' EP times EPFaktor and GPSchaetz as Menge times EPZuschlag; for example, EP 100,
                ' factor 1.1 and quantity 3 give 110 and 330. NewCalc with "GPSCHAETZ" runs after
                ' the element has been saved.
                aktuelleDB.NewCalcELE_EP(newCreatedchElement)

                newCreatedchElement.EPZuschlag = newCreatedchElement.EP * newCreatedchElement.EPFaktor
                newCreatedchElement.GPSchaetz = newCreatedchElement.Menge * newCreatedchElement.EPZuschlag
                newCreatedchElement.Speichern()

                aktuelleDB.NewCalc(newCreatedchElement, "GPSCHAETZ", Nothing, False)


                ' Anzeigenclass refreshen

                Dim mainTreeNode As TreeNode = Nothing
                ' The tree node cache is keyed by "D" followed by the parent ID, so parent 42
                ' gives "D42". Without a cached node the grid is not refilled.
                If aktuelleDB.TvDetailTreeNodeCache.Contains("D" & aktKoBKBDetail2.ID) Then
                    mainTreeNode = aktuelleDB.TvDetailTreeNodeCache.Item("D" & aktKoBKBDetail2.ID)
                End If

                If mainTreeNode IsNot Nothing Then

                    ' The current row's highlight is undone with the standard border before the
                    ' grid is filled again from the parent node, with the new element passed to
                    ' fillFlexNeu.
                    Me.zeileHervorhebenRueckgaengig(Me.C1FlexGridClassicDetail, Me.C1FlexGridClassicDetail.Row, Me._BorderStandard_C1FlexGridClassicDetail)

                    Me.fillFlexNeu(mainTreeNode, newCreatedchElement, False)
                    Me.RefreshFlex(True)

                End If


            Else

                ' Element aus DBD-Elementearray wurde nicht gewählt:

                Dim aktuelleDB As cKoBKBNet = aktKoBKBDetail2.KoBKBNetParent

                ' Without a returned element nothing is inserted or deleted. An element open in
                ' the details form is only recalculated with the same formula, saved, and the grid
                ' refreshed.
                If aktKoBKBDetail IsNot Nothing Then

                    aktuelleDB.NewCalcELE_EP(aktKoBKBDetail)

                    aktKoBKBDetail.EPZuschlag = aktKoBKBDetail.EP * aktKoBKBDetail.EPFaktor
                    aktKoBKBDetail.GPSchaetz = aktKoBKBDetail.Menge * aktKoBKBDetail.EPZuschlag
                    aktKoBKBDetail.Speichern()

                    aktuelleDB.NewCalc(aktKoBKBDetail, "GPSCHAETZ", Nothing, False)


                    ' Anzeigenclass refreshen

                    Dim mainTreeNode As TreeNode = Nothing
                    If aktuelleDB.TvDetailTreeNodeCache.Contains("D" & aktKoBKBDetail2.ID) Then
                        mainTreeNode = aktuelleDB.TvDetailTreeNodeCache.Item("D" & aktKoBKBDetail2.ID)
                    End If

                    If mainTreeNode IsNot Nothing Then

                        Me.zeileHervorhebenRueckgaengig(Me.C1FlexGridClassicDetail, Me.C1FlexGridClassicDetail.Row, Me._BorderStandard_C1FlexGridClassicDetail)

                        Me.fillFlexNeu(mainTreeNode, aktKoBKBDetail, False)
                        Me.RefreshFlex(True)

                    End If


                End If


            End If

            ' Only DBD connections are closed after each result. A BIM connection stays in
            ' glob_bpDBDElemente and is reused by the next elementDBDKostenelementeEinfBearb.
            If glob_bpDBDElemente.WhatInterface = "DBD" Then
                glob_bpDBDElemente.Disconnect()
                glob_bpDBDElemente = Nothing
            End If


            Me.EndCursorAnimation()


        Catch ex As Exception

            ' strTitle reads "DBD-BIM-Elements" once the BIM branch has been reached, so the
            ' message names the interface in use.
            MsgBox(Trt("Fehler beim einfügen eines Elementes aus ") & strTitle & ":" & ControlChars.NewLine & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Trt("Kostenplanung"))


        Finally
            Me.EndCursorAnimation()

        End Try


    End Sub

End Class
