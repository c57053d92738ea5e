' Stand-in for the enumerations of the outside grid control's type library VSFlex7DAO that the suite
' names. Where the ComponentOne classic grid has the same setting, the value is the classic grid's,
' so a setting hands on to it as it is.
Imports Classic = C1.Win.C1FlexGrid.Classic

Namespace VSFlex7DAO

    ''' <summary>The kind of data a column holds, as variant type numbers.</summary>
    Public Enum DataTypeSettings
        flexDTInteger = 3
        flexDTDouble = 5
        flexDTCurrency = 6
        flexDTString = 8
        flexDTBoolean = 11
        flexDTDecimal = 14
    End Enum

    Public Enum CellPropertySettings
        flexcpPicture = Classic.CellPropertySettings.flexcpPicture
        flexcpPictureAlignment = Classic.CellPropertySettings.flexcpPictureAlignment
        flexcpBackColor = Classic.CellPropertySettings.flexcpBackColor
        flexcpForeColor = Classic.CellPropertySettings.flexcpForeColor
        flexcpFontBold = Classic.CellPropertySettings.flexcpFontBold
        flexcpData = Classic.CellPropertySettings.flexcpData
    End Enum

    Public Enum AlignmentSettings
        flexAlignRightCenter = Classic.AlignmentSettings.flexAlignRightCenter
    End Enum

    ''' <summary>The file kinds that SaveGrid and LoadGrid handle.</summary>
    Public Enum SaveLoadSettings
        flexFileAll = 0
        flexFileTabText = 4
    End Enum

    Public Enum CollapsedSettings
        flexOutlineExpanded = 0
        flexOutlineSubtotals = 1
        flexOutlineCollapsed = 2
    End Enum

End Namespace
