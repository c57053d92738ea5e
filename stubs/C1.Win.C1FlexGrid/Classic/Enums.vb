' Stand-in for the ComponentOne FlexGrid Classic layer (C1.Win.C1FlexGrid.Classic): the enumerations of
' the classic grid that the suite names. Written from the callers; the numbers that callers assign
' directly (MergeCells = 5, OutlineBar = 5, ColAlignment = 1) keep their classic meaning.
Namespace C1.Win.C1FlexGrid.Classic

    ''' <summary>Same order as TextAlignEnum.</summary>
    Public Enum AlignmentSettings
        flexAlignLeftTop = 0
        flexAlignLeftCenter = 1
        flexAlignLeftBottom = 2
        flexAlignCenterTop = 3
        flexAlignCenterCenter = 4
        flexAlignCenterBottom = 5
        flexAlignRightTop = 6
        flexAlignRightCenter = 7
        flexAlignRightBottom = 8
        flexAlignGeneral = 9
    End Enum

    ''' <summary>The cell property that Cell() reads or writes.</summary>
    Public Enum CellPropertySettings
        ''' <summary>
        ''' The library's enum has more cell properties, among them flexcpChecked, which this stub
        ''' leaves out.
        ''' </summary>
        flexcpText = 0
        flexcpAlignment = 2
        flexcpPicture = 3
        flexcpPictureAlignment = 4
        flexcpBackColor = 6
        flexcpForeColor = 7
        flexcpFont = 10
        flexcpFontBold = 13
        flexcpFontItalic = 14
        flexcpData = 20
        flexcpCustomFormat = 21
    End Enum

    Public Enum EditableSettings
        flexEDNone = 0
        flexEDKbd = 1
        flexEDKbdMouse = 2
    End Enum

    ''' <summary>Same numbers as AllowMergingEnum.</summary>
    Public Enum MergeSettings
        flexMergeNever = 0
        flexMergeFree = 1
        flexMergeRestrictRows = 2
        flexMergeRestrictColumns = 3
        flexMergeRestrictAll = 4
        flexMergeFixedOnly = 5
    End Enum

    Public Enum OutlineBarSettings
        flexOutlineBarNone = 0
        flexOutlineBarComplete = 1
        flexOutlineBarSimple = 2
        flexOutlineBarSymbols = 3
        flexOutlineBarCompleteLeaf = 4
        flexOutlineBarSimpleLeaf = 5
        flexOutlineBarSymbolsLeaf = 6
    End Enum

    Public Enum PictureAlignmentSettings
        ''' <summary>
        ''' The library's enum also has the top and bottom placements and stretch and tile; this
        ''' stub keeps only these three.
        ''' </summary>
        flexPicAlignLeftCenter = 1
        flexPicAlignCenterCenter = 4
        flexPicAlignRightCenter = 7
    End Enum

    Public Enum RedrawSettings
        flexRDNone = 0
        flexRDDirect = 1
        flexRDBuffered = 2
        [False] = 0
        [True] = 1
    End Enum

    Public Enum SelModeSettings
        flexSelectionFree = 0
        flexSelectionByRow = 1
        flexSelectionByColumn = 2
        flexSelectionListBox = 3
    End Enum

    Public Enum SortSettings
        flexSortNone = 0
        flexSortGenericAscending = 1
        flexSortGenericDescending = 2
        flexSortNumericAscending = 3
        flexSortNumericDescending = 4
        flexSortStringNoCaseAscending = 5
        flexSortStringNoCaseDescending = 6
        flexSortStringAscending = 7
        flexSortStringDescending = 8
        flexSortUseColSort = 10
    End Enum

    Public Enum TabBehaviorSettings
        flexTabControls = 0
        flexTabCells = 1
    End Enum

    Public Enum AutoSizeSettings
        flexAutoSizeColWidth = 0
        flexAutoSizeRowHeight = 1
    End Enum

End Namespace
