Namespace Global.Qualevia.Allgemein.DB
    ''' <summary>
    ''' The database modes that BPDBEngine.GETDBMode returns, under the name clsMassen compares them
    ''' with: BP3DB is the local Access file mode (BPDBEngine.DBACCESS).
    ''' </summary>
    Public Enum LocalDBType As Long
        BP3DB = BPDBEngine.DBACCESS
    End Enum
End Namespace
