' Collects table-of-contents entries while a list is printed. List_Inhalt_Merken receives one
' field value per call together with that field's description. It keeps the LV number and title
' and the number, designation and title of up to five hierarchy levels in class-level fields. When
' enough of these are present, it writes an entry either through cDRtblInhalt.Speichern or through
' ListInhaltCacheSpeichern, depending on UseFastRendering. The flags bDeckblattPrint and bZusPrint
' are set after the first cover or compilation entry, so later calls skip those entries while the
' flags stay True. The rest of the file declares the print-field structure, its picture and
' rectangle types, a byte-to-text helper, and holders for letterhead fields and partial-document
' ranges.
Imports BPCoreLib
Imports System.Text
Imports TXTextControl
Imports TXTextControl.DocumentServer
Imports C1.C1Pdf
Imports System.Drawing
Imports System.Drawing.Imaging
Imports C1.Win.C1FlexGrid

Partial Public Class cRosaTool_bas

    'Merker für Deckblattdruck
    'Merker für Zustellungsdruck

    'Für Mehrstufige Hierarchie

    Public Sub List_Inhalt_Merken(Inhalt As String, ByRef FeldVar As FeldType)
        ' Any runtime error jumps to the empty label at the end, so the call ends silently and
        ' keeps whatever it had already stored.
        On Error GoTo List_Inhalt_Merken_Err

        Dim asplit As String() 'Array
        Dim i As Integer

        ' A new entry object is made on every call and pointed at the temporary contents database;
        ' only the class-level Merk fields carry over between calls.
        m_clsInhalt = New cDRtblInhalt
        m_clsInhalt.FullDatabaseName = sTempInhaltDatei

        '****************************************************************************************************************
        'merke die LV-Nummer und die LV-Bezeichnung für die kommende Seite
        If UCase(FeldVar.DataFeld) = "LVNR" Then
            sMerkLV = Inhalt
        ElseIf UCase(FeldVar.DataFeld) = "LVBEZ" Then
            sMerkLVBez = Inhalt
        End If

        'Teste, ob LV-Kopfsatz ---------------------------------------------------------------------------------
        If sTOCLName = "LV-KOPF" And sMerkLV <> "" And sMerkLVBez <> "" And bDeckblattPrint = False Then
            m_clsInhalt.sSeite = (AktSeite + nStartPageNum - 1).ToString
            m_clsInhalt.sKenn = "H1"
            m_clsInhalt.sDeckblatt = TrtCached("Deckblatt")
            m_clsInhalt.sLV = sMerkLV
            m_clsInhalt.sLVBez = sMerkLVBez
            ' Without fast rendering the entry is saved directly; otherwise it goes through the
            ' cache routine.
            If UseFastRendering = False Then
                Call m_clsInhalt.Speichern()
            Else
                ListInhaltCacheSpeichern()
            End If

            bDeckblattPrint = True
        End If

        '****************************************************************************************************************
        'teste, ob Zustellungsdeckblatt
        If sTOCLName = "LV-ZUST" And bZusPrint = False Then
            ' The compilation entry carries only its marker, text and page, not the LV values.
            m_clsInhalt.sKenn = "H1"
            m_clsInhalt.sZus = TrtCached("Zusammenstellung")
            m_clsInhalt.sSeite = (AktSeite + nStartPageNum - 1).ToString
            If UseFastRendering = False Then
                Call m_clsInhalt.Speichern()
            Else
                ListInhaltCacheSpeichern()
            End If

            bZusPrint = True
        End If

        'Hierarchien; müssen nacheinander gesetzt werden, im aufsteigenden Prinzip!
        If sTOCLName = "LV-LISTE" And Inhalt <> "" Then
            ' A combined number is split at the dots into levels 1 to n, e.g. HIERNRALLE3 with
            ' "1.2.3" sets levels 1, 2 and 3 to "1", "2" and "3". A value with fewer parts raises
            ' an index error, and the remaining steps of the call are skipped.
            If UCase(FeldVar.DataFeld) = "HIERNRALLE2" Then
                asplit = Split(Inhalt, ".")
                sMerkHierNr(1) = asplit(0)
                sMerkHierNr(2) = asplit(1)
            End If
            If UCase(FeldVar.DataFeld) = "HIERNRALLE3" Then
                asplit = Split(Inhalt, ".")
                sMerkHierNr(1) = asplit(0)
                sMerkHierNr(2) = asplit(1)
                sMerkHierNr(3) = asplit(2)
            End If
            If UCase(FeldVar.DataFeld) = "HIERNRALLE4" Then
                asplit = Split(Inhalt, ".")
                sMerkHierNr(1) = asplit(0)
                sMerkHierNr(2) = asplit(1)
                sMerkHierNr(3) = asplit(2)
                sMerkHierNr(4) = asplit(3)
            End If
            If UCase(FeldVar.DataFeld) = "HIERNRALLE5" Then
                asplit = Split(Inhalt, ".")
                sMerkHierNr(1) = asplit(0)
                sMerkHierNr(2) = asplit(1)
                sMerkHierNr(3) = asplit(2)
                sMerkHierNr(4) = asplit(3)
                sMerkHierNr(5) = asplit(4)
            End If


            ' Single-level fields fill one slot each; indexes 1 to 5 are used and slot 0 is left
            ' unused.
            Select Case UCase(FeldVar.DataFeld)
                Case "HIER1NR"
                    sMerkHierNr(1) = Inhalt
                Case "HIER1BEZ"
                    sMerkHierB(1) = Inhalt
                Case "HIER1TITEL"
                    sMerkHierT(1) = Inhalt
                Case "HIER2NR"
                    sMerkHierNr(2) = Inhalt
                Case "HIER2BEZ"
                    sMerkHierB(2) = Inhalt
                Case "HIER2TITEL"
                    sMerkHierT(2) = Inhalt
                Case "HIER3NR"
                    sMerkHierNr(3) = Inhalt
                Case "HIER3BEZ"
                    sMerkHierB(3) = Inhalt
                Case "HIER3TITEL"
                    sMerkHierT(3) = Inhalt
                Case "HIER4NR"
                    sMerkHierNr(4) = Inhalt
                Case "HIER4BEZ"
                    sMerkHierB(4) = Inhalt
                Case "HIER4TITEL"
                    sMerkHierT(4) = Inhalt
                Case "HIER5NR"
                    sMerkHierNr(5) = Inhalt
                Case "HIER5BEZ"
                    sMerkHierB(5) = Inhalt
                Case "HIER5TITEL"
                    sMerkHierT(5) = Inhalt
            End Select

            ' After every LV-LISTE call with a non-empty value, each level whose number,
            ' designation and title are all non-empty is handed to InhaltHierMerken. A level that
            ' stays complete is handed over again on later calls.
            For i = 1 To 5
                If sMerkHierT(i) <> "" And sMerkHierNr(i) <> "" And sMerkHierB(i) <> "" Then
                    Call InhaltHierMerken(i)
                End If
            Next
        End If

