Imports bpEleKatDB

Public Class FormLangtext

    ''' <summary>
    ''' Shows nothing when the text database named from StammLB and StammTextquelle is absent.
    ''' Otherwise the bytes are decoded with the system ANSI code page.
    ''' </summary>
    Public Sub LoadLangtext(ByVal element As bpEleKatBase.bpEleKat.ClassContainer)
        Dim TextDB As New ClassElementKatalog_DB_Texte
        TextDB.SetDBName(element.StammLB & "_" & element.StammTextquelle)
        If IO.File.Exists(TextDB.FullDatabaseName) = True Then
            Dim DestEncoding As System.Text.Encoding = System.Text.Encoding.Default
            ' The master text is found by its ID, as the position's own Langtext finds it; Key is no key
            ' of table TEXTE.
            TextDB.ID = CInt(element.StammId)
            TextDB.Laden()
            RichTextBox1.Text = DestEncoding.GetString(TextDB.Langtext)
        End If

    End Sub

    Private Sub FormLangtext_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TransForm(Me, Nothing)
    End Sub
End Class
