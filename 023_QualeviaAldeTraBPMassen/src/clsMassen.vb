''' <summary>
''' Reads, numbers, copies and deletes quantity lines (TabMassen) with their heads (TabMasHead),
''' formulas and used constants, by building SQL text and passing it to BPDBEngine. GetMassen
''' resolves the owner ids through getIdVonList, then groups lines under heads by IdVon. Address
''' counters live in one TabMasInfo row per database file extension: GetNextAdrNr counts plain
''' numbers and GetNextREBAdrNrGlobal steps six-character addresses through IncrementREBAdresse.
''' CopyMassen draws every target address first, then clones lines, rewrites "#A" references and
''' copies "@" constants before saving the target head with the running sum.
''' </summary>
Public Class clsMassen
    ''' <summary>
    ''' Returns one clsMassenansatz per head row, each holding the lines with the same IdVon. Lines
    ''' whose IdVon has no head are not returned, and a head without lines gets an empty collection.
    ''' Matching is a nested loop, so the cost grows with heads times lines.
    ''' </summary>
    Public Shared Function GetMassen(parDBName As String, parLVIDorBKBNETIDorRBID As Integer, parKennVon As String, parIdVonListSepByKomma As String) As List(Of clsMassenansatz)
        Dim result As New List(Of clsMassenansatz)
        ' The list comes back comma-separated with no trailing comma, or "" when the id is not
        ' positive or no row matched; "" leaves the filter string empty for both queries below.
        Dim mandantIDVonList As String = getIdVonList(parDBName, parLVIDorBKBNETIDorRBID, parKennVon, parIdVonListSepByKomma)
        Dim whereIdVonListHeadUnterKS As String = ""
        If mandantIDVonList <> "" Then
            whereIdVonListHeadUnterKS = "IdVon IN (" & mandantIDVonList & ")"
        End If

        Dim sOrderBy As String = "IdVon"
        Dim collMassenTabMASHead As List(Of Allgemein.DB.SingleDBObj) = Allgemein.DB.BPDBEngine.GetObjectResultList(parDBName, GetType(cBaseTabMasHead), whereIdVonListHeadUnterKS, sOrderBy, Nothing, Nothing)

        ' Lines are sorted by IdVon and then MasZl, so each head receives its lines in MasZl order
        ' as the inner loop walks the list.
        sOrderBy = "IdVon, MasZl"
        Dim collMassenTabMassen As List(Of Allgemein.DB.SingleDBObj) = Allgemein.DB.BPDBEngine.GetObjectResultList(parDBName, GetType(cBaseTabMassen), whereIdVonListHeadUnterKS, sOrderBy, Nothing, Nothing)

        For Each objMassenTabMASHead As cBaseTabMasHead In collMassenTabMASHead
            Dim objMassenansatz As New clsMassenansatz
            objMassenansatz.BPMassenTabMasHead = objMassenTabMASHead
            For Each objMassenTabMassen As cBaseTabMassen In collMassenTabMassen
                If objMassenTabMassen.IdVon = objMassenTabMASHead.IdVon Then
                    objMassenansatz.CollOfBPMassenTabMassen.Add(objMassenTabMassen)
                End If
            Next
            result.Add(objMassenansatz)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns 0 at once unless the engine runs in BP3DB mode. Otherwise the work is done by
    ''' Laden_NoMsg on a TabMassen object whose IdMas is -1; CopyMassen calls this on the target
    ''' database before it draws new addresses.
    ''' </summary>
    Public Shared Function MassenKonvertierung(sDBName As String) As Integer
        If Allgemein.DB.BPDBEngine.GETDBMode <> Allgemein.DB.LocalDBType.BP3DB Then Return 0

        Dim newBPMassenObject As New cBaseTabMassen
        newBPMassenObject.FullDatabaseName = sDBName
        newBPMassenObject.IdMas = -1
        newBPMassenObject.Laden_NoMsg()
    End Function

    ''' <summary>
    ''' parKennVon selects where the ids come from: "KSDETAIL" reads BKBNetDetail rows of the KoID
    ''' with MengeKZ set, ordered by ID; "KSPARAM" reads BKBNetKenngroessen rows, ordered by
    ''' KoKenngroessenKuerzel. Example: KSDETAIL, id 12, list "3,5,8," builds "SELECT ID FROM
    ''' BKBNetDetail WHERE ID IN (3,5,8) AND KoID = 12 AND MengeKZ = TRUE ORDER BY ID" and returns
    ''' e.g. "3,8". Any other kind returns the caller's list. The id check below runs first, so an
    ''' id of 0 or less gives "" for every kind.
    ''' </summary>
    Private Shared Function getIdVonList(parDBName As String, parLVIDorBKBNETIDorRBID As Integer, parKennVon As String, parIdVonListSepByKomma As String) As String
        Dim sResult As String = ""
        ' was cIdVonListSepByKomma ist, liegt in Reihenfolge von Kollektion vor, das ist die von der Pos-anordnung her ausgehende Reihenfolge bez Pos-Nr (nicht 1,2,3 sondern 1,1.1,1.2,2,2.1,2.1.1 usw)
        ' diese und folgende Reihenfolge wird für das Aufbauen des Mass- und Textinhaltes gebraucht und nicht die der Detail.ID !!!
        If parLVIDorBKBNETIDorRBID <= 0 Then Return ""
        Dim sSQL As String = ""
        Dim sWhere As String = ""
        ' The caller's list narrows the query; only trailing blanks and one trailing comma are
        ' removed, so "3,5, " becomes "3,5".
        If parIdVonListSepByKomma.Trim <> "" Then
            Dim sIdList As String = parIdVonListSepByKomma.TrimEnd()
            If sIdList.EndsWith(",") Then sIdList = sIdList.Substring(0, sIdList.Length - 1)
            sWhere = " ID IN (" & sIdList & ") AND "
        End If
        If parKennVon = "KSDETAIL" Then
            sSQL = "SELECT ID FROM BKBNetDetail WHERE " & sWhere & "KoID = " & parLVIDorBKBNETIDorRBID.ToString & " AND MengeKZ = TRUE ORDER BY ID"
        ElseIf parKennVon = "KSPARAM" Then
            sSQL = "SELECT ID FROM BKBNetKenngroessen WHERE " & sWhere & "KoID = " & parLVIDorBKBNETIDorRBID.ToString & " AND MengeKZ = TRUE ORDER BY KoKenngroessenKuerzel"
        ElseIf parKennVon = "KSPARAM" Then
            sSQL = "SELECT ID FROM BKBNetKenngroessen WHERE " & sWhere & " AND MassenKZ = '+' ORDER BY ID"
        Else
            ' The caller's list passes through without a query; only one trailing comma is cut,
            ' leading or inner blanks stay.
            sResult = parIdVonListSepByKomma
            If sResult.EndsWith(",") Then sResult = sResult.Substring(0, sResult.Length - 1)
            Return sResult
        End If
        Dim lstFull As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(parDBName, sSQL)
        For Each objHash As Hashtable In lstFull
            ' Rows are read with upper-case column keys, the form used for every SetUpSELECT
            ' result in this class; the ids are joined with commas and the last comma is cut
            ' below.
            sResult &= objHash("ID".ToUpper).ToString & ","
        Next
        If sResult.EndsWith(",") Then sResult = sResult.Substring(0, sResult.Length - 1)

        Return sResult
    End Function

    ''' <summary>
    ''' Counts matching MasAdr values over the whole TabMassen table, across all owners; returns 0
    ''' when the query gives no row.
    ''' </summary>
    Public Shared Function AdresseVorhandenGetWieOft(parDBName As String, parAdrNr As String) As Long
        Dim lResult As Long = 0
        Dim sSQL As String = "SELECT COUNT(*) AS ANZ FROM TabMassen WHERE MasAdr = '" & SqlWert(parAdrNr) & "' "
        Dim lstHashTable As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(parDBName, sSQL)
        If lstHashTable Is Nothing OrElse lstHashTable.Count <= 0 Then Return lResult
        lResult = CLng(lstHashTable(0)("ANZ".ToUpper))
        Return lResult
    End Function
    ''' <summary>
    ''' Reads the counter of this file extension from TabMasInfo, adds one and writes it back.
    ''' Example: stored "41" returns "42" and updates the row from "41" to "42". With no row, "1" is
    ''' returned and a new row holding "1" is inserted. With a row whose MaxAdrNr is null, "1" is
    ''' returned and the update matches through the IS NULL branch. A stored value that is not a
    ''' whole number makes Long.Parse throw.
    ''' </summary>
    Public Shared Function GetNextAdrNr(parDBName As String) As String
        Dim sResult As String = "1"
        Dim sSQL As String = "SELECT MaxAdrNr FROM TabMasInfo "
        ' Adds "WHERE DBExtension = '.EXT'" so each database extension keeps its own counter row.
        sSQL = AddDBExtension2MassenSQL(parDBName, sSQL)

        ' Erster Testfall, der immer gebraucht werden wird
        ' Test, ob derzeit eine MaxAdrNr erfasst ist
        Dim lstHashTable As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(parDBName, sSQL)

        Dim bNeuEintragen As Boolean = False
        Dim sMaxAdrNr As String = ""
        If lstHashTable IsNot Nothing Then
            If lstHashTable.Count > 0 Then
                Dim oVal As Object = Allgemein.DB.BPDBEngine.SetUpSELECT(parDBName, sSQL)(0)("MaxAdrNr".ToUpper)
                If IsDBNull(oVal) = False Then
                    ' MaxAdrNr vorhanden; hochzählen, um eine neue zu haben
                    sMaxAdrNr = oVal.ToString
                    Dim lMaxAdrNr As Long = Long.Parse(sMaxAdrNr)
                    lMaxAdrNr += 1
                    ' Rückfahrt (Ergebisdiskette)
                    sResult = lMaxAdrNr.ToString
                End If
            Else
                bNeuEintragen = True
            End If
        Else
            bNeuEintragen = True
        End If
        If bNeuEintragen = True Then
            ' In Tabelle TabMasInfo existiert kein Eintrag irgendeine MaxAdrNr, also neu anlegen
            Dim sDBExt As String = ""
            ' The extension is upper-cased and forced to start with a dot: "Bau.bp3db" gives
            ' ".BP3DB", and a name without extension gives ".". The same rule is used in
            ' AddDBExtension2MassenSQL, so the inserted row is found again by the next SELECT.
            sDBExt = System.IO.Path.GetExtension(parDBName)
            sDBExt = UCase(Trim(sDBExt))
            If Left(sDBExt, 1) <> "." Then sDBExt = "." & sDBExt
            Dim sInsSQL As String = "INSERT INTO TabMasInfo (MaxAdrNr, DBExtension) VALUES ('" & sResult & "', '" & sDBExt & "') "
            Allgemein.DB.BPDBEngine.SetUpNonSELECT(parDBName, sInsSQL)
        Else
            Dim sDBExt As String = ""
            sDBExt = System.IO.Path.GetExtension(parDBName)
            sDBExt = UCase(Trim(sDBExt))
            If Left(sDBExt, 1) <> "." Then sDBExt = "." & sDBExt
            ' The update only touches the row that still holds the value read above (or null),
            ' limited to this extension.
            Dim sUpdSQL As String = "UPDATE TabMasInfo SET MaxAdrNr = '" & sResult & "' WHERE (MaxAdrNr = '" & sMaxAdrNr & "' OR MaxAdrNr IS NULL) AND DBExtension = '" & sDBExt & "' "
            Allgemein.DB.BPDBEngine.SetUpNonSELECT(parDBName, sUpdSQL)
        End If
        Return sResult
    End Function


    ''' <summary>
    ''' Same counter scheme as GetNextAdrNr, but on MaxREBAdrProLV with six-character addresses:
    ''' four digits, a letter, a digit. With no row, or a null value, the result is "0001A0".
    ''' Example: stored "0010A9" returns "0010B0" and the row is updated from "0010A9" to "0010B0".
    ''' </summary>
    Public Shared Function GetNextREBAdrNrGlobal(parDBName As String) As String
        ' Briletorer Adress-Konvention
        ' Beispiel: 0010A0

        ' Vorbereitete Rückfahrt (LEER-Diskette)
        Dim sResult As String = "0001A0"

        Dim sSQL As String = "SELECT MaxREBAdrProLV FROM TabMasInfo "
        sSQL = AddDBExtension2MassenSQL(parDBName, sSQL)

        ' Erster Testfall, der immer gebraucht werden wird
        ' Test, ob derzeit eine MaxAdrNr erfasst ist
        Dim lstHashTable As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(parDBName, sSQL)

        Dim bNeuEintragen As Boolean = False
        Dim sMaxREBAdrProLV As String = ""
        If lstHashTable IsNot Nothing Then
            If lstHashTable.Count > 0 Then
                Dim oVal As Object = Allgemein.DB.BPDBEngine.SetUpSELECT(parDBName, sSQL)(0)("MaxREBAdrProLV".ToUpper)
                If IsDBNull(oVal) = False Then
                    ' MaxAdrNr vorhanden; hochzählen, um eine neue zu haben
                    sMaxREBAdrProLV = oVal.ToString
                    ' A stored value that fails AdresseIsREBKonform is not an error here:
                    ' IncrementREBAdresse then returns "0001A0".
                    sResult = IncrementREBAdresse(sMaxREBAdrProLV)
                End If
            Else
                bNeuEintragen = True
            End If
        Else
            bNeuEintragen = True
        End If
        If bNeuEintragen = True Then
            ' In Tabelle TabMasInfo existiert kein Eintrag irgendeine MaxAdrNr, also neu anlegen
            Dim sDBExt As String = ""
            sDBExt = System.IO.Path.GetExtension(parDBName)
            sDBExt = UCase(Trim(sDBExt))
            If Left(sDBExt, 1) <> "." Then sDBExt = "." & sDBExt
            Dim sInsSQL As String = "INSERT INTO TabMasInfo (MaxREBAdrProLV, DBExtension) VALUES ('" & sResult & "', '" & sDBExt & "') "
            Allgemein.DB.BPDBEngine.SetUpNonSELECT(parDBName, sInsSQL)
        Else
            Dim sDBExt As String = ""
            sDBExt = System.IO.Path.GetExtension(parDBName)
            sDBExt = UCase(Trim(sDBExt))
            If Left(sDBExt, 1) <> "." Then sDBExt = "." & sDBExt
            Dim sUpdSQL As String = "UPDATE TabMasInfo SET MaxREBAdrProLV = '" & sResult & "' WHERE (MaxREBAdrProLV = '" & sMaxREBAdrProLV & "' OR MaxREBAdrProLV IS NULL) AND DBExtension = '" & sDBExt & "' "
            Allgemein.DB.BPDBEngine.SetUpNonSELECT(parDBName, sUpdSQL)
        End If
        Return sResult
    End Function

    ''' <summary>
    ''' The extension filter is added only when the SQL mentions AUFMASSBLATT or TABMASINFO, in any
    ''' case; for any other SQL the empty filter makes sWhereSQL return the text unchanged.
    ''' </summary>
    Private Shared Function AddDBExtension2MassenSQL(ByVal parDbName As String, ByVal parSQL As String) As String
        ' Hinzufügen von DBExtension in SQL, wenn in Massen-Projekt arbeitet

        Dim sWhereDazu As String = ""
        If (InStr(UCase(parSQL), "AUFMASSBLATT") > 0) Or (InStr(UCase(parSQL), "TABMASINFO") > 0) Then
            ' Nur, wenn Abfrage von 
            Dim sDBExt As String = ""
            sDBExt = System.IO.Path.GetExtension(parDbName)
            sDBExt = UCase(Trim(sDBExt))
            If Left(sDBExt, 1) <> "." Then sDBExt = "." & sDBExt
            sWhereDazu = "WHERE DBExtension = '" & sDBExt & "' "
        End If
        Return sWhereSQL(parSQL, sWhereDazu)
    End Function

    ''' <summary>
    ''' Merges an extra condition into a SQL statement, keeping a GROUP BY or ORDER BY tail at the
    ''' end. Example: "SELECT MaxAdrNr FROM TabMasInfo " with "WHERE DBExtension = '.BP3DB' " has no
    ''' tail and no WHERE, so the result is the query, then " WHERE ", then the upper-cased
    ''' condition "DBEXTENSION = '.BP3DB' ".
    ''' </summary>
    Private Shared Function sWhereSQL(parSQL As String, ByVal parWhereDazu As String) As String
        ' Sonderfunktion für Massen-Objekte (könnte mit einer allg Integration durch Integration in
        ' BPDatamanagement.dll (clsDB) wie einfügen???)

        Dim sResult As String = ""
        ' An empty condition returns the SQL as is; an empty SQL returns the condition alone,
        ' including its WHERE.
        If parWhereDazu = "" Then
            sResult = parSQL
            GoTo Ende
        ElseIf parSQL = "" Then
            sResult = parWhereDazu
            GoTo Ende
        End If

        Dim sSQLLeft As String
        Dim sParts As String
        Dim ORDER_BY As String = ""
        Dim GROUP_BY As String = ""
        Dim sWhereBestand As String = ""

        ' Erst: nach ORDER BY und evtl. GROUP BY Teil in SQL suchen und diesen entfernen
        ' sonst wird einfügen von AND & WHERE ein SQL-Anweisungsfehler!
        ORDER_BY = ParseStringRueck(0, UCase(parSQL), " ORDER BY ", True, False)
        If ORDER_BY <> "" Then
            ORDER_BY = " ORDER BY " & ORDER_BY
            sSQLLeft = Mid(parSQL, 1, Len(parSQL) - Len(ORDER_BY))
        Else
            sSQLLeft = parSQL
        End If
        GROUP_BY = ParseStringRueck(0, UCase(sSQLLeft), " GROUP BY ", True, False)
        If GROUP_BY <> "" Then
            GROUP_BY = " GROUP BY " & GROUP_BY
            sSQLLeft = Mid(sSQLLeft, 1, Len(sSQLLeft) - Len(GROUP_BY))
        End If

        ' Dann
        ' Voranstehendes Wort WHERE des parameterübergebenen parWhereDazu abschneiden, da ja schon in where enthalten
        ' und dann dann den Anfang AND des parameterübergebenen parWhereDazu auch abschneiden
        sParts = ParseStringRueck(0, UCase(parWhereDazu), "WHERE ", False, False)
        If UCase(Left(LTrim(sParts), 3)) = "AND" Then
            sParts = Mid(LTrim(sParts), 4)
        End If

        'Letztens WHERE konkatenieren mit Fallunterscheidung, ob im SQLLeft bereits "WHERE" vorkommt
        If InStr(" " & UCase(sSQLLeft), " WHERE ") > 0 Then
            sWhereBestand = " AND " & sParts & " "
        Else
            sWhereBestand = " WHERE " & sParts & " "
        End If

        'Zusammensetzen und Function verlassen
        sResult = sSQLLeft & sWhereBestand & GROUP_BY & ORDER_BY
Ende:
        Return sResult
    End Function

    ''' <summary>
    ''' An address passes when it has exactly six characters: the first four parse as an integer
    ''' from 0 to 9999, the fifth is an upper-case letter other than Ä, Ö or Ü, and the sixth is a
    ''' digit. "0010A0" passes; "0010a0" and "10A0" fail. Integer.TryParse also accepts a leading
    ''' sign or blank, so "+010A0" and " 010A0" pass as well.
    ''' </summary>
    Public Shared Function AdresseIsREBKonform(parAdrNr As String) As Boolean
        Dim bResult As Boolean = False
        If parAdrNr.Length = 6 Then
            Dim sPartA = parAdrNr.Substring(0, 4)
            Dim sPartB = parAdrNr.Substring(4, 1)
            Dim sPartC = parAdrNr.Substring(5, 1)
            Dim value1 As Integer
            value1 = 0

            If Integer.TryParse(sPartA, value1) = True AndAlso (value1 >= 0 And value1 <= 9999) AndAlso
                Char.IsUpper(sPartB, 0) AndAlso "ÄÖÜ".Contains(sPartB) = False AndAlso
                Char.IsDigit(sPartC, 0) = True Then
                bResult = True
            End If
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Counts like an odometer: the last digit first, then the letter, then the four-digit number.
    ''' "0010A3" gives "0010A4", "0010A9" gives "0010B0", "0010Z9" gives "0011A0" and "9999Z9" wraps
    ''' to "0000A0". Input that fails AdresseIsREBKonform returns "0001A0". The flag is set once a
    ''' part took the step without a carry, and it stops the parts further left from changing.
    ''' </summary>
    Public Shared Function IncrementREBAdresse(parAdrNr As String) As String
        Dim sResult As String = "0001A0"
        If AdresseIsREBKonform(parAdrNr) = False Then
            Return sResult
        End If

        Dim sPartA = parAdrNr.Substring(0, 4)
        Dim lPartA As Integer = Integer.Parse(sPartA)
        Dim sPartB = parAdrNr.Substring(4, 1)
        Dim sPartC = parAdrNr.Substring(5, 1)
        Dim lPartC As Integer = Integer.Parse(sPartC)
        Dim bPartA_hochgezaehlt As Boolean = False
        lPartC += 1
        If lPartC < 10 Then
            bPartA_hochgezaehlt = True
        End If
        sPartC = lPartC.ToString
        ' Only the last digit is kept, so 9 + 1 = 10 becomes "0" and the carry goes on to the
        ' letter.
        sPartC = sPartC.Substring(sPartC.Length - 1, 1)
        If bPartA_hochgezaehlt = False Then
            Dim iFirstLetter As Integer = Char.ConvertToUtf32("A", 0)
            Dim iLastLetter As Integer = Char.ConvertToUtf32("Z", 0)
            Dim iCurrentLetter As Integer = Char.ConvertToUtf32(sPartB, 0)
            iCurrentLetter += 1
            ' The code after Z lies outside A to Z and wraps back to A with a carry. Any other
            ' upper-case letter above Z that AdresseIsREBKonform lets through does the same.
            If iCurrentLetter >= iFirstLetter And iCurrentLetter <= iLastLetter Then
                bPartA_hochgezaehlt = True
            Else
                iCurrentLetter = iFirstLetter
            End If
            sPartB = Char.ConvertFromUtf32(iCurrentLetter)
        End If
        If bPartA_hochgezaehlt = False Then
            lPartA += 1
            If lPartA > 9999 Then lPartA = 0
            sPartA = lPartA.ToString
            ' The number is padded back to four digits, e.g. 11 becomes "0011", so the address
            ' keeps its six characters.
            sPartA = sPartA.PadLeft(4, "0"c)
        End If
        Return sPartA & sPartB & sPartC
    End Function
    ''' <summary>
    ''' Returns False, with a message only in design or development runs, unless the kind is
    ''' non-empty and the id positive. The head is deleted first, and when no head row was removed
    ''' the method returns True at once, leaving any lines in place. Otherwise the line ids are
    ''' collected first, because the formula and usage deletions below need them or the lines
    ''' themselves. Each statement runs as its own engine call.
    ''' </summary>
    Public Shared Function DeleteMassen(parFullDatabaseName As String, parKennVon As String, parIdVon As Integer, parLvId As Integer, parProjektId As Integer) As Boolean
        'Diese Funkion löscht in einem Aufruf/Transaktion
        'TabmasHead und TabMassen und TabMasFormel und TabKonsUsed
        'Wichtig, wird verwendet in Reset-DB in DN1

        ' parKennVon und parIdVon müssen immer übergeben werden
        If parKennVon <> "" AndAlso parIdVon > 0 Then
        Else
            If IsDesignNET() Or bIstEntwicklungNET() Then
                MsgBox("BPMassen.dll -> clsMassen.DeleteMassen: sKennVon / lIdVon = LEER / 0" & vbCrLf &
                       "Parameter sKennVon bzw. lIdVon wurde nicht übergeben.", MsgBoxStyle.Critical, "bIstEntwicklung")
            End If
            Return False
        End If

        Dim sSQL As String = ""
        sSQL = "DELETE TabMasHead.* FROM TabMasHead"
        sSQL += " WHERE TabMasHead.KennVon = '" & SqlWert(parKennVon) & "' AND"
        sSQL += " TabMasHead.IdVon = " & parIdVon
        Dim lAffectedRows As Long = Allgemein.DB.BPDBEngine.SetUpNonSELECT(parFullDatabaseName, sSQL)
        If lAffectedRows = 0 Then Return True

        sSQL = "SELECT IdMas FROM TabMassen" &
               " WHERE KennVon = '" & SqlWert(parKennVon) & "'" &
               " AND IdVon = " & parIdVon.ToString
        Dim lAffectedMassen As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(parFullDatabaseName, sSQL)
        Dim iMax As Integer = 0
        ' The array grows by one slot per row through ReDim Preserve, so it ends with exactly one
        ' entry per line found.
        Dim lstMassenIDs() As Integer = {}
        For Each objHash As Hashtable In lAffectedMassen
            ReDim Preserve lstMassenIDs(iMax)
            lstMassenIDs(iMax) = CInt(objHash("IdMas".ToUpper))
            iMax += 1
        Next

        ' Formulas are found through TabMassen.IdFormel1, so this delete must run while the lines
        ' still exist.
        sSQL = "DELETE TabMasFormel.* FROM TabMasFormel" &
               " WHERE IdFormel IN" &
               " (SELECT TabMasFormel.IdFormel FROM TabMasFormel" &
               " INNER JOIN TabMassen ON TabMasFormel.IdFormel = " &
               " TabMassen.IdFormel1 WHERE TabMassen.KennVon = '" & SqlWert(parKennVon) & "' AND TabMassen.IdVon = " & parIdVon & ")"
        Allgemein.DB.BPDBEngine.SetUpNonSELECT(parFullDatabaseName, sSQL)

        sSQL = "DELETE TabMassen.* FROM TabMassen" &
               " WHERE TabMassen.KennVon = '" & SqlWert(parKennVon) & "' AND TabMassen.IdVon = " & parIdVon
        Allgemein.DB.BPDBEngine.SetUpNonSELECT(parFullDatabaseName, sSQL)

        If lstMassenIDs.Length > 0 Then
            Dim sDBNameProject As String = "PROJEKT"
            ' Usage rows live in the project database file PROJEKT.BP3DB, in the folder that
            ' WinPfad returns for "PROJEKT", not in the database of the lines.
            sDBNameProject = WinPfad(sDBNameProject, False) & "PROJEKT.BP3DB"

            For i As Integer = 0 To lstMassenIDs.Length - 1
                ' With an LV id above zero the usage rows are also limited to that LV; otherwise
                ' they are matched only by line id, kind and project.
                If parLvId > 0 Then
                    sSQL = "DELETE TabKonsUsed.* FROM TabKonsUsed" &
                           " WHERE TabKonsUsed.UsedInIdMas = " & lstMassenIDs(i) & " AND" &
                           " TabKonsUsed.LVId = " & parLvId & " AND" &
                           " TabKonsUsed.UsedInKenn = '" & SqlWert(parKennVon) & "' AND" &
                           " TabKonsUsed.ProjektId = " & parProjektId
                Else
                    sSQL = "DELETE TabKonsUsed.* FROM TabKonsUsed" &
                           " WHERE TabKonsUsed.UsedInIdMas = " & lstMassenIDs(i) & " AND" &
                           " TabKonsUsed.UsedInKenn = '" & SqlWert(parKennVon) & "' AND" &
                           " TabKonsUsed.ProjektId = " & parProjektId
                End If
                Allgemein.DB.BPDBEngine.SetUpNonSELECT(sDBNameProject, sSQL)
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns False unless both kinds are non-empty and both ids positive. parSumme is in and out:
    ''' when the target already has lines it is reset to their total and rounded to the target
    ''' head's Rundung; when the target is empty the caller's value is kept and only grows. Copied
    ''' lines are numbered after the target's highest MasZl. The source head is then written to the
    ''' target: an existing target head is updated, otherwise a clone is saved.
    ''' </summary>
    Public Shared Function CopyMassen(parQuelleFullDatabaseName As String,
                                      parZielFullDatabaseName As String,
                                      parQuelleKennVon As String, parZielKennVon As String,
                                      parQuelleIDVon As Integer, parZielIDVon As Integer,
                                      parQuelleProjektId As Integer, parZielProjektID As Integer,
                                      parQuelleLVId As Integer, parZielLVId As Integer,
                                      ByRef parSumme As Double) As Boolean
        Dim sWhereQuelle As String = ""
        Dim sOrderQuelle As String = ""
        Dim sWhereZiel As String = ""
        Dim sOrderZiel As String = ""
        Dim lZielMaxLfdNr As Integer = 0
        Dim sZielHeadRundungsStellen As String = ""
        Dim collMassen_1_Quelle As Collection = Nothing
        Dim iOffset As Integer = 0
        Dim sDBNameProject As String = ""
        Dim sQuellAdrListSepByPipe As String = ""
        Dim sZielAdrListSepByPipe As String = ""
        Dim sQuellRechenText As String = ""
        If parQuelleKennVon <> "" AndAlso parQuelleIDVon > 0 AndAlso parZielKennVon <> "" AndAlso parZielIDVon > 0 Then
            ' The HAVING filter picks the group of the target owner; with no target lines no row
            ' comes back and lZielMaxLfdNr stays 0, which turns off the summing, rounding and
            ' MasSumme steps below.
            Dim sSQL As String = "SELECT MAX(TabMassen.MasZl) AS MAXMASZL" &
            " FROM TabMassen" &
            " GROUP BY TabMassen.KennVon, TabMassen.IdVon" &
            " HAVING TabMassen.KennVon='" & SqlWert(parZielKennVon) & "' AND TabMassen.IdVon=" & parZielIDVon
            Dim lstHashTable As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(parZielFullDatabaseName, sSQL)
            If lstHashTable IsNot Nothing AndAlso lstHashTable.Count > 0 Then
                lZielMaxLfdNr = CInt(lstHashTable(0)("MAXMASZL".ToUpper))
            End If
            lstHashTable = Nothing

            ' Wenn im ZIEL schon mind. ein Satz in Massen, dann Summe holen, da nachkopierte Sätze Summe hochfahren sollen:
            If lZielMaxLfdNr > 0 Then
                ' Grouping also by KZ can give two rows, one for KZ null and one for KZ '', so the
                ' loop adds all returned rows. Each line counts as ZlSum times ZlFaktor.
                sSQL = "SELECT SUM([ZlSum]*[ZlFaktor]) AS SUMME" &
                    " FROM TabMassen" &
                    " GROUP BY TabMassen.IdVon, TabMassen.KennVon, TabMassen.KZ" &
                    " HAVING (((TabMassen.IdVon)=" & parZielIDVon & ") AND ((TabMassen.KennVon)='" & SqlWert(parZielKennVon) & "') AND ((TabMassen.KZ) Is Null Or (TabMassen.KZ)=''))"

                Dim lstHashTable_2 As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(parZielFullDatabaseName, sSQL)
                If lstHashTable_2 IsNot Nothing Then
                    parSumme = 0
                    For Each objHash In lstHashTable_2
                        parSumme += CDbl(objHash("SUMME".ToUpper))
                    Next
                End If
                lstHashTable_2 = Nothing

                ' Rundung in TabMasHead ZIEL holen:
                sSQL = "SELECT TabMasHead.Rundung As TabMasHeadRUNDUNG" &
                       " FROM TabMasHead" &
                       " WHERE TabMasHead.KennVon = '" & SqlWert(parZielKennVon) & "' AND TabMasHead.IdVon =" & parZielIDVon
                Dim lstHashTable_3 As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(parZielFullDatabaseName, sSQL)
                If lstHashTable_3 IsNot Nothing AndAlso lstHashTable_3.Count > 0 Then
                    sZielHeadRundungsStellen = lstHashTable_3(0)("TabMasHeadRUNDUNG".ToUpper).ToString
                End If
                lstHashTable_3 = Nothing
            End If

            sWhereQuelle = "TabMassen.KennVon = '" & SqlWert(parQuelleKennVon) & "' AND TabMassen.IdVon = " & parQuelleIDVon & " "
            sOrderQuelle = "MasZl"
            sWhereZiel = "TabMassen.KennVon = '" & SqlWert(parZielKennVon) & "' AND TabMassen.IdVon = " & parZielIDVon & " "
            sOrderZiel = "MasZl"

            ' Collection Massen holen + kopieren - Anfang
            collMassen_1_Quelle = Allgemein.DB.BPDBEngine.GetObjectResultColl(parQuelleFullDatabaseName, GetType(cBaseTabMassen), sWhereQuelle, sOrderQuelle, Nothing, Nothing)
            Dim collMassen_2_ZielExistent As Collection = Allgemein.DB.BPDBEngine.GetObjectResultColl(parZielFullDatabaseName, GetType(cBaseTabMassen), sWhereZiel, sOrderZiel, Nothing, Nothing)
            Dim collMassen_3_udendKopien As New Collection
            iOffset = 1 ' Kopierte Zeilen starten mit laufender Zeile 1, wenn im Ziel noch keine Zeilen vorhanden sind
            If collMassen_2_ZielExistent.Count > 0 Then
                iOffset = DirectCast(collMassen_2_ZielExistent(collMassen_2_ZielExistent.Count), cBaseTabMassen).MasZl + 1
            End If
            ' Runs before any address is drawn from the target database.
            MassenKonvertierung(parZielFullDatabaseName)
            ' Each copy takes a fresh number from the target's counter in TabMasInfo, one counter
            ' step per copied line. All are drawn before the first formula is rewritten, and index n
            ' of the source list pairs with index n of the target list, so a reference to a later
            ' line is remapped as well.
            Dim queZielAdr As New Queue(Of String)
            For Each objMASSEN_1Quelle As cBaseTabMassen In collMassen_1_Quelle
                Dim sZielAdr As String = GetNextAdrNr(parZielFullDatabaseName)
                queZielAdr.Enqueue(sZielAdr)
                ' Both lists end with "|", so Split gives a last empty item, which the loop in
                ' CopyRechenTextWithAdr leaves out.
                sQuellAdrListSepByPipe &= objMASSEN_1Quelle.MasAdr & "|"
                sZielAdrListSepByPipe &= sZielAdr & "|"
            Next
            For Each objMASSEN_1Quelle As cBaseTabMassen In collMassen_1_Quelle
                ' The clone keeps the source values; IdMas is cleared and the owner fields,
                ' address and MasZl are set to the target.
                Dim objMASSEN_3ZielKopie As cBaseTabMassen = objMASSEN_1Quelle.Clone

                objMASSEN_3ZielKopie.FullDatabaseName = parZielFullDatabaseName
                objMASSEN_3ZielKopie.IdMas = 0
                objMASSEN_3ZielKopie.IdVon = parZielIDVon
                objMASSEN_3ZielKopie.KennVon = parZielKennVon
                objMASSEN_3ZielKopie.AdrInfo = ""
                objMASSEN_3ZielKopie.MasAdr = queZielAdr.Dequeue()

                objMASSEN_3ZielKopie.MasZl = iOffset

                ' Übertrag in Summe, wenn kein Faktor (Nur wenn, dann kommt die Summe kleiner weg als Summe bei Select Sum(zlSum))
                If IsDBNull(objMASSEN_3ZielKopie.KZ) OrElse objMASSEN_3ZielKopie.KZ Is Nothing OrElse objMASSEN_3ZielKopie.KZ = "" Then
                    parSumme += objMASSEN_3ZielKopie.ZlSum
                End If
                sQuellRechenText = objMASSEN_1Quelle.RechenText
                ' Korrektur Referenzen im neuen Rechentext auf neue Referenzadressen:
                If sQuellRechenText.Contains("#") Then
                    ' Source references are checked against this one source owner id only.
                    Dim sIdVonListToUse As String = parQuelleIDVon.ToString ' per nur anrufen, wenn Idvonlist (bei ls nur einer!)
                    objMASSEN_3ZielKopie.RechenText = CopyRechenTextWithAdr(sQuellRechenText, sIdVonListToUse,
                                                                            sQuellAdrListSepByPipe, sZielAdrListSepByPipe,
                                                                            parQuelleFullDatabaseName, parZielFullDatabaseName,
                                                                            parQuelleLVId, parZielLVId)
                Else
                    objMASSEN_3ZielKopie.RechenText = sQuellRechenText
                End If
                objMASSEN_3ZielKopie.Aktualisierung = Date.Now

                ' A line with constants is saved at once so it has its IdMas for the TabKonsUsed
                ' row; all other lines wait for the single batch insert after the loop. MasZl
                ' still keeps their order.
                If objMASSEN_1Quelle.RechenText.Contains("@") Then

                    ' Speichern muss vor allem stehen, um richtige ID fuer Konstante zu haben
                    objMASSEN_3ZielKopie.Speichern() ' Änderungen speichern

                    ' collOfKonst(n) holen
                    Dim collOfKonst As Collection = Nothing
                    KonstantenInReText(objMASSEN_1Quelle.RechenText, collOfKonst)
                    If collOfKonst IsNot Nothing Then
                        Dim sDBNameProjekt As String = "PROJEKT"
                        sDBNameProjekt = WinPfad(sDBNameProjekt, False) & "PROJEKT.BP3DB"
                        For iCO1 As Integer = 1 To collOfKonst.Count
                            ' With an empty SQL the one quoted name passed here is copied, and
                            ' True leaves a constant that already exists in the target project
                            ' unchanged.
                            CopyKonstanten(parQuelleProjektId, parZielProjektID, "", True, "'" & SqlWert(collOfKonst(iCO1).ToString) & "'")
                            SetKonstanteInKonstUsed(sDBNameProjekt, collOfKonst(iCO1).ToString, objMASSEN_3ZielKopie.KennVon, objMASSEN_3ZielKopie.IdMas, parZielProjektID, parZielLVId)
                        Next
                    End If
                Else
                    collMassen_3_udendKopien.Add(objMASSEN_3ZielKopie)
                End If
                iOffset += 1
            Next
            Allgemein.DB.BPDBEngine.InsertSingleDBObjColl(collMassen_3_udendKopien, True)

            If sZielHeadRundungsStellen <> "" Then
                Dim iRunden As Integer = 0
                ' Rundung must parse as a whole number. Example: 2 turns 12.3456 into 12.35.
                ' Math.Round rounds a midpoint to the even digit, so 2.125 gives 2.12.
                If Integer.TryParse(sZielHeadRundungsStellen, iRunden) Then
                    parSumme = Math.Round(parSumme, iRunden)
                End If
            End If

            '  Massenkopf hinzufügen
            Dim sWhereQuelleHead As String = ""
            sWhereQuelleHead = "TabMasHead.KennVon = '" & SqlWert(parQuelleKennVon) & "' AND TabMasHead.IdVon = " & parQuelleIDVon
            Dim sWhereZielHead As String = ""
            sWhereZielHead = "TabMasHead.KennVon = '" & SqlWert(parZielKennVon) & "' AND TabMasHead.IdVon = " & parZielIDVon
            Dim collMassenHead_1_quelle As Collection = Allgemein.DB.BPDBEngine.GetObjectResultColl(parQuelleFullDatabaseName, GetType(cBaseTabMasHead), sWhereQuelleHead, "", Nothing, Nothing)
            Dim collMassenHead_2_ZielExistent As Collection = Allgemein.DB.BPDBEngine.GetObjectResultColl(parZielFullDatabaseName, GetType(cBaseTabMasHead), sWhereZielHead, "", Nothing, Nothing)
            If collMassenHead_1_quelle.Count > 0 Then
                ' Every source head writes to the first existing target head when there is one;
                ' without one, a clone with IdMasHead 0 is saved. MasSumme is set only when the
                ' target had lines before, so a cloned head into an empty target keeps the
                ' source's MasSumme.
                For Each objMassenHead_1_quelle As cBaseTabMasHead In collMassenHead_1_quelle
                    Dim objMassenHead_2_ToCopy As cBaseTabMasHead = Nothing
                    If collMassenHead_2_ZielExistent.Count > 0 Then
                        ' Head vorhanden im Ziel, vorhandenen nehmen
                        objMassenHead_2_ToCopy = DirectCast(collMassenHead_2_ZielExistent(1), cBaseTabMasHead)
                    Else
                        objMassenHead_2_ToCopy = objMassenHead_1_quelle.Clone()
                        objMassenHead_2_ToCopy.IdMasHead = 0
                    End If
                    objMassenHead_2_ToCopy.FullDatabaseName = parZielFullDatabaseName
                    objMassenHead_2_ToCopy.IdVon = parZielIDVon
                    objMassenHead_2_ToCopy.KennVon = parZielKennVon
                    If lZielMaxLfdNr > 0 Then
                        objMassenHead_2_ToCopy.MasSumme = parSumme
                    End If
                    objMassenHead_2_ToCopy.Speichern()
                Next

            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rewrites each "#A" reference in a calculation text. An address found among the source
    ''' owner's lines is mapped by its position in the source list to the target address at the same
    ''' position. An address found elsewhere in TabMassen is replaced by that line's ZlSum as a
    ''' number. Other addresses stay. Example: "#A0001A0 SCHLITZ_AUSSEN" with lists "0001A0|0001A1|"
    ''' and "57|58|" gives "#A57 SCHLITZ_AUSSEN". The original text is returned when nothing was
    ''' replaced or an exception occurs.
    ''' </summary>
    Private Shared Function CopyRechenTextWithAdr(parQuellReTxt As String, parQuellIdVonListSepByKomma As String,
                                                  parAdrQuellPos As String, parAdrZielPos As String,
                                                  parQuellDb As String, parZielDb As String,
                                                  parQuelleLVID_KOID_RBID As Integer, parZielLVID_KOID_RBID As Integer) As String
        Dim sResult As String = parQuellReTxt
        Dim bCopyOk As Boolean = False
        Try
            Dim iPos As Integer = InStr(parQuellReTxt, "#A")

            If iPos = 0 OrElse parQuellReTxt = "" Then Return sResult

            Dim sLocalte As String = parQuellReTxt
            ' iPos steht entlang "#A..." abzügl. dem #A, muss es entlang Adressnr. also "..." danach stehen
            iPos += 2
            While iPos > 0

                '#A0001A0 SCHLITZ_AUSSEN + #A0001A1 SCHLITZ_INNEN

                ' zwei Arrays (quell, ziel)
                For local_lngI As Integer = iPos To Len(sLocalte)

                    ' # getroffen, could be meine Adresse
                    If InStr("[ +*\/^-])(" & vbCr, Mid(sLocalte, local_lngI, 1)) > 0 Or local_lngI = Len(sLocalte) Then
                        ' When the address runs to the end of the text, the last character is part
                        ' of it and the length grows by one. Example: in "#A0001A0", iPos 3 and
                        ' end 8 give 8 - 3 + 1 = 6 characters, "0001A0"; in "#A0001A0 X" the blank
                        ' at 9 gives 9 - 3 = 6.
                        Dim bAddMinusOne As Boolean = ((local_lngI = Len(sLocalte)) And (InStr("[ +*\/^-])(" & vbCr, Mid(sLocalte, local_lngI, 1)) = 0))
                        Dim sPoss_Text_Adress As String = Mid$(sLocalte, iPos, local_lngI - iPos + Math.Abs(CInt(IIf(bAddMinusOne = True, -1, 0))))
                        Dim sAddr As String = ""
                        If Trim(sPoss_Text_Adress) <> "" Then
                            ' Prüfen, ob es unter der Adresse Werte gibt. Erst danach Wert ermitteln.
                            Dim sMassenAdrSQL As String = "SELECT IdVon FROM TabMassen WHERE IdVon IN (" & parQuellIdVonListSepByKomma & ") AND "
                            Dim sMassenAdr As String = sPoss_Text_Adress
                            sMassenAdrSQL &= "MasAdr = '" & SqlWert(sMassenAdr) & "' "
                            If Allgemein.DB.BPDBEngine.SetUpSELECT(parQuellDb, sMassenAdrSQL).Count > 0 Then
                                ' Adr. hat in der Massenliste Text-Referenzen
                                If parAdrQuellPos <> "" Then
                                    Dim Locl_Array_lngaAdrQuell() As String
                                    Dim Locl_Array_lngaAdrZiel() As String
                                    Locl_Array_lngaAdrQuell = Split(parAdrQuellPos, "|")
                                    Locl_Array_lngaAdrZiel = Split(parAdrZielPos, "|")
                                    ' Zum Füllen lngaAdrQuell & lngaAdrZiel
                                    For li As Integer = 0 To UBound(Locl_Array_lngaAdrQuell) - 1
                                        If sPoss_Text_Adress = Locl_Array_lngaAdrQuell(li) Then
                                            sAddr = "#A" & Locl_Array_lngaAdrZiel(li)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Else
                                ' Nur, wenn Adr. nicht Unter PosNr. einer Sparte vorkommt, aber in selem Bauprojekt eine Bezug zn Massen (Sparte) hat.
                                Dim dblWert As Double = 0
                                If AdresseVorhanden(sPoss_Text_Adress, dblWert, parQuellDb) Then
                                    sAddr = LTrim(Format(dblWert))
                                End If
                            End If

                        End If

                        If sAddr <> "" Then
                            ' The text before "#A" is kept, and "#A" with the address is replaced
                            ' by sAddr. A mapped address carries its own "#A"; a value replaces
                            ' the reference outright. iPos then points just after the inserted
                            ' text, so it is not scanned again.
                            sLocalte = Left(sLocalte, iPos - 3) & sAddr & Mid(sLocalte, iPos + Len(sPoss_Text_Adress))
                            iPos = iPos - 2 + Len(sAddr)
                            bCopyOk = True
                            Exit For
                        Else
                            ' An address that matched nothing is skipped by one character, and the
                            ' search resumes after it.
                            iPos += 1
                            Exit For
                        End If
                    End If
                Next
                ' The search starts at iPos, 1-based; when nothing is found, iPos becomes 0 and
                ' the loop ends.
                iPos = InStr(iPos, sLocalte, "#A")
                If iPos > 0 Then
                    iPos += 2
                End If
            End While
            If bCopyOk Then
                sResult = sLocalte
            End If
        Catch ex As Exception
            If bIstEntwicklungNET() Then
                MsgBox("BPMassen.dll -> clsMassen -> CopyRechenTextWithAdr: " & ex.Message, MsgBoxStyle.SystemModal Or MsgBoxStyle.ApplicationModal Or MsgBoxStyle.DefaultButton1, "bIstEntwicklung")
            End If
        End Try

        Return sResult
    End Function

    ''' <summary>
    ''' Copies project constants from one project to another in PROJEKT.BP3DB and returns how many
    ''' were inserted. It returns 0 when the projects are equal or either id is 0. With a SQL given,
    ''' parKonsts is rebuilt from its Konstante column as a quoted, comma-separated list; otherwise
    ''' the caller's quoted list is used. Existing target constants are updated only when
    ''' parTakeOnlyIfnotVorh is False. On an exception the count of inserts done so far is returned.
    ''' </summary>
    Public Shared Function CopyKonstanten(parQuellProID As Integer, parZielProId As Integer, locSQL2getKonstante As String, parTakeOnlyIfnotVorh As Boolean, ByRef parKonsts As String) As Integer
        Dim iResult As Integer
        Try
            If parQuellProID = parZielProId Or parQuellProID = 0 Or parZielProId = 0 Then Return 0

            Dim sDBNameProject As String = "PROJEKT"
            sDBNameProject = WinPfad(sDBNameProject, False) & "PROJEKT.BP3DB"
            If locSQL2getKonstante <> "" Then
                parKonsts = ""
                Dim lstAllFields As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(sDBNameProject, locSQL2getKonstante)
                If lstAllFields.Count <> 0 Then
                    For Each objHash As Hashtable In lstAllFields
                        Dim sServe As String = "'" & SqlWert(objHash("Konstante".ToUpper).ToString) & "'"
                        ' Each name is checked in its quoted form, so a name that appears in
                        ' several rows is listed once.
                        If parKonsts.Contains(sServe) = False Then
                            parKonsts &= sServe & ","
                        End If
                    Next
                End If
                If parKonsts.EndsWith(",") Then parKonsts = parKonsts.Substring(0, parKonsts.Length - 1)
            End If
            If parKonsts = "" Then Return 0

            Dim sSQLQuelle As String = "SELECT * FROM TabKons WHERE ProjektId = " & parQuellProID & " AND Konstante IN (" & parKonsts & ")"
            Dim lstAllFields_Q As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(sDBNameProject, sSQLQuelle)
            If lstAllFields_Q.Count <> 0 Then
                For Each objHash As Hashtable In lstAllFields_Q
                    Dim sSQL As String = "SELECT * FROM TabKons WHERE ProjektId = " & parZielProId & " AND Konstante = '" & SqlWert(objHash("Konstante".ToUpper).ToString) & "'"
                    Dim lstAllFields_Z As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(sDBNameProject, sSQL)

                    Dim strKonstante As String = objHash("Konstante".ToUpper).ToString
                    Dim LProjektId As Integer = parZielProId
                    Dim dblKonstWertA As Double = CDbl(objHash("KonstWert".ToUpper))
                    ' The value is written with the invariant culture, so 2,5 held as a double
                    ' becomes "2.5" in the SQL whatever the machine's locale.
                    Dim sKonstWert As String = dblKonstWertA.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    Dim strDimension As String = objHash("Dimension".ToUpper).ToString

                    If lstAllFields_Z.Count = 0 Then
                        iResult += 1

                        ' Insert
                        Dim strSQL As String = ""
                        strSQL &= "INSERT INTO TabKons "
                        strSQL &= "(Konstante, ProjektId, KonstWert, Dimension) VALUES "
                        strSQL &= "('" & SqlWert(strKonstante) & "', " & LProjektId.ToString & ", " & sKonstWert & ", '" & SqlWert(strDimension) & "') "
                        Allgemein.DB.BPDBEngine.SetUpNonSELECT(sDBNameProject, strSQL)
                    Else
                        ' Update
                        If parTakeOnlyIfnotVorh = False Then
                            Dim strSQL As String = ""
                            strSQL &= "UPDATE TabKons SET "
                            strSQL &= "KonstWert = " & sKonstWert & ", "
                            strSQL &= "Dimension = '" & SqlWert(strDimension) & "' "
                            strSQL &= "WHERE ProjektId = " & LProjektId.ToString & " AND Konstante = '" & SqlWert(strKonstante) & "'"
                            Allgemein.DB.BPDBEngine.SetUpNonSELECT(sDBNameProject, strSQL)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            If bIstEntwicklungNET() Then
                MsgBox("BPMassen.dll -> clsMassen -> CopyKonstanten: " & ex.Message, MsgBoxStyle.SystemModal Or MsgBoxStyle.ApplicationModal Or MsgBoxStyle.DefaultButton1, "bIstEntwicklung")
            End If
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Looks up the address in the whole TabMassen table, across all owners, and returns the first
    ''' row's ZlSum; parWert is left unchanged when no row matches.
    ''' </summary>
    Private Shared Function AdresseVorhanden(ByVal parAdrNr As String,
                                             ByRef parWert As Double, parQuellDB As String) As Boolean

        Dim bResult As Boolean = False

        Dim sSQL As String = ""
        sSQL = "SELECT ZlSum AS WERT FROM TabMassen WHERE MasAdr = '" & SqlWert(parAdrNr) & "'"
        Dim lstHashTable As List(Of Hashtable) = Nothing
        lstHashTable = Allgemein.DB.BPDBEngine.SetUpSELECT(parQuellDB, sSQL)
        If lstHashTable.Count > 0 Then
            parWert = CDbl(lstHashTable(0)("WERT".ToUpper))
            bResult = True
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Inserts one usage row unless the same constant, kind, line id, project and LV are already
    ''' recorded, so repeated calls add no duplicates. Returns False only for a line id of 0 or
    ''' less; errors are caught and still give True.
    ''' </summary>
    Private Shared Function SetKonstanteInKonstUsed(ByVal parFullDatabaseNamePrj As String,
                                ByVal parKonstante As String, parKennVon As String,
                                ByVal parMasId As Integer, ByVal parProjektId As Integer, parLvId As Integer) As Boolean

        Dim sSQL As String = ""
        Try
            If parMasId <= 0 Then Return False

            sSQL = "SELECT  TabKonsUsed.* FROM TabKonsUsed WHERE Konstante = '" & SqlWert(parKonstante) & "' AND UsedInKenn = '" & SqlWert(parKennVon) & "' AND UsedInIdMas = " & parMasId & " AND ProjektId = " & parProjektId & " AND LVId = " & parLvId
            Dim lstAllFields As List(Of Hashtable) = Allgemein.DB.BPDBEngine.SetUpSELECT(parFullDatabaseNamePrj, sSQL)
            If lstAllFields.Count <= 0 Then
                ' Insert
                Dim strSQL As String = ""
                strSQL &= "INSERT INTO TabKonsUsed "
                strSQL &= "(Konstante, ProjektId, LVId, UsedInIdMas, UsedInKenn) VALUES "
                strSQL &= "('" & SqlWert(parKonstante) & "', " & parProjektId & ", " & parLvId & ", " & parMasId & ", '" & SqlWert(parKennVon) & "') "
                Allgemein.DB.BPDBEngine.SetUpNonSELECT(parFullDatabaseNamePrj, strSQL)
            End If
        Catch ex As Exception
            If bIstEntwicklungNET() Then
                MsgBox("BPMassen.dll -> clsMassen -> SetKonstanteInKonstUsed: " & ex.Message, MsgBoxStyle.SystemModal Or MsgBoxStyle.ApplicationModal Or MsgBoxStyle.DefaultButton1, "bIstEntwicklung")
            End If
        End Try
        Return True
    End Function

    Private Shared Function KonstantenInReText(ByVal parReText As String, ByRef parCollOfKonst As Collection) As Boolean
        ' parReText ist hauptsächlich Rechentext ... kann aber auch statischer Text von KS sein
        ' Erkennung
        ' Zeichen vor Konstante:
        ' Blank, (, [, -, +, =, Komma, *, /
        ' Konstante ist bis auf KOSTENCODE_F... alles numerisch
        Dim collOfKonst As Collection = Nothing
        Dim lTextLen As Integer = 0
        Dim bAtReached As Boolean = False
        Dim ichar As Integer = 0
        Dim bNextStartablagend As Boolean = False
        Dim sChar As String = ""
        Dim bInQuote As Boolean = False
        Dim bAdresseReached As Boolean = False
        Dim sKonst As String = ""

        Try
            If Not parReText.Contains("@") Then
                parCollOfKonst = Nothing
                Exit Try
            End If

            collOfKonst = New Collection
            lTextLen = parReText.Length
            For ichar = 0 To lTextLen - 1
                sChar = parReText.Substring(ichar, 1)
                ' entlang komplette konstante auf " prüfen und wenn quote getroffen für die konstante verdecken (mit " " ersetzen
                If sChar = Chr(34) Then
                    bInQuote = Not bInQuote
                    sChar = " " ' Zu ander Leerzeichen, sonst Addition
                End If
                If bInQuote = True Then GoTo NichtRein

                Select Case Asc(sChar)
                    ' A comma outside a name is turned into a period; inside a name it is kept and
                    ' does not end the name.
                    Case 44
                        If bAtReached = False Then
                            sChar = "."
                        End If
                        bAdresseReached = False
                    Case Is < 32
                        sChar = " "
                    ' "@" starts a new name and is itself not stored.
                    Case 64
                        bAdresseReached = False
                        bAtReached = True
                        sKonst = ""
                        sChar = ""
                    ' "#" starts an address and ends name collecting; a name running right up to
                    ' "#" is not stored.
                    Case 35
                        bAdresseReached = True
                        bAtReached = False
                        sChar = ""
                    Case 41, 42, 43, 45, 47, 32
                        bAdresseReached = False
                        If bAtReached = True Then
                            bAtReached = False
                            bNextStartablagend = True
                        End If
                End Select
                ' At the last character of the text a running name gets that character and is
                ' stored below.
                If (bAtReached = True) And (ichar = lTextLen - 1) Then
                    bAtReached = False
                    bNextStartablagend = True
                    sKonst &= sChar
                End If
                If ((bAdresseReached = True) And (ichar = lTextLen - 1)) _
                Or ((bAtReached = True) And (ichar = lTextLen - 1)) Then
                    sChar = ""
                End If
                If bAtReached = False Then
                    If bNextStartablagend = True Then
                        collOfKonst.Add(sKonst)
                        bNextStartablagend = False
                    End If
                Else
                    sKonst &= sChar
                End If
NichtRein:
            Next
            parCollOfKonst = collOfKonst
        Catch ex As Exception
            If bIstEntwicklungNET() Then
                MsgBox("BPMassen.dll -> clsMassen -> KonstantenInReText: " & ex.Message, MsgBoxStyle.SystemModal Or MsgBoxStyle.ApplicationModal Or MsgBoxStyle.DefaultButton1, "bIstEntwicklung")
            End If
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Doubles single quotes for SQL string literals, e.g. "O'Neil" becomes "O''Neil"; Nothing
    ''' gives "".
    ''' </summary>
    Private Shared Function SqlWert(ByVal parText As String) As String
        ' Hochkommas für SQL-Zeichenketten verdoppeln
        If parText Is Nothing Then Return ""
        Return parText.Replace("'", "''")
    End Function

End Class
