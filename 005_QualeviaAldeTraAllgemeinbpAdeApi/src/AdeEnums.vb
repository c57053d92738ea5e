Imports System.Runtime.InteropServices

''' <summary>
''' Where a new portal session starts. 0 is "unset" and starts on the start page.
''' </summary>
<ComVisible(True)>
Public Enum AdeStartLocation
    StartPage = 1
    Catalog = 2
End Enum

''' <summary>
''' A place in the portal, as redirects take it and the locationchanged callback reports it. 0 is
''' "unset".
''' </summary>
<ComVisible(True)>
Public Enum AdeLocation
    Unkown = 1
    StartPage = 2
    Catalog = 3
    News = 4
    MyAccount = 5
End Enum

''' <summary>
''' What an export takes: the whole list, the marked positions, the current one, or one position.
''' </summary>
<ComVisible(True)>
Public Enum AdeExportSource
    List = 1
    Marked = 2
    Current = 3
    Position = 4
End Enum

<ComVisible(True)>
Public Enum AdeCallbackType
    None = 0
    Export = 1
    DragStart = 2
    LocationChanged = 3
End Enum

''' <summary>
''' The document formats the portal exports. GetData takes it from COM hosts.
''' </summary>
<ComVisible(True)>
Public Enum AdeExportFormat
    GaebXml = 0
    OrcaGaebXml = 1
    ONorm = 2
    Gaeb90 = 3
    Gaeb2000 = 4
    Datanorm = 5
    Pdf = 6
    Word = 7
    Word97 = 8
    Excel = 9
    Text = 10
End Enum

''' <summary>
''' GAEB exchange phase of an export (D80 to D83); Default sends 81.
''' </summary>
<ComVisible(True)>
Public Enum AdeGaebExchangePhase
    [Default] = 0
    D80 = 80
    D81 = 81
    D82 = 82
    D83 = 83
End Enum
