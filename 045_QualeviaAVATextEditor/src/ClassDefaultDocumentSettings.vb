''' <summary>
''' Holds the editor's default settings, loads them from the Calletra ini store when constructed,
''' and writes them back through separate save methods. GetFromIni reads the HighEdit section (plus
''' one Adress-Manager entry), each entry with a fallback default, and then ReadTabsFromIni fills
''' the 14 default tab stops. Text width and font depend on a ClassEditorRunMode. A letter (IsBrief)
''' uses the Texte values, an AVA position picks one of three widths by PosTextArt, and anything
''' else uses the standard values. Symbols come from ClassLastSymbols and are topped up to eight
''' from a built-in default list, which must be built before that top-up runs.
''' </summary>
Class ClassDefaultDocumentSettings
    Private _TableGridlines As Boolean

    Private _TabPos As String
    Private _TabType As String
    Private _DefaultFont As String
    Private _DefaultFontTexte As String

    Private _DefaultTextBreiteTexte As Integer
    Private _DefaultTextBreiteStandard As Integer
    Private _DefaultTextBreiteAVA1 As Integer
    Private _DefaultTextBreiteAVA2 As Integer
    Private _DefaultTextBreiteAVA3 As Integer

    Private _DefaultKopf As String
    ''' <summary>
    ''' After ReadTabsFromIni this has 14 slots, paired index by index with _DefaultTabTypes.
    ''' </summary>
    Private _DefaultTabPositions() As Integer
    Private _DefaultTabTypes() As TXTextControl.TabType
    Private _LastSymbols As ClassLastSymbols
    Private _DefaultSymbols As List(Of ClassSymbol)
    Private _SymbolFontName As String
    Private _DefaultFontSize As String
    Private _Spelling As Boolean

    Private _QatNames As String

    Private _Zoom As Integer

    Private _ControlChars As Boolean
    Private _ScaleLargeImages As Boolean
    Private _InsertImagesAsChar As Boolean
    Private _ConvertImagesToWmf As Boolean
    Private _InsertAdresseText As String
#Region "Property"

    Property DefaultTabPositions() As Integer()
        Get
            Return _DefaultTabPositions
        End Get
        Set(ByVal value As Integer())
            _DefaultTabPositions = value
        End Set
    End Property

    Property DefaultTabTypes() As TXTextControl.TabType()
        Get
            Return _DefaultTabTypes
        End Get
        Set(ByVal value As TXTextControl.TabType())
            _DefaultTabTypes = value
        End Set
    End Property

    Property LastSymbols As ClassLastSymbols
        Get
            Return _LastSymbols
        End Get
        Set(value As ClassLastSymbols)
            _LastSymbols = value
        End Set
    End Property

    Property DefaultSymbols() As List(Of ClassSymbol)
        Get
            Return _DefaultSymbols
        End Get
        Set(ByVal value As List(Of ClassSymbol))
            _DefaultSymbols = value
        End Set
    End Property

    Property SymbolFontName As String
        Get
            Return _SymbolFontName
        End Get
        Set(value As String)
            _SymbolFontName = value
        End Set
    End Property

    Property DefaultFontSize As String
        Get
            Return _DefaultFontSize
        End Get
        Set(ByVal value As String)
            _DefaultFontSize = value
        End Set
    End Property


    Property Spelling As Boolean
        Get
            Return _Spelling
        End Get
        Set(ByVal value As Boolean)
            _Spelling = value
        End Set
    End Property

    Property QatNames As String
        Get
            Return _QatNames
        End Get
        Set(value As String)
            _QatNames = value
        End Set
    End Property

    Property Zoom() As Integer
        Get
            Return _Zoom
        End Get
        Set(ByVal value As Integer)
            _Zoom = value
        End Set
    End Property

    Property ControlChars As Boolean
        Get
            Return _ControlChars
        End Get
        Set(ByVal value As Boolean)
            _ControlChars = value
        End Set
    End Property

    Property ScaleLargeImages As Boolean
        Get
            Return _ScaleLargeImages
        End Get
        Set(ByVal value As Boolean)
            _ScaleLargeImages = value
        End Set
    End Property

    Property InsertImagesAsChar As Boolean
        Get
            Return _InsertImagesAsChar
        End Get
        Set(ByVal value As Boolean)
            _InsertImagesAsChar = value
        End Set
    End Property

    Property ConvertImagesToWmf As Boolean
        Get
            Return _ConvertImagesToWmf
        End Get
        Set(ByVal value As Boolean)
            _ConvertImagesToWmf = value
        End Set
    End Property

    Property InsertAdresseText As String
        Get
            Return _InsertAdresseText
        End Get
        Set(value As String)
            _InsertAdresseText = value
        End Set
    End Property

