''' <summary>
''' Looks up price index values by year and quarter in the BKB_IDX database under the SYSTEM path,
''' converts between dates, quarter numbers and "Q/YY" labels, and rescales prices from one index
''' date to another. LeseIndex is the only reader of the per-quarter index table; the other
''' functions turn a date or label into a year and quarter before calling it. It keeps the last five
''' results in static arrays, and IndexPreisFromDatum also keeps its last old date and index in
''' statics, so this state lasts across calls. sIndexLabel builds the "Index: value  Q/YY" label and
''' GetIndexFromLabel parses it, and both fill the Index_ properties of a late-bound index object.
''' getIndexPreisBezugsdatum and PreisWahl create COM dialogs by ProgID, drive them through these
''' helpers and release them in Finally.
''' </summary>
Public Module modPrIndexNET

    ''' <summary>
    ''' Returns "Q/YYYY", or "Q/YY" when bYear2stellig is set, for example 15 May 2023 gives
    ''' "2/2023" or "2/23"; anything that is not a date, or is a zero Date, gives an empty string.
    ''' </summary>
    Function DateToQuartYear(ByVal vDate As Object, Optional ByVal bYear2stellig As Boolean = False) As String
        Dim sJahr As String = ""
        Dim sRet As String = ""

        If IsDate(vDate) Then
            ' A Date with zero ticks is the "no date" marker used elsewhere here (New Date(0)), so
            ' it yields no label.
            If vDate.Ticks <> 0 Then
                sJahr = Trim(Str(Year(vDate)))
                If bYear2stellig Then
                    sJahr = ModBpIniNET.Right(sJahr, 2)
                Else
                    sJahr = Century(sJahr)
                End If
                sRet = DateToQuarter(vDate) & "/" & sJahr
            End If
        End If
        DateToQuartYear = sRet
    End Function

    ''' <summary>
    ''' Scales dPreis by newIndex / oldIndex and rounds it to nPreisRund decimals through a Format
    ''' mask, e.g. price 100, old index 80, new index 100 gives 125.00. IndexOrDatumNeu is either a
    ''' date whose index is looked up or an index value used as it is.
    ''' </summary>
    Public Function IndexPreisFromDatum(ByVal sAltDatum As String, ByVal dPreis As Double, ByVal IndexOrDatumNeu As Object, Optional ByVal nPreisRund As Integer = 2) As Decimal
        ' These statics hold the last old date and its index, so consecutive calls with the same
        ' sAltDatum skip LeseIndex; all callers share them.
        Static sLetzterIndexDatum As String
        Static dLetzterIndexPreis As Double
        Dim nMonat As Integer = 0
        Dim dAlterIndex As Double = 0
        Dim dNeuerIndex As Double = 0
        Dim sFormat As String = ""

        Dim sSql As String
        Dim Tbs As List(Of Hashtable)
        Dim Htb As Hashtable
        ' Only the first Stammtexte row is read; a missing row leaves indexDatum at its default
        ' value.
        sSql = "SELECT IndexDatum from Stammtexte"
        Tbs = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(ModBpIniNET.WinPfad("SYSTEM") & "BKB_IDX.BP3DB", sSql)
        Dim indexDatum As Date
        For Each Htb In Tbs
            ' A row without an IndexDatum sets no limit.
            indexDatum = If(IsDBNull(Htb("IndexDatum".ToUpper)), Date.MaxValue, Htb("IndexDatum".ToUpper))
            Exit For
        Next
        ' An old date later than the stored IndexDatum returns the price unscaled; sFormat is
        ' still empty at this point, so Format$ uses its general format rather than nPreisRund
        ' decimals.
        If IsDate(sAltDatum) AndAlso indexDatum < sAltDatum Then
            IndexPreisFromDatum = CType(Format$(CDbl(dPreis), sFormat), Decimal)
            Exit Function
        End If

        sFormat = sGetFormatString(nPreisRund)
        ' A non-date old date returns 0, not the original price.
        If Not IsDate(sAltDatum) Then
            IndexPreisFromDatum = 0
            Exit Function
        End If
        If IsDate(IndexOrDatumNeu) Then
            ' The new date is rebuilt as "d.M.yyyy" text for LeseIndex, which takes year and
            ' quarter from it because nMonat is 0.
            dNeuerIndex = LeseIndex(nMonat, CDate(IndexOrDatumNeu).Day.ToString + "." + CDate(IndexOrDatumNeu).Month.ToString + "." + CDate(IndexOrDatumNeu).Year.ToString, "")
        Else
            dNeuerIndex = IndexOrDatumNeu
        End If

        If sLetzterIndexDatum = sAltDatum Then
            dAlterIndex = dLetzterIndexPreis
        Else
            dAlterIndex = LeseIndex(nMonat, sAltDatum, "")
        End If
        ' If either index could not be found (0), the price is only rounded, which also avoids
        ' dividing by zero.
        If dAlterIndex <> 0 And dNeuerIndex <> 0 Then
            IndexPreisFromDatum = CType(Format$(CDbl(dPreis) / dAlterIndex * dNeuerIndex, sFormat), Decimal)
        Else
            IndexPreisFromDatum = CType(Format$(CDbl(dPreis), sFormat), Decimal)
        End If
        ' The cache is updated even when dAlterIndex is 0, so the next call with the same old date
        ' reuses that 0 without querying again.
        sLetzterIndexDatum = sAltDatum
        dLetzterIndexPreis = dAlterIndex

    End Function

    ''' <summary>
    ''' Builds a grouping mask with exactly nStellen zeros after the point, e.g. 2 gives "...##0.00"
    ''' so 1234.5 formats as "1,234.50"; zero or negative gives a mask without decimals.
    ''' </summary>
    Private Function sGetFormatString(ByVal nStellen As Integer) As String
        Dim sFormat As String = ""
        Dim i As Integer
        If nStellen > 0 Then
            sFormat = sFormat & "###,###,###,###,###,###,##0."
            For i = 1 To nStellen
                sFormat = sFormat & "0"
            Next i
        Else
            sFormat = "##,###,###,###,###,###,###"
        End If
        sGetFormatString = sFormat
    End Function

    ''' <summary>
    ''' Accepts three forms: a bare "Q/YY" label, a date, or a full sIndexLabel text with two spaces
    ''' before "Q/YY". Sets daRetDate to the first day of the quarter and returns the index; if
    ''' quarter or year cannot be found, it returns 0 and daRetDate becomes New Date(0).
    ''' </summary>
    Function GetIndexFromLabel(ByVal sLabel As String, ByRef daRetDate As Date, Optional ByRef Idx As Object = Nothing) As Double
        Dim Datum As String = ""
        Dim nPosition As Integer = 0
        Dim dIdxWert As Double = 0
        Dim sQuartal As String = ""
        Dim sJahr As String = ""
        Dim dRetIndex As Double = 0
        Dim n As Integer
        If sLabel Is Nothing Then
            GetIndexFromLabel = dRetIndex
            Exit Function
        End If
        If Trim(sLabel) = "" Then
            GetIndexFromLabel = dRetIndex
            Exit Function
        End If
        ' Order matters: a full label contains both a slash and a double space, so the
        ' double-space test sends it to the last branch instead of treating it as a bare quarter
        ' label.
        If InStr(sLabel, "  ") = 0 And InStr(sLabel, "/") > 0 Then
            n = 0
            sQuartal = UParseString(n, sLabel, "/")
            sJahr = ParseStringRueck(0, sLabel, "/", False)
            ' Month 0 is passed, so LeseIndex derives the month from the quarter.
            dIdxWert = LeseIndex(0, sJahr, sQuartal)
        ElseIf IsDate(sLabel) Then
            sJahr = Str(Year(sLabel))
            Dim startMonth = Month(sLabel)
            ' The month goes to LeseIndex as well, so it takes precedence over sQuartal there.
            sQuartal = DateToQuarter(startMonth)
            dIdxWert = LeseIndex(startMonth, sJahr, sQuartal)
        Else
            ' For a full label the index value is parsed from the text before the double space
            ' with Val, not read from the database; the part after it is split into quarter and
            ' year.
            Datum = ParseStringRueck(nPosition, sLabel, "  ", False)
            dIdxWert = Val(ParseStringRueck(nPosition, sLabel, " ", False))
            n = 0
            sQuartal = UParseString(n, Datum, "/")
            sJahr = ParseStringRueck(0, Datum, "/", False)
        End If
        If sQuartal = "" Or sJahr = "" Then
            daRetDate = New Date(0)
        Else
            ' QuarterToDate returns text, which is converted implicitly into the Date.
            daRetDate = QuarterToDate(sQuartal, sJahr)
            dRetIndex = dIdxWert
        End If

        ' Idx is late-bound and must expose Index_dWert, Index_sJahr and Index_sQuartal; the value
        ' is written even when dRetIndex stays 0, and the year is stored with four digits through
        ' Century.
        If Idx Is Nothing = False Then
            Idx.Index_dWert = dIdxWert
            Idx.Index_sJahr = Century(sJahr)
            Idx.Index_sQuartal = sQuartal
        End If

        GetIndexFromLabel = dRetIndex

    End Function

    ''' <summary>
    ''' Takes year and quarter from vDate when it is non-zero, and otherwise from Idx, in which case
    ''' vDate is set ByRef to the quarter's first day. nQuartDateLongKz selects the output: 1 gives
    ''' "Q/YYYY", 2 the date text, and 3 gives "Index: 123.45  Q/YY". It returns an empty string
    ''' when neither source is present.
    ''' </summary>
    Function sIndexLabel(ByRef vDate As Date, Optional ByRef Idx As Object = Nothing, Optional ByRef dRetIndexWert As Double = 0, Optional nQuartDateLongKz As Integer = 3) As String
        Dim nMonat As Integer = 0
        Dim sJahr As String = ""
        Dim sQuartal As String = ""
        Dim sLabel As String = ""
        Dim dIndexWert As Double = 0

        If IsDate(vDate) And vDate.Ticks <> 0 Then
            sJahr = Str(Year(vDate))
            nMonat = Month(vDate)
            sQuartal = DateToQuarter((nMonat))
            dIndexWert = LeseIndex(nMonat, sJahr, sQuartal)
            If Idx Is Nothing = False Then
                Idx.Index_sQuartal = sQuartal
                Idx.Index_sJahr = sJahr
                Idx.Index_dWert = dIndexWert
            End If
        Else
            If Idx Is Nothing = False Then
                sQuartal = Idx.Index_sQuartal
                nMonat = QuarterToMonth(sQuartal)
                sJahr = Idx.Index_sJahr
                ' The index is read only when Idx has none yet and both year and quarter are
                ' filled.
                If Idx.Index_dWert = 0 And Idx.Index_sJahr <> "" And Idx.Index_sQuartal <> "" Then
                    Idx.Index_dWert = LeseIndex(nMonat, Idx.Index_sJahr, sQuartal)
                End If
                dIndexWert = Idx.Index_dWert
                ' The year string is converted implicitly; GetIndexFromLabel stores four-digit
                ' years, which this constructor needs to get the right century.
                vDate = New Date(Idx.Index_sJahr, nMonat, 1)
            Else
                dRetIndexWert = 0
                sIndexLabel = ""
                Exit Function
            End If
        End If
        ' A non-zero Double counts as True. With a zero index the long "Index: 0.00  Q/YY" form is
        ' always returned, whatever nQuartDateLongKz asks for; values other than 1 to 3 give an
        ' empty label.
        If dIndexWert Then
            Select Case nQuartDateLongKz
                Case 1
                    sLabel = DateToQuartYear(vDate)
                Case 2
                    sLabel = vDate
                Case 3
                    sLabel = Trt("Index: ") & Format(dIndexWert, "#,##0.00") & "  " & sQuartal & "/" & ModBpIniNET.Right(sJahr, 2)
            End Select
            sIndexLabel = sLabel

        Else
            sLabel = Trt("Index: ") & Format(dIndexWert, "#,##0.00") & "  " & sQuartal & "/" & ModBpIniNET.Right(sJahr, 2)
            sIndexLabel = sLabel
        End If
        dRetIndexWert = dIndexWert

    End Function

    ''' <summary>
    ''' Resolves year and quarter, then reads column "Q&lt;quarter&gt;" from the BKB_IDX row for
    ''' that year. A date string gives the year, and nmonat or else the date's month gives the
    ''' quarter. A plain year takes the quarter from sQuartal, or from nmonat when that is positive.
    ''' It returns 0 when year or quarter stay empty or no row is found.
    ''' </summary>
    Function LeseIndex(ByVal nmonat As Integer, ByVal sDatumOrYear As String, Optional ByVal sQuartal As String = "") As Double
        Dim sMonat As String = ""
        Dim sJahr As String = ""
        Dim sSpalte As String = ""
        Dim dIndex As Double = 0
        Dim nUseLast As Integer = 0
        ' Slots 1 to 5 cache the five most recent year/quarter results; slot 0 is unused.
        Static sJahren(5) As String
        Static sQuartalen(5) As String
        Static dIndizen(5) As Double
        Static sPfad As String = ""
        Dim sSQL As String = ""

        Dim bFound As Boolean = False
        Dim dLDIndex As Double = 0
        If Trim(sDatumOrYear) = "" Then
            LeseIndex = dIndex
            Exit Function
        End If
        ' sPfad is set before the file test, so the test and its message run only on the first
        ' call.
        If sPfad = "" Then
            sPfad = ModBpIniNET.WinPfad("SYSTEM")
            If FunktionenNET.UexistNet(sPfad & "BKB_IDX.BP3DB", False, False) = False Then
                Call MsgBox(Trt("BKB-Pfad oder BKB_IDX.bp3DB nicht vorhanden"))
                LeseIndex = dIndex
                Exit Function
            End If
        End If

        'Quartal
        If IsDate(sDatumOrYear) Then
            sMonat = Trim(Str(Month(sDatumOrYear)))
            Dim sTag As String = Trim(Str(CDate(sDatumOrYear).Day))
            sJahr = Trim(Str(Year(sDatumOrYear)))
            sJahr = Century(sJahr)
            If nmonat = 0 Then
                nmonat = Val(sMonat)
            End If
            sQuartal = DateToQuarter(Str(nmonat))
        Else
            'DatumorYear = Year
            sJahr = Trim(sDatumOrYear)
            sJahr = Century(sJahr)
            If nmonat = 0 And sQuartal <> "" Then
                sQuartal = Trim(sQuartal)
                ' The month is recovered from the quarter's first day, e.g. quarter "3" in 2023
                ' gives 1 July 2023, so nmonat becomes 7.
                nmonat = Month(QuarterToDate(sQuartal, sJahr))
            ElseIf nmonat > 0 Then
                sQuartal = DateToQuarter(Str(nmonat))
            End If
        End If
        If sJahr = "" Or sQuartal = "" Then
            LeseIndex = dIndex
            Exit Function
        End If
        ' The cache is checked before any database access; keys are the four-digit year and the
        ' quarter.
        For n = 1 To 5
            If sJahren(n) = sJahr And sQuartalen(n) = sQuartal Then
                dIndex = dIndizen(n)
                LeseIndex = dIndex
                Exit Function
            End If
        Next n
        bFound = False
        ' Row keys are read in upper case, so the column name is upper-cased before lookup, e.g.
        ' "Q3".
        sSpalte = "Q" & Trim(sQuartal)
        'Database-Applikation
        sSQL = "Select * from BKB_IDX where JAHR = '" & sJahr & "'"

        Dim Tbs As List(Of Hashtable)
        Dim Htb As Hashtable
        Tbs = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(ModBpIniNET.WinPfad("SYSTEM") & "BKB_IDX.BP3DB", sSQL)
        For Each Htb In Tbs
            ' A NULL column leaves dIndex at 0, but the row still counts as found, so that 0 is
            ' cached.
            If IsDBNull(Htb(sSpalte.ToUpper)) = False Then
                dIndex = Htb(sSpalte.ToUpper)
            End If
            bFound = True
            Exit For
        Next
        If bFound = False Then
            ' Without a row for the year, the same quarter column of the previous year is used,
            ' e.g. 2024 falls back to the 2023 row.
            sSQL = "Select * from BKB_IDX where JAHR = '" & Val(sJahr) - 1 & "'"
            Tbs = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(ModBpIniNET.WinPfad("SYSTEM") & "BKB_IDX.BP3DB", sSQL)
            For Each Htb In Tbs
                If IsDBNull(Htb(sSpalte.ToUpper)) = False Then
                    dIndex = Htb(sSpalte.ToUpper)
                End If
                bFound = True
                Exit For
            Next
        End If

        ' Only found values are cached; when nothing is found, no return value is assigned and the
        ' function gives 0.
        If bFound Then
            LeseIndex = dIndex
            ' Once slot 5 is full, entries 2 to 5 shift down one place, dropping slot 1 (the
            ' oldest), and the new entry goes into slot 5; until then it fills the first empty
            ' slot.
            If sJahren(5) <> "" Then
                nUseLast = -1
            End If
            For n = 1 To 5
                If nUseLast = -1 And n > 1 Then
                    sJahren(n - 1) = sJahren(n)
                    sQuartalen(n - 1) = sQuartalen(n)
                    dIndizen(n - 1) = dIndizen(n)
                End If
                If sJahren(n) = "" Or (nUseLast = -1 And n = 5) Then
                    sJahren(n) = sJahr
                    sQuartalen(n) = sQuartal
                    dIndizen(n) = dIndex
                    Exit For
                End If
            Next n
        End If

    End Function

    ''' <summary>
    ''' Returns the stored IndexDatum and passes back the stored current index and its quarter label
    ''' through the ByRef parameters. These are reset first so they stay 0, "" and New Date(0) when
    ''' nothing is read. Values from later rows overwrite earlier ones; the loop stops at the first
    ''' row without an IndexDatum, after taking that row's index and label.
    ''' </summary>
    Function LeseIndexGespeichert_Date(ByRef dIndexWert As Double, ByRef sQuartalJahr As String) As Date
        Dim daIndexDatum As Date = New Date(0)
        Dim sSQL As String
        dIndexWert = 0
        sQuartalJahr = ""

        ' Outside design mode, errors are skipped, so a failed read returns the reset defaults.
        If Not IsDesignNET() Then On Error Resume Next

        sSQL = "SELECT * from Stammtexte"
        Dim Tbs As List(Of Hashtable)
        Dim Htb As Hashtable
        Tbs = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(ModBpIniNET.WinPfad("SYSTEM") & "BKB_IDX.BP3DB", sSQL)
        For Each Htb In Tbs
            If IsDBNull(Htb("AktuellerIndex".ToUpper)) = False Then
                dIndexWert = Htb("AktuellerIndex".ToUpper)
            End If
            If IsDBNull(Htb("QuartalJahr".ToUpper)) = False Then
                sQuartalJahr = Htb("QuartalJahr".ToUpper).ToString
            End If
            If IsDBNull(Htb("IndexDatum".ToUpper)) = False Then
                daIndexDatum = Htb("IndexDatum".ToUpper)
            Else
                Exit For
            End If
        Next
        LeseIndexGespeichert_Date = daIndexDatum
    End Function

    ''' <summary>
    ''' Maps quarters 1 to 4 to their first month (1, 4, 7, 10); other values give 0. String input
    ''' returns two-digit text ("2" gives "04"), and numeric input returns a number.
    ''' </summary>
    Function QuarterToMonth(ByVal Quarter As Object) As Object
        Dim nMonth As Integer
        Dim nRet As Integer

        If VarType(Quarter) = VariantType.String Then
            nMonth = Val(Quarter)
        Else
            nMonth = Quarter
        End If

        Select Case nMonth
            Case 1
                nRet = 1
            Case 2
                nRet = 4
            Case 3
                nRet = 7
            Case 4
                nRet = 10
        End Select

        If VarType(Quarter) = VariantType.String Then
            QuarterToMonth = ModBpIniNET.Right("00" & nRet, 2)
        Else
            QuarterToMonth = nRet
        End If
    End Function

    ''' <summary>
    ''' Returns a four-digit year. Strings longer than six characters are treated as dates: ten
    ''' characters take the last four digits, others the last two. Values below 40 become 20xx and
    ''' values below 1000 become 19xx, e.g. "23" gives 2023, "85" gives 1985 and "01.04.2023" gives
    ''' 2023.
    ''' </summary>
    Function Century(ByVal jahr As Object) As Object
        Dim nYear As Integer

        If VarType(jahr) = VariantType.String Then
            If Len(jahr) > 6 Then
                If Len(jahr) = 10 Then
                    ' TT.MM.JJJJ
                    nYear = Val(ModBpIniNET.Right(jahr, 4))
                Else
                    nYear = Val(ModBpIniNET.Right(jahr, 2))
                End If
            Else
                nYear = Val(jahr)
            End If
        Else
            nYear = jahr
        End If

        If nYear < 40 Then
            nYear = 2000 + nYear
        ElseIf nYear < 1000 Then
            nYear = 1900 + nYear
        End If

        Century = nYear

    End Function

    ''' <summary>
    ''' Takes either "Q/YY" in one argument or quarter and year separately and returns the first day
    ''' of that quarter as culture-formatted text, e.g. "3/23" gives 1 July 2023.
    ''' </summary>
    Function QuarterToDate(ByVal QuartOrQuartYear As Object, Optional ByVal jahr As Object = "") As String
        Dim nMonth As String = ""
        Dim sTagC As String = ""
        Dim sJahrC As String = ""
        On Error Resume Next
        nMonth = QuartOrQuartYear
        If InStr(nMonth, "/") > 0 Then
            jahr = Mid(nMonth, InStr(nMonth, "/") + 1)
            nMonth = ModBpIniNET.Left(nMonth, InStr(nMonth, "/") - 1)
        End If
        sTagC = QuarterToMonth(nMonth)
        sJahrC = Century(jahr)
        Return New DateTime(Int32.Parse(sJahrC), Int32.Parse(sTagC), 1).ToString
    End Function
    ''' <summary>
    ''' Same conversion as QuarterToDate, but returns a Date.
    ''' </summary>
    Function QuarterToDate2(ByVal QuartOrQuartYear As Object, Optional ByVal jahr As Object = "") As Date
        Dim nMonth As String = ""
        Dim sTagC As String = ""
        Dim sJahrC As String = ""
        On Error Resume Next
        nMonth = QuartOrQuartYear
        If InStr(nMonth, "/") > 0 Then
            jahr = Mid(nMonth, InStr(nMonth, "/") + 1)
            nMonth = ModBpIniNET.Left(nMonth, InStr(nMonth, "/") - 1)
        End If
        sTagC = QuarterToMonth(nMonth)
        sJahrC = Century(jahr)
        Return New DateTime(Int32.Parse(sJahrC), Int32.Parse(sTagC), 1)
    End Function
    ''' <summary>
    ''' Accepts a date or a month number.
    ''' </summary>
    Function DateToQuarter(ByVal MonthDate As Object) As Object
        Dim nMonth As Object

        On Error Resume Next
        If IsDate(MonthDate) Then
            nMonth = Month(MonthDate)
        Else
            nMonth = MonthDate
        End If
        ' Month times 0.9, truncated, then integer-divided by 3: months 1 to 3 give 0 and so
        ' quarter 1, 4 gives 3 (quarter 2), 7 gives 6 (quarter 3) and 12 gives 10 (quarter 4).
        DateToQuarter = 1 + (Int((nMonth * 0.9)) \ 3)

    End Function

    ''' <summary>
    ''' Opens the COM price index dialog modal to the parent form, pre-filled from the label in
    ''' parPosToBezugsdatum. After OK with a non-zero value it returns the chosen quarter as
    ''' "Q/YYYY". Cancel, a zero value, a failed create or an exception give an empty string.
    ''' </summary>
    Function getIndexPreisBezugsdatum(ByVal parParentForm As System.Windows.Forms.Form, ByVal parPosToBezugsdatum As String) As String
        Dim dObIndex As Double
        Dim sLabel As String = ""

        Dim idx As Object

        idx = CreateObject("bp_PreisIndex.clsPreisIndex")

        If idx Is Nothing Then
            MsgBox(Trt("Fehler") + " " + Trt("beim") + " Create " + Trt("Preisindex"), MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "bp_PreisIndex.dll")
            Return sLabel
        End If
        Try
            With idx
                .HwndParent = CInt(parParentForm.Handle)
                .bModal = True
                Dim daRetDate As New Date(0)

                ' Pre-fills the dialog's Index_ properties; daRetDate only serves as the ByRef
                ' target.
                GetIndexFromLabel(parPosToBezugsdatum, daRetDate, idx)
                .StartPreisIndexFenster()

                If idx.nAction = KonstantenNET.bpButton.bpOK Then
                    If .Index_dWert <> 0 Then
                        Dim daDatum As New Date(0)
                        Dim nQuartDateLongKz As Integer = 1
                        ' daDatum has zero ticks, so sIndexLabel takes quarter and year from the
                        ' values chosen in the dialog.
                        sLabel = sIndexLabel(daDatum, idx, 0, nQuartDateLongKz)
                    End If
                End If
            End With


        Catch ex As Exception
            MsgBox(Trt("Fehler") + " " + Trt("beim") + " " + Trt("Auswerten") + " " + Trt("Preisindex") + vbCrLf + ex.Message + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "getIndexPreisBezugsdatum")
        Finally
            ' The COM object is released here on every path, including after an exception.
            If System.Runtime.InteropServices.Marshal.IsComObject(idx) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(idx)
            idx = Nothing
        End Try
        Return sLabel
    End Function

    ''' <summary>
    ''' Shows the COM price window for position parIN_StmPosId in the LB file parIN_TextQuelle and
    ''' returns the chosen price. parIN_OUT_Preisspalte passes in the preselected column and returns
    ''' the one chosen. parOUT_Ok tells whether a price was taken; after an exception it is left
    ''' unchanged and 0 is returned.
    ''' </summary>
    Function PreisWahl(ByVal parIN_NurPreisnamen As Boolean,
                       ByVal parIN_TextQuelle As String,
                       ByVal parIN_StmPosId As Integer,
                       ByVal parIN_MWST As Double,
                       ByVal parIN_IndexDate As Date,
                       ByVal parIN_OhneIndexSpalte As Boolean,
                       ByVal parIN_MsgIfNotFound As Boolean,
                       ByRef parIN_OUT_Preisspalte As Int16,
                       ByRef parOUT_Ok As Boolean) As Decimal

        Dim preise As Object
        Dim wert As Decimal = 0
        preise = CreateObject("bp_PreisFenster.clsPreise")
        If preise Is Nothing Then
            Call MsgBox(Trt("Fehler") + " " + Trt("beim") + " Create " + Trt("Preis-Fenster"), MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "bp_PreisFenster.dll")
            Return wert
        End If
        Try

            With preise
                .sWaehrung = "EUR"
                .bNurPreisnamen = parIN_NurPreisnamen
                ' The index column is shown unless the caller asks to leave it out; the reference
                ' date and VAT rate are passed to the window as given.
                .bMitIndex = Not parIN_OhneIndexSpalte
                .nSpalte = parIN_OUT_Preisspalte
                .bEditable = False
                .daBezugsdatum = parIN_IndexDate
                .dMwstSatz = parIN_MWST
                Dim bOK As Boolean = .bPreise_Show(ModBpIniNET.WinPfad("LB") & parIN_TextQuelle & ".BP3LB", parIN_StmPosId)
                If (bOK) Then
                    parOUT_Ok = True
                    parIN_OUT_Preisspalte = .nSpalte
                    wert = CType(.cPreis, Decimal)
                Else
                    parOUT_Ok = False
                End If
            End With

        Catch ex As Exception

            Call MsgBox(Trt("Fehler") + " " + Trt("bei") + " " + Trt("Preisauswahl"), MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "PreisWahl")
        Finally
            If System.Runtime.InteropServices.Marshal.IsComObject(preise) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(preise)
            preise = Nothing
        End Try

        Return wert

    End Function

End Module
