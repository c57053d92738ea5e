' Builds formula and group expressions for a FlexCalcGrid from cell calculation definitions. A
' template with {n} placeholders is filled by resolving each "|"-separated parameter token, and
' the token's two-character prefix decides whether it becomes a cell address, a named field, a
' name built from the row's UserData, or a comma list of reference addresses. Resolve and
' ResolveGroup choose the token resolver by setting the shared delegate field before DoResolve
' runs, so formulas and groups accept different token sets. Reference tokens look up IDs in TabEPS
' through SetUpSELECT and use each ID directly as a grid row index. ResolveFunction separately
' expands ";"-separated function descriptions.
Option Explicit On

Imports System.Collections.Generic
Imports NDP_Base.clsDefs
Imports C1.Win.C1FlexGrid
Imports bp_FlexCalcGrid
Imports bp_EPSCalc.clsEPSCalcDefs
Imports Qualevia.Allgemein.DB

Public Class clsFormelTemplateResolver
#Region "Fields"
    Private _Flex As FlexCalcGrid
    ''' <summary>
    ''' Reassigned on every Resolve or ResolveGroup call, and read by ResolveParam during DoResolve,
    ''' so the chosen mode lasts until the next such call.
    ''' </summary>
    Private _ResolveParam As ResolveParamDelegate
    ''' <summary>
    ''' Supplies the database name for the TabEPS lookups and the 100% bidder setting used by $B and
    ''' GetBidderRef.
    ''' </summary>
    Private _Param As clsEPSCalcParam
#End Region

#Region "Konstruktor"
    Public Sub New(AFlex As FlexCalcGrid, AParam As clsEPSCalcParam)
        _Flex = AFlex
        _Param = AParam
    End Sub
#End Region

#Region "Public"
    Public Function Resolve(AItem As clsCellCalcDefItem, lRow As Integer, lCol As Integer) As String
        _ResolveParam = AddressOf ResolveParamForFormulas
        ' Formula output gets a leading "=", while ResolveGroup returns the bare expression.
        Return "=" + DoResolve(AItem, lRow, lCol)
    End Function

    Public Function ResolveGroup(AItem As clsCellCalcDefItem, lRow As Integer, lCol As Integer) As String
        _ResolveParam = AddressOf ResolveParamForGroups
        Return DoResolve(AItem, lRow, lCol)
    End Function

    Private Function DoResolve(AItem As clsCellCalcDefItem, lRow As Integer, lCol As Integer) As String
        Dim sTemplate As String = AItem.Template

        ' --> Templateglieder aufspalten
        Dim sTemplateParams() As String = Split(AItem.TemplateParams, "|")

        ' --> Ist Aktionsvorlage?
        If sTemplateParams.Count > 0 Then
            Dim sParams(sTemplateParams.Count - 1) As String

            For i = 0 To sTemplateParams.Count - 1
                sParams(i) = ResolveParam(sTemplateParams(i), lRow, lCol)
            Next

            ' --> Template aufbauen
            sTemplate = String.Format(sTemplate, sParams)
            If String.IsNullOrEmpty(sTemplate) Then
            End If
        End If

        ' --> Ausgabe
        Return sTemplate
    End Function
#End Region

