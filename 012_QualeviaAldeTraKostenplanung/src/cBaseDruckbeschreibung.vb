' Maps one row of the Druckbeschreibung table. Its columns describe a print job: list type, query
' text, page numbering, header and footer references, title, currency unit, PDF file and several
' output switches. No default database path is built, so FullDatabaseName stays Nothing until a
' caller sets it. The setter stores any value that differs from the current one, with no other
' checks.
Imports BPCoreLib.Extensions
Imports Qualevia.Allgemein.DB

<IsSingleDBObjAttribute()> _
Public Class cBaseDruckbeschreibung
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    Private Const tabName As String = "Druckbeschreibung"

    Private mvarFullDatabaseName As String

    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)

            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value

            End If

        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property

    ''' <summary>
    ''' ListTyp, SQLString and ListNamenId are each marked as required secondary keys, alongside the
    ''' auto-increment ID.
    ''' </summary>
    <IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, LenText:=64)> Public Property ListTyp As String
    ''' <summary>
    ''' Unlike the other keyed text columns, it has no LenText, so no length limit is declared for
    ''' the query text.
    ''' </summary>
    <IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True)> Public Property SQLString As String
    <IsDBFieldAttribute()> Public Property AnzRecs As Integer
    <IsDBFieldAttribute()> Public Property LoeschNachDruck As Short
    <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property ID As Integer
    <IsDBFieldAttribute()> Public Property ProjektID As Integer
    <IsDBFieldAttribute()> Public Property AdressID As Integer
    <IsDBFieldAttribute()> Public Property Deckblatt As String
    <IsDBFieldAttribute()> Public Property LetzteSeite As String
    <IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True)> Public Property ListNamenId As Integer
    <IsDBFieldAttribute()> Public Property Kopfzeile As Integer
    <IsDBFieldAttribute()> Public Property Fusszeile As Integer
    <IsDBFieldAttribute(LenText:=80)> Public Property Ueberschrift As String
    ''' <summary>
    ''' Page numbers and most switches in this class are Short, with a range of -32768 to 32767.
    ''' Only bMitInhalt is declared Boolean.
    ''' </summary>
    <IsDBFieldAttribute()> Public Property StartSeitenNummer As Short
    <IsDBFieldAttribute()> Public Property Version As Single
    <IsDBFieldAttribute()> Public Property NeueSeitenNummer As Short
    <IsDBFieldAttribute()> Public Property AlteListeDrucken As Short
    <IsDBFieldAttribute()> Public Property ContainerId As Integer
    <IsDBFieldAttribute()> Public Property NextFormSamePage As Short
    <IsDBFieldAttribute()> Public Property IsDemo As Short
    <IsDBFieldAttribute(LenText:=150)> Public Property AllgMeterText As String
    ''' <summary>
    ''' The print date is kept as text of at most 10 characters, while Aktualisierung holds a
    ''' DateTime.
    ''' </summary>
    <IsDBFieldAttribute(LenText:=10)> Public Property Druckdatum As String
    <IsDBFieldAttribute(LenText:=3)> Public Property EinheitWaehrung As String
    <IsDBFieldAttribute()> Public Property bIsLandscape As Short
    <IsDBFieldAttribute()> Public Property Aktualisierung As DateTime
    <IsDBFieldAttribute()> Public Property LastUser As Integer
    <IsDBFieldAttribute()> Public Property IsEasy As Short
    <IsDBFieldAttribute()> Public Property bMitInhalt As Boolean
    <IsDBFieldAttribute()> Public Property PDFDatei As String
    <IsDBFieldAttribute(DefaultValue:=0)> Public Property StartAktion As Short

End Class