List_Inhalt_Merken_Err:

    End Sub

    Structure CollectMaxMin
        Dim MaxGruppe As Integer
        Dim MinGruppe As Integer
    End Structure

    ' Ergebnistyp
    Structure FeldType
        '*Bereich 1*
        Dim feldname As String 'special1
        Dim Used As Integer
        Dim FeldTyp As Short
        'bei Text
        Dim FeldText As String
        Dim FontName As String
        'bei Font
        Dim FontBold As Short
        Dim FontSize As Short
        Dim FontItalic As Short
        Dim FontUnderline As Short
        Dim FontStrikethru As Short
        Dim Align As Short
        Dim Farbe As Integer
        'Neu 08.03.2000
        Dim Tag As String 'Special4 für Bilder!

        '*Bereich 2*
        'bei der Verbindung zu Lies
        Dim DataFeld As String
        Dim DataType As Short
        Dim sTabelle As String

        '*Bereich 3*
        'für StatusScreen
        Dim Top As Single
        Dim Left As Single
        Dim Width As Single
        Dim Height As Single
        Dim Gruppe As Short 'Formular-ID
        ''' <summary>
        ''' VBild holds the picture name, a picture variable and its rectangle for picture fields.
        ''' </summary>
        Dim VBild As VirtualPicture
        Dim Format As String
        Dim Collect As Short
        Dim Shape As Short
        Dim BorderStyle As Short
        Dim FillStyle As Short
        Dim BorderWidth As Short
        'Neu 28.09.98
        Dim PictureLoaded As Short
        'Neu 30.03.99
        Dim PrintGruppExact As Short
        'Neu 30.03.99
        Dim DruckNotNull As Short
        'Neu 12.02.01
        Dim LookGrupAhead As Short
        'neu 03.06.2001
        Dim FeldRefNr As Short

        'NEU 27.01.1999
        Dim IstNull As Short
        Dim IstSummenFeld As Short
        Dim ForcePageBreak As Short

        'Neu 06.02.2001
        Dim Firstprinted As Short
        Dim LineDelete As Short
        'Neu 24.03.2003
        Dim nPurHead As Short 'nur Drucken auf Erstkopf
        ''' <summary>
        ''' ListTypid marks the level used for the compilation list, as its own comment notes.
        ''' </summary>
        Dim ListTypid As Short 'Für Zustellungsliste level = 1(X Für Pax)

    End Structure

    ''' <summary>
    ''' The bytes are decoded with the platform's default encoding. Nothing yields an empty string
    ''' rather than an error.
    ''' </summary>
    Public Function ByteArrayToTextString(ByRef Barr As Byte()) As String
        Dim newenc As Encoding = Encoding.Default

        Dim s As String
        If Barr Is Nothing Then
            s = ""
        Else
            s = newenc.GetString(Barr)
        End If

        ByteArrayToTextString = s
    End Function

    ''' <summary>
    ''' Four integer edges of a rectangle; VirtualPicture uses it for the picture's position.
    ''' </summary>
    Public Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim bottom As Integer
    End Structure

    Public Structure VirtualPicture
        Dim BildName As String
        Dim BildVar As Short
        Dim PicRect As RECT
    End Structure

    ''' <summary>
    ''' Holds letterhead watermark fields and a header offset. When no collection is passed in, an
    ''' empty one is created, so Fields is not Nothing right after construction.
    ''' </summary>
    Private Class clsFirmenKopfWaterMark
        Property Fields As Collection
        Property TopHeader As Double
        Sub New(Optional Felder As Collection = Nothing)
            If Felder Is Nothing Then
                Fields = New Collection
            Else
                Fields = Felder
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Describes one part of a split print job: the list it belongs to, its record range, its
    ''' document number, its start page and its page count. Both flags default to False.
    ''' </summary>
    Public Class PartialDocumentInfo
        Public Property ListId As Integer
        Public Property ListDruckNr As Integer
        Public Property StartRecord As Integer
        Public Property EndRecord As Integer
        Public Property DocNumber As Integer
        Public Property StartPage As Integer
        Public Property IsFirstDocumentInList As Boolean = False
        Public Property StartsWithBreak As Boolean = False
        Public Property PageCount As Integer
    End Class

End Class
