' Loads print-form layouts from the Elemente table in DATDRUCK.BP3DB into the class's field arrays
' for body (Felder), header (Kopfzeile) and footer (Fusszeile), then builds chain tables of linked
' fields. List_FormularLoad resets and fills these arrays, their TopList order arrays, the region
' heights and the page margins. It is meant to run before List_FormularInsert, which appends
' another form's footer fields after the existing ones and turns that form's header fields into
' watermark pictures. Both end with List_SortCollect, which reads the MinGruppe and MaxGruppe
' values gathered while loading. List_ControlTest checks a field's data column against recPDS, and
' List_GetAdresse keeps the last address row read.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Ribbon
Imports System.Collections.Generic
Imports System.Linq.Enumerable
Imports BPCoreLib
Imports BPCoreLib.Collections
Imports BPCoreLib.Extensions
Imports C1.C1Preview.Export
Imports C1.C1Preview
Imports System.Globalization
Imports Qualevia.Allgemein.DB
Imports System.IO
Imports C1.Util.Win
Imports Druck.NET.DatabaseConstants

Partial Public Class cRosaTool_bas

    ''' <summary>
    ''' Returns -1 when the form has at least one element and 0 when it has none. An error after
    ''' rows were found still leaves -1, because the result is set before the loop. ElemIsHeader
    ''' selects the region: 1 body, 2 header, 3 footer.
    ''' </summary>
    Public Function List_FormularLoad(ByRef lListTypid As Long, ByRef sListName As String, ByRef lListNamId As Long) As Short
        Dim IBild As FeldType
        Dim nI As Short
        Dim nR As Short
        Dim x As String
        Dim sTmp As String

        x = "" : List_FormularLoad = 0
        ' The group range starts inverted (Max 0, Min 255) so that the first body field's Gruppe
        ' replaces both bounds.
        MaxGruppe = 0 : MinGruppe = 255

        On Error GoTo Process_Error

        ' The ORDER BY sorts by region first and then top-to-bottom and left-to-right, so each
        ' TopList array receives its indices in reading order.
        If lListNamId > 0 Then
            x = "SELECT * FROM  Elemente Where Elemente.ListId  =" & Str(lListNamId) & " ORDER BY Elemente.ElemIsHeader, Elemente.[Top], Elemente.[Left]"
        Else
            MsgBox("Keine Liste zum Drucken gefunden!")
        End If

        Dim rs As List(Of System.Collections.Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(ModBpIniNET.WinPfad("System", False) & "DATDRUCK.BP3DB", x)

        nSheet = 0 : nHead = 0 : nFoot = 0

        If rs.Count > 0 Then
            List_FormularLoad = -1  'Wenn rs nicht leer FormularLoad ok
            ' std Bilder in die Bildliste laden
            For nI = 0 To UBound(Kopfzeile)
                ' Picture fields (FeldTyp 3) from the previous form have their image files deleted
                ' from disk before the arrays are reset.
                If Kopfzeile(nI).FeldTyp = 3 Then
                    If Len(Dir(Kopfzeile(nI).VBild.BildName)) > 0 Then Kill(Kopfzeile(nI).VBild.BildName)
                End If
            Next
            For nI = 0 To UBound(Fusszeile)
                If Fusszeile(nI).FeldTyp = 3 Then
                    If Len(Dir(Fusszeile(nI).VBild.BildName)) > 0 Then Kill(Fusszeile(nI).VBild.BildName)
                End If
            Next
            ' Each array is reset to a single element; index 0 of the TopList arrays is never
            ' filled below, so their entries start at 1.
            ReDim TopList(0) : ReDim ToplistHead(0) : ReDim TopListFoot(0)
            ReDim Felder(0) : ReDim Kopfzeile(0) : ReDim Fusszeile(0)

            nOneMinTop = 0

            ' suche größere Temp Berichtshöhe
            sgHeaderHeight = 0
            sgFooterHeight = 0
            sgSheetHeight = 0
            Dim sProvider As NumberFormatInfo = CultureInfo.GetCultureInfo("en-GB").NumberFormat
            ' -1 marks a bottom margin that has not yet been converted. Commas are replaced by
            ' dots and parsed with en-GB rules, so both "1,5" and "1.5" read as 1.5.
            sTmp = Calletra_Eintrag("DRUCKOPT", "BOTTOMMARGIN_NEW", -1)
            sgURand = Single.Parse(Replace(sTmp, ",", "."), sProvider)
            If sgURand = -1 Then
                sTmp = Calletra_Eintrag("DRUCKOPT", "BOTTOMMARGIN", 0)
                sgURand = Single.Parse(Replace(sTmp, ",", "."), sProvider)
                ' HardMarginY is in hundredths of an inch, and /10*2.54 turns it into millimetres.
                ' For example, 20 gives 5.08, which is added to the stored margin and written back
                ' so the conversion happens only once.
                sgURand += oPrinterSettings.DefaultPageSettings.HardMarginY / 10 * 2.54
                Calletra_Schreiben("DRUCKOPT", "BOTTOMMARGIN_NEW", sgURand)
            End If

            sTmp = Calletra_Eintrag("DRUCKOPT", "TOPMARGIN_NEW", 0)
            sgORand = Single.Parse(Replace(sTmp, ",", "."), sProvider)
            bLangtextVerkleinern = CBool(Calletra_Eintrag("DRUCKOPT", "Langtext_verkleinern", -1))
            m_C1DOC.PageLayout.PageSettings.BottomMargin = sgURand
            m_C1DOC.PageLayout.PageSettings.TopMargin = sgORand

            For Each recLF As System.Collections.Hashtable In rs
                Select Case recLF(("ElemIsHeader").ToUpper)
                    Case 1
                        ' Felder grows to the element's nr, so the array index equals nr and gaps
                        ' between numbers stay as empty entries.
                        If recLF(("nr").ToUpper) > UBound(Felder) Then
                            ReDim Preserve Felder(recLF(("nr").ToUpper))
                        End If
                        ReDim Preserve TopList(UBound(TopList) + 1)
                        nSheet = UBound(TopList)
                        nAnzFeld = recLF(("nr").ToUpper)
                        Felder(nAnzFeld).Used = List_ControlLoad(recLF, IBild, nAnzFeld, 0)
                        Felder(nAnzFeld) = IBild
                        IBild.ListTypid = lListTypid
                        TopList(nSheet) = nAnzFeld
                        ' sgSheetHeight tracks the lowest bottom edge (Top + Height). For fields
                        ' at Top 10/Height 5 and Top 12/Height 1, it ends at 15.
                        sgSheetHeight = CSng(IIf(sgSheetHeight > IBild.Top + IBild.Height, sgSheetHeight, IBild.Top + IBild.Height))

                        Felder(nAnzFeld) = IBild
                        If MaxGruppe < Felder(nAnzFeld).Gruppe Then Me.MaxGruppe = Felder(nAnzFeld).Gruppe
                        If MinGruppe > Felder(nAnzFeld).Gruppe Then Me.MinGruppe = Felder(nAnzFeld).Gruppe
                    Case 2
                        ' Header entries follow the same pattern as body entries. Their Collect
                        ' count is kept in nAnzCollectHead, which this function increments and
                        ' never resets.
                        nAnzKopf = recLF(("nr").ToUpper)
                        If nAnzKopf > UBound(Kopfzeile) Then
                            ReDim Preserve Kopfzeile(recLF(("nr").ToUpper))
                        End If

                        ReDim Preserve ToplistHead(UBound(ToplistHead) + 1)
                        nHead = UBound(ToplistHead)

                        Kopfzeile(nAnzKopf).Used = List_ControlLoad(recLF, IBild, nAnzKopf, -1)

                        Kopfzeile(nAnzKopf) = IBild
                        ToplistHead(nHead) = nAnzKopf
                        If Kopfzeile(nAnzKopf).Collect = -1 Then nAnzCollectHead += 1

                        sgHeaderHeight = CSng(IIf(sgHeaderHeight > IBild.Top + IBild.Height, sgHeaderHeight, IBild.Top + IBild.Height))

                        Kopfzeile(nAnzKopf) = IBild
                        If IBild.FeldTyp = 3 AndAlso File.Exists(IBild.VBild.BildName) Then
                            ' The picture is read into memory only when its file exists on disk,
                            ' and it is stored in the array entry, not in IBild.
                            Kopfzeile(nAnzKopf).VBild.BildVar = List_LoadBildIntoMem(IBild)
                        End If
                    Case 3
                        nAnzFuss = recLF(("nr").ToUpper)
                        If nAnzFuss > UBound(Fusszeile) Then
                            ReDim Preserve Fusszeile(nAnzFuss)
                        End If

                        ReDim Preserve TopListFoot(UBound(TopListFoot) + 1)
                        nFoot = UBound(TopListFoot)

                        Fusszeile(nAnzFuss).Used = List_ControlLoad(recLF, IBild, nAnzFuss, -1)

                        If IBild.Collect = -1 Then nAnzCollectFoot += 1
                        Fusszeile(nAnzFuss) = IBild
                        TopListFoot(nFoot) = nAnzFuss
                        sgFooterHeight = CSng(IIf(sgFooterHeight > IBild.Top + IBild.Height, sgFooterHeight, IBild.Top + IBild.Height))
                        Fusszeile(nAnzFuss) = IBild
                        If IBild.FeldTyp = 3 AndAlso File.Exists(IBild.VBild.BildName) Then
                            Fusszeile(nAnzFuss).VBild.BildVar = List_LoadBildIntoMem(IBild)
                        End If
                        ' This second maximum uses the stored array entry. It gives the same
                        ' bottom edge as IBild unless List_LoadBildIntoMem changed its geometry.
                        sgFooterHeight = CSng(IIf(sgFooterHeight > Fusszeile(nAnzFuss).Top + Fusszeile(nAnzFuss).Height, sgFooterHeight, Fusszeile(nAnzFuss).Top + Fusszeile(nAnzFuss).Height))
                End Select
            Next

            ' The region heights include their page margins from here on, which is why
            ' List_FormularInsert adds sgURand to each footer bottom edge it compares.
            sgFooterHeight += sgURand
            sgHeaderHeight += sgORand
        Else
            MsgBox(TrtCached("Keine Felder im Formular vorhanden"),
                          MsgBoxStyle.OkCancel, TrtCached("Beim Laden der Liste"))

            Return 0
        End If

        ' Collect vorbereiten
        nAnzCollect = 0
        ' Only used body fields with Collect -1 count as chain starts. This count sizes the first
        ' dimension of the CollectList arrays below.
        For nR = 0 To UBound(Felder)
            If Felder(nR).Used <> 0 Then
                If Felder(nR).Collect = -1 Then
                    nAnzCollect += 1
                End If
            End If
        Next
        ' Dimensionierungen
        ReDim CollectList(nAnzCollect, UBound(Felder))
        ReDim CollectGrup(nAnzCollect)
        ReDim CollectListHead(nAnzCollectHead, UBound(Kopfzeile))
        ReDim CollectGrupHead(nAnzCollectHead)
        ReDim CollectListFoot(nAnzCollectFoot, UBound(Fusszeile))
        ReDim CollectGrupFoot(nAnzCollectFoot)

        ' List_SortCollect runs after all three regions are loaded, because it reads the group
        ' range gathered in the loop.
        List_SortCollect(Felder, CollectGrup, CollectList, nAnzCollect)
        List_SortCollect(Kopfzeile, CollectGrupHead, CollectListHead, nAnzCollectHead)
        List_SortCollect(Fusszeile, CollectGrupFoot, CollectListFoot, nAnzCollectFoot)

        Exit Function

Process_Error:

        ' Any runtime error ends here with a message. Fields loaded so far stay in the arrays, and
        ' the collect tables are not rebuilt.
        MsgBox("Fehler bei List_FormularLoad bei Formular " & lListNamId.ToString & vbNewLine & Err.Description, MsgBoxStyle.Critical)
    End Function

    ''' <summary>
    ''' Fills CollectList rows with field indices from column 1 on. A field with Collect -1 starts a
    ''' chain, and a field whose Collect equals the index in the previous column is appended. For
    ''' example, field 4 (Collect -1), field 7 (Collect 4) and field 9 (Collect 7) give columns 1 to
    ''' 3 = 4, 7, 9. CollectGrup then receives the group range of each row.
    ''' </summary>
    Public Sub List_SortCollect(ByRef PicVar() As FeldType, ByRef CollectGrup() As CollectMaxMin, ByRef CollectList(,) As Integer, ByRef nAnzCollect As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim N As Integer
        Dim k As Integer

        Dim bIsMax As Boolean


        ' Schleife über alle Collects
        For i = 0 To nAnzCollect

            ' Erste Schleife sucht den ersten Eintrag für Sortierung
            For N = 0 To UBound(PicVar)
                ' Wenn muss Collect
                If PicVar(N).Used And CInt(PicVar(N).Collect = -1) Then
                    ' Column 0 is left unused, and k points to the next free column.
                    CollectList(i, 1) = N

                    ' The scan over all fields repeats while a pass appended something. This finds
                    ' successors whose index is lower than their predecessor's, which one pass
                    ' would miss.
                    bIsMax = True
                    k = 2
                    ' Schleife bis alle i Collectet
                    While bIsMax

                        bIsMax = False
                        For j = 0 To UBound(PicVar)
                            ' Used is combined with a bitwise And and CInt(True) = -1, so the test
                            ' holds when Used is non-zero and Collect matches.
                            If PicVar(j).Used And CInt(PicVar(j).Collect = CollectList(i, k - 1)) Then
                                CollectList(i, k) = j
                                k += 1
                                bIsMax = True
                            End If
                        Next
                    End While
                End If
            Next N
        Next i


        For i = 0 To nAnzCollect
            ' As in loading, the bounds start inverted from the class-wide range so that any field
            ' in the row widens them.
            CollectGrup(i).MaxGruppe = MinGruppe
            CollectGrup(i).MinGruppe = MaxGruppe
            For j = 1 To UBound(PicVar)
                ' Wenn Collect dann Rein
                If PicVar(CollectList(i, j)).Used Then
                    If CollectGrup(i).MaxGruppe < PicVar(CollectList(i, j)).Gruppe Then
                        CollectGrup(i).MaxGruppe = PicVar(CollectList(i, j)).Gruppe
                    End If
                    If CollectGrup(i).MinGruppe > PicVar(CollectList(i, j)).Gruppe Then
                        CollectGrup(i).MinGruppe = PicVar(CollectList(i, j)).Gruppe
                    End If
                End If
            Next j
        Next i
    End Sub


    ''' <summary>
    ''' Keeps the last address ID found in a Static variable. Asking again for the same ID returns
    ''' at once without reloading m_ADR.
    ''' </summary>
    Public Function List_GetAdresse(ByRef lAdrId As Integer) As Integer
        Static af As Integer
        On Error GoTo ConnectError

        ' af starts at 0, so a first call with ID 0 returns 0 without querying.
        If lAdrId = af Then Return af

        m_ADR = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(ModBpIniNET.WinPfad("Adressen", False) & "ADRESSEN.BP3DB",
                                                             "Select * from Adr where ID =" & Str(lAdrId))

        ' When no row matches, m_ADR is left as the empty result while af keeps the previous ID.
        If m_ADR.Count > 0 Then
            af = m_ADR(0)("ID")
        End If

        ' After an error, execution falls through to End Function, and the function returns 0.
        Return af
ConnectError:

    End Function

    ''' <summary>
    ''' Adds the elements of another form to the loaded one. Footer elements are appended after the
    ''' existing Fusszeile entries, and header elements become watermark pictures, except the
    ''' DRUCKSTART system field. Body elements (ElemIsHeader 1) are ignored. Returns -1 when the
    ''' form has any elements.
    ''' </summary>
    Public Function List_FormularInsert(ByRef lListNameId As Integer) As Short
        Dim IBild As FeldType
        Dim KopfBild As FeldType
        Dim x As Short
        Dim nF As Short
        Dim nKopf As Short
        Dim nFuss As Short
        Dim nListNach As Short = CShort(UBound(Felder))
        ' nFussNach, the old last footer index, is the offset for the new footer entries. With 3
        ' existing entries, nr 2 is stored at index 5.
        Dim nFussNach As Short = CShort(UBound(Fusszeile))
        Dim nHeadNach As Short = CShort(UBound(Kopfzeile))

        Dim colWatermarkPics As New Collection

        List_FormularInsert = 0
        On Error GoTo Process_Error

        Dim sFormCol As String
        ' The descending order works together with the insert at position 1 of TopListFoot below.
        ' Reading the rows bottom-up and placing each one first leaves the new entries top-down
        ' ahead of the old ones.
        sFormCol = "SELECT * FROM  Elemente Where Elemente.ListId  = " & Str(lListNameId) & " ORDER BY Elemente.ElemIsHeader,Elemente.[Top] DESC,Elemente.[Left] DESC"

        Dim rs2 As List(Of System.Collections.Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(ModBpIniNET.WinPfad("System", False) & "DATDRUCK.BP3DB", sFormCol)

        If rs2.Count > 0 Then
            List_FormularInsert = -1

            ' für die Fenster-Top-Position
            dHeaderDruckStartPos = 0
            bHasHeaderDruckStartPos = False

            For Each rs As System.Collections.Hashtable In rs2
                Select Case rs(("ElemIsHeader").ToUpper)
                    Case 2
                        nKopf = rs(("nr").ToUpper)
                        KopfBild.Used = List_ControlLoad(rs, IBild, nKopf, -1)
                        KopfBild = IBild
                        ' Header elements are kept only as copies in the watermark collection and
                        ' are never written into Kopfzeile.
                        KopfBild.nPurHead = 1

                        If IBild.FeldTyp = 3 AndAlso File.Exists(IBild.VBild.BildName) Then
                            KopfBild.VBild.BildVar = List_LoadBildIntoMem(IBild)
                        End If
                        ' Die Position vom Startzeiger in Oberkante des Fensters
                        If UCase(IBild.DataFeld) = "SYSTEMWERT.DRUCKSTART" Then
                            ' The Top of the DRUCKSTART field gives the print start position, and
                            ' that field is not drawn as a watermark.
                            dHeaderDruckStartPos = IBild.Top
                            bHasHeaderDruckStartPos = True
                        Else
                            colWatermarkPics.Add(KopfBild)
                        End If
                    Case 3
                        nFuss = CType(rs(("nr").ToUpper), Short)
                        If nFuss + nFussNach > UBound(Fusszeile) Then
                            ReDim Preserve Fusszeile(CInt(nFuss + nFussNach))
                        End If

                        ReDim Preserve TopListFoot(UBound(TopListFoot) + 1)
                        nFoot = CShort(UBound(TopListFoot))

                        Fusszeile(nFuss + nFussNach).Used = List_ControlLoad(rs, IBild, nFuss, 0)
                        Fusszeile(nFuss + nFussNach) = IBild

                        ' Shifts the existing entries one slot up to free position 1. Index 0 is
                        ' untouched.
                        For x = nFoot To 2 Step -1
                            TopListFoot(x) = TopListFoot(x - 1)
                        Next
                        TopListFoot(1) = CShort(nFuss + nFussNach)

                        Fusszeile(nFuss + nFussNach) = IBild

                        ' References to other footer fields are shifted by the same offset so they
                        ' point into the appended block. A value of 0 means no reference.
                        If Fusszeile(nFuss + nFussNach).FeldRefNr > 0 Then
                            Fusszeile(nFuss + nFussNach).FeldRefNr = Fusszeile(nFuss + nFussNach).FeldRefNr + nFussNach
                        End If
                        Fusszeile(nFuss + nFussNach).nPurHead = 1
                        ' sgURand is added here because sgFooterHeight already includes the margin
                        ' from List_FormularLoad.
                        sgFooterHeight = CSng(IIf(sgFooterHeight >
                                                         IBild.Top + IBild.Height + sgURand, sgFooterHeight, IBild.Top + IBild.Height + sgURand))
                        If IBild.FeldTyp = 3 AndAlso File.Exists(IBild.VBild.BildName) Then
                            Fusszeile(nFuss + nFussNach).VBild.BildVar = List_LoadBildIntoMem(IBild)
                        End If

                        sgFooterHeight = CSng(IIf(sgFooterHeight >
                          Fusszeile(nFuss + nFussNach).Top + Fusszeile(nFuss + nFussNach).Height + sgURand,
                          sgFooterHeight,
                          Fusszeile(nFuss + nFussNach).Top + Fusszeile(nFuss + nFussNach).Height + sgURand))
                        List_FormularInsert = -1
                End Select
            Next
        End If


        ' Zum Schluß die Firmenköpfe alle Anpassen + Feld Über ande Hinzu fügen
        FirmenKopfWaterMark = New clsFirmenKopfWaterMark(colWatermarkPics)

        ' Header and footer chain tables are rebuilt for the enlarged arrays, still using the
        ' counts from the first load, because this function does not update nAnzCollectHead or
        ' nAnzCollectFoot.
        ReDim CollectListHead(nAnzCollectHead, UBound(Kopfzeile))
        ReDim CollectGrupHead(nAnzCollectHead)
        Call List_SortCollect(Kopfzeile, CollectGrupHead, CollectListHead, nAnzCollectHead)
        ReDim CollectListFoot(nAnzCollectFoot, UBound(Fusszeile))
        ReDim CollectGrupFoot(nAnzCollectFoot)
        Call List_SortCollect(Fusszeile, CollectGrupFoot, CollectListFoot, nAnzCollectFoot)
        Exit Function

Process_Error:

        MsgBox("Fehler bei List_FormularInsert bei Formular " & lListNameId.ToString & vbNewLine & Err.Description, MsgBoxStyle.Critical)

    End Function

    ''' <summary>
    ''' Returns True for unused fields, fields without a data column or with a negative Gruppe,
    ''' fields whose recPDS entry for DataType is long binary, and fields prefixed "Projekt.".
    ''' Otherwise it returns True only if recPDS has the column.
    ''' </summary>
    Public Function List_ControlTest(ByRef PicVar As FeldType) As Boolean
        On Error GoTo Process_Error


        List_ControlTest = True
        If Not PicVar.Used Then
            Exit Function
        End If
        If PicVar.DataFeld <> "" And PicVar.Gruppe >= CShort(0) Then
            If Not recPDS(PicVar.DataType) = DataTypeEnum.dbLongBinary Then
                Select Case Left(PicVar.DataFeld, 8).ToUpper
                    Case "Projekt.".ToUpper
                        Return True
                End Select
                If IsNothing(recPDS(PicVar.DataFeld)) Then
                    ' Retries without the table prefix ("Adr.Name" becomes "Name"). PicVar is
                    ' ByRef, so the shortened name remains in the caller's field.
                    PicVar.DataFeld = Mid(PicVar.DataFeld, InStr(PicVar.DataFeld, ".") + 1)
                    If IsNothing(recPDS(PicVar.DataFeld)) Then
                        List_ControlTest = False
                    End If
                End If
            End If
        End If
        Exit Function

Process_Error:

        ' On an error the user decides: Yes lets printing continue with True, and No returns
        ' False.
        List_ControlTest = (MsgBox(TrtCached("Feld nicht vorhanden") & ": " & PicVar.DataFeld & vbNewLine &
                          TrtCached("Trotzdem drucken?"),
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo, TrtCached("Laden Formular")) = MsgBoxResult.Yes)
    End Function

End Class
