' Example host of the MDI reader (022), doing the catalogue's part: reads one Sirados MDI file into an
' item tree and then all MDI files of a folder into one tree with one element cache, and prints the
' trees. The sample folder MDI beside it holds Rohbau.MDI (ANSI, marked by its RTF format line) and
' Ausbau.MDI (code page 850); both use element E100 and position 023.0020.
' Usage: MDIEinlesen.Example.exe [file.MDI [folder]]
Imports System.IO
Imports Qualevia.Allgemein.BPNET_MDIEinlesen

Module Program
    Function Main(args As String()) As Integer
        Dim folder As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MDI"))
        Dim file As String = If(args.Length > 0, args(0), Path.Combine(folder, "Rohbau.MDI"))
        Dim import As New ClassSiradosMDIImport

        Dim tree As New ClassEleItem With {.Nummer = "", .KurzText = Path.GetFileName(file)}
        import.CreateElementsFromMDIFile(New Collection, tree, file)
        Show(tree)

        Dim cache As New Collection
        Dim catalogue As New ClassEleItem With {.Nummer = "", .KurzText = folder}
        import.CreateElementsFromMDIDirectory(cache, catalogue, folder)
        Show(catalogue)
        Console.WriteLine(cache.Count & " items in the cache")
        Return 0
    End Function

    Private Sub Show(item As IClassEleItem)
        Dim line As String = New String(" "c, 2 * item.Level) & item.Typ & " " & item.Nummer & " " & item.KurzText
        Dim element = TryCast(item, ClassEleStruktur)
        If element IsNot Nothing Then
            line &= " | " & element.Menge & " x " & element.Einheit & " at " & element.Preis
            Dim position = TryCast(element.Element, ClassPosition)
            If position IsNot Nothing Then line &= " status " & position.PosStatus
            If element.Langtext <> "" Then line &= " | " & element.Langtext
        End If
        Console.WriteLine(line.TrimEnd())
        For Each child As IClassEleItem In item.EleItems
            Show(child)
        Next
    End Sub
End Module
