' Keeps the most recently used special characters, newest first, and stores up to eight of them in
' the ini section HighEdit under Sonderzeichen0 to Sonderzeichen7. GetFromIni must run first,
' because it is the only place the list is created. SetRecentSymbol, Symbols and GetCurrentSymbol
' then work on that list, and WriteToIni saves it back.
Imports Qualevia.Allgemein.Base

Friend Class ClassLastSymbols
    Dim _LastSymbols As List(Of ClassSymbol)
    Public Sub SetRecentSymbol(RecentSymbol As ClassSymbol)
        ' Any entry with the same font and character is removed before the new one goes to the
        ' front, so reusing a symbol moves it up instead of adding a duplicate.
        Dim slist = From x In _LastSymbols Where x.FontName = RecentSymbol.FontName And x.Character = RecentSymbol.Character
        If Not slist Is Nothing Then
            If slist.Count > 0 Then
                _LastSymbols.Remove(slist.First)
            End If
        End If
        _LastSymbols.Insert(0, RecentSymbol)
    End Sub
    Public ReadOnly Property Symbols() As List(Of ClassSymbol)
        Get
            Return _LastSymbols
        End Get
    End Property
    Public Sub GetFromIni()
        _LastSymbols = New List(Of ClassSymbol)
        ' A malformed entry stops the reading at that point; symbols read before it are kept.
        Try
            For i = 0 To 7
                Dim idName As String = "Sonderzeichen" & i
                Dim recentSymbolString As String = Calletra_Eintrag("HighEdit", idName, "")
                ' Each entry is stored as "font;code", where code is the character's Asc value:
                ' font F with "A" is stored as "F;65". Empty keys are skipped.
                If recentSymbolString <> "" Then
                    Dim sLastSymbol() As String = Split(recentSymbolString, ";")
                    Dim LastSymbol As New ClassSymbol
                    LastSymbol.FontName = sLastSymbol(0)
                    LastSymbol.Character = Chr(CInt(sLastSymbol(1))) ' 23.11.2015 Sonderzeichen bei Texteditor
                    _LastSymbols.Add(LastSymbol)
                End If
            Next
        Catch
            'kein Eintrag vorrätig
        End Try
    End Sub
    Public Function GetCurrentSymbol() As ClassSymbol

        If _LastSymbols.Count > 0 Then
            Return _LastSymbols.First()
        Else
            Return Nothing
        End If
    End Function
    Public Sub WriteToIni()
        Dim i As Integer = 0
        For Each Symbol As ClassSymbol In _LastSymbols
            Calletra_Schreiben("HighEdit", "Sonderzeichen" & i, Symbol.FontName & ";" & Asc(Symbol.Character))  ' 23.11.2015 Sonderzeichen bei Texteditor
            i += 1
            ' The list itself has no size limit, but only its first eight entries are written.
            If (i > 7) Then Exit For
        Next
    End Sub
End Class