#Region "Helper"

    Private Function ResolveParam(AParam As String, lRow As Integer, lCol As Integer) As String
        ' Dispatches to whichever resolver Resolve or ResolveGroup assigned, so DoResolve must
        ' only be reached through those two methods.
        Return IIf(Not IsNothing(_ResolveParam), _ResolveParam.Invoke(AParam, lRow, lCol), "")
    End Function

    Private Function ResolveParamForFormulas(AParam As String, lRow As Integer, lCol As Integer) As String
        Dim sResult As String

        ' -> Bereich: Adresse von:bis bestimmen:
        If AParam.Contains(":") Then
            Dim sAddresses() As String = Split(AParam, ":")
            If sAddresses.Count = 2 Then
                sResult = _Flex.GetAddress(lRow + CInt(Mid(sAddresses(1), 3, sAddresses(1).Length - 2)), CInt(Mid(sAddresses(0), 3, sAddresses(0).Length - 2)))
            Else
                sResult = AParam
            End If
        Else
            ' --> Selektieren
            Select Case Mid(AParam, 1, 2)

                Case "$N"
                    Dim sAdr As String = String.Empty
                    ' --> NAchfragen pro Bieter
                    '     anhand des UserData:
                    '     H|Abr_001_a (zB)
                    Dim ADTxt As clsDText = CType(_Flex.Rows(lRow).UserData, clsDText)
                    Dim sUserData As String = String.Empty
                    ' The row's UserData may be Nothing, and DInfo then stays empty, which leaves
                    ' the result empty.
                    If Not IsNothing(ADTxt) Then
                        sUserData = ADTxt.DInfo
                    End If
                    Dim UserData() As String = Split(sUserData, "|")
                    ' Needs at least three "|"-separated parts. With "H" first, the token suffix
                    ' gets the second part appended; with "E", it gets "0". Anything else yields
                    ' an empty string.
                    If UserData.Count > 2 Then
                        ' --> Variante anhand Delimiter 1:
                        If UserData(0) = "H" Then
                            sAdr = String.Format("{0}{1}", Mid(AParam, 3, AParam.Length - 2), UserData(1))
                        End If
                        If UserData(0) = "E" Then
                            sAdr = String.Format("{0}{1}", Mid(AParam, 3, AParam.Length - 2), 0)
                        End If
                    End If
                    sResult = sAdr
                Case "$E"
                    ' The token suffix gets the current row number appended, e.g. "$EB" at row 7
                    ' gives "B7".
                    sResult = String.Format("{0}{1}", Mid(AParam, 3, AParam.Length - 2), lRow)

                Case "$C"
                    sResult = _Flex.GetAddress(lRow, CInt(Mid(AParam, 3, AParam.Length - 2)))

                Case "$R"
                    ' The number after "$R" is a signed row offset from the current row, kept in
                    ' the current column.
                    sResult = _Flex.GetAddress(lRow + CInt(Mid(AParam, 3, AParam.Length - 2)), lCol)

                Case "$S"   ' --> Sammlung von Referenzadressen ermitteln
                    sResult = GetReferenceAdresses(lRow, CInt(Mid(AParam, 3, AParam.Length - 2)))

                Case "$B"   ' --> Adresszelle für den Bezug auf Bieter mit 100%:
                    ' A value of -1 marks no fixed 100% bidder, so the formula uses the rounded
                    ' minimum of the named field instead of one bidder's cell.
                    If _Param.lBieter100Proz = -1 Then
                        ' --> Keinen Bieter angegeben, daher ausgefüllten Bieter verwenden:
                        sResult = String.Format("ROUND(MIN([{0}]),2)", Mid(AParam, 3, AParam.Length - 2))
                    Else
                        ' --> Columnindex des Bieters bestimmen:
                        sResult = _Flex.GetAddress(lRow, GetGBColForBidder(_Param.lBieter100Proz))
                    End If

                Case "$F"   ' --> Direktzugriff auf das benannte Feld:
                    ' The suffix is wrapped in brackets as a named field reference, e.g. "$FPreis"
                    ' gives "[Preis]".
                    sResult = String.Format("[{0}]", Mid(AParam, 3, AParam.Length - 2))

                Case Else
                    sResult = AParam

            End Select
        End If

        ' --> already done!
        Return sResult

    End Function

    ''' <summary>
    ''' Group resolution knows only $N, $E, $C and $R, and it treats ":" as plain text. Any other
    ''' token is returned literally.
    ''' </summary>
    Private Function ResolveParamForGroups(AParam As String, lRow As Integer, lCol As Integer) As String
        Dim sResult As String

        ' --> Selektieren
        Select Case Mid(AParam, 1, 2)

            Case "$N"
                Dim sAdr As String = String.Empty
                ' --> NAchfragen pro Bieter:
                ' --> Abrufen
                Dim ADTxt As clsDText = CType(_Flex.Rows(lRow).UserData, clsDText)
                Dim sUserData As String = String.Empty
                If Not IsNothing(ADTxt) Then
                    sUserData = ADTxt.DInfo
                End If

                ' --> Werte gefunden:
                Dim UserData() As String = Split(sUserData, "|")
                ' Unlike the formula variant, this scans every UserData part for an "H:" prefix
                ' and uses the first match; e.g. DInfo "X|H:12" with "$NA" gives "A12".
                For Each s As String In UserData
                    If ModBpIniNET.Left(s, 2) = "H:" Then
                        sAdr = String.Format("{0}{1}", Mid(AParam, 3, AParam.Length - 2), Mid(s, 3, s.Length))
                        Exit For
                    End If
                Next
                sResult = sAdr

            Case "$E"
                sResult = String.Format("{0}{1}", Mid(AParam, 3, AParam.Length - 2), lRow)

            Case "$C"
                sResult = _Flex.GetAddress(lRow, CInt(Mid(AParam, 3, AParam.Length - 2)))

            Case "$R"
                sResult = _Flex.GetAddress(lRow + CInt(Mid(AParam, 3, AParam.Length - 2)), lCol)

            Case Else
                sResult = AParam

        End Select

        ' --> already done!
        Return sResult

    End Function

