' Stand-in for the ComponentOne FlexGrid for WinForms (C1.Win.C1FlexGrid): the enumerations that
' the suite names. Written from the callers; only the members they use.
Namespace C1.Win.C1FlexGrid

    Public Enum AllowDraggingEnum
        None = 0
        Columns = 1
        Rows = 2
        Both = 3
    End Enum

    Public Enum AllowFreezingEnum
        None = 0
        Columns = 1
        Rows = 2
        Both = 3
    End Enum

    Public Enum AllowResizingEnum
        None = 0
        Columns = 1
        Rows = 2
        Both = 3
    End Enum

    Public Enum AllowSortingEnum
        None = 0
        SingleColumn = 1
        MultiColumn = 2
    End Enum

    Public Enum AllowMergingEnum
        None = 0
        Free = 1
        RestrictRows = 2
        RestrictCols = 3
        RestrictAll = 4
        FixedOnly = 5
    End Enum

    Public Enum BorderDirEnum
        Both = 0
        Horizontal = 1
        Vertical = 2
    End Enum

    Public Enum BorderStyleEnum
        None = 0
        Flat = 1
        [Double] = 2
        Raised = 3
        Inset = 4
        Groove = 5
        Fillet = 6
        Dotted = 7
    End Enum

    Public Enum CellStyleEnum
        ''' <summary>
        ''' The library's enum has more styles, among them NewRow, GrandTotal and the Subtotal
        ''' styles.
        ''' </summary>
        Normal = 0
        Alternate = 1
        Fixed = 2
        Highlight = 3
        Focus = 4
        Editor = 5
        Search = 6
        Frozen = 7
        EmptyArea = 8
    End Enum

    ''' <summary>The state of a check box cell.</summary>
    Public Enum CheckEnum
        ''' <summary>
        ''' The library's enum also has the tri-state values TSChecked, TSUnchecked and TSGrayed.
        ''' </summary>
        None = 0
        Checked = 1
        Unchecked = 2
    End Enum

    Public Enum DragModeEnum
        Manual = 0
        Automatic = 1
    End Enum

    Public Enum DrawModeEnum
        Normal = 0
        OwnerDraw = 1
    End Enum

    Public Enum DropModeEnum
        None = 0
        Manual = 1
    End Enum

    <Flags()>
    Public Enum EditFlags
        None = 0
        AutoSearch = 1
        MultiCheck = 64
    End Enum

    <Flags()>
    Public Enum FileFlags
        None = 0
        IncludeFixedCells = 1
    End Enum

    Public Enum FileFormatEnum
        TextComma = 0
        TextTab = 1
    End Enum

    Public Enum FocusRectEnum
        None = 0
        Light = 1
        Heavy = 2
        Solid = 3
    End Enum

    Public Enum HighLightEnum
        Never = 0
        Always = 1
        WithFocus = 2
    End Enum

    Public Enum HitTestTypeEnum
        ''' <summary>
        ''' The library's enum has more areas, among them RowResize, and a hit on any of them has no
        ''' match in this stub.
        ''' </summary>
        None = 0
        Cell = 1
        ColumnHeader = 2
        RowHeader = 3
        ColumnResize = 4
        OutlineTree = 5
        Checkbox = 6
    End Enum

    Public Enum ImageAlignEnum
        ''' <summary>
        ''' The library's enum also has the top and bottom placements and Stretch, Tile and Hide.
        ''' </summary>
        LeftCenter = 0
        CenterCenter = 1
        RightCenter = 2
    End Enum

    Public Enum KeyActionEnum
        None = 0
        MoveDown = 1
        MoveAcross = 2
    End Enum

    Public Enum NodeMoveEnum
        First = 0
        Last = 1
        Up = 2
        Down = 3
        ChildOf = 4
        [In] = 5
        Out = 6
    End Enum

    Public Enum NodeTypeEnum
        Root = 0
        Parent = 1
        FirstChild = 2
        LastChild = 3
        FirstSibling = 4
        LastSibling = 5
        PreviousSibling = 6
        NextSibling = 7
    End Enum

    <Flags()>
    Public Enum ScrollFlags
        None = 0
        AlwaysVisible = 1
    End Enum

    Public Enum SelectionModeEnum
        ''' <summary>
        ''' The library's enum also has MultiRange.
        ''' </summary>
        [Default] = 0
        Cell = 1
        CellRange = 2
        Row = 3
        RowRange = 4
        Column = 5
        ColumnRange = 6
        ListBox = 7
    End Enum

    <Flags()>
    Public Enum SortFlags
        None = 0
        Ascending = 1
        Descending = 2
        IgnoreCase = 4
        AsDisplayed = 8
        UseColSort = 16
    End Enum

    Public Enum ShowButtonsEnum
        WithFocus = 0
        Always = 1
        Empty = 2
    End Enum

    Public Enum ShowSortPositionEnum
        None = 0
        Auto = 1
    End Enum

    Public Enum ShowThemedHeadersEnum
        None = 0
        Rows = 1
        Columns = 2
        Both = 3
    End Enum

    Public Enum TextAlignEnum
        LeftTop = 0
        LeftCenter = 1
        LeftBottom = 2
        CenterTop = 3
        CenterCenter = 4
        CenterBottom = 5
        RightTop = 6
        RightCenter = 7
        RightBottom = 8
        GeneralTop = 9
        GeneralCenter = 10
        GeneralBottom = 11
    End Enum

    Public Enum TextDirectionEnum
        Normal = 0
        Up = 1
        Down = 2
    End Enum

    <Flags()>
    Public Enum TreeStyleFlags
        None = 0
        Lines = 1
        Symbols = 2
        Complete = 3
        Leaf = 4
        ButtonBar = 8
        SimpleLeaf = 6
        CompleteLeaf = 7
    End Enum

    Public Enum VisualStyle
        Custom = 0
        System = 1
        Office2007Blue = 2
        Office2007Black = 3
        Office2010Blue = 4
        Office2010Silver = 5
    End Enum

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

    ''' <summary>The outer border of the grid control.</summary>
    Public Enum BorderStyleEnum
        None = 0
        FixedSingle = 1
        Fixed3D = 2
        XpThemes = 3
    End Enum

End Namespace
