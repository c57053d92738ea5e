' Builds the page header and the firm watermark of a C1 preview document from field definitions
' and a data record. List_HeaderDruck and List_HeaderDruckNewpage follow the same sequence: read
' each used head field's text through List_ControlRead, gather grouped fields with
' List_CollectFill, pass the null state on from referenced fields, then place each field through
' List_Header2OutDev, moving fields up when deleted empty lines lie above them. List_HeaderDruck
' attaches the result to the document, either as its page header or, when nErste is set, through a
' layout change in the body. List_HeaderDruckNewpage only hands the area back to the caller. Both
' leave sgHeaderHeight, sgHeadRefY and lStartWert set for the body output that follows.
Imports TXTextControl
Imports System.Data.SqlClient
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Themes
Imports C1.Win.Localization
Imports BPCoreLib
Imports System.Collections.Generic
Partial Public Class cRosaTool_bas

    'Arrays in welche die einzelnen Variablen der Liste übertragen werden
    ' fuer Drucken Spaltenköpfe


    Function List_LoadBildIntoMem(ByRef PicVar As FeldType) As Short 'TX12
        ' On the error path a message naming the picture is shown and the result is set to 0.
        On Error GoTo Fehler
Exit_Function:
        Exit Function
Fehler:
        MsgBox(TrtCached("Fehler beim Laden Bilder in Speicher") & PicVar.VBild.BildName)
        List_LoadBildIntoMem = 0
        Resume Exit_Function
    End Function

    ''' <summary>
    ''' Renders every FirmenKopfWaterMark field into a new RenderArea. Each value is read from
    ''' recPDS and placed at vertical offset 0, with True passed as the last argument of
    ''' List_Header2OutDev.
    ''' </summary>
    Public Function List_FirmenKopfWaterMarkDruck(ByRef qds As Hashtable) As RenderArea
        Dim PageWaterMark As New RenderArea
        Dim lRetwert As Double = 0.0

        For Each Feld As FeldType In FirmenKopfWaterMark.Fields
            Dim FeldWert As String = List_ControlRead(Feld, recPDS)
            Dim bPicFree As Boolean = False
            List_Header2OutDev(Feld, lRetwert, FeldWert, bPicFree, PageWaterMark, True)
        Next

        Return PageWaterMark
    End Function

    ''' <summary>
    ''' Builds the header area for the current record and sets sgHeadRefY to the header height,
    ''' which also becomes lStartWert, the start position for the body. Errors are reported in a
    ''' message box and the rest of the routine is skipped.
    ''' </summary>
    Public Sub List_HeaderDruck(ByRef qds As Hashtable, ByRef sgHeadRefY As Double)
        Dim lRetwert As Double
        'TX12
        Dim sControlText(UBound(Kopfzeile)) As String, sControlFont(UBound(Kopfzeile)) As Short
        Dim i As Short
        ' so sums the heights of deleted empty lines. su holds the Top of the last such line, and
        ' later fields below it are drawn higher by so.
        Dim so As Single, su As Single
        Dim nRet As Short
        On Error GoTo Fehler

        sgHeadRefY = 0.0

        With Me

            ' Only fields listed in ToplistHead and marked Used are read. Reading also sets each
            ' field's IstNull flag as a side effect.
            For i = 1 To UBound(ToplistHead)
                If Kopfzeile(ToplistHead(i)).Used Then 'kein Database.Type.sting Formate
                    sControlText(ToplistHead(i)) = List_ControlRead(Kopfzeile(ToplistHead(i)), recPDS)

                    lRetwert = 0.0

                End If
            Next

            sgHeadRefY = lRetwert

            ' Collectarray als nicht belegt markieren
            For i = 0 To UBound(CollectListHead, 1) - 1
                CollectListHead(i, 0) = -1
            Next
            ' Collectfelder aufsammeln
            List_CollectFill(Kopfzeile, CollectGrupHead, CollectListHead, sControlText, ToplistHead, sControlFont)

            Dim ArrayRenderObject As C1.C1Preview.RenderArea
            ArrayRenderObject = New C1.C1Preview.RenderArea

            For i = 1 To UBound(Kopfzeile)
                ' The And here combines the number with a Boolean, so the test passes when
                ' FeldRefNr is nonzero and no larger than the array bound. A field then becomes
                ' null when the field it refers to is used and null, so dependent labels vanish
                ' with their data.
                If Kopfzeile(i).FeldRefNr And Kopfzeile(i).FeldRefNr <= UBound(Kopfzeile) Then
                    If Kopfzeile(Kopfzeile(i).FeldRefNr).Used And Kopfzeile(Kopfzeile(i).FeldRefNr).IstNull = True Then
                        Kopfzeile(i).IstNull = True
                    End If
                End If
            Next

            'Erneuten Durchlauf der Kopfarray  ' Collectfelder bearbeiten
            For i = 0 To UBound(CollectListHead, 1) - 1
                ' Each row whose first column is nonzero is drawn using the field index in its
                ' second column. The field is then flagged null so the main pass below does not
                ' draw it a second time.
                If CollectListHead(i, 0) Then
                    nRet = List_Header2OutDev(Kopfzeile(CollectListHead(i, 1)), sgHeadRefY, sControlText(CollectListHead(i, 1)), False, ArrayRenderObject, False)
                    Kopfzeile(CollectListHead(i, 1)).IstNull = True
                End If
            Next

            For i = 1 To UBound(ToplistHead)
                If Not Kopfzeile(ToplistHead(i)).IstNull Then
                    ' Example: a deleted field with Top 2.0 and Height 0.5 gives so = 0.5 and su =
                    ' 2.0, so a later field with Top 3.0 is drawn at sgHeadRefY - 0.5. Only fields
                    ' coming later in ToplistHead order are shifted.
                    If su > 0.0 And Kopfzeile(ToplistHead(i)).Top > su Then
                        nRet = List_Header2OutDev(Kopfzeile(ToplistHead(i)), sgHeadRefY - so, sControlText(ToplistHead(i)), False, ArrayRenderObject, False)
                    Else
                        nRet = List_Header2OutDev(Kopfzeile(ToplistHead(i)), sgHeadRefY, sControlText(ToplistHead(i)), False, ArrayRenderObject, False)
                    End If

                Else
                    ' Null fields without LineDelete keep their space, so the fields below them
                    ' stay in place.
                    If Kopfzeile(ToplistHead(i)).LineDelete Then

                        so = so + Kopfzeile(ToplistHead(i)).Height
                        su = Kopfzeile(ToplistHead(i)).Top

                    End If
                End If
            Next

            'Hilfstextfeld für ArrayRenderObject in Body ausgeben
            Dim sHilfs As New RenderText
            ' The empty text adds nothing visible. It only serves as the carrier of the layout
            ' change that installs the new header within the body.
            sHilfs.Text = ""
            ArrayRenderObject.Height = New Unit(sgHeaderHeight, UnitTypeEnum.Cm)

            ' When nErste is not set, the header and watermark go straight into the document's
            ' page layout.
            If Not nErste Then
                m_C1DOC.PageLayout.PageHeader = ArrayRenderObject
                If FirmenKopfWaterMark.Fields.Count > 0 Then
                    m_C1DOC.PageLayout.Watermark = List_FirmenKopfWaterMarkDruck(qds)
                End If
                bForceNewWaterMark = False
            Else
                ' LayoutChangeNoBreak swaps in a page layout holding the new header from this
                ' point on without forcing a page break.
                Dim pageSection As New LayoutChangeNoBreak
                pageSection.PageLayout = New C1.C1Preview.PageLayout
                pageSection.Clone()
                pageSection.PageLayout.PageHeader = ArrayRenderObject
                Dim bHasUserText As Boolean = False
                For Each feld As FeldType In FirmenKopfWaterMark.Fields
                    ' A watermark field counts as user text when it has a data field that does not
                    ' contain "SYSTEMWERT.".
                    If feld.DataFeld <> "" AndAlso InStr(feld.DataFeld, "SYSTEMWERT.") <= 0 Then
                        bHasUserText = True
                        Exit For
                    End If
                Next
                ' And binds tighter than Or, so this reads (fields exist And user text) Or
                ' bForceNewWaterMark. A forced watermark is therefore built even when no user text
                ' is present.
                If FirmenKopfWaterMark.Fields.Count > 0 And bHasUserText Or bForceNewWaterMark Then
                    pageSection.PageLayout.Watermark = List_FirmenKopfWaterMarkDruck(qds)
                    bForceNewWaterMark = False
                End If
                sHilfs.LayoutChangeBefore = pageSection
                m_C1DOC.Body.Children.Add(sHilfs)


            End If
            '3 apr 07: auch für die Eigenschaften in RenderObject die Höhe setzen, die richtige Höhe wird später bei List_Body2OutDev ermittelt
            If Not nOneMinTop Then
                ' nOneMinTop lets lRetwert be added to sgHeaderHeight only once, even though this
                ' routine runs for every header.
                sgHeaderHeight += lRetwert
                nOneMinTop = True
            End If
            'lstartheight = bodyheight (fest), so oft man will
            sgHeadRefY = sgHeaderHeight
            ' The height is set again because sgHeaderHeight may have grown in the step above.
            ArrayRenderObject.Height = New Unit(sgHeaderHeight, UnitTypeEnum.Cm)
            lStartWert = sgHeadRefY
        End With

        Exit Sub
