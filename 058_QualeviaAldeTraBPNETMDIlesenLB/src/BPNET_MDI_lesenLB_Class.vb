' Reads catalogue positions from a file into memory and writes them into a catalogue database.
' ClassMDIEinlesen resets a header object and an element collection and hands both to
' ClassSiradosMDIImport, which fills them. ClassLBWorkVaris carries the settings of one import:
' the target file, group numbers, price flags and sketch paths. ClassLBImport reads those settings
' on every call. LBDateiHandling deletes and recreates the target file in new mode, so it has to
' run before any position is saved through saveRecord_LB. saveRecord_LB stores each text row and
' queues its prices in two collections, which Preise_Write_in_DB writes in one batch and
' Clear_Preise_Collection empties.
Imports System.Text
Imports System.Collections.Generic
Imports Qualevia.Allgemein.DB

''' <summary>
''' Plain property bag for the header values of an import run; ImportFromMDIFile creates a fresh one
''' per run and passes it to the reader, and nothing here checks or converts the strings.
''' </summary>
Public Class ClassSiradosHeader
    Private strfCDID As String
    Private strfCDINFO As String
    Private strfKATNAME As String
    Private strfSTAND As String
    Private strfFORMAT As String
    Private strfWAEHRUNG As String
    Private strfZTV As String

    Public Property ZTV() As String
        Get
            Return strfZTV
        End Get
        Set(ByVal Value As String)
            strfZTV = Value
        End Set
    End Property
    Public Property CDID() As String
        Get
            Return strfCDID
        End Get
        Set(ByVal Value As String)
            strfCDID = Value
        End Set
    End Property
    Public Property CDINFO() As String
        Get
            Return strfCDINFO
        End Get
        Set(ByVal Value As String)
            strfCDINFO = Value
        End Set
    End Property
    Public Property KATNAME() As String
        Get
            Return strfKATNAME
        End Get
        Set(ByVal Value As String)
            strfKATNAME = Value
        End Set
    End Property
    Public Property STAND() As String
        Get
            Return strfSTAND
        End Get
        Set(ByVal Value As String)
            strfSTAND = Value
        End Set
    End Property
    Public Property FORMAT() As String
        Get
            Return strfFORMAT
        End Get
        Set(ByVal Value As String)
            strfFORMAT = Value
        End Set
    End Property
    Public Property WAEHRUNG() As String
        Get
            Return strfWAEHRUNG
        End Get
        Set(ByVal Value As String)
            strfWAEHRUNG = Value
        End Set
    End Property
End Class


