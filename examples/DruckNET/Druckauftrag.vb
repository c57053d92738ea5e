' The host's part of a print job of the print module (032): the list layouts in DATDRUCK.BP3DB, the
' table-of-contents template and a job file with a bill of quantities. The databases are made from
' their schemas (config/*.sql, copied beside the program) through the Jet stand-in.
Imports System.IO
Imports OleDbStandIn

Public Module Druckauftrag
    ''' <summary>The layout of the bill of quantities and the one of its table of contents.</summary>
    Public Const LayoutLV As Integer = 10
    Public Const LayoutInhalt As Integer = 2086

    ''' <summary>
    ''' Makes DATDRUCK.BP3DB in the SYSTEM folder with the list kinds LV-LISTE and INHALT-DRUCK and
    ''' their layouts (header, body and footer fields), InhDruck.bp3db in the STRUKTUREN folder, and an
    ''' empty PROJEKT.BP3DB in the PROJEKT folder when there is none.
    ''' </summary>
    Public Sub LayoutAnlegen()
        Dim datdruck As String = WinPfad("SYSTEM", False) & "DATDRUCK.BP3DB"
        If Not File.Exists(WinPfad("PROJEKT", False) & "PROJEKT.BP3DB") Then Anlegen(WinPfad("PROJEKT", False) & "PROJEKT.BP3DB", "PROJEKT.sql")
        Anlegen(datdruck, "DATDRUCK.Kopfzeilen.sql", "DATDRUCK.Elemente.sql")
        Anlegen(WinPfad("STRUKTUREN", False) & "InhDruck.bp3db", "InhDruck.sql")
        Using db = Oeffnen(datdruck)
            Ausfuehren(db, "INSERT INTO ListHeader (ListTyp, Beschreibung) VALUES (?, ?)", "LV-LISTE", "Leistungsverzeichnis")
            Ausfuehren(db, "INSERT INTO ListHeader (ListTyp, Beschreibung) VALUES (?, ?)", "INHALT-DRUCK", "Inhaltsverzeichnis")
            ' Page header: title, print date and a line under them.
            Feld(db, LayoutLV, 2, 1, 1, 2, 20, 100, 6, "Leistungsverzeichnis", "", size:=14, bold:=-1)
            Feld(db, LayoutLV, 2, 2, 11, 2, 160, 30, 5, "", "Datum", gruppe:=-3)
            Feld(db, LayoutLV, 2, 3, 8, 9, 20, 170, 0, "", "", shape:=3)
            ' Body: number, title and designation of the level, then per position its number,
            ' short text, long text (RTF), quantity and unit.
            Feld(db, LayoutLV, 1, 1, 2, 0, 20, 15, 5, "XXXX", "HIER1NR", gruppe:=1, bold:=-1)
            Feld(db, LayoutLV, 1, 2, 2, 0, 35, 30, 5, "XXXXXXXXXXXXXXXXXXXX", "HIER1TITEL", gruppe:=1, bold:=-1)
            Feld(db, LayoutLV, 1, 3, 2, 0, 70, 100, 5, "", "HIER1BEZ", gruppe:=1, bold:=-1)
            Feld(db, LayoutLV, 1, 4, 2, 6, 20, 15, 5, "XXXXXXXXXX", "LFDNRSTR")
            Feld(db, LayoutLV, 1, 5, 2, 6, 35, 110, 5, New String("X"c, 40), "KURZTEXT")
            Feld(db, LayoutLV, 1, 6, 2, 6, 150, 25, 5, "", "MENGE", dataType:=7, format:="#,##0.000", align:=0)
            Feld(db, LayoutLV, 1, 7, 2, 6, 178, 12, 5, "XXX", "EINHEIT")
            Feld(db, LayoutLV, 1, 8, 4, 12, 35, 110, 5, "", "LANGTEXT", dataType:=11)
            ' Footer: the page number.
            Feld(db, LayoutLV, 3, 1, 1, 2, 160, 15, 5, "Seite", "")
            Feld(db, LayoutLV, 3, 2, 11, 2, 175, 15, 5, "", "Seite", gruppe:=-4)
            ' Table of contents: one line a level with its number, designation and page.
            Feld(db, LayoutInhalt, 2, 1, 1, 2, 20, 100, 6, "Inhaltsverzeichnis", "", size:=14, bold:=-1)
            Feld(db, LayoutInhalt, 1, 1, 2, 0, 20, 20, 5, "XXXXXXXXXX", "SHIER1N")
            Feld(db, LayoutInhalt, 1, 2, 2, 0, 45, 110, 5, New String("X"c, 40), "SHIER1B")
            Feld(db, LayoutInhalt, 1, 3, 2, 0, 160, 25, 5, "XXXXX", "SSEITE", align:=0)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the job file: the table LV with three positions under two titles, and one list of the
    ''' kind LV-LISTE that prints it (with a table of contents in front when mitInhalt is set).
    ''' </summary>
    Public Sub AuftragAnlegen(job As String, mitInhalt As Boolean)
        Anlegen(job, "Druckauftrag.sql")
        Using db = Oeffnen(job)
            For Each statement In {"CREATE TABLE [LV]", "ALTER TABLE [LV] ADD [ID] AUTOINCREMENT", "ALTER TABLE [LV] ADD [HIER1NR] Text(10)",
                                   "ALTER TABLE [LV] ADD [HIER1TITEL] Text(50)", "ALTER TABLE [LV] ADD [HIER1BEZ] Text(100)", "ALTER TABLE [LV] ADD [LFDNRSTR] Text(10)",
                                   "ALTER TABLE [LV] ADD [KURZTEXT] Text(100)", "ALTER TABLE [LV] ADD [LANGTEXT] OLEObject", "ALTER TABLE [LV] ADD [MENGE] Double",
                                   "ALTER TABLE [LV] ADD [EINHEIT] Text(10)"}
                Ausfuehren(db, statement)
            Next
            Position(db, "01", "Titel", "Erdarbeiten", "1", "Oberboden abtragen", "Oberboden abtragen und seitlich lagern, Dicke 30 cm.", 250, "m2")
            Position(db, "01", "Titel", "Erdarbeiten", "2", "Baugrube ausheben", "Baugrube ausheben, Bodenklasse 3 bis 5, Aushub abfahren.", 420.5, "m3")
            Position(db, "02", "Titel", "Mauerarbeiten", "3", "Mauerwerk KS 24 cm", "Innenwand aus Kalksandstein, 24 cm, Mörtelgruppe II.", 86.25, "m2")
            Ausfuehren(db, "INSERT INTO Druckbeschreibung (ListTyp, SQLString, ListNamenId, Ueberschrift, PDFDatei, bMitInhalt, InhaltID) VALUES (?, ?, ?, ?, ?, ?, ?)",
                       "LV-LISTE", "Select * From LV Order By ID", LayoutLV, "Leistungsverzeichnis", Path.ChangeExtension(job, ".PDF"), mitInhalt, LayoutInhalt)
        End Using
    End Sub

    Private Sub Position(db As OleDbConnection, hierNr As String, titel As String, bezeichnung As String, lfdNr As String, kurztext As String, langtext As String, menge As Double, einheit As String)
        Dim rtf As String = "{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 " & langtext.Replace("ö", "\'f6") & "\par}"
        Ausfuehren(db, "INSERT INTO LV (HIER1NR, HIER1TITEL, HIER1BEZ, LFDNRSTR, KURZTEXT, LANGTEXT, MENGE, EINHEIT) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                   hierNr, titel, bezeichnung, lfdNr, kurztext, Text.Encoding.GetEncoding(1252).GetBytes(rtf), menge, einheit)
    End Sub

    Private Sub Feld(db As OleDbConnection, listId As Integer, teil As Integer, nr As Integer, typ As Integer, top As Single, left As Single, width As Single, height As Single,
                     text As String, dataField As String, Optional gruppe As Integer = 0, Optional size As Integer = 10, Optional bold As Integer = 0,
                     Optional shape As Integer = 0, Optional dataType As Integer = 10, Optional format As String = "", Optional align As Integer = 1)
        Ausfuehren(db, "INSERT INTO Elemente (ListId, ElemIsHeader, nr, Typ, [Top], [Left], Width, Heigth, [Text], DataField, Gruppe, [Size], Bold, Shape, DataType, Format, Align) " &
                       "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                   listId, teil, nr, typ, top, left, width, height, text, dataField, gruppe, size, bold, shape, dataType, format, align)
    End Sub

    ''' <summary>Makes the database file anew from the statements of its schema files.</summary>
    Private Sub Anlegen(datei As String, ParamArray schemas As String())
        If File.Exists(datei) Then File.Delete(datei)
        File.WriteAllBytes(datei, New Byte() {})
        Using db = Oeffnen(datei)
            For Each schema In schemas
                For Each statement In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, schema))
                    If statement.Trim() <> "" AndAlso Not statement.StartsWith("--") Then Ausfuehren(db, statement.TrimEnd(";"c))
                Next
            Next
        End Using
    End Sub

    Private Function Oeffnen(datei As String) As OleDbConnection
        Dim db As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & datei)
        db.Open()
        Return db
    End Function

    Private Sub Ausfuehren(db As OleDbConnection, sql As String, ParamArray values As Object())
        Using command As New OleDbCommand(sql, db)
            For Each value In values
                command.Parameters.AddWithValue("?", value)
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub
End Module