Fehler:
        MsgBox("Fehler bei List_HeaderDruck" & vbCrLf & Err.Description, MsgBoxStyle.Critical)
    End Sub
    ''' <summary>
    ''' Does nothing unless nErste is set. It then builds the header the same way as
    ''' List_HeaderDruck but returns it through r instead of attaching it to the document, and
    ''' errors show a message box.
    ''' </summary>
    Public Sub List_HeaderDruckNewpage(ByRef qds As Hashtable, ByRef sgHeadRefY As Double, ByRef r As RenderArea)
        Dim lRetwert As Double
        Dim so As Single
        Dim sgTopGeloeschteZeile As Single


        'neu
        If nErste Then
            Dim i As Short = 0
            Dim sControlText(UBound(Kopfzeile)) As String, sControlFont(UBound(Kopfzeile)) As Short
            Dim nRet As Short
            Dim lRenderArea As RenderArea
            lRenderArea = New C1.C1Preview.RenderArea
            'nur einmal notwendig


            On Error GoTo Fehler

            sgHeadRefY = 0.0

            ' HeaderZOrder is reset so the stacking order of the new header's objects starts from
            ' zero.
            HeaderZOrder = 0

            With Me

                'Nur Spalten für Header ausgeben, mit sadmin definiert
                For i = 1 To UBound(ToplistHead)
                    If Kopfzeile(ToplistHead(i)).Used Then 'kein Database.Type.sting Formate
                        sControlText(ToplistHead(i)) = List_ControlRead(Kopfzeile(ToplistHead(i)), recPDS)
                        lRetwert = 0.0
                    End If
                Next


                sgHeadRefY = lRetwert

                ' Collectarray als nicht belegt markieren
                For i = 0 To UBound(CollectListHead, 1) - 1
                    CollectListHead(i, 0) = -1
                Next
                ' Collectfelder aufsammeln
                List_CollectFill(Kopfzeile, CollectGrupHead, CollectListHead, sControlText, ToplistHead, sControlFont)


                For i = 1 To UBound(Kopfzeile)
                    ' Same null propagation as in List_HeaderDruck: a nonzero, in-range FeldRefNr
                    ' whose target is used and null makes this field null too.
                    If Kopfzeile(i).FeldRefNr And Kopfzeile(i).FeldRefNr <= UBound(Kopfzeile) Then
                        If Kopfzeile(Kopfzeile(i).FeldRefNr).Used And Kopfzeile(Kopfzeile(i).FeldRefNr).IstNull = True Then
                            Kopfzeile(i).IstNull = True
                        End If
                    End If
                Next

                'Erneuten Durchlauf der Kopfarray  ' Collectfelder bearbeiten
                For i = 0 To UBound(CollectListHead, 1) - 1
                    If CollectListHead(i, 0) Then
                        nRet = List_Header2OutDev(Kopfzeile(CollectListHead(i, 1)), sgHeadRefY, sControlText(CollectListHead(i, 1)), False, lRenderArea, False)
                        Kopfzeile(CollectListHead(i, 1)).IstNull = True
                    End If
                Next


                For i = 1 To UBound(ToplistHead)
                    If Not Kopfzeile(ToplistHead(i)).IstNull Then
                        ' Fields below the last deleted line move up by the summed heights in so,
                        ' as in List_HeaderDruck.
                        If sgTopGeloeschteZeile > 0.0 And Kopfzeile(ToplistHead(i)).Top > sgTopGeloeschteZeile Then
                            nRet = List_Header2OutDev(Kopfzeile(ToplistHead(i)), sgHeadRefY - so, sControlText(ToplistHead(i)), False, lRenderArea, False)
                        Else
                            nRet = List_Header2OutDev(Kopfzeile(ToplistHead(i)), sgHeadRefY, sControlText(ToplistHead(i)), False, lRenderArea, False)
                        End If

                    Else
                        If Kopfzeile(ToplistHead(i)).LineDelete Then
                            so = so + Kopfzeile(ToplistHead(i)).Height
                            sgTopGeloeschteZeile = Kopfzeile(ToplistHead(i)).Top
                        End If
                    End If
                Next

                ' The height is taken from sgHeaderHeight before the one-time increase below, and
                ' it is not updated afterwards.
                lRenderArea.Height = New Unit(sgHeaderHeight, UnitTypeEnum.Cm)
                r = lRenderArea
                If Not nOneMinTop Then
                    sgHeaderHeight += lRetwert
                    nOneMinTop = True
                End If
                'lstartheight = bodyheight (fest), so oft man will
                sgHeadRefY = sgHeaderHeight

                lStartWert = sgHeadRefY

            End With
            Exit Sub
Fehler:
            MsgBox("Fehler bei List_HeaderDruckNewpage" & vbCrLf & Err.Description, MsgBoxStyle.Critical)
        End If
    End Sub


    ''' <summary>
    ''' Turns one field definition into its display text, using the record qds or the project,
    ''' address and system values. It can change PicVar in place (DataFeld, IstNull, FeldText) and
    ''' can change entries of qds. Binary data is stored in BinaryDataCol and returned as its key.
    ''' Any error ends the function with a result of Nothing and no message.
    ''' </summary>
    Public Function List_ControlRead(ByRef PicVar As FeldType, ByRef qds As Hashtable) As String
        On Error GoTo Fehler

        Dim s As String = ""
        Dim rs As String
        If PicVar.DataFeld <> "" Then
            If PicVar.DataType = 8 Then
                ' Dates before 1900-01-01 are cleared in the record itself, so the later text step
                ' treats them as empty.
                If qds.Item(PicVar.DataFeld) IsNot Nothing AndAlso Not IsDBNull(qds.Item(PicVar.DataFeld)) AndAlso qds.Item(PicVar.DataFeld) < New Date(1900, 1, 1) Then
                    qds.Item(PicVar.DataFeld) = Nothing
                End If
            End If
        End If
        ' Values of HIER1TITEL to HIER5TITEL are stored in sMerkHierT(1) to sMerkHierT(5) for
        ' later use. Empty or missing values leave the stored title unchanged.
        If UCase(Left(PicVar.DataFeld, 4)) = "HIER" Then
            If qds.Item(PicVar.DataFeld) IsNot Nothing Then
                If qds.Item(PicVar.DataFeld).ToString <> "" Then
                    Select Case UCase(PicVar.DataFeld)
                        Case "HIER1TITEL"

                            sMerkHierT(1) = qds.Item(PicVar.DataFeld).ToString
                        Case "HIER2TITEL"

                            sMerkHierT(2) = qds.Item(PicVar.DataFeld).ToString
                        Case "HIER3TITEL"

                            sMerkHierT(3) = qds.Item(PicVar.DataFeld).ToString
                        Case "HIER4TITEL"

                            sMerkHierT(4) = qds.Item(PicVar.DataFeld).ToString
                        Case "HIER5TITEL"

                            sMerkHierT(5) = qds.Item(PicVar.DataFeld).ToString
                    End Select
                End If
            End If
        End If
        ' Processes pending window messages, so the interface stays responsive while many fields
        ' are read.
        System.Windows.Forms.Application.DoEvents()
        If Left(UCase(PicVar.DataFeld), 8) = "ADRESSEN" Then
            'nur wenn im Tool schon gewandelt(TransferDatafieldAdrToADRList
            Select Case UCase(PicVar.DataFeld)
                Case UCase("Adressen.Postleitzahl")
                    PicVar.DataFeld = "ADR.PLZ"
                Case UCase("Adressen.Adrnummer")
                    PicVar.DataFeld = "ADR.AdrNr"
                Case UCase("Adressen.Sachbearbeiter")
                    PicVar.DataFeld = "Adr.Ansprechpartner"
                Case UCase("Adressen.Telefon")
                    PicVar.DataFeld = "Adr.Telefon1"
                Case UCase("Adressen.Bankname")
                    PicVar.DataFeld = "Adr.Bank"
                Case UCase("Adressen.Autotelefon")
                    PicVar.DataFeld = "Adr.Mobil"
                Case UCase("Adressen.Suchkennzeichen1")
                    PicVar.DataFeld = "SKZ1"
                Case UCase("Adressen.Suchkennzeichen2")
                    PicVar.DataFeld = "SKZ2"
                Case UCase("Adressen.Suchkennzeichen3")
                    PicVar.DataFeld = "SKZ3"
                Case UCase("Adressen.Suchkennzeichen4")
                    PicVar.DataFeld = "SKZ4"
                Case UCase("Adressen.Bankleitzahl")
                    PicVar.DataFeld = "BLZ"
                Case UCase("Adressen.Bankkonto")
                    PicVar.DataFeld = "Adr.Konto"
                Case Else
                    ' Other address fields keep their part from the dot onward, e.g.
                    ' "Adressen.Ort" becomes "ADR.Ort".
                    PicVar.DataFeld = "ADR" & Mid(PicVar.DataFeld, InStr(PicVar.DataFeld, "."))
            End Select
        End If

        If Left(PicVar.DataFeld, 8).ToUpper = "Projekt.".ToUpper Then
            ' Every project table is visited, so the value from the last entry in m_Projekt wins.
            ' An empty m_Projekt gives "".
            For Each aktD As Hashtable In m_Projekt
                Dim sField As String
                'bei Bildfeld kommt evtl.Projekt.Projektnr o Projekt.Projekt
                'für dynamische hierarchien unterscheiden
                sField = PicVar.DataFeld
                ' When the full key yields nothing, the part after the first dot is tried, e.g.
                ' "Projekt.Projektnr" becomes "Projektnr".
                If aktD.Item(sField) = Nothing Then
                    sField = Mid(PicVar.DataFeld, (InStr(PicVar.DataFeld, ".") + 1))
                End If

                ' Byte arrays cannot be shown as text. They are stored in BinaryDataCol under a
                ' running key such as "K7", and that key is returned so the output step can fetch
                ' the data.
                If TypeOf aktD.Item(sField) Is Byte() Then
                    PicVar.IstNull = False
                    BinaryDataColKeyNr += 1
                    Dim Key As String = "K" & BinaryDataColKeyNr.ToString
                    BinaryDataCol.Add(aktD.Item(sField), Key)
                    s = Key
                Else
                    s = aktD.Item(sField)
                End If

            Next
            PicVar.FeldText = ""
            Return s
        End If

        ' Fixed texts (type 1) and system values (type 11) do not read from the record.
        If PicVar.DataFeld <> "" And PicVar.FeldTyp <> 11 And PicVar.FeldTyp <> 1 Then
            If qds.Item(PicVar.DataFeld) Is Nothing Then
                'hole rechtes Feld aus String
                PicVar.DataFeld = Mid(PicVar.DataFeld, (InStr(PicVar.DataFeld, "."c) + 1))
            End If

            If qds.Item(PicVar.DataFeld) IsNot Nothing Then
                ' Type 4 fields return a BinaryDataCol key instead of text. Empty values of any
                ' type mark the field null and return "" at once.
                If PicVar.FeldTyp = 4 Then
                    If qds.Item(PicVar.DataFeld).ToString = "" Then
                        PicVar.IstNull = True
                        s = ""
                        Return s
                    Else
                        PicVar.IstNull = False
                        BinaryDataColKeyNr += 1
                        Dim Key As String = "K" & BinaryDataColKeyNr.ToString
                        BinaryDataCol.Add(qds.Item(PicVar.DataFeld), Key)
                        s = Key
                        Return s
                    End If
                Else
                    If qds.Item(PicVar.DataFeld).ToString = "" Then
                        PicVar.IstNull = True
                        s = ""
                        Return s
                    Else
                        PicVar.IstNull = False
                    End If
                End If
            Else
                ' A key missing even after shortening marks the field null, yet processing still
                ' goes on to the type selection below.
                PicVar.IstNull = True
            End If
        End If
        System.Windows.Forms.Application.DoEvents()
        Select Case PicVar.FeldTyp
            ' Types 2, 9 and 10 are data fields, formatted according to the database type code in
            ' DataType.
            Case 2, 9, 10

                Select Case PicVar.DataType
                    Case -5

                        '*BinaryDataCol weg
                        If qds.Item(PicVar.DataFeld) IsNot Nothing Then
                            s = qds.Item(PicVar.DataFeld).ToString
                        End If

                    ' DataType 10 and 12 return the raw text at once and skip the empty return at
                    ' the end.
                    Case 10, 12

                        '*BinaryDataCol weg
                        If qds.Item(PicVar.DataFeld) IsNot Nothing Then
                            s = qds.Item(PicVar.DataFeld).ToString
                        End If
                        Return s

                    Case 11, -2

                        If qds.Item(PicVar.DataFeld) IsNot Nothing Then
                            s = qds.Item(PicVar.DataFeld).ToString
                        End If
                    Case Else


                        ' Currency formatting needs a non-empty sWaehrungEinheit. The number
                        ' pattern comes from the WAEHRUNG entry, with a default pattern, followed
                        ' by the unit text from Curr2WaehrungEinheit.
                        If (UCase(PicVar.Format) = "CURRENCY" Or PicVar.Format = "@WAEHRUNG") And Trim(sWaehrungEinheit) <> "" Then
                            rs = Calletra_Eintrag("WAEHRUNG", "Format", "###,###,###,##0.00")
                            rs = rs + Curr2WaehrungEinheit(sWaehrungEinheit)
                            s = Format(qds.Item(PicVar.DataFeld), rs)

                        ElseIf Trim(PicVar.Format) = "" Then
                            If qds.Item(PicVar.DataFeld) IsNot Nothing Then s = qds.Item(PicVar.DataFeld).ToString
                        Else
                            Dim dmwk As String
                            dmwk = ""
                            If qds.Item(PicVar.DataFeld) IsNot Nothing Then
                                dmwk = qds.Item(PicVar.DataFeld).ToString
                            End If

                            ' Any other format string is applied by UnserFormat to the value's
                            ' text. A missing value is formatted as "".
                            s = UnserFormat(dmwk, PicVar.Format, False)
                        End If
                End Select
            Case 1
                s = PicVar.FeldText
            Case 11

                ' Gruppe selects the source of a system value.
                Select Case PicVar.Gruppe
                    Case -2
                        ' projektfeld
                        If bProjOpen And lProjId > 0 Then
                            If PicVar.DataFeld <> "" Then
                                For Each aktD As Hashtable In m_Projekt
                                    s = aktD.Item(PicVar.DataFeld)
                                    ' On a miss, the part after the dot is retried and written
                                    ' back into PicVar.DataFeld, as in the address case below.
                                    If s = Nothing Then
                                        PicVar.DataFeld = Mid(PicVar.DataFeld, (InStr(PicVar.DataFeld, ".") + 1))
                                        s = aktD.Item(PicVar.DataFeld)
                                    End If
                                Next
                            Else
                                s = PicVar.FeldText
                            End If
                        Else
                            s = ""
                        End If
                    Case -1
                        ' Adressfeld
                        If bAdrOpen And lAdrId > 0 Then
                            If PicVar.DataFeld <> "" Then
                                s = m_ADR.Item(0).Item(PicVar.DataFeld)
                                If s = Nothing Then
                                    PicVar.DataFeld = Mid(PicVar.DataFeld, (InStr(PicVar.DataFeld, ".") + 1))
                                    s = m_ADR.Item(0).Item(PicVar.DataFeld)
                                End If
                            Else
                                s = PicVar.FeldText
                            End If
                        Else
                            s = ""
                        End If
                    Case -3
                        ' A single space in sDruckDatum suppresses the date. An empty value or
                        ' several spaces give today's short date, and any other text is printed
                        ' trimmed.
                        If Trim(sDruckDatum) = "" Then
                            If sDruckDatum = " " Then
                                s = ""
                            Else
                                s = Format(Today, "d")
                            End If
                        Else

                            s = Trim(sDruckDatum)
                        End If
                    Case -4
                        ' The printed page number is offset by the start number, e.g. AktSeite 3
                        ' with nStartPageNum 5 gives "7". Trim removes the leading space that Str
                        ' adds.
                        s = Trim(Str(AktSeite + nStartPageNum - 1))
                    Case -5
                        s = sUeberschrift
                    Case -6
                        s = lZaehler
                End Select
        End Select


        ' Types without a branch above, and Gruppe codes without a case, return whatever s already
        ' holds, usually "".
        Return s
Fehler:
    End Function

End Class
