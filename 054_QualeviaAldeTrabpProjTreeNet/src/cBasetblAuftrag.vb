Imports Qualevia.Allgemein.DB

''' <summary>
''' Every stored field below has the same shape: a private backing field and a public property
''' marked with IsDBFieldAttribute. No setter validates, trims or converts, so the lengths, keys and
''' flags declared in the attributes are not enforced by this class.
''' </summary>
<Qualevia.Allgemein.DB.IsSingleDBObj()> _
Public Class cBasetblAuftrag
    Inherits SingleDBObj

#Region "Portierter Code"

    'Name der Tabelle
    Private Const tabName As String = "tblAuftrag"

    Private mvarFullDatabaseName As String
    Public Overrides Property FullDatabaseName() As String
        Get
            Return (Me.mvarFullDatabaseName)
        End Get
        Set(ByVal Value As String)
            ' VB's = on strings treats Nothing and an empty string as equal. So assigning "" while
            ' the field is Nothing exits early and leaves it Nothing. Any step added after the
            ' assignment runs only on a real change.
            If Me.mvarFullDatabaseName = Value Then Exit Property
            Me.mvarFullDatabaseName = Value
        End Set
    End Property

    ''' <summary>
    ''' The table name comes from the constant, not from FullDatabaseName, so every instance maps to
    ''' tblAuftrag whatever database name is set.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName() As String
        Get
            TabellenName = tabName
        End Get

    End Property


    ''' <summary>
    ''' Flagged as primary key, auto-increment and required. Until a value is assigned it holds 0,
    ''' the Integer default.
    ''' </summary>
    Private mvarIDAuf As Integer

    ''' <summary>
    ''' AUF: Autoincrement, Eindeutigkeitsmerkmal des Datensatzes
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property IDAuf() As Integer
        Get
            Return mvarIDAuf
        End Get

        Set(ByVal Value As Integer)
            mvarIDAuf = Value
        End Set
    End Property

    Private mvarbKZLock As Short

    ''' <summary>
    ''' BKZ: Blendmerker auf den Wert 8
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bKZLock() As Short
        Get
            Return mvarbKZLock
        End Get

        Set(ByVal Value As Short)
            mvarbKZLock = Value
        End Set
    End Property

    ''' <summary>
    ''' sAufNr and nUntNr are the only fields flagged as secondary key, and both are required. The
    ''' number holds at most 8 characters per LenText; a longer value is kept here unchanged.
    ''' </summary>
    Private mvarsAufNr As String

    ''' <summary>
    ''' NRO: Hier wird die Projektnummer mit all denen abgelegt, die als Mussfelder im Projektdialog eingegeben werden müssen
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsRequired:=True, LenText:=8, IsSecondaryKey:=True)> Public Property sAufNr() As String
        Get
            Return mvarsAufNr
        End Get

        Set(ByVal Value As String)
            mvarsAufNr = Value
        End Set
    End Property

    ''' <summary>
    ''' Short, so the range is -32768 to 32767. A subproject marker of 1000, as the field's own note
    ''' gives, fits.
    ''' </summary>
    Private mvarnUntNr As Short

    ''' <summary>
    ''' NRU: Untterprojekt-kennung eines Hauptauftrages, Untterprojekt = 1000
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsRequired:=True, IsSecondaryKey:=True)> Public Property nUntNr() As Short
        Get
            Return mvarnUntNr
        End Get

        Set(ByVal Value As Short)
            mvarnUntNr = Value
        End Set
    End Property

    Private mvarsBt As String

    ''' <summary>
    ''' BTG: Zusätzliches Katalogkennzeichen innerhalb des Gewerkes
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=2)> Public Property sBt() As String
        Get
            Return mvarsBt
        End Get

        Set(ByVal Value As String)
            mvarsBt = Value
        End Set
    End Property

    ''' <summary>
    ''' LenText is 6, so the xx-xx-xx pattern from the note fits only without separators. "12-34-56"
    ''' is 8 characters; "123456" is 6.
    ''' </summary>
    Private mvarsDinNr As String

    ''' <summary>
    ''' DIN: Die DIN Nummer des Hauptauftrages, falls es sich um eine Leistungs-oder Lösung-Ausschreibung handelt, Format xx-xx-xx
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=6)> Public Property sDinNr() As String
        Get
            Return mvarsDinNr
        End Get

        Set(ByVal Value As String)
            mvarsDinNr = Value
        End Set
    End Property

    ''' <summary>
    ''' The declared length is 50 characters. That limit applies regardless of the word and
    ''' character counts in the note.
    ''' </summary>
    Private mvarsAufBez As String

    ''' <summary>
    ''' TXK: Kurzbezeichnung des Projekte,5 Wörter, 36 Zeichen
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property sAufBez() As String
        Get
            Return mvarsAufBez
        End Get

        Set(ByVal Value As String)
            mvarsAufBez = Value
        End Set
    End Property

    ''' <summary>
    ''' One field of 50 characters; three lines of 50 would need 150.
    ''' </summary>
    Private mvarsDinText As String

    ''' <summary>
    ''' TXD: Langes DIN Kurzdings: 3 x 50 Buchstaben, Bindestrich wird auch als Buchstabe erkannt
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property sDinText() As String
        Get
            Return mvarsDinText
        End Get

        Set(ByVal Value As String)
            mvarsDinText = Value
        End Set
    End Property

    ''' <summary>
    ''' Same 6-character limit as sDinNr, so the separators of xx-xx-xx do not fit here either.
    ''' </summary>
    Private mvarsDin93 As String

    ''' <summary>
    ''' DNN: Die DIN Nummer des Hauptauftrages, falls es sich um eine Leistungs-oder Lösung-Ausschreibung handelt, Format xx-xx-xx(DIN 276 Kostengliederung)
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=6)> Public Property sDin93() As String
        Get
            Return mvarsDin93
        End Get

        Set(ByVal Value As String)
            mvarsDin93 = Value
        End Set
    End Property

    Private mvarsDin93Text As String

    ''' <summary>
    ''' DNM: zugehöriger DIN kurz Text(DIN 276 Kostengliederung)
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property sDin93Text() As String
        Get
            Return mvarsDin93Text
        End Get

        Set(ByVal Value As String)
            mvarsDin93Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Money amounts are Decimal and start at 0, so an unset amount cannot be told apart from a
    ''' real zero.
    ''' </summary>
    Private mvarcyHuBau As Decimal

    ''' <summary>
    ''' EKB: Die Bruttosumme eines Hauptauftrages aus dem Hauptbau incl MWST
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyHuBau() As Decimal
        Get
            Return mvarcyHuBau
        End Get

        Set(ByVal Value As Decimal)
            mvarcyHuBau = Value
        End Set
    End Property

    Private mvarcyEfab As Decimal

    ''' <summary>
    ''' EFB: Der Positionspreis der Eigenleistungen
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyEfab() As Decimal
        Get
            Return mvarcyEfab
        End Get

        Set(ByVal Value As Decimal)
            mvarcyEfab = Value
        End Set
    End Property

    ''' <summary>
    ''' Date is a value type. An unset date is Date.MinValue, never Nothing, so a test for "no date"
    ''' has to compare with that value.
    ''' </summary>
    Private mvarDatGepr As Date

    ''' <summary>
    ''' DTG: Datum der letzten Prüfung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property DatGepr() As Date
        Get
            Return mvarDatGepr
        End Get

        Set(ByVal Value As Date)
            mvarDatGepr = Value
        End Set
    End Property

    Private mvarcySumGepr As Decimal

    ''' <summary>
    ''' SMG: Gesamtsumme nach Prüfung incl MWST
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cySumGepr() As Decimal
        Get
            Return mvarcySumGepr
        End Get

        Set(ByVal Value As Decimal)
            mvarcySumGepr = Value
        End Set
    End Property

    ''' <summary>
    ''' Rates are Single. In VB an arithmetic operation between Decimal and Single yields a Single,
    ''' so cySumGepr * sgMWSTGepr / 100 loses Decimal precision unless the rate is converted to
    ''' Decimal first. Single keeps about 7 significant digits: 1234567.89 already rounds.
    ''' </summary>
    Private mvarsgMWSTGepr As Single

    ''' <summary>
    ''' MWG: Mehrwertsteuer Prozentsatz nach Prüfung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property sgMWSTGepr() As Single
        Get
            Return mvarsgMWSTGepr
        End Get

        Set(ByVal Value As Single)
            mvarsgMWSTGepr = Value
        End Set
    End Property

    Private mvarDatBesp As Date

    ''' <summary>
    ''' DTB: Datum der letzten Besprechung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property DatBesp() As Date
        Get
            Return mvarDatBesp
        End Get

        Set(ByVal Value As Date)
            mvarDatBesp = Value
        End Set
    End Property

    Private mvarcySumBesp As Decimal

    ''' <summary>
    ''' SMB: Gesamtsumme nach Besprechung incl MWST
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cySumBesp() As Decimal
        Get
            Return mvarcySumBesp
        End Get

        Set(ByVal Value As Decimal)
            mvarcySumBesp = Value
        End Set
    End Property

    Private mvarsgMWSTBesp As Single

    ''' <summary>
    ''' MWB: Mehrwertsteuer Prozentsatz nach Besprechung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property sgMWSTBesp() As Single
        Get
            Return mvarsgMWSTBesp
        End Get

        Set(ByVal Value As Single)
            mvarsgMWSTBesp = Value
        End Set
    End Property

    Private mvarcyAufSum As Decimal

    ''' <summary>
    ''' SUM: Gesamtsumme nach Auftrag in MES inkl.MWSt
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyAufSum() As Decimal
        Get
            Return mvarcyAufSum
        End Get

        Set(ByVal Value As Decimal)
            mvarcyAufSum = Value
        End Set
    End Property

    Private mvarsgMWSTAuf As Single

    ''' <summary>
    ''' MWA: Mehrwertsteuer Prozentsatz nach Auftrag
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property sgMWSTAuf() As Single
        Get
            Return mvarsgMWSTAuf
        End Get

        Set(ByVal Value As Single)
            mvarsgMWSTAuf = Value
        End Set
    End Property

    ''' <summary>
    ''' bKZSkoFest, bKZBrutto and bMitLos are Boolean. Most other flags in this class are Short and
    ''' can hold values other than 0 and 1.
    ''' </summary>
    Private mvarbKZSkoFest As Boolean

    ''' <summary>
    ''' SKO: Skonto Kennzeichen obligatorisch für Hauptauftrag
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bKZSkoFest() As Boolean
        Get
            Return mvarbKZSkoFest
        End Get

        Set(ByVal Value As Boolean)
            mvarbKZSkoFest = Value
        End Set
    End Property

    ''' <summary>
    ''' The rate-or-amount pairs keep the rate as Single (sgAufSko, sgAufAbg) and the absolute
    ''' amount as Decimal (cyAufSkoDM, cyAufAbgDM). The two are independent fields, and nothing here
    ''' keeps them in step.
    ''' </summary>
    Private mvarsgAufSko As Single

    ''' <summary>
    '''  ABP: Abschlag vor Prüfung sonstige Angaben Projekt
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property sgAufSko() As Single
        Get
            Return mvarsgAufSko
        End Get

        Set(ByVal Value As Single)
            mvarsgAufSko = Value
        End Set
    End Property

    Private mvarcyAufSkoDM As Decimal

    ''' <summary>
    '''  ABS(DM entsprechend Feld ABP): Skonto Absolutwert DM
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyAufSkoDM() As Decimal
        Get
            Return mvarcyAufSkoDM
        End Get

        Set(ByVal Value As Decimal)
            mvarcyAufSkoDM = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed Single although the note speaks of an absolute value. With about 7 significant digits,
    ''' 12345.67 is kept but 1234567.89 is not.
    ''' </summary>
    Private mvarsgAufAbg As Single

    ''' <summary>
    '''  ABZ: Abzug für Leistung Absolutwert "ohne" MWSt
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property sgAufAbg() As Single
        Get
            Return mvarsgAufAbg
        End Get

        Set(ByVal Value As Single)
            mvarsgAufAbg = Value
        End Set
    End Property

    Private mvarcyAufAbgDM As Decimal

    ''' <summary>
    ''' ABS(DM entsprechend Feld ABZ): Abzug Absolutwert DM
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyAufAbgDM() As Decimal
        Get
            Return mvarcyAufAbgDM
        End Get

        Set(ByVal Value As Decimal)
            mvarcyAufAbgDM = Value
        End Set
    End Property

    Private mvarbKZBrutto As Boolean

    ''' <summary>
    '''  MWS: MwSt-Kennzeichen einstufig/Brutto /Netto-Verfahren
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bKZBrutto() As Boolean
        Get
            Return mvarbKZBrutto
        End Get

        Set(ByVal Value As Boolean)
            mvarbKZBrutto = Value
        End Set
    End Property

    Private mvarlIDBemerkung As Integer

    ''' <summary>
    ''' IDE: Hauptauftrag , Projekt oder Auftrag automatisch auf 1 gesetzt
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property lIDBemerkung() As Integer
        Get
            Return mvarlIDBemerkung
        End Get

        Set(ByVal Value As Integer)
            mvarlIDBemerkung = Value
        End Set
    End Property

    ''' <summary>
    ''' Same short code RUE as cyRueck further down. The short codes in the notes repeat (ABP, SAZ
    ''' and MWS also appear twice), so identify a field by its property name.
    ''' </summary>
    Private mvarsgAufRueck As Single

    ''' <summary>
    ''' RUE: Rücklagenstand Absolutwert oder Prozentsatz
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property sgAufRueck() As Single
        Get
            Return mvarsgAufRueck
        End Get

        Set(ByVal Value As Single)
            mvarsgAufRueck = Value
        End Set
    End Property

    Private mvarsgMWSTVorgabe As Single

    ''' <summary>
    ''' MWV: MWSt-Satz für Prüfung/Besprechung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property sgMWSTVorgabe() As Single
        Get
            Return mvarsgMWSTVorgabe
        End Get

        Set(ByVal Value As Single)
            mvarsgMWSTVorgabe = Value
        End Set
    End Property

    Private mvarsgSkoVorgabe As Single

    ''' <summary>
    ''' SKV: Skonto für Prüfung/Besprechung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property sgSkoVorgabe() As Single
        Get
            Return mvarsgSkoVorgabe
        End Get

        Set(ByVal Value As Single)
            mvarsgSkoVorgabe = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as assigned; nothing in this class derives it from the rates or the totals.
    ''' </summary>
    Private mvarcyAufMwst As Decimal

    ''' <summary>
    '''  MWD(Aus MWZ berechneter Wert in DM):
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyAufMwst() As Decimal
        Get
            Return mvarcyAufMwst
        End Get

        Set(ByVal Value As Decimal)
            mvarcyAufMwst = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer link to a bank record, 0 until assigned. Nothing here checks that the referenced row
    ''' exists.
    ''' </summary>
    Private mvarlIDBank As Integer

    ''' <summary>
    ''' IDB: interner Verbindungsschlüssel Bank
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property lIDBank() As Integer
        Get
            Return mvarlIDBank
        End Get

        Set(ByVal Value As Integer)
            mvarlIDBank = Value
        End Set
    End Property

    Private mvarcyAufBrutto As Decimal

    ''' <summary>
    ''' Auftrags-Gesamtsumme brutto für 1 Stufe
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyAufBrutto() As Decimal
        Get
            Return mvarcyAufBrutto
        End Get

        Set(ByVal Value As Decimal)
            mvarcyAufBrutto = Value
        End Set
    End Property

    ''' <summary>
    ''' cyNachNetto, cyNachMwst and cyNachBrutto are separate stored values. This class neither
    ''' computes nor checks that netto plus Mwst equals brutto, e.g. 100.00 + 19.00 = 119.00.
    ''' </summary>
    Private mvarcyNachBrutto As Decimal

    ''' <summary>
    ''' NGS: Nachtragssumme brutto
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyNachBrutto() As Decimal
        Get
            Return mvarcyNachBrutto
        End Get

        Set(ByVal Value As Decimal)
            mvarcyNachBrutto = Value
        End Set
    End Property

    Private mvarcyNachMwst As Decimal

    ''' <summary>
    ''' NGM: Nachtragssumme Mehrwertsteuer
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyNachMwst() As Decimal
        Get
            Return mvarcyNachMwst
        End Get

        Set(ByVal Value As Decimal)
            mvarcyNachMwst = Value
        End Set
    End Property

    Private mvarcyNachNetto As Decimal

    ''' <summary>
    ''' NGN: Nachtragssumme Summe netto
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyNachNetto() As Decimal
        Get
            Return mvarcyNachNetto
        End Get

        Set(ByVal Value As Decimal)
            mvarcyNachNetto = Value
        End Set
    End Property

    ''' <summary>
    ''' Same as the Nachtrag sums: cygesNetto, cygesMwst and cyGesBrutto are stored independently,
    ''' with no sum kept consistent here.
    ''' </summary>
    Private mvarcygesNetto As Decimal

    ''' <summary>
    '''  BSN: Gesamtsumme netto
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cygesNetto() As Decimal
        Get
            Return mvarcygesNetto
        End Get

        Set(ByVal Value As Decimal)
            mvarcygesNetto = Value
        End Set
    End Property

    Private mvarcygesMwst As Decimal

    ''' <summary>
    '''  BSM: Gesamtsumme Mehrwersteuer
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cygesMwst() As Decimal
        Get
            Return mvarcygesMwst
        End Get

        Set(ByVal Value As Decimal)
            mvarcygesMwst = Value
        End Set
    End Property

    Private mvarcyGesBrutto As Decimal

    ''' <summary>
    '''  BSB: Gesamtsumme brutto
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyGesBrutto() As Decimal
        Get
            Return mvarcyGesBrutto
        End Get

        Set(ByVal Value As Decimal)
            mvarcyGesBrutto = Value
        End Set
    End Property

    Private mvarcyGelZahl As Decimal

    ''' <summary>
    ''' GEZ:Gezahlter Anteil
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyGelZahl() As Decimal
        Get
            Return mvarcyGelZahl
        End Get

        Set(ByVal Value As Decimal)
            mvarcyGelZahl = Value
        End Set
    End Property

    ''' <summary>
    ''' Up to 5 characters per LenText.
    ''' </summary>
    Private mvarsObjVers As String

    ''' <summary>
    ''' POL:Police
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=5)> Public Property sObjVers() As String
        Get
            Return mvarsObjVers
        End Get

        Set(ByVal Value As String)
            mvarsObjVers = Value
        End Set
    End Property

    Private mvarsSuchname As String

    ''' <summary>
    ''' ASZ:Suchname Auftragssteuerung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=25)> Public Property sSuchname() As String
        Get
            Return mvarsSuchname
        End Get

        Set(ByVal Value As String)
            mvarsSuchname = Value
        End Set
    End Property

    ''' <summary>
    ''' Short flag. CBool gives True for any nonzero value, so 1 and -1 both read as True when
    ''' treated as Boolean.
    ''' </summary>
    Private mvarbAbgvonProz As Short

    ''' <summary>
    '''  ABG :Abzug Prozent oder Netto
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bAbgvonProz() As Short
        Get
            Return mvarbAbgvonProz
        End Get

        Set(ByVal Value As Short)
            mvarbAbgvonProz = Value
        End Set
    End Property

    Private mvarbSkovonProz As Short

    ''' <summary>
    ''' SKVP: Skontoangaben von Prozent oder Brutto
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bSkovonProz() As Short
        Get
            Return mvarbSkovonProz
        End Get

        Set(ByVal Value As Short)
            mvarbSkovonProz = Value
        End Set
    End Property

    Private mvarbRueckvonProz As Short

    ''' <summary>
    '''  RUP: Rücklage Flag
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bRueckvonProz() As Short
        Get
            Return mvarbRueckvonProz
        End Get

        Set(ByVal Value As Short)
            mvarbRueckvonProz = Value
        End Set
    End Property

    Private mvarbLeistung As Short

    ''' <summary>
    '''  LZP: Leistung Prozent Flag
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bLeistung() As Short
        Get
            Return mvarbLeistung
        End Get

        Set(ByVal Value As Short)
            mvarbLeistung = Value
        End Set
    End Property

    Private mvarbZahbrRech As Short

    ''' <summary>
    ''' ZFB: Gezahlt Flag, Zahlung aus Besprechung gilt für Haupt(?)auftrag
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bZahbrRech() As Short
        Get
            Return mvarbZahbrRech
        End Get

        Set(ByVal Value As Short)
            mvarbZahbrRech = Value
        End Set
    End Property

    Private mvarbSumAnf As Short

    ''' <summary>
    '''  SAF: Summe bei AF Berechnung, AF ist Arbeitsfolge
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bSumAnf() As Short
        Get
            Return mvarbSumAnf
        End Get

        Set(ByVal Value As Short)
            mvarbSumAnf = Value
        End Set
    End Property

    Private mvarbAufAbgVonProz As Short

    ''' <summary>
    ''' ABP: Abzug von Prozent
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bAufAbgVonProz() As Short
        Get
            Return mvarbAufAbgVonProz
        End Get

        Set(ByVal Value As Short)
            mvarbAufAbgVonProz = Value
        End Set
    End Property

    Private mvarbAufSkoVonProz As Short

    ''' <summary>
    ''' SKP: Skonto von Prozent/Brutto
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bAufSkoVonProz() As Short
        Get
            Return mvarbAufSkoVonProz
        End Get

        Set(ByVal Value As Short)
            mvarbAufSkoVonProz = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored like the other Short flags; this class reads no version and applies no condition to
    ''' it.
    ''' </summary>
    Private mvarbLB As Short

    ''' <summary>
    ''' Flag, erst ab V4 berücksichtigt
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bLB() As Short
        Get
            Return mvarbLB
        End Get

        Set(ByVal Value As Short)
            mvarbLB = Value
        End Set
    End Property

    Private mvarbDIN81 As Short

    ''' <summary>
    ''' DIA: BKZ für prüfdefinierten DIN (was immer das bedeuten mag)
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bDIN81() As Short
        Get
            Return mvarbDIN81
        End Get

        Set(ByVal Value As Short)
            mvarbDIN81 = Value
        End Set
    End Property


    Private mvarbDIN93 As Short

    ''' <summary>
    ''' DNK: Kennzeichen DIN Kostengliederung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bDIN93() As Short
        Get
            Return mvarbDIN93
        End Get

        Set(ByVal Value As Short)
            mvarbDIN93 = Value
        End Set
    End Property

    Private mvarbAKS As Short

    ''' <summary>
    ''' AKD: BKZ für Produktnummer(Allgemeine Kundengeräteschlüsselung)
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bAKS() As Short
        Get
            Return mvarbAKS
        End Get

        Set(ByVal Value As Short)
            mvarbAKS = Value
        End Set
    End Property

    Private mvarbMitBT As Short

    ''' <summary>
    '''  BTN: Baustellen-Nummer, BKZ ja Flag
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bMitBT() As Short
        Get
            Return mvarbMitBT
        End Get

        Set(ByVal Value As Short)
            mvarbMitBT = Value
        End Set
    End Property

    Private mvarbGliederungDa As Short

    ''' <summary>
    ''' GLD: BKZ ob der Hauptauftrag seine Unteraufträge hat
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bGliederungDa() As Short
        Get
            Return mvarbGliederungDa
        End Get

        Set(ByVal Value As Short)
            mvarbGliederungDa = Value
        End Set
    End Property

    ''' <summary>
    ''' Up to 9 characters per LenText; the text belonging to it is the separate 50-character
    ''' sAKSText.
    ''' </summary>
    Private mvarsAKS As String

    ''' <summary>
    ''' AKL:Allgemeine Kundengeräteschlüsselung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=9)> Public Property sAKS() As String
        Get
            Return mvarsAKS
        End Get

        Set(ByVal Value As String)
            mvarsAKS = Value
        End Set
    End Property

    Private mvarsAKSText As String

    ''' <summary>
    ''' AKT: Zugehöriger AKS Text
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property sAKSText() As String
        Get
            Return mvarsAKSText
        End Get

        Set(ByVal Value As String)
            mvarsAKSText = Value
        End Set
    End Property

    Private mvarbLeistasProz As Short

    ''' <summary>
    ''' LZ%: Leistungsstand als Prozent
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bLeistasProz() As Short
        Get
            Return mvarbLeistasProz
        End Get

        Set(ByVal Value As Short)
            mvarbLeistasProz = Value
        End Set
    End Property

    Private mvarbSumAnfSZ As Short

    ''' <summary>
    '''  SAZ: Summe bei AZ-Berechnung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bSumAnfSZ() As Short
        Get
            Return mvarbSumAnfSZ
        End Get

        Set(ByVal Value As Short)
            mvarbSumAnfSZ = Value
        End Set
    End Property

    ''' <summary>
    ''' Three characters, matching a three-letter currency code such as EUR.
    ''' </summary>
    Private mvarsAufWaehrung As String

    ''' <summary>
    ''' WHR:Währungscode
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=3)> Public Property sAufWaehrung() As String
        Get
            Return mvarsAufWaehrung
        End Get

        Set(ByVal Value As String)
            mvarsAufWaehrung = Value
        End Set
    End Property

    Private mvarbEuro As Short

    ''' <summary>
    ''' EUR: BKZ wird in GEW benötigt
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bEuro() As Short
        Get
            Return mvarbEuro
        End Get

        Set(ByVal Value As Short)
            mvarbEuro = Value
        End Set
    End Property

    Private mvarsgZahlProzAuf As Single

    ''' <summary>
    ''' PR%: Zahlungsanteil als Prozent
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property sgZahlProzAuf() As Single
        Get
            Return mvarsgZahlProzAuf
        End Get

        Set(ByVal Value As Single)
            mvarsgZahlProzAuf = Value
        End Set
    End Property

    Private mvarbOhneRegieVorgabe As Short

    ''' <summary>
    '''  OHR: Ohne  Regie Vorgabe, Vorgabe für Pos und UP
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bOhneRegieVorgabe() As Short
        Get
            Return mvarbOhneRegieVorgabe
        End Get

        Set(ByVal Value As Short)
            mvarbOhneRegieVorgabe = Value
        End Set
    End Property

    Private mvarbMitHier As Short

    ''' <summary>
    ''' HRA:Hieararchie
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bMitHier() As Short
        Get
            Return mvarbMitHier
        End Get

        Set(ByVal Value As Short)
            mvarbMitHier = Value
        End Set
    End Property

    Private mvarbMitGesamtMenge As Short

    ''' <summary>
    '''  GSP: Zeige Gesamtmenge als Prozent
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bMitGesamtMenge() As Short
        Get
            Return mvarbMitGesamtMenge
        End Get

        Set(ByVal Value As Short)
            mvarbMitGesamtMenge = Value
        End Set
    End Property

    ''' <summary>
    ''' Aktualisierung and LastUser are plain fields. This class does not stamp them on change, so
    ''' they hold whatever the caller last assigned.
    ''' </summary>
    Private mvarAktualisierung As Date

    ''' <summary>
    '''  AKT:Aktualisierung des Datensatzes (Uhrzeit und Datum)
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property Aktualisierung() As Date
        Get
            Return mvarAktualisierung
        End Get

        Set(ByVal Value As Date)
            mvarAktualisierung = Value
        End Set
    End Property

    Private mvarLastUser As Integer

    ''' <summary>
    '''  UZE: Zeichen des Bearbeiters
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property LastUser() As Integer
        Get
            Return mvarLastUser
        End Get

        Set(ByVal Value As Integer)
            mvarLastUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer link like lIDBank; 0 until assigned, with no check against the referenced table
    ''' here.
    ''' </summary>
    Private mvarVID As Integer

    ''' <summary>
    ''' VID:Interner Verbindungsschlüssel Auftraggeber
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property VID() As Integer
        Get
            Return mvarVID
        End Get

        Set(ByVal Value As Integer)
            mvarVID = Value
        End Set
    End Property

    Private mvardatHubau As Date

    ''' <summary>
    ''' HBD: Datum der letzten BKZ Eintragung auf EKH
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property datHubau() As Date
        Get
            Return mvardatHubau
        End Get

        Set(ByVal Value As Date)
            mvardatHubau = Value
        End Set
    End Property

    ''' <summary>
    ''' Up to 25 characters. The note says the value is filled outside the project dialog; the
    ''' setter accepts any caller's value.
    ''' </summary>
    Private mvarsVE As String

    ''' <summary>
    ''' VE: nicht aus Projektdialog. Wird durch Übernahme von Regie Rapport in Aufmass Saldo ermittelt, benötig für Zuordnung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=25)> Public Property sVE() As String
        Get
            Return mvarsVE
        End Get

        Set(ByVal Value As String)
            mvarsVE = Value
        End Set
    End Property

    Private mvarbMitLos As Boolean

    ''' <summary>
    ''' LOS:BKZ, 1 = mit Los Dialog Projekt Stammdaten, Zahlung erst bei aktivierten Los Dialog
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bMitLos() As Boolean
        Get
            Return mvarbMitLos
        End Get

        Set(ByVal Value As Boolean)
            mvarbMitLos = Value
        End Set
    End Property

    ''' <summary>
    ''' Short, so the largest limit it holds is 32767. The sort limits below are Decimal and have no
    ''' such cap.
    ''' </summary>
    Private mvarnLimitNetto As Short

    ''' <summary>
    ''' Limit-Netto: Angabe für petition
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property nLimitNetto() As Short
        Get
            Return mvarnLimitNetto
        End Get

        Set(ByVal Value As Short)
            mvarnLimitNetto = Value
        End Set
    End Property

    Private mvarbInklSkonto As Short

    ''' <summary>
    '''   Inklusiv Skonto, Kennzeichen bei petition
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bInklSkonto() As Short
        Get
            Return mvarbInklSkonto
        End Get

        Set(ByVal Value As Short)
            mvarbInklSkonto = Value
        End Set
    End Property

    Private mvarcyLimSortA1 As Decimal

    ''' <summary>
    '''   Sort-Limit 1 von A(Angebot) bei petition
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyLimSortA1() As Decimal
        Get
            Return mvarcyLimSortA1
        End Get

        Set(ByVal Value As Decimal)
            mvarcyLimSortA1 = Value
        End Set
    End Property


    Private mvarcyLimSortA2 As Decimal

    ''' <summary>
    '''   Sort-Limit 2 von A(Angebot) bei petition
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyLimSortA2() As Decimal
        Get
            Return mvarcyLimSortA2
        End Get

        Set(ByVal Value As Decimal)
            mvarcyLimSortA2 = Value
        End Set
    End Property

    Private mvarcyLimSortB1 As Decimal

    ''' <summary>
    ''' Sort-Limit 1 von B(Auftrag) bei petition
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyLimSortB1() As Decimal
        Get
            Return mvarcyLimSortB1
        End Get

        Set(ByVal Value As Decimal)
            mvarcyLimSortB1 = Value
        End Set
    End Property

    Private mvarcyLimSortB2 As Decimal

    ''' <summary>
    '''   Sort-Limit 2 von B(Auftrag) bei petition
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyLimSortB2() As Decimal
        Get
            Return mvarcyLimSortB2
        End Get

        Set(ByVal Value As Decimal)
            mvarcyLimSortB2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Up to 100 characters per LenText.
    ''' </summary>
    Private mvarsHinweis As String

    ''' <summary>
    ''' HI2: Hinweis zur pteition
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=100)> Public Property sHinweis() As String
        Get
            Return mvarsHinweis
        End Get

        Set(ByVal Value As String)
            mvarsHinweis = Value
        End Set
    End Property

    Private mvarcyRueck As Decimal

    ''' <summary>
    '''   RUE: Rücklage in EINE
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyRueck() As Decimal
        Get
            Return mvarcyRueck
        End Get

        Set(ByVal Value As Decimal)
            mvarcyRueck = Value
        End Set
    End Property

    Private mvarcyPrognose As Decimal

    ''' <summary>
    '''   Prognose: Schlüsselfeld für MiPi Prognose
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyPrognose() As Decimal
        Get
            Return mvarcyPrognose
        End Get

        Set(ByVal Value As Decimal)
            mvarcyPrognose = Value
        End Set
    End Property

    ''' <summary>
    ''' Per the note, 1 means yes and 0 means no. As a Short it accepts other values unchanged.
    ''' </summary>
    Private mvarbUebernetto As Short

    ''' <summary>
    '''   Netto Uebernommen 1 = ja, 0 = nein
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bUebernetto() As Short
        Get
            Return mvarbUebernetto
        End Get

        Set(ByVal Value As Short)
            mvarbUebernetto = Value
        End Set
    End Property

    Private mvarcyGesZahlNetto As Decimal

    ''' <summary>
    '''  GLN: Gesamtsumme geleisteter Zahlung netto
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property cyGesZahlNetto() As Decimal
        Get
            Return mvarcyGesZahlNetto
        End Get

        Set(ByVal Value As Decimal)
            mvarcyGesZahlNetto = Value
        End Set
    End Property

    ''' <summary>
    ''' Per the note, 1 keeps the limit as entered. Being Short, any other nonzero value is stored
    ''' as given.
    ''' </summary>
    Private mvarbNotOverWriteLimit As Short

    ''' <summary>
    ''' NLM: petition Darf Limit unverändert lassen, wenn KZ auf 1 gesetzt,wird kein Restrukturwert als Limit eingberechnet
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bNotOverWriteLimit() As Short
        Get
            Return mvarbNotOverWriteLimit
        End Get

        Set(ByVal Value As Short)
            mvarbNotOverWriteLimit = Value
        End Set
    End Property

    ''' <summary>
    ''' Day counts are Short; a negative or zero value is not rejected here.
    ''' </summary>
    Private mvarnSTageAZ As Short

    ''' <summary>
    ''' SAZ: Skonto Tage für Abschlagzahlung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property nSTageAZ() As Short
        Get
            Return mvarnSTageAZ
        End Get

        Set(ByVal Value As Short)
            mvarnSTageAZ = Value
        End Set
    End Property

    Private mvarnSTageSZ As Short

    ''' <summary>
    ''' S@Z: Skonto Tage für Schlusszahlung
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property nSTageSZ() As Short
        Get
            Return mvarnSTageSZ
        End Get

        Set(ByVal Value As Short)
            mvarnSTageSZ = Value
        End Set
    End Property


    ''' <summary>
    ''' 200 characters per LenText, matching the note.
    ''' </summary>
    Private mvarsSkontoText As String

    ''' <summary>
    ''' SKL: zusätzlicher Skonto Text (max. 200 Buchstaben) für Zahlungsbeleg
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=200)> Public Property sSkontoText() As String
        Get
            Return mvarsSkontoText
        End Get

        Set(ByVal Value As String)
            mvarsSkontoText = Value
        End Set
    End Property

    Private mvarsgAufGew As Single

    ''' <summary>
    ''' GEW: Hereinnahme Gewärleistungfür Kundenstammdaten mit Übernahme in Auftrag
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property sgAufGew() As Single
        Get
            Return mvarsgAufGew
        End Get

        Set(ByVal Value As Single)
            mvarsgAufGew = Value
        End Set
    End Property

    Private mvarncboKGIndex As Short

    ''' <summary>
    ''' HICDO: Hinweis Index Hauptauftrag, wirkt auf Objekte ohne Eintrag im TXO Feld(KFB)
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property ncboKGIndex() As Short
        Get
            Return mvarncboKGIndex
        End Get

        Set(ByVal Value As Short)
            mvarncboKGIndex = Value
        End Set
    End Property

    Private mvarbPara13b As Short

    ''' <summary>
    ''' GLA: Galabau Leistungsart -> Rechnungübergabe Paragraph 13b    
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bPara13b() As Short
        Get
            Return mvarbPara13b
        End Get

        Set(ByVal Value As Short)
            mvarbPara13b = Value
        End Set
    End Property

    Private mvarbchkAngGep As Short

    ''' <summary>
    ''' AGP: Auftragssumme aus Gepr. und Besp
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bchkAngGep() As Short
        Get
            Return mvarbchkAngGep
        End Get

        Set(ByVal Value As Short)
            mvarbchkAngGep = Value
        End Set
    End Property

    ''' <summary>
    ''' Per the note, 0 and 1 are the defined values; other Short values pass through unchanged.
    ''' </summary>
    Private mvarnLastHierArt As Short

    ''' <summary>
    ''' LHA: Letzte Hieraarchie Art 0 = petition, 1= Projekt
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property nLastHierArt() As Short
        Get
            Return mvarnLastHierArt
        End Get

        Set(ByVal Value As Short)
            mvarnLastHierArt = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the whole numbers 14 or 19 per the note. MWS is also the short code on bKZBrutto.
    ''' </summary>
    Private mvarbMWSplit As Short

    ''' <summary>
    ''' MWS: Aus Regie-Rapport-> Dialog wird 14=Netto14 bzw19=Netto19
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bMWSplit() As Short
        Get
            Return mvarbMWSplit
        End Get

        Set(ByVal Value As Short)
            mvarbMWSplit = Value
        End Set
    End Property

    ''' <summary>
    ''' Seven characters, one more than sDinNr and sDin93.
    ''' </summary>
    Private mvarsDIN06 As String

    ''' <summary>
    ''' HSO: DIN NUMMER
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=7)> Public Property sDIN06() As String
        Get
            Return mvarsDIN06
        End Get

        Set(ByVal Value As String)
            mvarsDIN06 = Value
        End Set
    End Property

    Private mvarsDIN06Text As String

    ''' <summary>
    ''' SHT: WOHNUNGSANSCCHLUSS
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property sDIN06Text() As String
        Get
            Return mvarsDIN06Text
        End Get

        Set(ByVal Value As String)
            mvarsDIN06Text = Value
        End Set
    End Property

    Private mvarbDIN06 As Short

    ''' <summary>
    ''' DIN06F: BKZ für prüfdefinierten DIN (was immer das bedeuten mag)
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bDIN06() As Short
        Get
            Return mvarbDIN06
        End Get

        Set(ByVal Value As Short)
            mvarbDIN06 = Value
        End Set
    End Property

    ''' <summary>
    ''' Up to 25 characters per LenText.
    ''' </summary>
    Private mvarsGMSNr As String

    ''' <summary>
    ''' 00: Server Projekt Nummer
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=25)> Public Property sGMSNr() As String
        Get
            Return mvarsGMSNr
        End Get

        Set(ByVal Value As String)
            mvarsGMSNr = Value
        End Set
    End Property

    Private mvarbAufGebAuf As Short

    ''' <summary>
    ''' GEF: Gefahrengruppenkennzeichen vom Grundaufmaßsatz ans Aufmass
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property bAufGebAuf() As Short
        Get
            Return mvarbAufGebAuf
        End Get

        Set(ByVal Value As Short)
            mvarbAufGebAuf = Value
        End Set
    End Property

#End Region

End Class
