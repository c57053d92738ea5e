' Holds shared print-layout definitions and helpers: numeric codes for field types, data types,
' shapes and Windows messages, plus public fields that keep print state. The helper functions turn
' values into print text. UnserFormat picks a formatting rule from an "@" code and relies on
' PosNrBild, rund and VB6Format for the number cases. TrtCached keeps translations in cTrtCache,
' List_HoleListTypID looks up a list id in DATDRUCK.BP3DB, and PutTextFile32 writes a byte field
' of a record to a file. Rot, gruen and Blau split a packed color into its parts.
Imports System.IO
Imports TXTextControl
Imports System.Runtime.InteropServices
Imports BPCoreLib
Imports BPCoreLib.modAPI.Const_API
Imports BPCoreLib.modAPI.Functions

Module global_druck

    ''' <summary>
    ''' Positive codes 1 to 13 name field types; the enums below reuse these same numbers, so their
    ''' members compare equal to the FELD_ constants.
    ''' </summary>
    Public Const FELD_TEXT = 1S
    Public Const FELD_DATA = 2S
    Public Const FELD_BILD = 3S
    Public Const FELD_HIGHEDIT = 4S
    Public Const FELD_FORMULA = 5S
    Public Const FELD_GRUPPE = 6S
    Public Const FELD_COLOR = 7S
    Public Const FELD_RECT = 8S
    Public Const FELD_KURZTEXT = 9S
    Public Const FELD_DIN = 10S
    Public Const FELD_KONST = 11S
    Public Const FELD_COLLECT = 12S
    Public Const FELD_WMF = 13S

    Public Const FELD_DRAG = -1S
    Public Const FELD_PROPERTY = -2S
    Public Const FELD_DELETE = -3S

    ''' <summary>
    ''' VB.NET applies the trailing As to every name in the list, so all three heights are Single,
    ''' and the same holds for the two margins below.
    ''' </summary>
    Public sgSheetHeight, sgHeaderHeight, sgFooterHeight As Single

    Public nOneMinTop As Short

    Public Const CONTROL_SHEET = 1S
    Public Const CONTROL_HEADER = 2S
    Public Const CONTROL_FOOTER = 3S
    Public sgURand, sgORand As Single

    ''' <summary>
    ''' There are 1440 twips per inch and 25.4 mm per inch, which gives about 56.7 twips per
    ''' millimetre; 10 mm is therefore 567 twips.
    ''' </summary>
    Public Const TWIPS_IN_MM As Double = 56.7
    ''' <summary>
    ''' The field types of the layout rows (DATDRUCK.BP3DB, Elemente.Typ) under the names the header
    ''' and body printing use for them: the FELD_ codes above.
    ''' </summary>
    Enum cFTyp As Short
        StatischRein = FELD_TEXT
        StatischDyn = FELD_DATA
        Trenner = FELD_BILD
        Rahm = FELD_RECT
        SchlNr = FELD_DIN
        SysSteu = FELD_KONST
        Bild = FELD_WMF
    End Enum

    Enum FeldTypen As Short
        FixedText = FELD_TEXT
        Tag = FELD_DATA
        Barcode = FELD_DIN
        Graphic = FELD_KONST
    End Enum

    ''' <summary>
    ''' The data types of the layout rows (Elemente.DataType), those of DataTypeEnum.
    ''' </summary>
    Enum cFDT As Short
        Bool = DataTypeEnum.dbBoolean
        Vnum = DataTypeEnum.dbDate
        Dat = DataTypeEnum.dbText
        Anmerk = DataTypeEnum.dbMemo
    End Enum

    ''' <summary>
    ''' Elemente.Shape of a type-8 field, Elemente.FillStyle of a rectangle and Elemente.Align of a
    ''' text field.
    ''' </summary>
    Enum Shapes As Short
        Rectangle = 1
        HLine = 3
        Line = 4
    End Enum

    Enum cFillStyle As Short
        Solid = 0
        Transparent = 1
    End Enum

    Enum cAlign As Short
        Left = 0
    End Enum

    Public Const dbPOSNR = -1S
    Public Const dbBILD = -2S
    Public Const dbHIGHEDIT = -3S
    Public Const dbDIN = -4S
    Public Const dbKURZTEXT = -5S

    Public Const EM_GETLINE As Short = 196
    Public Const EM_GETLINECOUNT As Short = 186

    ''' <summary>
    ''' The TX_ and IC_ messages are offsets from WM_USER (&amp;H400); for example, TX_GETLINECOUNT
    ''' is 1024 + 115 = 1139.
    ''' </summary>
    Public Const WM_USER = &H400
    Public Const TX_GETLINECOUNT As Integer = WM_USER + 115
    Public Const TX_GETTEXTWIDTH As Integer = WM_USER + 173
    Public Const TX_GETTEXTHEIGHT As Integer = WM_USER + 174

    Public Const IC_GETIMAGESIZE As Integer = WM_USER + 105

    Public Const TX_OBJ_GETNEXT As Integer = WM_USER + 110

    Public ursprungswert As Hashtable

    Public sLFDNrPos As String

    Public GlobalAppName As String = "Druck.NET"

    Public bp_M As clsAllgMeter = New clsAllgMeter

    ''' <summary>
    ''' This is the ANSI form of the Windows call. The result text is written into lpReturnedString,
    ''' so the caller must pass a string that is already nSize characters long.
    ''' </summary>
    Public Declare Function GetProfileString Lib "kernel32" Alias "GetProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer) As Integer

    Public oPrinterSettings As Printing.PrinterSettings

    Public DefaultFont As String
    Public DefaultFontSize As String

    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' StringDictionary stores its keys in lower case, so lookups ignore letter case.
    ''' </summary>
    Public cDatensatz2Lfd As New Collections.Specialized.StringDictionary

    Public cTrtCache As New Collection

    Public UseFastRendering As Boolean = False

    ''' <summary>
    ''' The color is packed as red + green*256 + blue*65536. For example, &amp;H123456 (1193046)
    ''' gives Rot 86, gruen 52 and Blau 18. Blau takes no modulo, so any bits above 24 add into
    ''' blue.
    ''' </summary>
    Public Function Rot(Col As Long) As Integer
        Rot = Col Mod 256
    End Function

    Public Function gruen(Col As Long) As Integer
        gruen = (Col \ 256) Mod 256
    End Function

    Public Function Blau(Col As Long) As Integer
        Blau = Col \ 65536
    End Function

    ''' <summary>
    ''' Writes the byte array stored under sFeld in Rec to sDatei, after first removing any existing
    ''' file. On any error a critical message with the error text is shown, and execution resumes at
    ''' the next statement.
    ''' </summary>
    Public Sub PutTextFile32(ByRef sDatei As String, ByRef Rec As Hashtable, ByRef sFeld As String)
        Dim aByteArray() As Byte

        On Error GoTo L0

        If UexistNet(sDatei, False, False) Then UnserKillNET(sDatei)

        Dim fs As New FileStream(sDatei, FileMode.Create)
        Dim bw As New BinaryWriter(fs)

        aByteArray = Rec(sFeld)

        bw.Write(aByteArray)
        bw.Close()

        Exit Sub
