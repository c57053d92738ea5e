Namespace Global.Qualevia.AldeTra.AdressManager.COM.Business
''' <summary>
''' Contract for a category entry tied to an address. Implementers have to provide the
''' PropertyChanged event themselves, since this interface only inherits INotifyPropertyChanged.
''' </summary>
Public Interface IKategorien
    Inherits System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    '''     Eine Beschreibung von _KAT_ID.
    ''' </summary>
    Property _KAT_ID As Integer


    ''' <summary>
    '''     Eine Beschreibung von _KAT_AdrID.
    ''' </summary>
    Property _KAT_AdrID As Integer


    ''' <summary>
    '''     Eine Beschreibung von _KAT_HauptKat.
    ''' </summary>
    Property _KAT_HauptKat As String

    ''' <summary>
    '''     Eine Beschreibung von _KAT_UnterKat.
    ''' </summary>
    Property _KAT_UnterKat As String

    ''' <summary>
    '''     Eine Beschreibung von _Aktualisierung.
    ''' </summary>
    Property _Aktualisierung As Date

    ''' <summary>
    '''     Eine Beschreibung von _LastUser.
    ''' </summary>
    Property _LastUser As Integer


End Interface
End Namespace
