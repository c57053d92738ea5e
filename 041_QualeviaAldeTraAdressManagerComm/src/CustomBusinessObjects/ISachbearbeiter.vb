Namespace Global.Qualevia.AldeTra.AdressManager.COM.Business
''' <summary>
''' A contact person record as Sachbearbeiter and AdrSbJoin implement it: the SB_ fields of the contact person table.
''' </summary>
Public Interface ISachbearbeiter
    Property SB_ID As Integer
    Property SB_AdrID As Integer
    Property SB_Titel As String
    Property SB_Name As String
    Property SB_Strasse As String
    Property SB_Postfach As String
    Property SB_Land As String
    Property SB_PLZ As String
    Property SB_Ort As String
    Property SB_Telefon1 As String
    Property SB_Telefon2 As String
    Property SB_Telefax As String
    Property SB_Mobil As String
    Property SB_Email As String
    Property SB_Internet As String
    Property SB_BriefAnrede As String
    Property SB_Abteilung As String
    Property SB_GebDat As String
    Property SB_Hinweis As String
    Property SB_BemerkungHoch As Integer
End Interface
End Namespace