L0:
        MsgBox("Fehler bei PutTextFile32" & vbCrLf & Err.Description, MsgBoxStyle.Critical)
        Resume Next

    End Sub

    ''' <summary>
    ''' Memoizes Trt by the original text, so each distinct text is translated once. Collection keys
    ''' ignore letter case, so texts that differ only in case share one cached translation.
    ''' </summary>
    Public Function TrtCached(ByVal sOriginal As String) As String
        If cTrtCache.Contains(sOriginal) Then
            TrtCached = cTrtCache(sOriginal)
        Else
            Dim sUebersetzt As String = Trt(sOriginal)
            cTrtCache.Add(sUebersetzt, sOriginal)
            TrtCached = sUebersetzt
        End If
    End Function

    ''' <summary>
    ''' Doubles single quotes so that sListTyp stays inside the SQL string literal. The function
    ''' returns the ID of the first matching ListHeader row, or 0 when there is no row or an error
    ''' occurs.
    ''' </summary>
    Public Function List_HoleListTypID(ByRef sListTyp As String) As Integer
        Static sLetzterListTyp As String
        Static nLetzteListID As Integer
        Dim rsID As List(Of Hashtable)

        On Error GoTo L0

        rsID = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(WinPfad("System") & "DATDRUCK.BP3DB", "SELECT Id FROM ListHeader WHERE ListTyp='" & Replace(sListTyp, "'", "''") & "'")

        If rsID.Count() = 0 Then Return 0

        nLetzteListID = rsID(0).Item("ID")
        sLetzterListTyp = sListTyp

        Return nLetzteListID

L0:
        Return 0
    End Function

    ''' <summary>
    ''' The value is formatted with two decimals. A comma decimal separator is turned into a dot,
    ''' and the decimals are dropped when they are all zero. For example, 3 becomes "3,00", then
    ''' "3.00", then "3", while 12.5 gives "12.50". nPos keeps the position found before the
    ''' replacement.
    ''' </summary>
    Public Function PosNrBild(ByVal x As Object) As String
        Dim nPos As Integer
        Dim sBild As String = VB6Format(x, "#####.#0")

        nPos = InStr(sBild, ",")
        If nPos > 0 Then Mid(sBild, nPos, 1) = "."
        If nPos > 0 And Val(Mid(sBild, nPos + 1)) < 1 Then
            sBild = Left(sBild, nPos - 1)
        End If

        PosNrBild = sBild
    End Function

    ''' <summary>
    ''' Blank input or a blank format returns vData unchanged. A format starting with "@" selects a
    ''' rule by its second character, and any other format goes to VB6Format. An "@" code not
    ''' handled below yields an empty text. On an error the function ends without setting its
    ''' result.
    ''' </summary>
    Public Function UnserFormat(ByRef vData As String, sFormat As String, Optional ByRef bOhneTausPunkt As Boolean = False) As String
        Static sWaehrungsFormat As String
        Dim sRueck, sTemp As String
        Dim nVar, nVar1, lngVarA As Short, cz As Double
        Dim sngVar As Double
        Dim Nachpunkte As String

        On Error GoTo L41

        Dim curValue As Object

        sRueck = ""
        sTemp = ""


        If Trim(vData) = "" Then
            UnserFormat = vData
            Exit Function
        End If
        If Trim(sFormat) = "" Then
            UnserFormat = vData
            Exit Function
        End If

        ' cz keeps the numeric value so that the group separator can be removed afterwards for
        ' values of 1000 or more.
        If bOhneTausPunkt = True Then
            cz = vData.ToString
        End If

        ' sRueck keeps the original format, because the "@7" case overwrites sFormat but still
        ' needs the "@7*n" prefix.
        sRueck = sFormat
        Select Case Left(sFormat, 1)
            Case "@"
                Select Case UCase(Mid(sFormat, 2, 1))
                    Case "1"
                        ' "@1": a text that already contains a dot is kept as it is; otherwise it
                        ' is shaped by PosNrBild.
                        If InStr(vData, ".") > 0 Then
                            sTemp = vData
                        Else
                            sTemp = PosNrBild(vData)
                        End If
                    Case "2"
                        curValue = CDbl(vData)

                        If curValue = 0 Then
                            sTemp = " "
                        Else
                            sTemp = VB6Format(curValue, Mid(sFormat, 3))
                        End If

                    Case "4" 'boolean wahr unwahr
                        ' When nTransKZ is 1 or less, the German words are used; any higher value
                        ' gives the English words.
                        If nTransKZ <= 1 Then
                            sTemp = IIf(vData, "Wahr", "Falsch")
                        Else
                            sTemp = IIf(vData, "true", "false")
                        End If
                    Case "5" 'boolean ja nein
                        If nTransKZ <= 1 Then
                            sTemp = IIf(vData, "Ja", "Nein")
                        Else
                            sTemp = IIf(vData, "yes", "no")
                        End If
                    Case "6" 'boolean oder true false
                        sTemp = IIf(vData, "*", " ")
                    Case "7" ' Zahlen rund
                        Nachpunkte = ""

                        ' The digits after the last comma in the format set the number of
                        ' decimals. For example, "@7*2,2" gives "2".
                        If InStrRev(sFormat, ",") > 0 Then
                            Nachpunkte = Mid(sFormat, InStrRev(sFormat, ",") + 1)
                        End If
                        ' With no decimals given, the output shows up to four decimals. Only
                        ' values below 1 get a leading zero, and whole numbers are cut to the
                        ' 15-character integer mask.
                        If Nachpunkte = "" Then
                            If vData < 1 Then
                                sFormat = "###,###,###,##0.####"
                            Else
                                sFormat = "###,###,###,###.####"
                            End If
                            If vData = Int(CDbl(vData)).ToString Then
                                sFormat = Left(sFormat, 15)
                            End If
                        Else
                            sFormat = "###,###,###,##0"
                            If Val(Nachpunkte) > 0 Then
                                sFormat = sFormat & "." & New String("0", Val(Nachpunkte))
                            End If
                        End If

                        If IsNumeric(vData) Then
                            sngVar = vData

                            ' rund
                            Select Case Left$(sRueck, 4)
                                ' Int rounds down, so "@7*1" turns 17 into 10 and -15 into -20.
                                ' With "@7*2,2", 1234.5 becomes 1200 and is shown with two
                                ' decimals.
                                Case "@7*1"
                                    sngVar = Int(sngVar / 10) * 10
                                Case "@7*2"
                                    sngVar = Int(sngVar / 100) * 100
                                Case "@7*3"
                                    sngVar = Int(sngVar / 1000) * 1000
                                Case "@7*E"
                                    If Val(Nachpunkte) > 0 Then
                                        sFormat = "###,###,###,##0." & New String("0", Val(Nachpunkte))
                                    End If
                                    sngVar = Int(sngVar)
                            End Select
                            sTemp = VB6Format(sngVar, sFormat)
                        End If
                    Case "8"
                        sTemp = IIf(vData, "K", "--")
                    Case "9"
                        sngVar = vData
                        ' If rounding to two places leaves the value unchanged, it is printed with
                        ' two decimals plus a literal trailing space; otherwise it is printed with
                        ' three decimals.
                        If Str$(CDbl(rund(sngVar, 2))) = Str$(vData) Then
                            sTemp = VB6Format(vData, "###,###,###,##0.00\ ")
                        Else
                            sTemp = VB6Format(vData, "###,###,###,##0.000")
                        End If
                    Case "A"
                        ' The first four characters each become their own group, and the rest are
                        ' taken in pairs. For example, "12345678" gives "1.2.3.4.56.78". A
                        ' six-character value is treated as length 5, yet "123456" still yields
                        ' "1.2.3.4.56", because the last pass takes two characters.
                        nVar = Len(Trim(vData))
                        If nVar > 0 Then
                            If nVar = 6 Then nVar = nVar - 1
                            Do Until lngVarA >= nVar
                                If lngVarA < 4 Then
                                    nVar1 = 1
                                    lngVarA = lngVarA + 1
                                Else
                                    nVar1 = 2
                                    lngVarA = lngVarA + 1
                                End If
                                sTemp = sTemp & Mid(vData, lngVarA, nVar1) & "."
                                lngVarA = lngVarA + nVar1 - 1
                            Loop
                            sTemp = Left(sTemp, Len(sTemp) - 1)
                        Else
                            sTemp = ""
                        End If

                    Case "B" 'logischen Wert in Boolean umwandeln
                        If vData <> 0 Then
                            sTemp = True
                        Else
                            sTemp = False
                        End If
                    Case "C" 'Ersetzungsformat fuer characters (IK-Nummer, KV-Nr...)
                        sTemp = vData
                        ' Each loop pass moves one trailing fill character (the third format
                        ' character) to the front. For example, "@C0" turns "12300" into "00123".
                        For lngVarA = Len(sTemp) To 1 Step -1
                            If Right(sTemp, 1) = Mid(sFormat, 3, 1) Then _
                             sTemp = Mid(sFormat, 3, 1) & Left(sTemp, Len(sTemp) - 1)
                        Next lngVarA
                    Case "E"
                        sTemp = vData
                        ' Line feeds, carriage returns and tabs are each handed to Ersetz with a
                        ' space as the replacement.
                        Ersetz(sTemp, vbLf, " ")
                        Ersetz(sTemp, vbCr, " ")
                        Ersetz(sTemp, vbTab, " ")
                    Case "F" 'Formatierung mit 1000teilern
                        curValue = CDbl(vData)

                        If curValue = 0 Then
                            sTemp = " "
                        Else
                            sTemp = VB6Format(curValue, "###,###,##0.00")
                        End If
                    Case "G" 'Zahl maximal auf 2,3 oder 4 Nachpunkte runden und dann formatieren
                        sngVar = vData
                        ' This tries 2, 3, then 4 decimals and uses the first count at which
                        ' rounding leaves the value's Str$ text unchanged. If none of them does,
                        ' five decimals are used.
                        If Str$(CDbl(rund(sngVar, 2))) = Str$(vData) Then
                            sTemp = VB6Format(vData, "###,###,###,##0.00\ ")
                        ElseIf Str$(CDbl(rund(sngVar, 3))) = Str$(vData) Then
                            sTemp = VB6Format(vData, "###,###,###,##0.000")
                        ElseIf Str$(CDbl(rund(sngVar, 4))) = Str$(vData) Then
                            sTemp = VB6Format(sngVar, "###,###,###,##0.0000")
                        Else
                            sTemp = VB6Format(sngVar, "###,###,###,##0.00000")
                        End If
                    Case "K"
                        If vData <> 0 Then
                            sTemp = "x"
                        Else
                            sTemp = "o"
                        End If
                    Case "T"
                        sTemp = Trim(vData)
                    Case "W"
                        ' Only the exact code "@WAEHRUNG" (any case) formats currency. The value
                        ' "LEER" clears the cached format, and the next call reloads it through
                        ' Calletra_Eintrag.
                        If UCase(sFormat) = "@WAEHRUNG" Then
                            If vData = "LEER" Then
                                sWaehrungsFormat = ""
                                Return vData
                            End If

                            If sWaehrungsFormat = "" Then sWaehrungsFormat = Calletra_Eintrag("Allg-Opts", "@WAEHRUNG", "CURRENCY")
                            sTemp = VB6Format(vData, sWaehrungsFormat)
                        End If
                End Select
            Case Else
                sTemp = VB6Format(vData, sFormat)
        End Select

        If bOhneTausPunkt Then
            If Math.Abs(cz) >= 1000 Then
                Dim cs1, cs2 As String
                ' Formatting -1000 with "##,###.0" puts the current group separator at character
                ' 3, for example "-1.000,0" or "-1,000.0". That character is then removed.
                cs1 = Mid$(Format$(-1000, "##,###.0"), 3, 1)
                cs2 = sTemp
                Ersetz(cs2, cs1, "")
                sTemp = cs2
            End If
        End If

        UnserFormat = (sTemp)

        Exit Function
        Resume
L41:
        Exit Function

    End Function

    ''' <summary>
    ''' If Format returns the style text itself for a numeric expression, the value is formatted
    ''' again as a Double through ToString with the same style.
    ''' </summary>
    Public Function VB6Format(Expression As Object, Style As String) As Object
        Dim sErgebnis As String = Format(Expression, Style)

        If sErgebnis = Style AndAlso IsNumeric(Expression) Then
            sErgebnis = CDbl(Expression).ToString(Style)
        End If

        Return sErgebnis
    End Function

    ''' <summary>
    ''' Rounds half away from zero. A negative Stellen returns Zahl unchanged. For 2.345 with 2
    ''' places, 234.5 + 0.501 = 235.001, Int gives 235, and the result is 2.35. The sign of Zahl is
    ''' applied again at the end.
    ''' </summary>
    Public Function rund(ByRef Zahl As Object, ByRef Stellen As Short) As Decimal
        Dim sMaske As String
        Dim dblBetrag As Double
        Dim sGerundet As String
        Dim decErgebnis As Decimal

        On Error GoTo L0

        If Stellen < 0 Then Return Zahl

        dblBetrag = Math.Abs(Zahl)
        sMaske = "####################"
        ' The "0." part forces a leading zero and fixed decimals. With 0 places the mask is all
        ' "#", so a rounded value of 0 formats as an empty text.
        If Stellen > 0 Then
            sMaske = sMaske & "0." & New String("0"c, Stellen)
        End If
        sGerundet = Format(Int(dblBetrag * 10 ^ Stellen + 0.501) / 10 ^ Stellen, sMaske)
        decErgebnis = 0
        If sGerundet = "" And Int(dblBetrag * 10 ^ Stellen + 0.501) / 10 ^ Stellen = 0 Then
            decErgebnis = 0
        End If
        ' An empty text comes from the all-# mask when the rounded value is 0. 0 is then
        ' returned.
        If sGerundet = "" Then
            decErgebnis = 0
        Else
            decErgebnis = sGerundet
        End If
        If Zahl < 0 Then decErgebnis = decErgebnis * -1

        Return decErgebnis
L0:
        Select Case Err.Number
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Public print state that starts at 0 or Nothing until some other code assigns it.
    ''' </summary>
    Public nAnzCopy As Integer
    Public VonSeite As Short
    Public BisSeite As Integer
    Public sPrevPrintParm1 As String

End Module