#End Region

    Private Function BoolToInt(ByVal BoolValue As Object) As Integer
        If CBool(BoolValue) = True Then Return 1

        Return 0
    End Function

    ''' <summary>
    ''' IsBrief is checked first, so a letter gets the Texte width even when PosTextArt is 1 to 3.
    ''' Example: a non-letter with PosTextArt 2 gets _DefaultTextBreiteAVA2 (12000 unless the ini
    ''' says otherwise), while PosTextArt 0 fails IsAvaPosition and gets the standard width.
    ''' </summary>
    Public Function GetDefaultTextBreite(ByVal Runmode As ClassEditorRunMode)
        If Runmode.IsBrief = True Then
            Return _DefaultTextBreiteTexte
        ElseIf Runmode.IsAvaPosition = True Then
            Dim defaultTextBreite As Integer = _DefaultTextBreiteStandard
            Select Case Runmode.DocumentInfo.PosTextArt
                Case 1
                    defaultTextBreite = _DefaultTextBreiteAVA1
                Case 2
                    defaultTextBreite = _DefaultTextBreiteAVA2
                Case 3
                    defaultTextBreite = _DefaultTextBreiteAVA3
            End Select
            Return defaultTextBreite
        End If

        Return _DefaultTextBreiteStandard
    End Function

    ''' <summary>
    ''' Uses the same branch order as GetDefaultTextBreite, so a value set here is the one read back
    ''' for the same run mode. It changes memory only; WriteBreitenToIni persists it.
    ''' </summary>
    Public Sub SetDefaultTextBreite(ByVal Runmode As ClassEditorRunMode, ByVal Value As Integer)
        If Runmode.IsBrief = True Then
            _DefaultTextBreiteTexte = Value
            Return
        ElseIf Runmode.IsAvaPosition = True Then
            Select Case Runmode.DocumentInfo.PosTextArt
                Case 1
                    _DefaultTextBreiteAVA1 = Value
                Case 2
                    _DefaultTextBreiteAVA2 = Value
                Case 3
                    _DefaultTextBreiteAVA3 = Value
                Case Else
                    Return
            End Select
            Return
        End If

        _DefaultTextBreiteStandard = Value

    End Sub

    ''' <summary>
    ''' Font strings have the form "Name,Size,x,x" and the trimmed first field is returned. Any
    ''' exception, for example a field still Nothing because GetFromIni stopped early, yields
    ''' "Arial".
    ''' </summary>
    Public Function GetDefaultFont(ByVal Runmode As ClassEditorRunMode) As String
        Try
            Dim wert() As String

            If Runmode.IsBrief = True Then
                wert = _DefaultFontTexte.Split(","c)
            Else
                wert = _DefaultFont.Split(","c)
            End If

            Return Trim(wert(0))
        Catch
            Return "Arial"
        End Try
    End Function

    ''' <summary>
    ''' The stored size is multiplied by 5, so the default "Arial,36,0,0" gives 180 and the letter
    ''' default "Arial,40,0,0" gives 200. A missing or non-numeric second field throws and returns
    ''' 180.
    ''' </summary>
    Public Function GetDefaultFontSize(ByVal Runmode As ClassEditorRunMode) As Integer
        Try
            Dim wert() As String

            If Runmode.IsBrief = True Then
                wert = _DefaultFontTexte.Split(","c)
            Else
                wert = _DefaultFont.Split(","c)
            End If

            Return CInt(Trim(wert(1))) * 5

        Catch
            Return 180
        End Try
    End Function

    ''' <summary>
    ''' Inverse of GetDefaultFontSize: a size of 200 is stored as 40. CInt rounds, so 183 becomes 37
    ''' and reads back as 185. The last two fields are always written as 0. Only memory changes
    ''' here; SaveDefaultSettings writes it to the ini.
    ''' </summary>
    Public Sub SetDefaultFont(ByVal Runmode As ClassEditorRunMode, ByVal FontName As String, ByVal FontSize As Integer)
        If Runmode.IsBrief = True Then
            _DefaultFontTexte = FontName & "," & CInt(FontSize / 5).ToString & ",0,0"
        Else
            _DefaultFont = FontName & "," & CInt(FontSize / 5).ToString & ",0,0"
        End If
    End Sub

    ''' <summary>
    ''' Nine built-in symbols from the Wingdings and Symbol fonts, in the order
    ''' FillLastSymbolsFromDefault offers them.
    ''' </summary>
    Private Sub BuildDefaultSymbols()
        _DefaultSymbols = New List(Of ClassSymbol)
        _DefaultSymbols.Add(New ClassSymbol("q", "Wingdings"))
        _DefaultSymbols.Add(New ClassSymbol(Chr(253), "Wingdings"))
        _DefaultSymbols.Add(New ClassSymbol(Chr(254), "Wingdings"))
        _DefaultSymbols.Add(New ClassSymbol(Chr(164), "Wingdings"))
        _DefaultSymbols.Add(New ClassSymbol(Chr(198), "Symbol"))
        _DefaultSymbols.Add(New ClassSymbol("W", "Symbol"))
        _DefaultSymbols.Add(New ClassSymbol("l", "Symbol"))
        _DefaultSymbols.Add(New ClassSymbol(Chr(163), "Symbol"))
        _DefaultSymbols.Add(New ClassSymbol(Chr(179), "Symbol"))
    End Sub

    ''' <summary>
    ''' Wenn gelesene LastSymbols weniger als 8 sind, Liste mit Defaults-Werten füllen.
    ''' </summary>
    Private Sub FillLastSymbolsFromDefault()
        ' The outer check skips all work at 8 or more. The inner re-check stops adding once 8 is
        ' reached partway through the loop, so the list never grows past 8 here. Example: with 5
        ' read symbols and none of the first three defaults present, those three are appended.
        ' Contains depends on how ClassSymbol compares.
        If _LastSymbols.Symbols.Count < 8 Then
            For Each symbol In _DefaultSymbols
                If _LastSymbols.Symbols.Count < 8 Then
                    If _LastSymbols.Symbols.Contains(symbol) = False Then
                        _LastSymbols.Symbols.Add(symbol)
                    End If
                End If
            Next
        End If
    End Sub

    Public Sub GetFromIni()
        Try
            ' Must run before FillLastSymbolsFromDefault, which iterates _DefaultSymbols.
            BuildDefaultSymbols()
            _LastSymbols = New ClassLastSymbols
            _LastSymbols.GetFromIni()
            FillLastSymbolsFromDefault()

            SymbolFontName = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "SonderZeichenSchrift", "Wingdings")
            ' Assigning the entry to an Integer field converts it. A non-numeric entry throws, and
            ' the empty Catch ends loading at that point, so later fields keep their type defaults
            ' and ReadTabsFromIni is skipped.
            _DefaultTextBreiteStandard = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "txtBreite", "9000")
            _DefaultTextBreiteTexte = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "txtBreite_TEXTE", "17000")
            Dim defaultTextBreiteAva As String = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "txtBreite_AVA", "9000, 12000, 17000")

            _DefaultFont = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "DefaultFont", "Arial,36,0,0")
            _DefaultFontTexte = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "DefaultFontTxt", "Arial,40,0,0")
            _Zoom = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "Zoom", "100") 'Gespeicherten Wert holen (Zoom in %)

            Dim arrS() As String
            ' The entry holds three comma-separated widths, and CInt accepts the spaces after the
            ' commas. Missing trailing values fall back one by one, so "10000" gives 10000, 12000,
            ' 17000.
            arrS = Split(defaultTextBreiteAva, ",")
            If arrS.Length > 0 Then
                _DefaultTextBreiteAVA1 = CInt(arrS(0))

            Else
                _DefaultTextBreiteAVA1 = 9000
            End If
            If arrS.Length > 1 Then
                _DefaultTextBreiteAVA2 = CInt(arrS(1))

            Else
                _DefaultTextBreiteAVA2 = 12000
            End If
            If arrS.Length > 2 Then
                _DefaultTextBreiteAVA3 = CInt(arrS(2))

            Else
                _DefaultTextBreiteAVA3 = 17000
            End If

            ' Flags go through CBool, so any nonzero number, including the -1 that CInt(True)
            ' writes on save, reads as True.
            _Spelling = CBool(Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "Spelling", "0"))
            _ControlChars = CBool(Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "ControlChars", "0"))
            _ConvertImagesToWmf = CBool(Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "ConvertImagesToWmf", "0"))
            _ScaleLargeImages = CBool(Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "ScaleLargeImages", "1"))
            _InsertImagesAsChar = CBool(Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "InsertImagesAsChar", "1"))
            _ControlChars = CBool(Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "ControlChars", "0")) 'Anzeige Steuerzeichen true/false
            _QatNames = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "QatNames", "RibbonExit;RibbonMenuSave;RibbonMenuDruck;RibbonUndo;RibbonRedo")
            _InsertAdresseText = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("Adress-Manager\ExtendedOptions", "AdrToClipMask", "{ADR.Bezeichnung}{13}{10}{ADR.Name1}{13}{10}{ADR.Name2}{13}{10}{ADR.Strasse}{13}{10}{ADR.PLZ} {ADR.Ort}{13}{10}")

            ' Tabs are loaded last. The method is public, so tabs can also be reloaded on their
            ' own.
            ReadTabsFromIni()
        Catch ex As Exception
        End Try

    End Sub

    Public Sub WriteSymbolsToIni()
        _LastSymbols.WriteToIni()
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "SonderZeichenSchrift", SymbolFontName)
    End Sub
    Public Sub WriteBreitenToIni(ByVal Runmode As ClassEditorRunMode)
        If Runmode.IsBrief = True Then
            Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "txtBreite_TEXTE", _DefaultTextBreiteTexte)
        ElseIf Runmode.IsAvaPosition = True Then
            ' Written as "a, b, c", the same format GetFromIni splits back apart.
            Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "txtBreite_AVA", CStr(_DefaultTextBreiteAVA1) & ", " & CStr(_DefaultTextBreiteAVA2) & ", " & CStr(_DefaultTextBreiteAVA3))
        Else
            Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "txtBreite", _DefaultTextBreiteStandard)
        End If


    End Sub

    Public Function ReadKopfFromIni() As String
        Return Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("Allg-Opts", "DruckKopf", "")
    End Function

    Public Sub SaveKopftoIni(ByVal sKopfBez As String)
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("Allg-Opts", "DruckKopf", sKopfBez)
    End Sub

    Public Sub SaveSpellingtoIni()
        ' CInt(True) is -1 in Visual Basic, so True is stored as -1, which CBool reads back as
        ' True.
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "Spelling", CInt(_Spelling))
    End Sub

    Public Sub ReadTabsFromIni()

        'Standardtabs einlesen und an Defaulttab einsetzen
        Try
            ' ReDim with upper bound 13 gives 14 slots, zeroed on every call. A shorter ini list
            ' leaves the trailing slots at 0. More than 14 values throw at index 14 after the
            ' first 14 are copied, and the empty Catch absorbs that.
            ReDim _DefaultTabPositions(13)
            ReDim _DefaultTabTypes(13)

            _TabPos = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "Default_TabPos", "")
            _TabType = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("HighEdit", "Default_TabType", "")

            ' With no stored positions, 14 stops at multiples of 1134, all of type 1, replace both
            ' strings, even a type string that was stored.
            If _TabPos = "" Then
                _TabPos = "1134, 2268, 3402, 4536, 5670, 6804, 7938, 9072, 10206, 11340, 12474, 13608, 14742, 15876,"
                _TabType = "1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1,"
            End If

            If _TabPos <> "" Then

                'Unser Tabstop nachladen...
                Dim tabPos = From str In _TabPos.Split(",") Let isInt = Int32.TryParse(str, Nothing) Where isInt Select Integer.Parse(str)
                Dim arrTabPos() As Integer = tabPos.ToArray

                Dim tabTypes = From str In _TabType.Split(",") Let isInt = Int32.TryParse(str, Nothing) Where isInt Select Integer.Parse(str)
                Dim arrTabType() As Integer = tabTypes.ToArray

                For nr = 0 To arrTabPos.Length - 1
                    _DefaultTabPositions(nr) = arrTabPos(nr)
                Next

                For nr = 0 To arrTabType.Length - 1
                    _DefaultTabTypes(nr) = arrTabType(nr)
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    Public Sub SaveDefaultSettings()
        Dim TabPosStr As String
        Dim TabTypeStr As String

        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "DefaultFont", _DefaultFont)
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "DefaultFontTxt", _DefaultFontTexte)

        ' All 14 slots are written, including zero-filled ones, which ReadTabsFromIni then reads
        ' back as real zero positions. Tab types are written as their integer values.
        TabPosStr = String.Join(",", _DefaultTabPositions.Select(Function(x) x.ToString).ToArray)
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "Default_TabPos", TabPosStr)
        TabTypeStr = String.Join(",", _DefaultTabTypes.Select(Function(x) CType(x, Integer).ToString).ToArray)
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "Default_TabType", TabTypeStr)
    End Sub

    ''' <summary>
    ''' Saves spelling, QatNames, zoom, and the display and image flags. Fonts and tabs are saved by
    ''' SaveDefaultSettings, widths by WriteBreitenToIni, and symbols by WriteSymbolsToIni.
    ''' </summary>
    Public Sub SaveToIni()
        SaveSpellingtoIni()
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "QatNames", _QatNames)

        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "Zoom", Zoom)

        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "ControlChars", CInt(_ControlChars))
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "ScaleLargeImages", CInt(_ScaleLargeImages))
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "ConvertImagesToWmf", CInt(_ConvertImagesToWmf))
        Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("HighEdit", "InsertImagesAsChar", CInt(_InsertImagesAsChar))
    End Sub

    ''' <summary>
    ''' Each instance loads from the ini when constructed, so it reflects whatever was last saved.
    ''' </summary>
    Public Sub New()
        GetFromIni()

    End Sub
End Class