''' <summary>
''' One imported catalogue position with its texts, identifiers and prices. saveRecord_LB reads it
''' to build the text row. Preise_Write_in_Collection turns the range and calculation prices into
''' price columns, and LBPreisTeile_Write_in_Collection turns Material, Lohn and Geraet into price
''' parts.
''' </summary>
<Serializable()> Public Class ClassSiradosLB
    Implements IClassSiradosLB

    Private strfNummer As String
    Private strfKurztext As String
    ''' <summary>
    ''' Only the first 255 characters of this note reach the stored text row.
    ''' </summary>
    Private strfHinweistext As String
    Private strfLangtext As String
    ''' <summary>
    ''' Becomes the Key of the text row, which updateWorkLB uses to find rows that already exist.
    ''' </summary>
    Private strfPositionsNummer As String
    ''' <summary>
    ''' Kept as text but converted with CInt in saveRecord_LB, so it has to hold an integer string;
    ''' empty or non-numeric text raises an exception there.
    ''' </summary>
    Private strfPositionsID As String
    Private strfEinheit As String
    ''' <summary>
    ''' Stored as DinNrNeu06, and the 2018 variant as Din18; both are also copied onto existing rows
    ''' on update.
    ''' </summary>
    Private strfKG276 As String
    Private strfKG276_2018 As String
    ''' <summary>
    ''' Copied unchanged into the Zeit field of the text row, and carried over on update.
    ''' </summary>
    Private dblfZeit As Double
    ''' <summary>
    ''' The three range prices become price columns 1, 2 and 3 when VonMittelBisPreisVorhanden is
    ''' set; each Double goes through CDec there.
    ''' </summary>
    Private dblfvonPreis As Double
    Private dblfMittelPreis As Double
    Private dblfBisPreis As Double
    ''' <summary>
    ''' Becomes column 4 next to the range prices, or column 1 on its own, when KalkPreisVorhanden
    ''' is set.
    ''' </summary>
    Private dblfKalkulationspreis As Double
    Private intfLevel As Integer
    ''' <summary>
    ''' Material, Lohn and Geraet fill PreisTeil1 to PreisTeil3 of the first price column and also
    ''' the three LB_Preisteile rows; zero in all three suppresses those rows.
    ''' </summary>
    Private dblfLohn As Double
    Private dblfMaterial As Double
    Private dblfGeraet As Double
    Private strfSkizzenName As String
    Private strfStichwort As String


    ''' <summary>
    ''' The only property here without an interface mapping, so code working through IClassSiradosLB
    ''' cannot read the sketch name; saveRecord_LB reads it from the concrete class.
    ''' </summary>
    Public Property SkizzenName As String
        Get
            Return strfSkizzenName
        End Get
        Set(ByVal Value As String)
            strfSkizzenName = Value
        End Set
    End Property

    Public Property Lohn As Double Implements IClassSiradosLB.Lohn
        Get
            Return dblfLohn
        End Get
        Set(ByVal Value As Double)
            dblfLohn = Value
        End Set
    End Property

    Public Property Material As Double Implements IClassSiradosLB.Material
        Get
            Return dblfMaterial
        End Get
        Set(ByVal Value As Double)
            dblfMaterial = Value
        End Set
    End Property

    Public Property Geraet As Double Implements IClassSiradosLB.Geraet
        Get
            Return dblfGeraet
        End Get
        Set(ByVal Value As Double)
            dblfGeraet = Value
        End Set
    End Property

    Public Property Nummer As String Implements IClassSiradosLB.Nummer
        Get
            Return strfNummer
        End Get
        Set(ByVal Value As String)
            strfNummer = Value
        End Set
    End Property

    Public Property Kurztext As String Implements IClassSiradosLB.Kurztext
        Get
            Return strfKurztext
        End Get
        Set(ByVal Value As String)
            strfKurztext = Value
        End Set
    End Property

    Public Property Hinweistext As String Implements IClassSiradosLB.Hinweistext
        Get
            Return strfHinweistext
        End Get
        Set(ByVal Value As String)
            strfHinweistext = Value
        End Set
    End Property

    Public Property Langtext As String Implements IClassSiradosLB.Langtext
        Get
            Return strfLangtext
        End Get
        Set(ByVal Value As String)
            strfLangtext = Value
        End Set
    End Property

    Public Property PositionsNummer As String Implements IClassSiradosLB.PositionsNummer
        Get
            Return strfPositionsNummer
        End Get
        Set(ByVal Value As String)
            strfPositionsNummer = Value
        End Set
    End Property

    Public Property PositionsID As String Implements IClassSiradosLB.PositionsID
        Get
            Return strfPositionsID
        End Get
        Set(ByVal Value As String)
            strfPositionsID = Value
        End Set
    End Property

    Public Property Einheit As String Implements IClassSiradosLB.Einheit
        Get
            Return strfEinheit
        End Get
        Set(ByVal Value As String)
            strfEinheit = Value
        End Set
    End Property

    Public Property KG276 As String Implements IClassSiradosLB.KG276
        Get
            Return strfKG276
        End Get
        Set(ByVal Value As String)
            strfKG276 = Value
        End Set
    End Property
    Public Property KG276_2018 As String Implements IClassSiradosLB.KG276_2018
        Get
            Return strfKG276_2018
        End Get
        Set(ByVal Value As String)
            strfKG276_2018 = Value
        End Set
    End Property

    Public Property Zeit As Double Implements IClassSiradosLB.Zeit
        Get
            Return dblfZeit
        End Get
        Set(ByVal Value As Double)
            dblfZeit = Value
        End Set
    End Property

    Public Property vonPreis As Double Implements IClassSiradosLB.vonPreis
        Get
            Return dblfvonPreis
        End Get
        Set(ByVal Value As Double)
            dblfvonPreis = Value
        End Set
    End Property

    Public Property MittelPreis As Double Implements IClassSiradosLB.MittelPreis
        Get
            Return dblfMittelPreis
        End Get
        Set(ByVal Value As Double)
            dblfMittelPreis = Value
        End Set
    End Property

    Public Property BisPreis As Double Implements IClassSiradosLB.BisPreis
        Get
            Return dblfBisPreis
        End Get
        Set(ByVal Value As Double)
            dblfBisPreis = Value
        End Set
    End Property

    Public Property Level As Integer Implements IClassSiradosLB.Level
        Get
            Return intfLevel
        End Get
        Set(ByVal Value As Integer)
            intfLevel = Value
        End Set
    End Property

    Public Property Kalkulationspreis As Double Implements IClassSiradosLB.Kalkulationspreis
        Get
            Return dblfKalkulationspreis
        End Get
        Set(ByVal Value As Double)
            dblfKalkulationspreis = Value
        End Set
    End Property

    Public Property Stichwort As String Implements IClassSiradosLB.Stichwort
        Get
            Return strfStichwort
        End Get
        Set(value As String)
            strfStichwort = value
        End Set
    End Property


End Class

''' <summary>
''' Owns the header and element cache of one import and lets callers read them after
''' ImportFromMDIFile has run.
''' </summary>
Public Class ClassMDIEinlesen
    ''' <summary>
    ''' Created once with the instance and then cleared, not replaced, on each import, so references
    ''' taken earlier from ElementCache see the new contents. A collection set through the setter is
    ''' cleared and filled by the next import.
    ''' </summary>
    Private _ElementCache As New Collection

    Private _SIRAHeader As ClassSiradosHeader
    ''' <summary>
    ''' Nothing until the first ImportFromMDIFile call.
    ''' </summary>
    Public Property SIRAHeader() As ClassSiradosHeader
        Get
            Return _SIRAHeader
        End Get
        Set(ByVal value As ClassSiradosHeader)
            _SIRAHeader = value
        End Set
    End Property

    Public Property ElementCache() As Collection
        Get
            Return _ElementCache
        End Get
        Set(ByVal value As Collection)
            _ElementCache = value
        End Set
    End Property

    ''' <summary>
    ''' Starts every import from an empty state: a new header object and an emptied cache, both
    ''' passed to CreateElementsFromMDIFile to fill. bASCII and myWorkVar are passed through
    ''' unchanged. A header obtained from SIRAHeader before the call keeps its old values, because a
    ''' new object replaces it.
    ''' </summary>
    Public Sub ImportFromMDIFile(ByVal filename As String, ByVal bASCII As Boolean, ByRef myWorkVar As ClassLBWorkVaris)
        _SIRAHeader = New ClassSiradosHeader
        Dim LBImport As New ClassSiradosMDIImport
        _ElementCache.Clear()

        Call LBImport.CreateElementsFromMDIFile(_ElementCache, filename, _SIRAHeader, bASCII, myWorkVar)

    End Sub


End Class

''' <summary>
''' Settings for one catalogue import, shared by the ClassLBImport methods that build rows. Most
''' fields are only read there, but LBInhalt_LBTabelle_Write writes ID_LBTabelle back so that
''' Untertitel_Tabelle_Write can link to it.
''' </summary>
Public Class ClassLBWorkVaris
    ''' <summary>
    ''' Full path of the target database file. Every record written by ClassLBImport uses it as
    ''' FullDatabaseName, and LBDateiHandling deletes or creates the file at this path.
    ''' </summary>
    Private strfLBPfadDatei As String
    ''' <summary>
    ''' Becomes the SelNr of a newly saved text row. On update an existing row keeps its own SelNr,
    ''' and a row added beside NoUpdate rows gets a number computed from theirs.
    ''' </summary>
    Private dblfSelNr As Double
    ''' <summary>
    ''' Group and subgroup numbers are stored as given and also combined into the padded
    ''' eight-character UgUt key.
    ''' </summary>
    Private strfUGNr As String
    Private strfUTNr As String
    ''' <summary>
    ''' Only the value "N" makes Preise_Write_in_Collection queue price rows; it is also stored on
    ''' each new text row.
    ''' </summary>
    Private strfPosKZ As String

    Private strfLBNummer As String
    Private strfLBBezeichnung As String
    Private strfTextQuelle As String
    Private strfWaehrung As String
    ''' <summary>
    ''' Zero until LBInhalt_LBTabelle_Write stores the ID of the row it saved;
    ''' Untertitel_Tabelle_Write links subtitle rows to this value.
    ''' </summary>
    Private intfID_LBTabelle As Integer
    Private strfUGUT_Bezeichnung As String
    ''' <summary>
    ''' Together with blnfVonMittelBisPreisVorhanden this decides the price column layout in both
    ''' PreisNamen_Write and Preise_Write_in_Collection, so both read the same pair to keep column
    ''' names and prices aligned.
    ''' </summary>
    Private blnfKalkPreisVorhanden As Boolean
    Private blnfVonMittelBisPreisVorhanden As Boolean
    ''' <summary>
    ''' Stored as the Datum of every queued price row.
    ''' </summary>
    Private dtmfDatum_Stand As Date
    Private strfSkizzenDateiExtension As String
    Private strfSkizzenDateiPfad As String
    Private strfVonSkizzenPfad As String
    ''' <summary>
    ''' When set, saveRecord_LB copies each non-blank sketch file from VonSkizzenPfad; when clear,
    ''' the text row gets no picture file name at all.
    ''' </summary>
    Private blnfSkizzenKopieren As Boolean
    ''' <summary>
    ''' Catalogue note, stored as ANSI bytes in LBInfo by LBInfo_Write when it is not empty.
    ''' </summary>
    Private strfHinweisText As String
    Private strfCDInfo As String
    Private shtfBreiteNormalposition As Short
    Private shtfBreiteVorbemerkung As Short


    ' Zentral #14FEB06
    Public Property BreiteNormalposition() As Short
        Get
            Return shtfBreiteNormalposition
        End Get
        Set(ByVal Value As Short)
            shtfBreiteNormalposition = Value
        End Set
    End Property
    Public Property BreiteVorbemerkung() As Short
        Get
            Return shtfBreiteVorbemerkung
        End Get
        Set(ByVal Value As Short)
            shtfBreiteVorbemerkung = Value
        End Set
    End Property

    Public Property CDInfo As String
        Get
            Return strfCDInfo
        End Get
        Set(ByVal Value As String)
            strfCDInfo = Value
        End Set
    End Property


    Public Property HinweisText As String
        Get
            Return strfHinweisText
        End Get
        Set(ByVal Value As String)
            strfHinweisText = Value
        End Set
    End Property
    Public Property SkizzenKopieren As Boolean
        Get
            Return blnfSkizzenKopieren
        End Get
        Set(ByVal Value As Boolean)
            blnfSkizzenKopieren = Value
        End Set
    End Property

    Public Property VonSkizzenPfad As String
        Get
            Return strfVonSkizzenPfad
        End Get
        Set(ByVal Value As String)
            strfVonSkizzenPfad = Value
        End Set
    End Property
    Public Property SkizzenDateiPfad As String
        Get
            Return strfSkizzenDateiPfad
        End Get
        Set(ByVal Value As String)
            strfSkizzenDateiPfad = Value
        End Set
    End Property
    Public Property SkizzenDateiExtension As String
        Get
            Return strfSkizzenDateiExtension
        End Get
        Set(ByVal Value As String)
            strfSkizzenDateiExtension = Value
        End Set
    End Property
    Public Property VonMittelBisPreisVorhanden As Boolean
        Get
            Return blnfVonMittelBisPreisVorhanden
        End Get
        Set(ByVal Value As Boolean)
            blnfVonMittelBisPreisVorhanden = Value
        End Set
    End Property
    Public Property KalkPreisVorhanden As Boolean
        Get
            Return blnfKalkPreisVorhanden
        End Get
        Set(ByVal Value As Boolean)
            blnfKalkPreisVorhanden = Value
        End Set
    End Property
    Public Property UGUT_Bezeichnung As String
        Get
            Return strfUGUT_Bezeichnung
        End Get
        Set(ByVal Value As String)
            strfUGUT_Bezeichnung = Value
        End Set
    End Property


    Public Property ID_LBTabelle As Integer
        Get
            Return intfID_LBTabelle
        End Get
        Set(ByVal Value As Integer)
            intfID_LBTabelle = Value
        End Set
    End Property

    Public Property Waehrung As String
        Get
            Return strfWaehrung
        End Get
        Set(ByVal Value As String)
            strfWaehrung = Value
        End Set
    End Property
    Public Property LBNummer As String
        Get
            Return strfLBNummer
        End Get
        Set(ByVal Value As String)
            strfLBNummer = Value
        End Set
    End Property

    Public Property LBBezeichnung As String
        Get
            Return strfLBBezeichnung
        End Get
        Set(ByVal Value As String)
            strfLBBezeichnung = Value
        End Set
    End Property

    Public Property TextQuelle As String
        Get
            Return strfTextQuelle
        End Get
        Set(ByVal Value As String)
            strfTextQuelle = Value
        End Set
    End Property
    Public Property LBPfadDatei As String
        Get
            Return strfLBPfadDatei
        End Get
        Set(ByVal Value As String)
            strfLBPfadDatei = Value
        End Set
    End Property
    Public Property SelNr As Double
        Get
            Return dblfSelNr
        End Get
        Set(ByVal Value As Double)
            dblfSelNr = Value
        End Set
    End Property
    Public Property UGNr As String
        Get
            Return strfUGNr
        End Get
        Set(ByVal Value As String)
            strfUGNr = Value
        End Set
    End Property
    Public Property UTNr As String
        Get
            Return strfUTNr
        End Get
        Set(ByVal Value As String)
            strfUTNr = Value
        End Set
    End Property
    Public Property PosKZ As String
        Get
            Return strfPosKZ
        End Get
        Set(ByVal Value As String)
            strfPosKZ = Value
        End Set
    End Property
    Public Property Datum_Stand As Date
        Get
            Return dtmfDatum_Stand
        End Get
        Set(ByVal Value As Date)
            dtmfDatum_Stand = Value
        End Set
    End Property
End Class

''' <summary>
''' Writes imported positions into a catalogue database. Price and price-part rows are not saved per
''' position but queued in two collections that live as long as the instance. They wait there until
''' Preise_Write_in_DB writes them and Clear_Preise_Collection empties them; without the clear, the
''' next write would include this run's rows again.
''' </summary>
Public Class ClassLBImport
    Private _locPreiseCollection As New Collection
    Private _locLBPreisteileCollection As New Collection

    ''' <summary>
    ''' Saves one text row with fixed sample values to a fixed file; its UgUt1 value shows the
    ''' padded eight-character format that saveRecord_LB builds.
    ''' </summary>
    Public Sub Test()
        Dim smydata As New cBaseTEXTE

        smydata.FullDatabaseName = "c:\weg\010_HOC.BP3LB"
        smydata.Untergewerk = "0"
        smydata.UTNr = "97"
        smydata.UgUt1 = "   0  97"
        smydata.Dimension = "Stck"
        smydata.Kurztext = "blbabla Text"
        smydata.SelNr = 15
        smydata.Key = "12345678"


        smydata.Speichern()

    End Sub

    ''' <summary>
    ''' Builds a cBaseTEXTE row from one position and the shared settings, then inserts it or merges
    ''' it through updateWorkLB. Afterwards it queues the prices for the ID of that row. Returns
    ''' False in every case.
    ''' </summary>
    Public Function saveRecord_LB(locPOS As ClassSiradosLB, clssWorkVar As ClassLBWorkVaris, bUpdate As Boolean) As Boolean
        Dim mobjWorkFunc As New ClassWorkingFunctions
        Dim smydata As New cBaseTEXTE

        smydata.SelNr = clssWorkVar.SelNr
        ' Each part is trimmed and left-padded to four characters, e.g. UGNr "0" and UTNr "97"
        ' give "   0" and "  97", so the key is "   0  97".
        Dim sUgUt As String = Trim(clssWorkVar.UGNr).PadLeft(4) & Trim(clssWorkVar.UTNr).PadLeft(4)

        smydata.FullDatabaseName = clssWorkVar.LBPfadDatei
        smydata.Untergewerk = clssWorkVar.UGNr
        smydata.UTNr = clssWorkVar.UTNr
        smydata.UgUt1 = sUgUt
        smydata.Dimension = locPOS.Einheit
        smydata.Kurztext = locPOS.Kurztext
        smydata.Key = locPOS.PositionsNummer
        smydata.Zeit = locPOS.Zeit
        ' CInt raises an exception if PositionsID is empty or not an integer string, before
        ' anything is saved.
        smydata.SiraDosId = CInt(locPOS.PositionsID)
        smydata.PosKZ = clssWorkVar.PosKZ

        smydata.DinNrNeu06 = locPOS.KG276
        smydata.Din18 = locPOS.KG276_2018
        ' Left caps the note at 255 characters; a 300-character Hinweistext keeps only its first
        ' 255.
        smydata.Hinweis = Left(locPOS.Hinweistext, 255)

        'Skizzen Kopieren #14FEB06
        If clssWorkVar.SkizzenKopieren Then
            smydata.BildDatei = (locPOS.SkizzenName)
            If smydata.BildDatei IsNot Nothing Then
                If smydata.BildDatei.Trim() <> "" Then
                    mobjWorkFunc.SkizzenCopy(clssWorkVar.VonSkizzenPfad, smydata.BildDatei)
                End If
            End If
        End If

        ' The long text is stored as bytes in the system ANSI code page, as the catalogue and the
        ' text editor read them, and LangtextKZ is set to -1 only when there is text. A Nothing or
        ' empty Langtext leaves both fields unset.
        If locPOS.Langtext IsNot Nothing Then
            If locPOS.Langtext <> "" Then
                Dim u8enc As Encoding = Encoding.Default
                Dim bytes As Byte() = u8enc.GetBytes(locPOS.Langtext)
                smydata.Langtext = bytes
                smydata.LangtextKZ = -1
            End If
        End If
        ' Stamped with the current time on both the insert and the update path; updateWorkLB also
        ' stamps the rows it changes.
        smydata.Aktualisierung = Date.Now()
        smydata.Stichwort = locPOS.Stichwort

        ' In update mode updateWorkLB chooses between inserting and changing rows with the same
        ' Key; otherwise Speichern runs directly without looking for existing rows.
        If bUpdate = True Then
            updateWorkLB(smydata)
        Else
            smydata.Speichern()
        End If


        ' Prices are queued, not written, using the ID that smydata carries after saving; in
        ' update mode that is the ID updateWorkLB placed on it.
        Preise_Write_in_Collection(locPOS, clssWorkVar, smydata.ID)  '11JUN06
        LBPreisTeile_Write_in_Collection(locPOS, clssWorkVar, smydata.ID)  '03FEB12


        smydata = Nothing
        Return False

    End Function

    ''' <summary>
    ''' Merges a position into rows that share its Key. If no such row exists, the new row is saved
    ''' as it is. If every matching row is flagged NoUpdate, a new row is inserted with a SelNr
    ''' derived from the last flagged row, and the flagged rows stay untouched. Otherwise each
    ''' matching row without NoUpdate gets the new texts, time and numbers and is saved again. No
    ''' result value is assigned.
    ''' </summary>
    Private Function updateWorkLB(Neu_loctexte As cBaseTEXTE) As Boolean
        Dim newUpdateSelNr As Double
        Dim oldUpdateSelNr As Double
        Dim addNewDKZ As Boolean

        Dim mobjWorkFunc As New ClassWorkingFunctions

        Dim loctextColl As Collection
        ' Single quotes in the Key are doubled so the value stays inside the SQL string literal,
        ' e.g. 12'A becomes 12''A.
        loctextColl = BPDBEngine.GetObjectResultColl(Neu_loctexte.FullDatabaseName, GetType(cBaseTEXTE), "[Key]='" & Replace(Neu_loctexte.Key, "'", "''") & "'", "", Nothing, Nothing)

        ' After this insert the collection is still empty, so the loops below do nothing and
        ' addNewDKZ stays False.
        If loctextColl.Count < 1 Then  'noch nicht in DB vorhanden
            'dann schnell reinschreiben
            Neu_loctexte.Speichern()
        End If

        ' The loop stops at the first row without NoUpdate, so addNewDKZ ends True only when all
        ' rows are flagged; oldUpdateSelNr then holds the SelNr of the last row in collection
        ' order.
        For Each loctexte As cBaseTEXTE In loctextColl
            If loctexte.NoUpdate = True Then
                oldUpdateSelNr = loctexte.SelNr
                addNewDKZ = True 'es wird ein Eintrag neu angelegt
            Else
                addNewDKZ = False
                Exit For
            End If
        Next


        If addNewDKZ = True Then
            newUpdateSelNr = mobjWorkFunc.NextSelNr(oldUpdateSelNr, Neu_loctexte.FullDatabaseName)
            ' NextSelNr finds the number following oldUpdateSelNr in this file, and
            ' dGetNeueLfdNrZwischen is given both to produce the SelNr of the inserted row.
            newUpdateSelNr = mobjWorkFunc.dGetNeueLfdNrZwischen(oldUpdateSelNr, newUpdateSelNr, False)
            Neu_loctexte.ID = 0
            Neu_loctexte.SelNr = newUpdateSelNr
            Neu_loctexte.Speichern()
        Else
            For Each loctexte As cBaseTEXTE In loctextColl
                If loctexte.NoUpdate <> True Then
                    ' Only these fields are copied; Hinweis, PosKZ, BildDatei, LangtextKZ and
                    ' SelNr of the stored row keep their old values.
                    loctexte.Dimension = Neu_loctexte.Dimension
                    loctexte.Kurztext = Neu_loctexte.Kurztext
                    loctexte.DinNrNeu06 = Neu_loctexte.DinNrNeu06
                    loctexte.Din18 = Neu_loctexte.Din18
                    loctexte.Zeit = Neu_loctexte.Zeit
                    loctexte.SiraDosId = Neu_loctexte.SiraDosId
                    loctexte.Aktualisierung = Date.Now
                    loctexte.Langtext = Neu_loctexte.Langtext
                    loctexte.Stichwort = Neu_loctexte.Stichwort
                    loctexte.Speichern()
                    ' The prices that saveRecord_LB collects next belong to the updated row.
                    Neu_loctexte.ID = loctexte.ID
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Prepares the target file before positions are saved. New mode deletes any file at
    ''' LBPfadDatei, prepares it again with LBStruk.bp3lb and registers the catalogue. Update mode
    ''' does the same preparation only when the file is missing, and may add an ID field to LBInfo.
    ''' Both modes then write LBInfo and the price column names.
    ''' </summary>
    Public Function LBDateiHandling(ByVal locPOS As ClassSiradosLB, ByRef clssWorkVar As ClassLBWorkVaris, bUpdate As Boolean) As Boolean

        If bUpdate = False Then                                            'neu anlegen immer
            If UexistNet(clssWorkVar.LBPfadDatei, False, False) = True Then  'wenn es Projekt schon gibt, alte Datei killen!
                UnserKillNET(clssWorkVar.LBPfadDatei, False, False, False)
            End If
            DateiVorhandenOrStruktur(clssWorkVar.LBPfadDatei, "LBStruk.bp3lb")
            ' Any LBTabelle row with this DBName is removed, with its Untertitel rows, before
            ' LBInhalt_LBTabelle_Write saves a new one and stores its ID in clssWorkVar.
            Call LBInhalt_MuckOut(locPOS.Nummer & "_" & clssWorkVar.TextQuelle)
            Call LBInhalt_LBTabelle_Write(clssWorkVar)  'nur Anlegen, da sonst beim Update bereits vorhandene LB gelöscht und neu angelegt wird
        Else
            If UexistNet(clssWorkVar.LBPfadDatei, False, False) = False Then 'wenn es Projekt noch nicht gibt, dann anlegen
                DateiVorhandenOrStruktur(clssWorkVar.LBPfadDatei, "LBStruk.bp3lb")
                Call LBInhalt_MuckOut(locPOS.Nummer & "_" & clssWorkVar.TextQuelle)
                Call LBInhalt_LBTabelle_Write(clssWorkVar)  'nur Anlegen, da sonst beim Update bereits vorhandene LB gelöscht und neu angelegt wird
            End If
            ' LBInfo Struktur update #23Mai09
            If BPDBEngine.GETDBMode() = 1 Then
                ' Only in database mode 1, and only when LBInfo has no ID column yet: the column
                ' is added as a required auto-increment primary key with an index named PrimaryID,
                ' and then a cBaseLBInfo with ID -1 is loaded.
                If Not BPDBEngine.FieldExist(clssWorkVar.LBPfadDatei, "LBInfo", "ID") Then
                    Dim secondField As New DBFieldProp()
                    secondField.IsAutoIncrement = True
                    secondField.IsDBFieldAttr = True
                    secondField.IsPrimeryKey = True
                    secondField.IsRequired = True
                    secondField.IsSecondaryKey = True
                    secondField.Name = "ID"
                    secondField.Type = GetType(Integer)
                    BPDBEngine.CreateField(clssWorkVar.LBPfadDatei, "LBInfo", secondField)
                    BPDBEngine.CreateIndex(clssWorkVar.LBPfadDatei, "LBInfo", "ID", "PrimaryID", True)

                    Dim newDelLBInfo As New cBaseLBInfo
                    newDelLBInfo.FullDatabaseName = clssWorkVar.LBPfadDatei
                    newDelLBInfo.ID = -1
                    newDelLBInfo.Laden()

                End If
            End If


        End If

        ' LBInfo für Gaeb Import immer neu anlegen #11JUN06
        Call LBInfo_Write(clssWorkVar, bUpdate)
        ' Column names are saved in both modes, from the same price flags that
        ' Preise_Write_in_Collection reads later.
        Call PreisNamen_Write(clssWorkVar)

    End Function

    ''' <summary>
    ''' Looks up the LBTabelle row by DBName. When one is found (ID above zero), it deletes that
    ''' row's Untertitel rows with direct SQL before deleting the row itself, so no subtitle row
    ''' keeps pointing at a removed ID. An unknown name changes nothing.
    ''' </summary>
    Public Function LBInhalt_MuckOut(ByVal sDBName As String) As Boolean
        Dim SQLstm As String = ""
        Dim loctabLeist As New cBaseLBTabelle

        loctabLeist.DBName = sDBName
        loctabLeist.Laden()
        If loctabLeist.ID > 0 Then
            ' The ID is an Integer read from the loaded row, so it goes into the statement without
            ' quoting.
            SQLstm = "DELETE FROM Untertitel WHERE LB_ID = " & loctabLeist.ID.ToString
            BPDBEngine.SetUpNonSELECT(loctabLeist.FullDatabaseName, SQLstm)
            loctabLeist.Loeschen()
        End If
    End Function

    ''' <summary>
    ''' Saves a new LBTabelle row marked as imported, with DBName built as LBNummer_TextQuelle, e.g.
    ''' "123" and "ABC" give "123_ABC". The ID of the row is then written back to ID_LBTabelle.
    ''' </summary>
    Public Function LBInhalt_LBTabelle_Write(ByRef clssWorkVar As ClassLBWorkVaris) As Boolean
        Dim loctabLeist As New cBaseLBTabelle

        loctabLeist.LBNummer = clssWorkVar.LBNummer
        loctabLeist.Bezeichnung = clssWorkVar.LBBezeichnung
        loctabLeist.TextQuelle = clssWorkVar.TextQuelle
        loctabLeist.DBName = clssWorkVar.LBNummer & "_" & clssWorkVar.TextQuelle
        loctabLeist.LbWaehrung = clssWorkVar.Waehrung
        loctabLeist.bImportiert = True
        loctabLeist.Aktualisierung = Now
        loctabLeist.Speichern()
        clssWorkVar.ID_LBTabelle = loctabLeist.ID
        loctabLeist = Nothing
    End Function

    ''' <summary>
    ''' Saves one subtitle row for the current UGNr/UTNr pair, linked to ID_LBTabelle. That ID has
    ''' to be set first by LBInhalt_LBTabelle_Write or the caller, otherwise the row is linked to 0.
    ''' Returns False in every case.
    ''' </summary>
    Public Function Untertitel_Tabelle_Write(ByRef clssWorkVar As ClassLBWorkVaris) As Boolean
        Dim mybaseUT As New cBaseUntertitel

        ' Built the same way as the UgUt1 key in saveRecord_LB, so text rows and subtitle rows
        ' carry the same eight-character value.
        Dim sUgUt As String = Trim(clssWorkVar.UGNr).PadLeft(4) & Trim(clssWorkVar.UTNr).PadLeft(4)
        mybaseUT.Untergewerk = clssWorkVar.UGNr
        mybaseUT.UTNr = clssWorkVar.UTNr
        mybaseUT.UTBez = clssWorkVar.UGUT_Bezeichnung
        mybaseUT.LB_ID = clssWorkVar.ID_LBTabelle
        mybaseUT.UgUt = sUgUt
        mybaseUT.Aktualisierung = Now
        mybaseUT.Speichern()

        Return False
    End Function

    ''' <summary>
    ''' Saves one name row per price column, with the same layout as Preise_Write_in_Collection:
    ''' range prices in columns 1 to 3, and the calculation price in column 4, or in column 1 when
    ''' there is no range.
    ''' </summary>
    Public Function PreisNamen_Write(ByRef clssWorkVar As ClassLBWorkVaris) As Boolean
        Dim smydata1 As cBasePreisNamen
        Dim mystr(4) As String
        Dim myInt As Integer
        Dim lngAnzPrSpalten As Integer

        ' Both flags give von, mittel, bis and Kalk.Preis over four columns, and only the range
        ' flag gives three columns. Only the calculation flag, or neither flag, gives the single
        ' column Kalk.Preis. In this single-line If, both statements after Then run only when the
        ' flag is set. Index 0 of mystr is not used.
        If clssWorkVar.KalkPreisVorhanden = True Then mystr(4) = "Kalk.Preis" : myInt = 4 Else myInt = 3
        If clssWorkVar.VonMittelBisPreisVorhanden = True Then
            mystr(1) = "von" : mystr(2) = "mittel" : mystr(3) = "bis"
        Else
            mystr(1) = "Kalk.Preis" : myInt = 1
        End If
        lngAnzPrSpalten = myInt
        ' myInt is reused as the loop counter after its value has been copied into
        ' lngAnzPrSpalten.
        For myInt = 1 To lngAnzPrSpalten
            smydata1 = New cBasePreisNamen()
            smydata1.FullDatabaseName = clssWorkVar.LBPfadDatei
            smydata1.SpaltenNummer = myInt
            smydata1.PreisName = mystr(myInt)
            smydata1.Aktualisierung = Now
            smydata1.Speichern()
        Next myInt
    End Function

    ''' <summary>
    ''' Writes the LBInfo record. New mode fills a fresh record with defaults, seven price part
    ''' names, the catalogue name, CDInfo and the note. Update mode loads the record whose ID comes
    ''' first in LBInfo and overwrites the name and CDInfo, plus the note when a record was found.
    ''' Both modes end with one Speichern.
    ''' </summary>
    Public Function LBInfo_Write(ByRef clssWorkVar As ClassLBWorkVaris, bUpdate As Boolean) As Boolean
        Dim locLBInfo As New cBaseLBInfo

        locLBInfo.FullDatabaseName = clssWorkVar.LBPfadDatei
        If bUpdate = False Then
            locLBInfo.AnlageDatum = Now 'das Anlagedatum der LB  '07Jan07
            ' Fixed defaults for a new catalogue: version 3.1, price column 1, SatzlockKZ 0 and
            ' MitAKS 0.
            locLBInfo.Version = "3.1"
            locLBInfo.MitAKS = 0
            locLBInfo.PreisSpalte = 1
            locLBInfo.SatzlockKZ = 0
            locLBInfo.LbWaehrung = clssWorkVar.Waehrung
            locLBInfo.Aktualisierung = Now

            ' The first three of these names match the part texts Material, Lohn and Geräte
            ' written for LB_Preisteile rows.
            locLBInfo.Preis1Bez = "Material"
            locLBInfo.Preis2Bez = "Lohn"
            locLBInfo.Preis3Bez = "Geräte"
            locLBInfo.Preis4Bez = "Transport"
            locLBInfo.Preis5Bez = "Fremdleistung"
            locLBInfo.Preis6Bez = "Sonstiges"
            locLBInfo.Preis7Bez = "Wagnis+Gewinn"

            locLBInfo.LBBezeichnung = clssWorkVar.LBBezeichnung
            locLBInfo.CDInfo = clssWorkVar.CDInfo

            'Hinweis-/langtext speichern
            If clssWorkVar.HinweisText IsNot Nothing Then
                If clssWorkVar.HinweisText <> "" Then
                    ' Like the position long text, the catalogue note is stored as bytes in the
                    ' system ANSI code page, as the catalogue and the text editor read them.
                    Dim u8enc As Encoding = Encoding.Default
                    Dim bytes As Byte() = u8enc.GetBytes(clssWorkVar.HinweisText)
                    locLBInfo.Hinweistext = bytes
                End If
            End If
        End If

        If bUpdate = True Then
            'update alte info
            Dim ubaseLB As New cBaseLBInfo
            Dim sStmt As String
            Dim SelObjtColl As List(Of Hashtable)
            Dim liID As Integer

            ubaseLB.FullDatabaseName = locLBInfo.FullDatabaseName

            ' delete dummy von Anfang an
            ubaseLB.LBBezeichnung = "DummyLBInfo"
            ubaseLB.Laden()

            ' Takes the ID of the first row the query returns; an empty LBInfo table leaves liID
            ' at 0.
            sStmt = "SELECT [" + "ID" + "] FROM [LBInfo]"

            SelObjtColl = BPDBEngine.SetUpSELECT(locLBInfo.FullDatabaseName, sStmt)

            liID = 0
            If SelObjtColl.Count > 0 Then
                liID = CInt(SelObjtColl.Item(0).Item("ID"))
            End If
            locLBInfo.ID = liID
            locLBInfo.Laden()
            locLBInfo.LBBezeichnung = clssWorkVar.LBBezeichnung
            locLBInfo.CDInfo = clssWorkVar.CDInfo
            'Hinweis-/langtext speichern
            If locLBInfo.ID > 0 Then ' keine delete dummy gefunden

                If clssWorkVar.HinweisText IsNot Nothing Then
                    If clssWorkVar.HinweisText <> "" Then
                        Dim u8enc As Encoding = Encoding.Default
                        Dim bytes As Byte() = u8enc.GetBytes(clssWorkVar.HinweisText)
                        locLBInfo.Hinweistext = bytes
                    End If
                End If
            End If
        End If

        ' In new mode the record was never loaded; in update mode it carries the ID found by the
        ' query.
        locLBInfo.Speichern()
        locLBInfo = Nothing

    End Function

    ''' <summary>
    ''' Queues cBasePreise rows for one position in _locPreiseCollection without saving them, and
    ''' only for PosKZ "N". With the range flag, von, mittel and bis go to columns 1 to 3, and the
    ''' von column also carries Material, Lohn and Geraet as PreisTeil1 to 3. The calculation price
    ''' goes to column 4 beside a range, or alone to column 1 with the price parts. With neither
    ''' flag nothing is queued.
    ''' </summary>
    Public Function Preise_Write_in_Collection(ByVal locPOS As ClassSiradosLB, ByVal clssWorkVar As ClassLBWorkVaris, ByVal PositionsID As Integer) As Boolean

        Dim loctabPreise As cBasePreise
        Dim KalkPreisVorhanden As Boolean         'gibt es Einheitsspalten?
        Dim VonMittelBisPreisVorhanden As Boolean 'gibt es Mengenspalten?

        KalkPreisVorhanden = clssWorkVar.KalkPreisVorhanden
        VonMittelBisPreisVorhanden = clssWorkVar.VonMittelBisPreisVorhanden

        ' Example: both flags set with vonPreis 10, MittelPreis 12, BisPreis 15 and
        ' Kalkulationspreis 11 queue four rows for columns 1 to 4 with prices 10, 12, 15 and 11,
        ' and only column 4 is marked KalkEP.
        If clssWorkVar.PosKZ = "N" Then
            If VonMittelBisPreisVorhanden = True Then
                '-------- Preise aufgeteilt in Apu ------------------
                'Preisteil von
                loctabPreise = New cBasePreise()
                loctabPreise.FullDatabaseName = clssWorkVar.LBPfadDatei
                loctabPreise.POSID = PositionsID       'NF#09Mai06
                loctabPreise.SpaltenNummer = 1
                ' CDec raises an OverflowException for a Double outside the Decimal range.
                loctabPreise.Preis = CDec(locPOS.vonPreis)
                'NF#13Dez06--
                loctabPreise.PreisTeil1 = CDec(locPOS.Material)
                loctabPreise.PreisTeil2 = CDec(locPOS.Lohn)
                loctabPreise.PreisTeil3 = CDec(locPOS.Geraet)


                loctabPreise.Datum = clssWorkVar.Datum_Stand
                loctabPreise.Aktualisierung = Now
                Call _locPreiseCollection.Add(loctabPreise)
                'Preisteil mittel
                loctabPreise = New cBasePreise
                loctabPreise.FullDatabaseName = clssWorkVar.LBPfadDatei
                loctabPreise.POSID = PositionsID       'NF#09Mai06
                loctabPreise.SpaltenNummer = 2
                loctabPreise.Preis = CDec(locPOS.MittelPreis)
                loctabPreise.Datum = clssWorkVar.Datum_Stand
                loctabPreise.Aktualisierung = Now
                Call _locPreiseCollection.Add(loctabPreise)
                'preisteil bis
                loctabPreise = New cBasePreise
                loctabPreise.FullDatabaseName = clssWorkVar.LBPfadDatei
                loctabPreise.POSID = PositionsID       'NF#09Mai06
                loctabPreise.SpaltenNummer = 3
                loctabPreise.Preis = CDec(locPOS.BisPreis)
                loctabPreise.Datum = clssWorkVar.Datum_Stand
                loctabPreise.Aktualisierung = Now
                Call _locPreiseCollection.Add(loctabPreise)
            End If

            If KalkPreisVorhanden = True Then
                If VonMittelBisPreisVorhanden = True Then
                    loctabPreise = New cBasePreise()
                    loctabPreise.FullDatabaseName = clssWorkVar.LBPfadDatei
                    loctabPreise.POSID = PositionsID       'NF#09Mai06
                    loctabPreise.SpaltenNummer = 4
                    loctabPreise.Preis = CDec(locPOS.Kalkulationspreis)
                    loctabPreise.KalkEP = True
                    loctabPreise.Datum = clssWorkVar.Datum_Stand
                    loctabPreise.Aktualisierung = Now
                    Call _locPreiseCollection.Add(loctabPreise)
                Else
                    loctabPreise = New cBasePreise()
                    loctabPreise.FullDatabaseName = clssWorkVar.LBPfadDatei
                    loctabPreise.POSID = PositionsID       'NF#09Mai06
                    loctabPreise.SpaltenNummer = 1
                    loctabPreise.Preis = CDec(locPOS.Kalkulationspreis)
                    loctabPreise.KalkEP = True
                    loctabPreise.Datum = clssWorkVar.Datum_Stand
                    loctabPreise.Aktualisierung = Now
                    'NF#13Dez06--
                    loctabPreise.PreisTeil1 = CDec(locPOS.Material)
                    loctabPreise.PreisTeil2 = CDec(locPOS.Lohn)
                    loctabPreise.PreisTeil3 = CDec(locPOS.Geraet)

                    Call _locPreiseCollection.Add(loctabPreise)
                End If

            End If


        End If

        Return False
    End Function

    ''' <summary>
    ''' Writes everything queued since the last Clear_Preise_Collection, prices first and then price
    ''' parts. Update mode passes both collections to UpdateSingleDBObjColl, and new mode passes
    ''' them to InsertSingleDBObjColl. The collections are not emptied here.
    ''' </summary>
    Public Function Preise_Write_in_DB(bUpdate As Boolean) As Boolean
        If bUpdate = True Then
            BPDBEngine.UpdateSingleDBObjColl(_locPreiseCollection)
            BPDBEngine.UpdateSingleDBObjColl(_locLBPreisteileCollection)
        Else
            BPDBEngine.InsertSingleDBObjColl(_locPreiseCollection, True)
            BPDBEngine.InsertSingleDBObjColl(_locLBPreisteileCollection, True)
        End If
    End Function


    ''' <summary>
    ''' Queues three price part rows (Material, Lohn, Geräte, numbered 1 to 3, all for price column
    ''' 1) when at least one amount is non-zero. Once any amount is set, the zero amounts are queued
    ''' too. Unlike Preise_Write_in_Collection, this does not check PosKZ.
    ''' </summary>
    Public Function LBPreisTeile_Write_in_Collection(ByVal locPOS As ClassSiradosLB, ByVal clssWorkVar As ClassLBWorkVaris, ByVal PositionsID As Integer) As Boolean

        Dim loctabLB_Preisteile As cBaseLB_Preisteile

        ' Example: Material 0, Lohn 12.5 and Geraet 0 queue rows with 0, 12.5 and 0; all three at
        ' 0 queue nothing.
        If locPOS.Material <> 0 Or locPOS.Lohn <> 0 Or locPOS.Geraet <> 0 Then
            'Preisteil Material
            loctabLB_Preisteile = New cBaseLB_Preisteile()
            loctabLB_Preisteile.FullDatabaseName = clssWorkVar.LBPfadDatei
            loctabLB_Preisteile.Teil_PosID = PositionsID       'NF#09Mai06
            loctabLB_Preisteile.Teil_Nr = 1
            loctabLB_Preisteile.Teil_Text = "Material"
            loctabLB_Preisteile.Teil_Preis = CDec(locPOS.Material)
            loctabLB_Preisteile.Teil_Prozente = 0
            loctabLB_Preisteile.Teil_ZeilenNr = 0
            loctabLB_Preisteile.Teil_Hauptanteil = True
            loctabLB_Preisteile.Teil_Preisspalte = 1
            loctabLB_Preisteile.Aktualisierung = Now
            Call _locLBPreisteileCollection.Add(loctabLB_Preisteile)

            'Preisteil Lohn
            loctabLB_Preisteile = New cBaseLB_Preisteile()
            loctabLB_Preisteile.FullDatabaseName = clssWorkVar.LBPfadDatei
            loctabLB_Preisteile.Teil_PosID = PositionsID       'NF#09Mai06
            loctabLB_Preisteile.Teil_Nr = 2
            loctabLB_Preisteile.Teil_Text = "Lohn"
            loctabLB_Preisteile.Teil_Preis = CDec(locPOS.Lohn)
            loctabLB_Preisteile.Teil_Prozente = 0
            loctabLB_Preisteile.Teil_ZeilenNr = 0
            loctabLB_Preisteile.Teil_Hauptanteil = True
            loctabLB_Preisteile.Teil_Preisspalte = 1
            loctabLB_Preisteile.Aktualisierung = Now
            Call _locLBPreisteileCollection.Add(loctabLB_Preisteile)

            'Preisteil Geraete
            loctabLB_Preisteile = New cBaseLB_Preisteile()
            loctabLB_Preisteile.FullDatabaseName = clssWorkVar.LBPfadDatei
            loctabLB_Preisteile.Teil_PosID = PositionsID       'NF#09Mai06
            loctabLB_Preisteile.Teil_Nr = 3
            loctabLB_Preisteile.Teil_Text = "Geräte"
            loctabLB_Preisteile.Teil_Preis = CDec(locPOS.Geraet)
            loctabLB_Preisteile.Teil_Prozente = 0
            loctabLB_Preisteile.Teil_ZeilenNr = 0
            loctabLB_Preisteile.Teil_Hauptanteil = True
            loctabLB_Preisteile.Teil_Preisspalte = 1
            loctabLB_Preisteile.Aktualisierung = Now
            Call _locLBPreisteileCollection.Add(loctabLB_Preisteile)

        End If

        Return False
    End Function

    ''' <summary>
    ''' Empties both queues so the next run starts without rows from this one; Preise_Write_in_DB
    ''' leaves them filled.
    ''' </summary>
    Public Function Clear_Preise_Collection() As Boolean
        _locPreiseCollection.Clear()    'nach dem schreiben der LB müssen wieder alle Preise gelöscht werden
        _locLBPreisteileCollection.Clear()    'nach dem schreiben der LB müssen wieder alle Preise gelöscht werden
    End Function


End Class
