''' <summary>
''' The database kinds that BPDBEngine.GETDBMode answers (AldeTra.INI [Allg-Opts] DB_Mode): 1 for
''' Access files.
''' </summary>
Public Enum bp_DBTypes
    bp_Access = 1
End Enum
