' Stand-in for TX Text Control: the enumerations, event arguments and tool bars (ruler, status and
' button bar) that the callers use. The bars are plain controls; the status bar shows the texts
' it is given with the input position.
Imports System.Windows.Forms

''' <summary>
''' Each event argument class carries the one object its event concerns and is created only from
''' inside the assembly. StatusBar sets its own Text from its four caption properties and the page,
''' line and column of the position it is passed, with the section number given separately.
''' </summary>
Public Enum StreamType
    PlainText = 1
    HTMLFormat = 4
    RichTextFormat = 8
    MSWord = 16
    WordprocessingML = 32
    InternalFormat = 64
    InternalUnicodeFormat = 128
    AdobePDF = 256
    All = 1023
End Enum

Public Enum StringStreamType
    PlainText = 1
    HTMLFormat = 4
    RichTextFormat = 8
    OpenXMLFormat = 32
End Enum

Public Enum BinaryStreamType
    RichTextFormat = 8
    MSWord = 16
    WordprocessingML = 32
    InternalFormat = 64
    InternalUnicodeFormat = 128
End Enum

Public Enum ClipboardFormat
    Text = 1
End Enum

Public Enum AppendSettings
    None = 0
    StartWithNewParagraph = 1
    StartWithNewSection = 2
    DoNotUseExistingFormatting = 4
End Enum

<Flags>
Public Enum HeaderFooterType
    Header = 1
    Footer = 2
    FirstPageHeader = 4
    FirstPageFooter = 8
    EvenPageHeader = 16
    EvenPageFooter = 32
    All = 63
End Enum

Public Enum ViewMode
    Normal = 0
    PageView = 1
    SimpleControl = 2
    Web = 3
    WebLayout = 3
    DraftView = 4
End Enum

<Flags>
Public Enum ImageInsertionMode
    AsCharacter = 1
    DisplaceText = 2
    DisplaceCompleteLines = 4
    MoveWithText = 8
    FixedOnPage = 16
    AboveTheText = 32
    BelowTheText = 64
End Enum

<Flags>
Public Enum TextFrameInsertionMode
    AsCharacter = 1
    DisplaceText = 2
    DisplaceCompleteLines = 4
    MoveWithText = 8
    FixedOnPage = 16
    AboveTheText = 32
    BelowTheText = 64
End Enum

Public Enum ImageSaveMode
    Auto = 0
    SaveAsFileReference = 1
    SaveAsData = 2
    AllowDifferentResolution = 4
End Enum

<Flags>
Public Enum FindOptions
    None = 0
    MatchCase = 1
    MatchWholeWord = 2
    NoHighlight = 4
    NoMessageBox = 8
    Reverse = 16
End Enum

Public Enum TabType
    StandardTab = 0
    LeftTab = 1
    RightTab = 2
    CenterTab = 3
    DecimalTab = 4
End Enum

Public Enum TextFieldPosition
    OutsideTextField = 0
    InsideTextField = 1
    InsideNextTextField = 2
End Enum

Public Enum SectionBreakKind
    BeginAtNewLine = 256
    BeginAtNewPage = 512
End Enum

Public Enum MeasuringUnit
    Twips = 0
    Centimeter = 1
    Inch = 2
    Millimeter = 3
    Point = 4
    HundredthsOfAnInch = 5
End Enum

Public Enum HorizontalAlignment
    Left = 1
    Right = 2
    Center = 3
    Justify = 4
End Enum

Public Enum FontUnderlineStyle
    None = 0
    [Single] = 1
    DoubledLine = 2
End Enum

Public Enum TextLineType
    None = 0
    [Single] = 1
    DoubledLine = 2
End Enum

Public Enum RulerBarAlignment
    Top = 0
    Left = 1
End Enum

Public Enum StatusBarBorderStyle
    None = 0
    [Single] = 1
End Enum

Public Class TextFieldEventArgs
    Inherits EventArgs
    Public ReadOnly Property TextField As TextField
    Friend Sub New(ByVal textField As TextField)
        Me.TextField = textField
    End Sub
End Class

Public Class ImageEventArgs
    Inherits EventArgs
    Public ReadOnly Property Image As Image
    Friend Sub New(ByVal image As Image)
        Me.Image = image
    End Sub
End Class

Public Class TextFrameEventArgs
    Inherits EventArgs
    Public ReadOnly Property TextFrame As TextFrame
    Friend Sub New(ByVal textFrame As TextFrame)
        Me.TextFrame = textFrame
    End Sub
End Class

Public Class ChartEventArgs
    Inherits EventArgs
    Public ReadOnly Property ChartFrame As ChartFrame
    Friend Sub New(ByVal chartFrame As ChartFrame)
        Me.ChartFrame = chartFrame
    End Sub
End Class

Public Class HeaderFooterEventArgs
    Inherits EventArgs
    Public ReadOnly Property HeaderFooter As HeaderFooter
    Friend Sub New(ByVal headerFooter As HeaderFooter)
        Me.HeaderFooter = headerFooter
    End Sub
End Class

Public Class TextContextMenuEventArgs
    Inherits EventArgs
    Public ReadOnly Property TextContextMenu As ContextMenuStrip
    Friend Sub New(ByVal textContextMenu As ContextMenuStrip)
        Me.TextContextMenu = textContextMenu
    End Sub
End Class

Public Class HypertextLinkEventArgs
    Inherits EventArgs
    Public ReadOnly Property HypertextLink As HypertextLink
    Friend Sub New(ByVal hypertextLink As HypertextLink)
        Me.HypertextLink = hypertextLink
    End Sub
End Class

Public Class DocumentLinkEventArgs
    Inherits EventArgs
    Public ReadOnly Property DocumentLink As DocumentLink
    Friend Sub New(ByVal documentLink As DocumentLink)
        Me.DocumentLink = documentLink
    End Sub
End Class

Public Class HypertextLink
    Inherits TextField
End Class

Public Class DocumentLink
    Inherits TextField
    Public Property DocumentTarget As TextField
End Class

''' <summary>The colours of the control's desktop around the pages.</summary>
Public Class DisplayColors
    Public Property DesktopColor As Drawing.Color = Drawing.SystemColors.Control
End Class

''' <summary>A ruler beside the text; a plain bar here.</summary>
Public Class RulerBar
    Inherits Control
    Public Property Alignment As RulerBarAlignment = RulerBarAlignment.Top
End Class

''' <summary>A tool bar for the text's fonts; a plain bar here.</summary>
Public Class ButtonBar
    Inherits Control
End Class

''' <summary>A status bar that shows the page, line and column of the input position.</summary>
Public Class StatusBar
    Inherits Label
    Public Property PageText As String = "Page: "
    Public Property SectionText As String = "Section: "
    Public Property LineText As String = "Line: "
    Public Property ColumnText As String = "Column: "
    Public Shadows Property BorderStyle As StatusBarBorderStyle

    Friend Sub ShowPosition(ByVal position As InputPosition, ByVal section As Integer)
        Text = PageText & position.Page & "  " & SectionText & section & "  " & LineText & position.Line & "  " & ColumnText & position.Column
    End Sub
End Class
