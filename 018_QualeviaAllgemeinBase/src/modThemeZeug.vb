' Helpers for C1 themes and form backgrounds. RegisterTheme loads a .c1theme file from the
' program's Styles folder and makes it the application theme. Set_FormWorkingArea_Color sets the
' background colour of ribbon forms.
Imports C1.Win.C1Themes
Imports C1.Win.C1FlexGrid
Imports C1.Win
Imports System.Windows.Forms
Imports System.Drawing

Public Module modThemeZeug


    Public colFormClientBackgroundas As Color = Color.FromArgb(241, 241, 241)
    Public Function RegisterTheme(ByVal sThemename As String) As Boolean

        Dim bSuccess As Boolean = True
        Dim sOptions = WinPfad("PROGRAMM", False)

        ' For a theme named X, the path is the WinPfad result followed by Styles\X.c1theme, so
        ' that result must end with a separator.
        Dim sthemepfad As String = sOptions & "Styles\" & sThemename & ".c1theme"
        Try
            C1.Win.C1Themes.C1ThemeController.RegisterTheme(sthemepfad)
            C1.Win.C1Themes.C1ThemeController.ApplicationTheme = sThemename
        Catch ex As Exception
            ' Any exception while registering or applying the theme becomes a False result.
            bSuccess = False
        End Try

        Return bSuccess
    End Function


    ''' <summary>
    ''' Setzt beim übergebenen Formular die Einstellung diese soll die Standard Hintergrundfarbe bekommen
    ''' Unterstützt aktuell C1RibbonForm
    ''' </summary>
    Public Function Set_FormWorkingArea_Color(frmForm As Form, colColorToSet As Color) As Boolean

        Dim bSuccess As Boolean = True

        If frmForm Is Nothing Then
        Else
            ' Only forms whose direct base class name contains C1RibbonForm are changed. Other
            ' forms, and Nothing, still return True.
            If frmForm.GetType.BaseType.ToString.Contains("C1RibbonForm") Then
                DirectCast(frmForm, C1.Win.C1Ribbon.C1RibbonForm).BackgroundColor = colColorToSet
            End If
        End If

        Return bSuccess
    End Function

End Module
