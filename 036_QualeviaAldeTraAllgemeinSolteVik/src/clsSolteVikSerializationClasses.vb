' Serializable data holders describe a C1FlexGrid setup in two layers: a configuration listing
' each column's data type, caption, size and lock state, and a display profile holding styles,
' default sizes, colors and per-column caption, format, width, alignment and visibility. A profile
' refers to its configuration only through the name string in associatedCONFIG.
Option Strict On
<Serializable()> _
Public Class clsSolteVikSerializationClasses

    <Serializable()> _
    Public Class clsFLEXCONFIG
        Public Name As String
        Public NumFixedCols As Integer
        ''' <summary>
        ''' Created with New, so a fresh instance starts with an empty column list rather than
        ''' Nothing.
        ''' </summary>
        Public Columns As New List(Of clsFLEXCONFIGcolumn)
    End Class

    <Serializable()> _
    Public Class clsFLEXCONFIGcolumn
        Public Name As String
        Public DataType As String
        Public Caption As String
        Public DBcolumnSize As Integer
        Public UserVisible As Boolean
        Public Locked As Boolean
    End Class

    <Serializable()> _
    Public Class clsFLEXPROFILE
        Public Name As String
        Public associatedCONFIG As String
        Public strStyles As String
        Public DefaultColumnWidth As Integer
        Public DefaultRowHeight As Integer
        Public LockedColumnForeColor As Integer
        Public LockedColumnBackColor As Integer
        Public NumFrozenCols As Integer
        Public Columns As New List(Of clsFLEXPROFILEcolumn)
    End Class

    <Serializable()> _
    Public Class clsFLEXPROFILEcolumn
        Public Name As String
        Public Index As Integer
        Public Caption As String
        Public Format As String
        Public Width As Integer
        ''' <summary>
        ''' Stored as the C1FlexGrid enum type, so serialized profiles depend on that library's
        ''' type.
        ''' </summary>
        Public Alignment As C1.Win.C1FlexGrid.TextAlignEnum
        Public Visible As Boolean
    End Class

End Class
