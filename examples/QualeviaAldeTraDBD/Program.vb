' Example host of 047_QualeviaAldeTraDBD: chooses the STLB-BauZ catalogue, creates a framework
' contract and its positions, then edits both, as the outside host does through COM. The catalogue
' program is the stand-in stubs/dbdui.redirect with its data file dbdui.redirect.xml; the catalogue
' choice dialog is answered with OK (the newest catalogue).
' Usage: QualeviaAldeTraDBD.Example.exe
Imports System.Windows.Forms

Module Program
    Function Main() As Integer
        Dim bauZ As New Qualevia.AldeTra.DBD.XMLBauZ
        WebPage.Page.WhenOpen("frmKatalogWahl", Sub(form) WebPage.Page.Click(form, "ButtonOk"))
        If Not bauZ.ChooseDBDBauZKatalog() Then Return 1
        Console.WriteLine("Katalog: " & bauZ.PropKatalogAktuell.KatName)

        If Not bauZ.RahmenVertragNeu("RV-7", "Rahmenvertrag Rohbau") Then Return 2
        Dim contract = bauZ.PropRahmenVertrag
        Console.WriteLine("Rahmenvertrag: " & contract.RahmenLVNr & " " & contract.RahmenLVName & " [" & contract.RahmenLVDBDStr & "]")
        For Each lb As String In contract.LBs
            Console.WriteLine("  LB " & lb)
        Next

        If Not bauZ.RahmenLVPositionenNeu(contract.RahmenLVNr, contract.RahmenLVName, contract.RahmenLVDBDStr) Then Return 3
        Console.WriteLine("Positionen neu: " & bauZ.PropPosList.STLNR)
        If Not bauZ.RahmenLVPositionEdit(contract.RahmenLVNr, contract.RahmenLVName, contract.RahmenLVDBDStr, "013.200.004;012.100.001") Then Return 4
        Console.WriteLine("Positionen bearbeitet: " & bauZ.PropPosList.STLNR)
        If Not bauZ.RahmenVertragEdit(contract.RahmenLVNr, "Rahmenvertrag Rohbau 2", contract.RahmenLVDBDStr) Then Return 5
        Console.WriteLine("Rahmenvertrag bearbeitet: " & bauZ.PropRahmenVertrag.RahmenLVName)
        Return 0
    End Function
End Module
