''' <summary>
''' Row type from cBaseTEXTE; SetDBName points it at name.BP3LB in the LB folder.
''' </summary>
Public Class ClassElementKatalog_DB_Texte
    Inherits cBaseTEXTE

    Sub SetDBName(ByVal name As String)
        FullDatabaseName = WinPfad("LB") & name & ".BP3LB"
    End Sub

End Class
