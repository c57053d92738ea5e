Namespace Global.Qualevia.AldeTra.AdressManager.COM.Business
''' <summary>
''' An address record as ADDRESS and AdrSbJoin implement it: the fields of the address table.
''' </summary>
Public Interface IADDRESS
    ''' <summary>
    ''' The list in the main window holds the column of this name in ADR as a hidden integer column,
    ''' and SelectAddress, the category view and the IDs handed to the caller all go by it.
    ''' </summary>
    Property ID As Integer
    Property Edit As Integer
    Property Code As String
    Property AdrNr As Integer
    ''' <summary>
    ''' The address list is sorted by this column, and selecting an address puts the current cell in
    ''' it.
    ''' </summary>
    Property Suchname As String
    Property Bezeichnung As String
    Property Name1 As String
    Property Name2 As String
    Property Strasse As String
    Property Postfach As String
    Property Land As String
    Property PLZ As String
    Property Ort As String
    Property Ansprechpartner As String
    Property Telefon1 As String
    Property Telefon2 As String
    Property Mobil As String
    Property EMail As String
    Property Internet As String
    Property BLZ As String
    Property Bank As String
    Property Konto As String
    Property IBAN As String
    Property BIC As String
    Property Bankeinzug As Boolean
    Property Briefanrede As String
    ''' <summary>
    ''' The long-text filter looks for its search word anywhere in this column, using LIKE '%word%'.
    ''' </summary>
    Property Hinweis As String
    Property GebDat As String
    Property SKZ1 As String
    Property SKZ2 As String
    Property SKZ3 As String
    Property SKZ4 As String
    Property dosbem As String
    Property Aktualisierung As Date
    Property Akt_SB_ID As Integer
    Property Farbkennung As String
    Property ASID As Integer
    Property ASVersion As String
    Property ASGewerk As String
    Property Feld1 As String
    Property Feld2 As String
    Property Feld3 As String
    Property Feld4 As String
    Property Telefax As String
    Property Steuernummer As String
    Property TypAdrID As Integer
    Property TypBezeichnung As String
End Interface
End Namespace
