' Stand-in for TX Text Control's spell checker (TXTextControl.Proofing): it holds the dictionaries
' that the callers load and save; the words are read from and written to plain word lists. No
' text is checked or underlined here.
Imports System.Globalization
Imports System.IO

Namespace Proofing

    Public Class TXSpellChecker
        Inherits System.ComponentModel.Component

        Public ReadOnly Property Dictionaries As New DictionaryCollection
        Public Property DetectableLanguageScopes As CultureInfo() = New CultureInfo() {}
    End Class

    Public Class DictionaryCollection
        Inherits List(Of Dictionary)
    End Class

    ''' <summary>A named list of words of a language.</summary>
    Public MustInherit Class Dictionary
        Friend ReadOnly Words As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Public Property Name As String = ""
        Public Property Language As CultureInfo = CultureInfo.CurrentCulture

        Friend Sub ReadWords(ByVal fileName As String)
            For Each line As String In File.ReadAllLines(fileName)
                Dim word As String = line.Split("/"c)(0).Trim()
                If word <> "" AndAlso Not Char.IsDigit(word(0)) Then Words.Add(word)
            Next
        End Sub
    End Class

    ''' <summary>A dictionary read from an OpenOffice (Hunspell) .dic word list.</summary>
    Public Class OpenOfficeDictionary
        Inherits Dictionary

        Public Sub New(ByVal fileName As String)
            Name = Path.GetFileNameWithoutExtension(fileName)
            If File.Exists(fileName) Then ReadWords(fileName)
        End Sub
    End Class

    ''' <summary>The user's own words, one a line in its file.</summary>
    Public Class UserDictionary
        Inherits Dictionary

        Public Sub New()
        End Sub

        Public Sub New(ByVal fileName As String)
            ReadWords(fileName)
        End Sub

        Public Sub Save(ByVal fileName As String)
            File.WriteAllLines(fileName, Words.OrderBy(Function(w) w).ToArray())
        End Sub
    End Class

End Namespace
