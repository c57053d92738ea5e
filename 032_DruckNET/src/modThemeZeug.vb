''' <summary>
''' Theme helpers for C1 forms: RegisterTheme registers Styles\&lt;name&gt;.c1theme from the program
''' path and makes it the application theme, returning False on any exception.
''' </summary>
Public Module modThemeZeug
    Public colFormClientBackgroundas as color = color.FromArgb(241,241,241)

    Public Function RegisterTheme(ByVal sThemename As String) As Boolean
         Dim success As Boolean = True
         Dim connectionString As String = WinPfad("PROGRAMM", False) & "Styles\" & sThemename & ".c1theme"
         Try
            C1.Win.C1Themes.C1ThemeController.RegisterTheme(connectionString)
            C1.Win.C1Themes.C1ThemeController.ApplicationTheme = sThemename
         Catch ex As Exception
             success = False
         End Try
         Return success
     End Function

    Public Function Set_FormWorkingArea_Color(ByVal frmForm As Form, ByVal colColorToSet As Color) As Boolean
        Dim retValue As Boolean = True
        If frmForm IsNot Nothing Then
            ' Only forms whose direct base type name contains C1RibbonForm get the colour; other
            ' forms are skipped and the function still returns True.
            If frmForm.GetType.BaseType.ToString.Contains("C1RibbonForm") = True Then
                DirectCast(frmForm, C1.Win.C1Ribbon.C1RibbonForm).BackgroundColor = colColorToSet
            End If
        End If
        Return retValue
    End Function

End Module
