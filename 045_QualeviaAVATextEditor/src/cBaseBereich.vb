Imports Qualevia.Allgemein.DB

''' <summary>
''' One area of the data fields (table Bereich in DATDRUCK.BP3DB, beside Print_Felder): its Kategorie
''' ("adressen", "system", "projekt" ...), the title shown for it, and the selection area
''' (auswahl_bereich_id) whose chosen record fills its fields. A selection area names the table of its
''' records (Tabelle in Datenbank, a file in the folder Pfad of AldeTra.INI) and the columns (DBFelder)
''' shown under the captions Felder.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseBereich
    Inherits SingleDBObj

    Private Shared _WinPfad As String = WinPfad("SYSTEM", False)
    Const databaseName As String = "DATDRUCK.BP3DB"
    Const tabName As String = "Bereich"
    Dim mvarFullDatabaseName As String = _WinPfad & databaseName

    Public Overrides Property FullDatabaseName As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            mvarFullDatabaseName = value
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

    <IsDBField(IsPrimeryKey:=True, IsRequired:=True)>
    Public Property id As Integer

    <IsDBField(LenText:=50)>
    Public Property Kategorie As String

    <IsDBField(LenText:=100)>
    Public Property Titel As String

    <IsDBField()>
    Public Property auswahl_bereich_id As Integer

    <IsDBField()>
    Public Property Sortierung As Integer

    <IsDBField(LenText:=50)>
    Public Property Pfad As String

    <IsDBField(LenText:=100)>
    Public Property Datenbank As String

    <IsDBField(LenText:=50)>
    Public Property Tabelle As String

    <IsDBField(LenText:=255)>
    Public Property DBFelder As String

    <IsDBField(LenText:=255)>
    Public Property Felder As String
End Class
