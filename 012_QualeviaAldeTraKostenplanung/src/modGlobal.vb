''' <summary>
''' Modul enthält Konstanten und globale Variablen
''' </summary>
Module modGlobal
    '''<summary>
    ''' AKTUELLES PROJEKT (AKTUELLER KONTEXT!)
    ''' </summary>
    Public KoProjektAktuell As New cKoProjekt

    ''' <summary>
    ''' mUserID
    ''' </summary>
    Public UserId As Integer = 0

    ''' <summary>
    ''' Application Instance GUID
    ''' </summary>
    Public GlobalAppGUID As Guid = System.Guid.NewGuid

End Module
