Imports Qualevia.Allgemein.DB

''' <summary>
''' One data field of the catalogue Print_Felder in DATDRUCK.BP3DB: the name shown in the text (Feld,
''' or the older heFeldname), the column of its area that fills it (dbFeld) with its Format, and the
''' area (bereich_id, table Bereich) that says where the value comes from.
''' </summary>
<IsSingleDBObj()>
Public Class cBasePrint_Felder
    Inherits SingleDBObj

    Private Shared _WinPfad As String = WinPfad("SYSTEM", False)
    Const databaseName As String = "DATDRUCK.BP3DB"
    Const tabName As String = "Print_Felder"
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

    <IsDBField(LenText:=100)>
    Public Property Feld As String

    <IsDBField(LenText:=100)>
    Public Property heFeldname As String

    <IsDBField(LenText:=100)>
    Public Property dbFeld As String

    <IsDBField()>
    Public Property bereich_id As Integer

    <IsDBField(LenText:=50)>
    Public Property Format As String

    <IsDBField()>
    Public Property Sortierung As Integer
End Class
