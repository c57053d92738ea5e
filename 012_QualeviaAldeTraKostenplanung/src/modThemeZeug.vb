''' <summary>
''' Registers a named theme file from the program's Styles folder and makes it the application
''' theme, and sets the background colour of ribbon forms. RegisterTheme returns False on any
''' exception instead of throwing.
''' </summary>
Public Module modThemeZeug

    ''' <summary>
    ''' Light grey RGB 241,241,241, shared as a default form background colour.
    ''' </summary>
    Public colFormClientBackgroundas As Color = System.Drawing.Color.FromArgb(241, 241, 241)

    Public Function RegisterTheme(ByVal sThemename As String) As Boolean
        RegisterTheme = True

        Dim sTheme As String

        ' Plain concatenation: theme "Blue" becomes <program path>Styles\Blue.c1theme, so the
        ' WinPfad result needs a trailing separator.
        sTheme = modBpIniNET.WinPfad("PROGRAMM", False) + "Styles\" + sThemename + ".c1theme"

        Try
            C1.Win.C1Themes.C1ThemeController.RegisterTheme(sTheme)
            C1.Win.C1Themes.C1ThemeController.ApplicationTheme = sThemename

        Catch ex As Exception
            RegisterTheme = False
        End Try
    End Function

    Public Function Set_FormWorkingArea_Color(ByVal frmForm As System.Windows.Forms.Form, ByVal colColorToSet As System.Drawing.Color) As Boolean
        Set_FormWorkingArea_Color = True

        If Not frmForm Is Nothing Then
            ' Only the immediate base type name is compared, so forms derived from C1RibbonForm at
            ' a deeper level are skipped; the function returns True either way.
            If frmForm.GetType.BaseType.ToString.Contains("C1RibbonForm") Then
                CType(frmForm, C1.Win.C1Ribbon.C1RibbonForm).BackgroundColor = colColorToSet
            End If
        End If
    End Function

End Module
