' Example host of 049_bpEPSCalc, the bid price comparison: does what the tendering program does before
' it opens the comparison. It writes the comparison rows of one LV into table TabEPS of
' <folder>/Preisspiegel.BP3DB (made anew on every run): a heading, two positions, their total and
' the net, VAT and gross sums, each with the text, unit price (EP) and total (GB) of three bidders,
' "**" marking the cheapest and ">>" the highest. It fills clsEPSCalcParam with the three bidders
' and the mean and ideal price columns, and calls Show. With "export" it asks only where to save the
' Excel file (bDontShowGrid).
' Usage: bpEPSCalc.Example.exe <folder> [export]
Imports System.IO
Imports System.Xml.Serialization
Imports OleDbStandIn
Imports bp_EPSCalc

Public Module Program

    <STAThread>
    Public Function Main(args As String()) As Integer
        Dim folder As String = Path.GetFullPath(If(args.Length > 0, args(0), "."))
        Dim param As clsEPSCalcParam = MakeComparison(folder)
        param.bDontShowGrid = args.Length > 1 AndAlso args(1) = "export"

        Using calc As New clsEPSCalc
            calc.EPSCalcParamStr = clsEPSCalcParam.Serialize(param)
            Console.WriteLine("closed: " & calc.Show())
        End Using
        Return 0
    End Function

    ''' <summary>Writes TabEPS into folder/Preisspiegel.BP3DB and returns the parameters that show it.</summary>
    Public Function MakeComparison(folder As String) As clsEPSCalcParam
        Dim database As String = Path.Combine(folder, "Preisspiegel.BP3DB")
        If File.Exists(database) Then File.Delete(database)
        File.WriteAllBytes(database, New Byte() {})

        ' Per row: ZlKenn, Nr., Kurztext, Menge, Dimension, DInfo, then per bidder EP, Zu %, GB, Abw. GB.
        Dim rows As Object()() = {
            New Object() {"01", "01", "Rohbau*", "", "", "T|01", "", "", "", "", "", "", "", "", "", "", "", ""},
            New Object() {"01.0010", "01.0010", "Beton C25/30", "10", "m3", "P|01.0010|1|1|H:01",
                          "** 125", "", "** 1250", "0", "140", "", "1400", "150", ">> 150", "", ">> 1500", "250"},
            New Object() {"01.0020", "01.0020", "Schalung", "20", "m2", "P|01.0020|1|1|H:01",
                          "30", "", "600", "40", "** 28", "", "** 560", "0", ">> 35", "", ">> 700", "140"},
            New Object() {"01.9999", "01", "Summe: Rohbau", "", "", "H|01|1|ST:|H:0", "", "", "1850", "", "", "", "1960", "", "", "", "2200", ""},
            New Object() {"NETTO", "", "Summen netto", "", "", "E|0|0|NETTO", "", "", "1850", "", "", "", "1960", "", "", "", "2200", ""},
            New Object() {"MWST", "", "Mwst. 19 %", "", "", "E|0|0|MWST", "", "19", "351.5", "", "", "19", "372.4", "", "", "19", "418", ""},
            New Object() {"BRUTTO", "", "Summen brutto", "", "", "E|0|0|BRUTTO", "", "", "2201.5", "", "", "", "2332.4", "", "", "", "2618", ""}}

        Using connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & database)
            connection.Open()
            ' The fields of a bidder are F<n>: EP, Zu %, GB, Abw. %, Abw. GB, five per bidder in turn.
            Using create As New OleDbCommand("CREATE TABLE TabEPS (ID INTEGER PRIMARY KEY, ZlKenn TEXT(20), PosNrForm TEXT(20), Kurztext MEMO, GaebPosKZ TEXT(5), NachtragKz INTEGER, Menge TEXT(20), Dimension TEXT(10), " &
                                             "F1 TEXT(20), F2 TEXT(20), F3 TEXT(20), F5 TEXT(20), F6 TEXT(20), F7 TEXT(20), F8 TEXT(20), F10 TEXT(20), F11 TEXT(20), F12 TEXT(20), F13 TEXT(20), F15 TEXT(20), F22 TEXT(20), DText MEMO)", connection)
                create.ExecuteNonQuery()
            End Using
            Dim serializer As New XmlSerializer(GetType(clsDText))
            For i As Integer = 0 To rows.Length - 1
                Dim row As Object() = rows(i)
                Dim dtext As New StringWriter
                serializer.Serialize(dtext, New clsDText With {.DInfo = CStr(row(5))})
                Using insert As New OleDbCommand("INSERT INTO TabEPS (ID, ZlKenn, PosNrForm, Kurztext, GaebPosKZ, NachtragKz, Menge, Dimension, F1, F2, F3, F5, F6, F7, F8, F10, F11, F12, F13, F15, F22, DText) " &
                                                 "VALUES (?, ?, ?, ?, '', 0, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", connection)
                    insert.Parameters.AddWithValue("?", i + 1)
                    For Each value As Object In {row(0), row(1), row(2), row(3), row(4)}
                        insert.Parameters.AddWithValue("?", value)
                    Next
                    For b As Integer = 6 To 17
                        insert.Parameters.AddWithValue("?", row(b))
                    Next
                    ' The ideal price's VAT rate, beside the bidders' ones.
                    insert.Parameters.AddWithValue("?", If(CStr(row(2)).StartsWith("Mwst"), "19", ""))
                    insert.Parameters.AddWithValue("?", dtext.ToString())
                    insert.ExecuteNonQuery()
                End Using
            Next
        End Using

        Dim param As New clsEPSCalcParam With {
            .DataDBName = database, .sProjekt = "Schule", .sLv = "Rohbau",
            .nAnzBieter = 3, .nAnzBieterPlus = 5, .nMittelBieter = 4, .nIdealBieter = 5,
            .bAllowEditing = True, .EPDigits = 2,
            .DefaultFileName = Path.Combine(folder, "Preisspiegel.xlsx")}
        Dim names As String() = {"Bau Meier", "Huber Hochbau", "Schulz GmbH", "Mittelpreis", "Idealbieter"}
        Dim gross As Decimal() = {2201.5D, 2332.4D, 2618D, 0D, 0D}
        For i As Integer = 0 To names.Length - 1
            param.Bidders.Add(New clsBidderItem With {
                .lBieterId = If(i < 3, i + 1, -1), .sBieterNr = CStr(i + 1), .sAdr_Suchname = names(i), .sAdr_Name1 = names(i), .cBrutto = gross(i)})
        Next
        Return param
    End Function

End Module
