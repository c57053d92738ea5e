''' <summary>
''' Holds shared enums and integer constants for a column layout of six fixed position columns
''' followed by nine per-bidder columns. Column kinds, fixed column numbers and bidder-block offsets
''' line up with one another, so changing one set means changing the others.
''' </summary>
Public Module modConstants
    Public Enum TBidderKind
        None
        RealBidder ' Realer Bieter
        MeanBidder 'Mittel der Angebote
        IdealBidder ' Ideal als Benchmark schwächere Anbieter RMeB Eckpreis Berechnung
        IdealBidder1 ' Ideal als Benchmark stärkere Anbieter RMeB Eckpreis Berechnung
        IdealBidder2 ' Ideal Mischform
    End Enum
    ''' <summary>
    ''' Lists the column kinds in the same order as the numbered columns below, with None ahead of
    ''' them.
    ''' </summary>
    Public Enum TColumnKind
        None
        ColumnOZ
        ColumnKurztext
        ColumnGaebPosKZ
        ColumnNachtrag
        ColumnMenge
        ColumnDimension
        ColumnQty
        ColumnRealQty
        ColumnEP
        ColumnZu
        ColumnEpZu
        ColumnGB
        ColumnGBAbwProz
        ColumnGBAbwAbs
        ColumnNotiz
    End Enum

    ''' <summary>
    ''' Absolute column numbers of the fixed position columns, counted from 1.
    ''' </summary>
    Public Const INT_col_nPos As Integer = 1
    Public Const INT_col_nKurztext As Integer = 2
    Public Const INT_col_nGaebPosKZ As Integer = 3
    Public Const INT_col_nNachtrag As Integer = 4
    Public Const INT_col_nMenge As Integer = 5
    Public Const INT_col_nDimension As Integer = 6

    ''' <summary>
    ''' Offsets of the nine per-bidder columns within one bidder's block, counted from 1. Each
    ''' absolute constant below equals FirstBidderColIndex plus offset minus 1, e.g. EP: 7 + 3 - 1 =
    ''' 9.
    ''' </summary>
    Public Const INT_Index_col_Qty As Integer = 1
    Public Const INT_Index_col_RealQty As Integer = 2
    Public Const INT_Index_col_EP As Integer = 3
    Public Const INT_Index_col_Zu As Integer = 4
    Public Const INT_Index_col_EPZu As Integer = 5
    Public Const INT_Index_col_GB As Integer = 6
    Public Const INT_Index_col_GBAbwProz As Integer = 7
    Public Const INT_Index_col_GBAbwAbs As Integer = 8
    Public Const INT_Index_col_Notiz As Integer = 9


    ''' <summary>
    ''' Absolute column numbers of the first bidder's block, running 7 to 15 right after the six
    ''' fixed columns.
    ''' </summary>
    Public Const INT_col_nQty As Integer = 7
    Public Const INT_col_nRealQty As Integer = 8
    Public Const INT_col_nEP As Integer = 9
    Public Const INT_col_nZu As Integer = 10
    Public Const INT_col_nEPZu As Integer = 11
    Public Const INT_col_nGB As Integer = 12
    Public Const INT_col_nGBAbwProz As Integer = 13
    Public Const INT_col_nGBAbwAbs As Integer = 14
    Public Const INT_col_nNotiz As Integer = 15
    ''' <summary>
    ''' Equals INT_col_nQty, the first column after the fixed ones.
    ''' </summary>
    Public Const FirstBidderColIndex As Integer = 7

End Module
