Option Strict On
Option Explicit On
Option Infer Off
Imports Qualevia.AldeTra.AdressManager.Common
Imports Qualevia.AldeTra.AdressManager.COM.Business

Namespace CustomBusinessObjects
''' <summary>
''' Flattens one address record and its optional contact person into a single bindable row. Reads
''' and writes pass straight through to the objects held in ADDRESS and Sachbearbeiter, and nothing
''' is cached here. Every IADDRESS member dereferences ADDRESS without a check, so ADDRESS must be
''' set before any of them is used. Sachbearbeiter may be Nothing.
''' </summary>
Public Class AdrSbJoin
    Inherits BindingObjectBase
    Implements IADDRESS
    Implements ISachbearbeiter

    <ComponentModel.Browsable(False)>
    Property [ADDRESS]() As IADDRESS

    ''' <summary>
    ''' Same as ADDRESS: hidden from grids, and replacing the contact person object raises no change
    ''' notification for any SB_ property.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Property [Sachbearbeiter]() As ISachbearbeiter

    'IADDRESS
    Public Property ID As Integer Implements IADDRESS.ID
        Get
            ' With ADDRESS set to Nothing, this read throws a NullReferenceException. In each
            ' setter the same throw happens before OnPropertyChanged, so a failed write never
            ' raises a change event.
            Return ADDRESS.ID
        End Get
        Set(value As Integer)
            ' Only the address record is changed here; the contact person's SB_AdrID is not
            ' adjusted to match.
            ADDRESS.ID = value
            ' Raised after the write so handlers read the new value. No equality check is made, so
            ' assigning the same value still raises the event. Every setter in this class follows
            ' the same pattern.
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Edit and ID are separate fields of the address record, and forwarding one never touches the
    ''' other. No range check is made, so negative or zero values reach the record as given.
    ''' </summary>
    Public Property Edit As Integer Implements IADDRESS.Edit
        Get
            Return ADDRESS.Edit
        End Get
        Set(value As Integer)
            ADDRESS.Edit = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Code As String Implements IADDRESS.Code
        Get
            ' The underlying value is returned as it is, so a Nothing stored in the address record
            ' reaches the caller as Nothing rather than "". GebDat is the only address member that
            ' substitutes a value on read.
            Return ADDRESS.Code
        End Get
        Set(value As String)
            ' No trimming, case change or length check happens before the write, and Nothing and
            ' "" are both forwarded unchanged. The same holds for every String setter of the
            ' address part.
            ADDRESS.Code = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property AdrNr As Integer Implements IADDRESS.AdrNr
        Get
            ' AdrNr is kept apart from ID, and changing one through this wrapper leaves the other
            ' as it was.
            Return ADDRESS.AdrNr
        End Get
        Set(value As Integer)
            ADDRESS.AdrNr = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Suchname As String Implements IADDRESS.Suchname
        Get
            Return ADDRESS.Suchname
        End Get
        Set(value As String)
            ADDRESS.Suchname = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Bezeichnung As String Implements IADDRESS.Bezeichnung
        Get
            Return ADDRESS.Bezeichnung
        End Get
        Set(value As String)
            ADDRESS.Bezeichnung = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Name1 As String Implements IADDRESS.Name1
        Get
            Return ADDRESS.Name1
        End Get
        Set(value As String)
            ADDRESS.Name1 = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Name1 and Name2 are stored separately. Nothing here joins or splits them, so a full-name
    ''' display has to combine both itself.
    ''' </summary>
    Public Property Name2 As String Implements IADDRESS.Name2
        Get
            Return ADDRESS.Name2
        End Get
        Set(value As String)
            ADDRESS.Name2 = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Strasse and SB_Strasse read from different objects. Editing the street here leaves the
    ''' contact person's street as it was, and the reverse holds for SB_Strasse.
    ''' </summary>
    Public Property Strasse As String Implements IADDRESS.Strasse
        Get
            Return ADDRESS.Strasse
        End Get
        Set(value As String)
            ADDRESS.Strasse = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Postfach As String Implements IADDRESS.Postfach
        Get
            Return ADDRESS.Postfach
        End Get
        Set(value As String)
            ADDRESS.Postfach = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Land As String Implements IADDRESS.Land
        Get
            Return ADDRESS.Land
        End Get
        Set(value As String)
            ADDRESS.Land = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Kept as String end to end, so a postal code such as "01234" keeps its leading zero, which a
    ''' conversion to Integer would drop. No format check is applied, and PLZ is not checked against
    ''' Ort.
    ''' </summary>
    Public Property PLZ As String Implements IADDRESS.PLZ
        Get
            Return ADDRESS.PLZ
        End Get
        Set(value As String)
            ADDRESS.PLZ = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Ort As String Implements IADDRESS.Ort
        Get
            Return ADDRESS.Ort
        End Get
        Set(value As String)
            ADDRESS.Ort = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Ansprechpartner As String Implements IADDRESS.Ansprechpartner
        Get
            ' This is the address record's own contact field, separate from the SB_ fields that
            ' come from the Sachbearbeiter object.
            Return ADDRESS.Ansprechpartner
        End Get
        Set(value As String)
            ADDRESS.Ansprechpartner = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Telefon1 As String Implements IADDRESS.Telefon1
        Get
            Return ADDRESS.Telefon1
        End Get
        Set(value As String)
            ADDRESS.Telefon1 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Telefon2 As String Implements IADDRESS.Telefon2
        Get
            Return ADDRESS.Telefon2
        End Get
        Set(value As String)
            ADDRESS.Telefon2 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Mobil As String Implements IADDRESS.Mobil
        Get
            Return ADDRESS.Mobil
        End Get
        Set(value As String)
            ADDRESS.Mobil = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' No address syntax check is made, so a malformed e-mail string is stored and then read back
    ''' exactly as written.
    ''' </summary>
    Public Property EMail As String Implements IADDRESS.EMail
        Get
            Return ADDRESS.EMail
        End Get
        Set(value As String)
            ADDRESS.EMail = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Internet As String Implements IADDRESS.Internet
        Get
            Return ADDRESS.Internet
        End Get
        Set(value As String)
            ADDRESS.Internet = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property BLZ As String Implements IADDRESS.BLZ
        Get
            Return ADDRESS.BLZ
        End Get
        Set(value As String)
            ADDRESS.BLZ = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Bank As String Implements IADDRESS.Bank
        Get
            Return ADDRESS.Bank
        End Get
        Set(value As String)
            ADDRESS.Bank = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Konto As String Implements IADDRESS.Konto
        Get
            Return ADDRESS.Konto
        End Get
        Set(value As String)
            ADDRESS.Konto = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' IBAN, BIC, BLZ and Konto are forwarded separately, with no check-digit or consistency check
    ''' between them. An IBAN can therefore disagree with the BLZ and Konto stored beside it.
    ''' </summary>
    Public Property IBAN As String Implements IADDRESS.IBAN
        Get
            Return ADDRESS.IBAN
        End Get
        Set(value As String)
            ADDRESS.IBAN = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property BIC As String Implements IADDRESS.BIC
        Get
            Return ADDRESS.BIC
        End Get
        Set(value As String)
            ADDRESS.BIC = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Bankeinzug As Boolean Implements IADDRESS.Bankeinzug
        Get
            ' As a Boolean this can never be Nothing, and whatever the address object holds is
            ' returned directly without any substitution.
            Return ADDRESS.Bankeinzug
        End Get
        Set(value As Boolean)
            ADDRESS.Bankeinzug = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Briefanrede and SB_BriefAnrede come from different objects, and neither is derived from the
    ''' other here.
    ''' </summary>
    Public Property Briefanrede As String Implements IADDRESS.Briefanrede
        Get
            Return ADDRESS.Briefanrede
        End Get
        Set(value As String)
            ADDRESS.Briefanrede = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Hinweis As String Implements IADDRESS.Hinweis
        Get
            Return ADDRESS.Hinweis
        End Get
        Set(value As String)
            ADDRESS.Hinweis = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Reads hide any parsable value whose year is 1899 and return "" in its place, treating it as
    ''' the placeholder for no birth date. For example, a stored value that parses to a day in 1899
    ''' shows as "", while a 1985 date or a string that is not a date is returned unchanged.
    ''' </summary>
    Public Property GebDat As String Implements IADDRESS.GebDat
        Get
            ' IsDate must come before CDate, because CDate throws an InvalidCastException on text
            ' it cannot parse; IsDate returns False for Nothing and for unparsable text. Both
            ' parse with the current culture, so the same stored string can pass or fail depending
            ' on the machine's regional settings.
            If IsDate(ADDRESS.GebDat) Then
                ' Only the Year is compared, so any day in 1899 is hidden while days in 1898 or
                ' 1900 come back unchanged. The stored string is parsed twice, once by IsDate and
                ' once by CDate, and both parses use the same culture.
                If CDate(ADDRESS.GebDat).Year = 1899 Then
                    ' An empty string is returned, not Nothing. Callers that test only for Nothing
                    ' will not see the placeholder as missing and need to test for "" as well.
                    Return ""
                End If
            End If
            ' This line is reached for Nothing, for unparsable text and for parsable dates outside
            ' 1899. The original string is returned rather than CDate's result, so the stored
            ' formatting is kept instead of being rewritten in the current culture.
            Return ADDRESS.GebDat
        End Get
        Set(value As String)
            ' Writes are stored unfiltered, so a value written here can read back as "" if its
            ' year is 1899.
            ADDRESS.GebDat = value
            ' The event is raised even when the written value will read back as "", so a bound
            ' control refreshes and shows the empty placeholder instead of the text just entered.
            OnPropertyChanged()
        End Set
    End Property
    Public Property SKZ1 As String Implements IADDRESS.SKZ1
        Get
            Return ADDRESS.SKZ1
        End Get
        Set(value As String)
            ADDRESS.SKZ1 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SKZ2 As String Implements IADDRESS.SKZ2
        Get
            Return ADDRESS.SKZ2
        End Get
        Set(value As String)
            ADDRESS.SKZ2 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SKZ3 As String Implements IADDRESS.SKZ3
        Get
            Return ADDRESS.SKZ3
        End Get
        Set(value As String)
            ADDRESS.SKZ3 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SKZ4 As String Implements IADDRESS.SKZ4
        Get
            Return ADDRESS.SKZ4
        End Get
        Set(value As String)
            ADDRESS.SKZ4 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property dosbem As String Implements IADDRESS.dosbem
        Get
            Return ADDRESS.dosbem
        End Get
        Set(value As String)
            ADDRESS.dosbem = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Aktualisierung is a Date rather than a String, so the 1899 filter applied to GebDat does not
    ''' apply here.
    ''' </summary>
    Public Property Aktualisierung As Date Implements IADDRESS.Aktualisierung
        Get
            ' Being a value type, the result is never Nothing. Whatever Date the address object
            ' holds, including its default value, is returned without substitution.
            Return ADDRESS.Aktualisierung
        End Get
        Set(value As Date)
            ADDRESS.Aktualisierung = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Akt_SB_ID As Integer Implements IADDRESS.Akt_SB_ID
        Get
            Return ADDRESS.Akt_SB_ID
        End Get
        Set(value As Integer)
            ' This writes only the address record and does not swap the object held in
            ' Sachbearbeiter. SB_ fields keep reflecting whatever contact person was passed to the
            ' constructor.
            ADDRESS.Akt_SB_ID = value
            ' The event is raised for Akt_SB_ID only. No notification goes out for the SB_
            ' properties, which still read from the unchanged Sachbearbeiter object.
            OnPropertyChanged()
        End Set
    End Property
    Public Property Farbkennung As String Implements IADDRESS.Farbkennung
        Get
            Return ADDRESS.Farbkennung
        End Get
        Set(value As String)
            ADDRESS.Farbkennung = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property ASID As Integer Implements IADDRESS.ASID
        Get
            Return ADDRESS.ASID
        End Get
        Set(value As Integer)
            ADDRESS.ASID = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property ASVersion As String Implements IADDRESS.ASVersion
        Get
            Return ADDRESS.ASVersion
        End Get
        Set(value As String)
            ADDRESS.ASVersion = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property ASGewerk As String Implements IADDRESS.ASGewerk
        Get
            Return ADDRESS.ASGewerk
        End Get
        Set(value As String)
            ADDRESS.ASGewerk = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Feld1 to Feld4 are independent string pass-throughs. Changing one raises PropertyChanged for
    ''' that member alone and leaves the others untouched.
    ''' </summary>
    Public Property Feld1 As String Implements IADDRESS.Feld1
        Get
            Return ADDRESS.Feld1
        End Get
        Set(value As String)
            ADDRESS.Feld1 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Feld2 As String Implements IADDRESS.Feld2
        Get
            Return ADDRESS.Feld2
        End Get
        Set(value As String)
            ADDRESS.Feld2 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Feld3 As String Implements IADDRESS.Feld3
        Get
            Return ADDRESS.Feld3
        End Get
        Set(value As String)
            ADDRESS.Feld3 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Feld4 As String Implements IADDRESS.Feld4
        Get
            Return ADDRESS.Feld4
        End Get
        Set(value As String)
            ADDRESS.Feld4 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Telefax As String Implements IADDRESS.Telefax
        Get
            Return ADDRESS.Telefax
        End Get
        Set(value As String)
            ADDRESS.Telefax = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property Steuernummer As String Implements IADDRESS.Steuernummer
        Get
            Return ADDRESS.Steuernummer
        End Get
        Set(value As String)
            ADDRESS.Steuernummer = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Setting the type number does not refresh TypBezeichnung. Both are separate fields of the
    ''' address record, so a new TypAdrID sits next to the old description unless TypBezeichnung is
    ''' also set.
    ''' </summary>
    Public Property TypAdrID As Integer Implements IADDRESS.TypAdrID
        Get
            Return ADDRESS.TypAdrID
        End Get
        Set(value As Integer)
            ADDRESS.TypAdrID = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property TypBezeichnung As String Implements IADDRESS.TypBezeichnung
        Get
            Return ADDRESS.TypBezeichnung
        End Get
        Set(value As String)
            ADDRESS.TypBezeichnung = value
            OnPropertyChanged()
        End Set
    End Property

    'ISachbearbeiter
    Public Property SB_ID As Integer Implements ISachbearbeiter.SB_ID
        Get
            ' The contact person is optional, so each SB_ getter checks for Nothing first and
            ' falls back to a default: 0 for the Integer members and Nothing for the String
            ' members. A row without a contact person can therefore be displayed without errors.
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_ID
            End If
            ' A missing contact person reads as 0. A caller cannot tell this apart from a contact
            ' person whose SB_ID really is 0 without checking Sachbearbeiter itself.
            Return 0
        End Get
        Set(value As Integer)
            ' Unlike the getters, every contact person setter reports a missing Sachbearbeiter
            ' through OnInnerNullReference with the name "Sachbearbeiter" before writing. This
            ' applies to every SB_ setter below.
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            ' Only the contact person record is changed; Akt_SB_ID on the address record is left
            ' as it is.
            Sachbearbeiter.SB_ID = value
            ' The event is raised on this wrapper, not on the Sachbearbeiter object, so this class
            ' informs only listeners bound to the wrapper.
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_AdrID As Integer Implements ISachbearbeiter.SB_AdrID
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_AdrID
            End If
            Return 0
        End Get
        Set(value As Integer)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            ' Changing this does not touch ADDRESS.ID, so the two can diverge until the underlying
            ' records are saved or reloaded by other code.
            Sachbearbeiter.SB_AdrID = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Titel As String Implements ISachbearbeiter.SB_Titel
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Titel
            End If
            ' Nothing is returned rather than "", so consumers comparing the contact person
            ' strings with "" also have to handle Nothing.
            Return Nothing
        End Get
        Set(value As String)
            ' The contact person string setters forward Nothing and "" unchanged, matching the
            ' address part, so no trimming or length check applies here either.
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Titel = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Name As String Implements ISachbearbeiter.SB_Name
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Name
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Name = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Strasse As String Implements ISachbearbeiter.SB_Strasse
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Strasse
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Strasse = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Postfach As String Implements ISachbearbeiter.SB_Postfach
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Postfach
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Postfach = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Land As String Implements ISachbearbeiter.SB_Land
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Land
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Land = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_PLZ As String Implements ISachbearbeiter.SB_PLZ
        Get
            If Sachbearbeiter IsNot Nothing Then
                ' Like PLZ, this stays a String, so leading zeros survive. No check ties it to
                ' SB_Ort or SB_Land.
                Return Sachbearbeiter.SB_PLZ
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_PLZ = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Ort As String Implements ISachbearbeiter.SB_Ort
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Ort
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Ort = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Telefon1 As String Implements ISachbearbeiter.SB_Telefon1
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Telefon1
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Telefon1 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Telefon2 As String Implements ISachbearbeiter.SB_Telefon2
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Telefon2
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Telefon2 = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Telefax As String Implements ISachbearbeiter.SB_Telefax
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Telefax
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Telefax = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Mobil As String Implements ISachbearbeiter.SB_Mobil
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Mobil
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Mobil = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Email As String Implements ISachbearbeiter.SB_Email
        Get
            If Sachbearbeiter IsNot Nothing Then
                ' As with EMail, no syntax check is made, and the value is read back exactly as
                ' the contact person object holds it.
                Return Sachbearbeiter.SB_Email
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Email = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Internet As String Implements ISachbearbeiter.SB_Internet
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Internet
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Internet = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_BriefAnrede As String Implements ISachbearbeiter.SB_BriefAnrede
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_BriefAnrede
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_BriefAnrede = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Abteilung As String Implements ISachbearbeiter.SB_Abteilung
        Get
            If Sachbearbeiter IsNot Nothing Then
                ' SB_Abteilung has no counterpart in the address record, so it can only be written
                ' when a contact person is assigned. Without one, the getter shows Nothing.
                Return Sachbearbeiter.SB_Abteilung
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Abteilung = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Unlike GebDat, this date is passed through unfiltered, so an 1899 value appears here as
    ''' stored.
    ''' </summary>
    Public Property SB_GebDat As String Implements ISachbearbeiter.SB_GebDat
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_GebDat
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_GebDat = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SB_Hinweis As String Implements ISachbearbeiter.SB_Hinweis
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_Hinweis
            End If
            Return Nothing
        End Get
        Set(value As String)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            Sachbearbeiter.SB_Hinweis = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Return Nothing in an Integer property yields 0 in Visual Basic, so this getter behaves like
    ''' SB_ID and SB_AdrID when no contact person is assigned.
    ''' </summary>
    Public Property SB_BemerkungHoch As Integer Implements ISachbearbeiter.SB_BemerkungHoch
        Get
            If Sachbearbeiter IsNot Nothing Then
                Return Sachbearbeiter.SB_BemerkungHoch
            End If
            Return Nothing
        End Get
        Set(value As Integer)
            If Sachbearbeiter Is Nothing Then OnInnerNullReference("Sachbearbeiter")
            ' The Integer is written as given. No range check is made, and a value of 0 cannot be
            ' told apart from the getter's fallback when no contact person exists.
            Sachbearbeiter.SB_BemerkungHoch = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Neither argument is checked. Passing Nothing for ADDRESS makes every address member fail on
    ''' first access, while Nothing for Sachbearbeiter is handled by the SB_ getters.
    ''' </summary>
    Sub New(ADDRESS As IADDRESS, Sachbearbeiter As ISachbearbeiter)
        ' The constructor is the only place in this class that assigns ADDRESS and Sachbearbeiter.
        ' After construction they change only through their public setters. The two assignments
        ' can run in either order, because neither line reads the other property.
        Me.ADDRESS = ADDRESS
        ' Nothing is accepted here without any report. OnInnerNullReference is called only later,
        ' when one of the SB_ setters is used while no contact person is assigned.
        Me.Sachbearbeiter = Sachbearbeiter
    End Sub
End Class
End Namespace