#End Region

#Region "geht einen Schirtt weiter als SetUpFormlaForReference"
    ''' <summary>
    ''' Reads the first "ZU:" entry in the row's DInfo and expands each comma-separated ID, or each
    ''' "first:last" ID pair, into grid addresses in the given column, joined by commas. Later "ZU:"
    ''' entries are ignored.
    ''' </summary>
    Private Function GetReferenceAdresses(lRow As Integer, LCol As Integer) As String
        Dim sResult As String = String.Empty
        'suche in lRow nach einem String mit Inhalt (ZU:xxxxx,xxxxx)  
        Dim ADTxt As clsDText = CType(_Flex.Rows(lRow).UserData, clsDText)

        Dim sUserData As String = String.Empty
        If Not IsNothing(ADTxt) Then
            sUserData = ADTxt.DInfo
        End If
        Dim UserData() As String = Split(sUserData, "|")
        For Each s As String In UserData
            If ModBpIniNET.Left(s, 3) = "ZU:" Then
                Dim RefValue() As String = Split(Mid(s, 4, s.Length), ",")
                'suche nach allen ids in der Range und trage in Formel ein 
                For Each sValue As String In RefValue
                    If sValue.Contains(":") Then
                        Dim ldelimit() As String = Split(sValue, ":")
                        ' Only the first two parts of a multi-":" value are used by
                        ' GetAddressRange.
                        Dim sRangeAdr As String = GetAddressRange(ldelimit, LCol)
                        If Not String.IsNullOrEmpty(sRangeAdr) Then
                            sResult = If(String.IsNullOrEmpty(sResult), sRangeAdr, sResult & "," & sRangeAdr)
                        End If
                    Else
                        Dim AdressChNr As String = FindAddress(sValue, LCol)
                        ' IDs that cannot be matched to exactly one TabEPS row are skipped rather
                        ' than leaving a gap in the list.
                        If Not String.IsNullOrEmpty(AdressChNr) Then
                            sResult = IIf(Not String.IsNullOrEmpty(sResult), sResult & ",", sResult)
                            sResult = sResult & AdressChNr
                        End If
                    End If
                Next
                Exit For
            End If

        Next
        Return sResult
    End Function

    Private Function FindAddress(LId As String, ACol As Integer) As String
        Dim sResult As String = String.Empty
        Dim lRowDB As Integer = -1
        ' Single quotes are doubled so the ID can sit inside the SQL string literal. Unlike
        ' GetRecordID, exceptions from this query are not caught here.
        Dim l As List(Of Hashtable) = SetUpSELECT(_Param.DataDBName, String.Format("Select ID from TabEPS where ZlKenn = '{0}'", Replace(LId, "'", "''")))
        ' Zero or several matches both yield an empty address.
        If l.Count = 1 Then
            lRowDB = CInt(l(0)("ID".ToUpper))
            sResult = _Flex.GetAddress(lRowDB, ACol)
        End If
        Return sResult
    End Function

    Private Function GetAddressRange(AIIds() As String, ACol As Integer) As String
        Dim sResult As String = String.Empty
        Dim lFirstID As Integer
        Dim lLastID As Integer
        ' "And" evaluates both lookups even when the first fails. Both must succeed before the ID
        ' range is queried.
        If GetRecordID(AIIds(0), lFirstID) And GetRecordID(AIIds(1), lLastID) Then
            Dim lst As List(Of Hashtable) = GetAllRecordsForIdRange(lFirstID, lLastID)
            ' Each TabEPS ID between the two bounds, inclusive, becomes one address in the list,
            ' in the order the query returns them.
            For Each h As Hashtable In lst
                Dim ID As Integer = CInt(h("ID".ToUpper))
                sResult = IIf(Not String.IsNullOrEmpty(sResult), sResult & ",", sResult)
                sResult = sResult & _Flex.GetAddress(ID, ACol)
            Next
        End If
        Return sResult
    End Function

    ''' <summary>
    ''' Returns True only for exactly one matching row. On failure ARecordId keeps its previous
    ''' value, and any exception is swallowed and reported as False.
    ''' </summary>
    Private Function GetRecordID(AId As String, ByRef ARecordId As Integer) As Boolean
        Dim bResult As Boolean = False
        Try
            Dim l As List(Of Hashtable) = SetUpSELECT(_Param.DataDBName, String.Format("Select ID from TabEPS where  ZlKenn = '{0}'", Replace(AId, "'", "''")))
            If Not IsNothing(l) Then
                If l.Count = 1 Then
                    ARecordId = CInt(l(0)("ID".ToUpper))
                    bResult = True
                End If
                Return bResult
            End If
        Catch ex As Exception

        End Try
        Return bResult
    End Function

    Private Function GetAllRecordsForIdRange(LFirstID As Integer, LLastID As Integer) As List(Of Hashtable)
        Dim lst As List(Of Hashtable) = Nothing
        Try
            lst = SetUpSELECT(_Param.DataDBName, String.Format("Select ID from TabEPS where (ID >= {0}) AND (ID <= {1})", LFirstID, LLastID))
        Catch ex As Exception

        End Try
        ' A failed or empty query yields an empty list, so callers can loop without a null check.
        Return If(lst, New List(Of Hashtable))
    End Function
#End Region

#Region "Resolve Function..."
    Public Function ResolveFunction(AFunction As String, ARow As Integer, ACol As Integer) As String
        Dim sResult As String = String.Empty
        Dim sParams() As String = Split(AFunction, ";")
        ' --> Aufrufen
        Select Case sParams(0)
            Case "CheckValuesOfRange"
                ' The row number is appended to the range text from the second field. Each cell of
                ' the resulting ranges becomes one parenthesised condition.
                Dim sRange As String = String.Format("{0}{1}", sParams(1), ARow)
                Dim oRng() As CellRange = _Flex.GetRange(sRange)
                For Each r As CellRange In oRng
                    If Not String.IsNullOrEmpty(sResult) Then
                        ' The separator is the second character of the fourth field; e.g. with
                        ' conditions ">0", cells A5 and B5, and a fourth field "x+", the result is
                        ' "(A5>0)+(B5>0)".
                        sResult = sResult & Mid(sParams(3), 2, 1)
                    End If
                    ' "%0" marks where the cell address goes inside the condition; without it the
                    ' address is prefixed, e.g. "%0<>0" gives "(A5<>0)".
                    If sParams(2).Contains("%0") Then
                        sResult = sResult + String.Format("({0})", sParams(2).Replace("%0", _Flex.GetAddress(r)))
                    Else
                        sResult = sResult + String.Format("({0}{1})", _Flex.GetAddress(r), sParams(2))
                    End If
                Next

            Case "GetBidderRef"
                ' Uses lBieter100Proz directly as the column index, whereas $B maps it through
                ' GetGBColForBidder. Unknown function names return an empty string.
                sResult = _Flex.GetAddress(ARow, CType(_Param.lBieter100Proz, Integer))

                ' --> NIx zu tun!
        End Select

        Return sResult
    End Function

    ''' <summary>
    ''' Finds the first column whose UserData contains "Bidder=" followed by a number equal to the
    ''' bidder. Returns column index 0 when none matches.
    ''' </summary>
    Private Function GetGBColForBidder(ARefBidder As Long) As Integer
        Dim lResult As Integer = 0
        Dim sUserData As String = String.Empty
        For Each c As Column In _Flex.Cols
            sUserData = CStr(c.UserData)
            If Not String.IsNullOrEmpty(sUserData) Then
                Dim lpos As Integer = sUserData.IndexOf("Bidder=")
                If lpos > -1 Then
                    ' IndexOf is zero-based and Mid is one-based, so +8 skips the seven characters
                    ' of "Bidder=". With "Bidder=3" at index 0, Mid starts at 8 and reads "3".
                    ' Everything after the marker must be numeric for CInt.
                    lpos = lpos + 8
                    sUserData = Mid(sUserData, lpos, sUserData.Length - (lpos - 1))
                    If (CInt(sUserData) = ARefBidder) Then
                        lResult = c.Index
                        Exit For
                    End If
                End If
            End If
        Next
        Return lResult
    End Function
#End Region

    ''' <summary>
    ''' Shared signature of ResolveParamForFormulas and ResolveParamForGroups, held in
    ''' _ResolveParam.
    ''' </summary>
    Public Delegate Function ResolveParamDelegate(AParam As String, lRow As Integer, lCol As Integer) As String

End Class
