' Example host of 019_QualeviaAldeTraBPOutlook: asks the user to pick Outlook contact folders, as the
' outside caller does, and prints the picked folder paths ("" after Cancel).
' Usage: BPOutlook.Example.exe
Module Program
    <STAThread>
    Function Main() As Integer
        Dim picked As String = New Qualevia.AldeTra.BPOutlook.clsBPOutlook().Get_Outlook_Kontaktordner()
        Console.WriteLine("picked: " & picked)
        Return 0
    End Function
End Module
