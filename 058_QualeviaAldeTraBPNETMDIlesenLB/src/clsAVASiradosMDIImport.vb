' Reads a Sirados MDI catalog file tag by tag and builds one ClassSiradosLB per entry object in
' ElementCache. It also fills the header and the flags in myWorkVar. readtag returns one tag per
' call: a "#BEGIN" or "#END" line, or a bracketed field that may span several lines up to "[END]".
' CreateElementsFromMDIFile loops over these tags. An OBJECT, HEADER or GLOBAL begin block
' switches reading on, and every field tag after that is written to the element created last or to
' the header.
Imports System.Text
Imports Microsoft.VisualBasic
Imports System.Collections.ObjectModel
Imports System.IO
Imports BEAVADB
Imports Qualevia.Allgemein.My.Resources
Imports Qualevia.Allgemein.DB
Imports BEAVADB.NET
Imports BEAVADB.TYPES
Public Class ClassSiradosMDIImport


  ''' <summary>
  ''' An "[EMDIE]" line gives a tag with nothing set. A "#BEGIN" line gives Typ "BEGIN" and the text
  ''' after the keyword. Any other "#" line counts as "END". For all other lines, Typ is everything
  ''' up to and including the first "]", e.g. "[KURZTEXT]1;Mauer[END]" gives Typ "[KURZTEXT]" and
  ''' Text "1;Mauer".
  ''' </summary>
  Private Function readtag(ByVal str As System.IO.StreamReader) As ClassSiradosTag
    Dim ActTag As New ClassSiradosTag
    Dim zeile As String

    zeile = str.ReadLine()
    If (Microsoft.VisualBasic.Left(zeile, 7) = "[EMDIE]") Then
      Return ActTag
    End If

    If (Microsoft.VisualBasic.Left(zeile, 1) = "#") Then
      If (Microsoft.VisualBasic.Left(zeile, 6) = "#BEGIN") Then
        ActTag.Typ = "BEGIN"
        ActTag.Text = Microsoft.VisualBasic.Mid(zeile, 7)
      Else
        ActTag.Typ = "END"
        ActTag.Text = Microsoft.VisualBasic.Mid(zeile, 5)
      End If
    Else
      Dim zeile1 = ""
      ' Continuation lines are joined with a space, except lines starting with "\" or "{". Those
      ' are RTF code and are appended directly, so no space is put inside the control words.
      Do Until (str.EndOfStream) Or (Right(zeile, 5) = "[END]")
        zeile1 = str.ReadLine()
        If Not (Left(zeile1, 1) = "\") And Not (Left(zeile1, 1) = "{") Then
          zeile = zeile & " " & zeile1
        Else
          zeile = zeile & zeile1
        End If
      Loop
      ' With no "]" in the line, InStr returns 0, Typ becomes empty and Text is the whole line.
      ActTag.Typ = Left(zeile, InStr(zeile, "]"))
      ActTag.Text = Mid(zeile, InStr(zeile, "]") + 1)
      ActTag.Text = Replace(ActTag.Text, "[END]", "")
    End If
    Return ActTag
  End Function

  Public Sub CreateElementsFromMDIFile(ByRef ElementCache As Collection, ByVal filename As String, ByVal mySiradosHeader As ClassSiradosHeader, ByVal bASCII As Boolean, ByRef myWorkVar As ClassLBWorkVaris)
    Dim itemid As Long
    Dim str As System.IO.StreamReader = Nothing
    Dim strD As System.IO.StreamReader = Nothing
    ' Any exception, such as a non-numeric price or level, stops reading and goes on to the
    ' caller. Items added so far stay in ElementCache.
    Try
      Dim myTextSR As ClassSiradosLB
      myTextSR = Nothing
      Dim Lesen = False
      myWorkVar.KalkPreisVorhanden = False
      myWorkVar.VonMittelBisPreisVorhanden = False

      ' Both readers are opened on the same file in any case. Only the one chosen below is read.
      str = New System.IO.StreamReader(filename, System.Text.Encoding.GetEncoding(850))
      strD = New System.IO.StreamReader(filename, System.Text.Encoding.GetEncoding(1252))
      Dim myWF As New ClassWorkingFunctions
      Dim sText As String
      With Me
        Dim myStreamReader As System.IO.StreamReader
        ' bASCII selects code page 850. Otherwise the ANSI code page of the German Windows (1252;
        ' Mono's Encoding.Default is UTF-8) is used.
        If bASCII Then
          myStreamReader = str
        Else
          myStreamReader = strD
        End If

        ' Lesen turns True on the first recognized begin block and is never reset, so field tags
        ' are stored from then on. END tags have Typ "END" and match no field branch.
        Do Until myStreamReader.EndOfStream
          Dim tag = readtag(myStreamReader)
          If tag.Typ = "BEGIN" Then
            If (Microsoft.VisualBasic.Left(tag.Text, 8) = "[OBJECT]") Then
              'Begin Object
              Dim level As Integer = Microsoft.VisualBasic.Mid(tag.Text, 9)
              ' The tag right after an OBJECT begin is read here and not handled as a field again.
              ' Only an "[EINTRAG]" tag starts a new element, keyed by the running itemid as text.
              ' Otherwise the level goes to the element created last.
              Dim tag1 As ClassSiradosTag = readtag(myStreamReader)
              If tag1.Typ = "[EINTRAG]" Then
                'Sind wir im Kopf?
                Dim zeile1 = Split(tag1.Text, ";")
                If InStr(tag1.Text, ";ZTV;") > 0 Then
                  mySiradosHeader.ZTV = "V"
                End If

                myTextSR = New ClassSiradosLB
                itemid = itemid + 1
                ElementCache.Add(myTextSR, itemid)
              End If

              'SiradosElement hinzufügen
              myTextSR.Level = level + 1

              'End SiradosElement hinzufügen
              Lesen = True

            ElseIf (Microsoft.VisualBasic.Left(tag.Text, 8) = "[HEADER]") Then
              'Begin Header
              Dim tag1 As ClassSiradosTag = readtag(myStreamReader)
              If tag1.Typ = "[CDID]" Then
                ' Only the part before the first semicolon is kept as the catalog id.
                Dim zeile1 = Split(tag1.Text, ";")
                mySiradosHeader.CDID = zeile1(0)
              End If

              Lesen = True
            ElseIf (Microsoft.VisualBasic.Left(tag.Text, 8) = "[GLOBAL]") Then
              'Begin Global
              Dim tag1 As ClassSiradosTag = readtag(myStreamReader)
              If tag1.Typ = "[STAND]" Then
                Dim zeile1 = Split(tag1.Text, ";")
                ' The stand is the fourth semicolon-separated field, so a line with fewer fields
                ' throws here.
                mySiradosHeader.STAND = zeile1(3)
              End If

              Lesen = True
            End If
          Else
            'Zu lesendes Element
            If Lesen Then
              ' The limit of 2 keeps any later semicolons in the value: "1;Mauer; Ziegel" gives
              ' "Mauer; Ziegel". CDbl below parses with the current culture.
              Dim zeile1 = Split(tag.Text, ";", 2)

              If tag.Typ = "[KURZTEXT]" Then
                'Kurztext
                myTextSR.Kurztext = zeile1(1)
              ElseIf tag.Typ = "[ZEIT]" Then
                'Zeit
                myTextSR.Zeit = CDbl(zeile1(1))
              ElseIf tag.Typ = "[VONPREIS]" Then
                'Von-Preis
                myTextSR.vonPreis = CDbl(zeile1(1))
                myWorkVar.VonMittelBisPreisVorhanden = True
              ElseIf tag.Typ = "[MITTELPREIS]" Then
                'Mittel-Preis
                myTextSR.MittelPreis = CDbl(zeile1(1))
                myWorkVar.VonMittelBisPreisVorhanden = True
              ElseIf tag.Typ = "[BISPREIS]" Then
                'Bis-Preis
                myTextSR.BisPreis = CDbl(zeile1(1))
                myWorkVar.VonMittelBisPreisVorhanden = True
              ElseIf tag.Typ = "[KALKULATIONSPREIS]" Then
                myTextSR.Kalkulationspreis = CDbl(zeile1(1))
                myWorkVar.KalkPreisVorhanden = True
              ElseIf tag.Typ = "[EINHEIT]" Then
                'Einheit
                myTextSR.Einheit = zeile1(1)
              ElseIf tag.Typ = "[KG276]" Then
                'KG276
                myTextSR.KG276 = zeile1(1)
              ElseIf tag.Typ = "[KG276_2018]" Then
                'KG276_2018
                myTextSR.KG276_2018 = zeile1(1)
              ElseIf tag.Typ = "[HINWEISTEXT]" Then
                'Hinweistext
                myTextSR.Hinweistext = zeile1(1)
              ElseIf tag.Typ = "[LANGTEXT]" Then
                'Langtext
                sText = zeile1(1)
                ' Dot runs and placeholders in the long text become RTF input fields before the
                ' text is stored.
                myWF.ReplaceDots(sText, "[FREIE ANGABEN]")
                myTextSR.Langtext = sText
              ElseIf tag.Typ = "[DATEI1]" Then
                'Skizze
                sText = zeile1(1)
                ' The "*" in the file name is replaced by the configured sketch extension. The
                ' stored name is the configured sketch folder plus the bare file name.
                sText = sText.Replace("*", myWorkVar.SkizzenDateiExtension)
                myTextSR.SkizzenName = myWorkVar.SkizzenDateiPfad & OhnePfad(sText, False)
                Continue Do
              ElseIf tag.Typ = "[NUMMER]" Then
                'Nummer
                myTextSR.Nummer = zeile1(1)
              ElseIf tag.Typ = "[POSITIONSNUMMER]" Then
                'Ordnungszahl
                myTextSR.PositionsNummer = zeile1(1)
              ElseIf tag.Typ = "[POSITIONSID]" Then
                'OrdString
                myTextSR.PositionsID = zeile1(1)
              ElseIf tag.Typ = "[MATERIAL]" Then
                myTextSR.Material = CDbl(zeile1(1))
              ElseIf tag.Typ = "[LOHN]" Then
                myTextSR.Lohn = CDbl(zeile1(1))
              ElseIf tag.Typ = "[GERAET]" Then
                myTextSR.Geraet = CDbl(zeile1(1))
              ElseIf tag.Typ = "[CDINFO]" Then
                ' CDINFO and KATNAME keep the part before the first semicolon, not the value after
                ' it like the other fields.
                mySiradosHeader.CDINFO = zeile1(0)
              ElseIf tag.Typ = "[KATNAME]" Then
                mySiradosHeader.KATNAME = zeile1(0)
              ElseIf tag.Typ = "[EINTRAG]" Then
                'Sind wir im Kopf?
                Dim zeile2 = Split(zeile1(1), ";", 2)
                ' A field tag whose second part starts with "ZTV" marks the header the same way as
                ' ";ZTV;" inside an entry's opening tag.
                If zeile2(0) = "ZTV" Then
                  mySiradosHeader.ZTV = "V"
                End If
              ElseIf tag.Typ = "[FORMAT]" Then
                mySiradosHeader.FORMAT = zeile1(1)
              ElseIf tag.Typ = "[WAEHRUNG]" Then
                ' Only the currency part before a further semicolon is kept.
                Dim zeile2 = Split(zeile1(1), ";", 2)
                mySiradosHeader.WAEHRUNG = zeile2(0)
              ElseIf tag.Typ = "[STICHWORT]" Then
                myTextSR.Stichwort = zeile1(1)
              End If
            End If

          End If

        Loop

      End With
    Catch ex As Exception
      ' Rethrowing with Throw keeps the original stack trace for the caller.
      Throw
    Finally
      ' Both readers are closed, the one not read as well, also when reading stopped on an error.
      If str IsNot Nothing Then str.Close()
      If strD IsNot Nothing Then strD.Close()
    End Try

  End Sub

End Class

''' <summary>
''' Holds one parsed tag: Typ is "BEGIN", "END" or a bracketed field name, and Text is its content.
''' </summary>
Public Class ClassSiradosTag
  Public Property Text As String
  Public Property Typ As String
End Class
