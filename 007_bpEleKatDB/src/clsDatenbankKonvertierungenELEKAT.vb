''' <summary>
''' Runs a no-message load on two table objects in turn and returns False if either throws an
''' exception, otherwise True.
''' </summary>
Public Class clsDatenbankKonvertierungenELEKAT
    Public Shared Function StartConvertTables()

        Try
            Dim Tab As New cBaseElementKatalog_Elemente
            Tab.ID = -1
            Tab.Laden_NoMsg()

            Dim Tab1 As New cBaseElementKatalog_Struktur
            Tab1.Inh_ID = -1
            Tab1.Laden_NoMsg()

        Catch ex As Exception
            ' If the first load throws, the second load is skipped.
            Return False
        End Try

        Return True

    End Function

End Class
