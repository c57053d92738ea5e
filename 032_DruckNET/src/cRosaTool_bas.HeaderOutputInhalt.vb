' Lays out the header, footer and body fields of a print page as C1Preview render objects, and
' records hierarchy entries for a table of contents. List_Header2OutDev filters and prepares a
' field's content by skipping empty fields, truncating values and substituting page and date
' tokens. It then hands the field to List_Header2Print, which adds a frame or line, a cached image
' or a measured text object to the supplied RenderArea and returns the next Y position in
' millimetres. Company-header objects share the class counter HeaderZOrder, which is lowered for
' each such field. InhaltHierMerken builds the numbered path and display text of one hierarchy
' level and stores it directly or through ListInhaltCacheSpeichern, keyed by record, sLV and kind.
Option Strict Off
Option Explicit On
Imports C1.C1Preview
Imports BPCoreNET.BPCoreVBNet

Imports System.Collections.Generic
Imports System.Drawing.Font
Imports BPCoreNET

Imports C1.C1Word
Imports C1.C1Report
Imports System.IO

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Information
Imports System.Text.RegularExpressions


Partial Public Class cRosaTool_bas



    ''' <summary>
    ''' Returns the Y position after the field. An IstNull field, or an empty value of a type other
    ''' than separator or frame, returns sgLokRefY unchanged, so the line takes no space. Inhalt is
    ''' ByRef, so the truncation and token substitution below are visible to the caller.
    ''' </summary>
    Function List_Header2OutDev(ByRef FeldVar As FeldType, ByRef sgLokRefY As Double, ByRef Inhalt As String, ByRef bIsFooter As Boolean, ByRef raHead As RenderArea,
                                 Optional ByVal isFirmenkopf As Boolean = False) As Single
        ' The caller's bIsFooter is reset to False here, and List_Header2Print does not set it
        ' again.
        bIsFooter = False
        System.Windows.Forms.Application.DoEvents()

        If FeldVar.IstNull Then
            List_Header2OutDev = sgLokRefY
            Exit Function
        End If

        If Not Inhalt Is Nothing Then
            ' A Nothing Inhalt skips this empty check and goes on to be printed.
            If Inhalt = "" And FeldVar.FeldTyp <> cFTyp.Trenner And FeldVar.FeldTyp <> cFTyp.Rahm Then
                ' Empty field. When the line is defined with the attribute 'zeige nur mit Werten', it must be skipped before printing.
                List_Header2OutDev = CType(sgLokRefY, Single)
                Exit Function
            End If
        End If

        ' Date fields of the static-dynamic type with Collect 0, and any DataFeld matching the
        ' regex HIER.BEZ (where the dot matches any character), are cut to the length of FeldText.
        ' For example, a 5-character FeldText and a 10-character value print the first 5
        ' characters.
        If (FeldVar.FeldTyp = cFTyp.StatischDyn And FeldVar.DataType = cFDT.Dat And FeldVar.Collect = 0) Or (Regex.IsMatch(FeldVar.DataFeld, "HIER.BEZ")) Then
            Dim sTemp As String
            sTemp = Inhalt
            Inhalt = Left(Inhalt, Len(FeldVar.FeldText))
            ' sTemp keeps the untruncated value only for a HIER.BEZ field whose FeldText is empty.
            ' In that case the printed Inhalt becomes "" while List_Inhalt_Merken still gets the
            ' full text.
            If Not (Regex.IsMatch(FeldVar.DataFeld, "HIER.BEZ") And (Len(FeldVar.FeldText) = 0)) Then
                sTemp = Inhalt
            End If
            If bMitInhalt Then
                List_Inhalt_Merken(sTemp, FeldVar)
            End If
        End If

        If FeldVar.FeldTyp = cFTyp.SysSteu Then
            Select Case (FeldVar.Gruppe)
                ' Page and page-count tags are left for the preview document to fill in on each
                ' page.
                Case -4 'Fusszeile: SystemWert.Seite
                    Inhalt = "[PageNo]"
                Case -3 'Kopfzeile: SystemWert.Datum
                    ' sDruckDatum of exactly one space prints nothing. An empty, Nothing or other
                    ' blank value prints today's date as dd.MM.yyyy, and anything else prints
                    ' trimmed.
                    If Trim(sDruckDatum) = "" Then
                        If sDruckDatum = " " Then
                            Inhalt = ""
                        Else
                            Inhalt = Format(Today, "dd.MM.yyyy")
                        End If
                    Else
                        Inhalt = Trim(sDruckDatum)
                    End If
            End Select
            ' The match is case-insensitive and independent of Gruppe, so any SYSTEMWERT.SEITEN
            ' field gets the page-count tag.
            If FeldVar.DataFeld.ToUpper = "SYSTEMWERT.SEITEN" Then
                Inhalt = "[PageCount]"
            End If
        End If
        List_Header2OutDev = List_Header2Print(FeldVar, sgLokRefY, Inhalt, bIsFooter, raHead, isFirmenkopf)

    End Function

    ''' <summary>
    ''' Draws one prepared field into raHead according to its FeldTyp and returns the Y after it.
    ''' Frames and text advance Y to the field's bottom edge, while images and separators return the
    ''' Y they received.
    ''' </summary>
    Function List_Header2Print(ByRef FeldVar As FeldType, ByRef sgPrnRefY As Double, ByRef Inhalt As String, ByRef bIsFooter As Boolean, ByRef raHead As RenderArea,
                                Optional ByVal isFirmenkopf As Boolean = False) As Single
        'raHead is RenderArea of actual page (header, footer, body)

        'Functions differs from List_Header2OutDev by use of return object RenderObject
        On Error GoTo ErrHand

        Dim HsString As String
        Dim VarX As String

        ' Each company-header call lowers the shared HeaderZOrder before creating its object, so
        ' later company-header fields sit below earlier ones.
        If isFirmenkopf Then
            HeaderZOrder -= 1
        End If

        Dim bOK As Short
        ' bOK stays -1 (True) throughout, so each test below that combines bOK depends only on its
        ' other operands.
        bOK = -1 'alle Felder ab 4.07.02 haben ab Version 3.35 hier auch kein
        'positives Gruppen-ID Feld mehr. Also True als Default

        If FeldVar.Gruppe < 0 Then
            On Error GoTo ErrHand
        End If


        System.Windows.Forms.Application.DoEvents()


        Select Case FeldVar.FeldTyp
            'ganzes Textfeld als Linie nur Farbe, keine Stärke und Punktgröße
            'Rahmen, Rechteck wird wie Bildobjekt behandelt ab 3.79..Rahmenstärke und Farbe
            Case cFTyp.Rahm
                'Optionen Flach;Erhoben;Eingesunken;Uhrzeigersinn;Gegen Uhrzeigersinn in Bgr(RGB)
                If (FeldVar.Used And bOK) = False Then Return CType(sgPrnRefY, Single)
                ' Frames whose Used flag is off have already returned without drawing.
                ' FeldVar.Farbe holds an OLE (BGR) colour value, which is converted here.
                Dim farbe As Color
                farbe = System.Drawing.ColorTranslator.FromOle(FeldVar.Farbe)

                ' BorderWidth is scaled by 10 into twips; for example, BorderWidth 2 gives 20
                ' twips, which is one point.
                Dim checkLineDef As LineDef = New LineDef(New Unit(FeldVar.BorderWidth * 10, UnitTypeEnum.Twips), farbe)

                Select Case FeldVar.Shape
                    Case 1 ' als Rechteck
                        ' Leerer Container auf den das Rechteck geschrieben wird, sonst bekommt nachfolgendes RenderRectangle die Border und die Shape Textfeld. Das ist falsch.
                        ' eigentlich gibt es auch eine selbstgemischte Farbe....eigentlich gibt's die gar nicht in Rosa
                        Dim container As RenderEmpty = New RenderEmpty
                        ' The container carries the position and size and never splits across a
                        ' page. The rectangle inside it sits at 0,0 with the same size.
                        With container
                            .X = New Unit(FeldVar.Left, UnitTypeEnum.Mm)
                            .Y = New Unit(FeldVar.Top, UnitTypeEnum.Mm)
                            .Width = New Unit(FeldVar.Width, UnitTypeEnum.Mm)
                            .Height = New Unit(FeldVar.Height, UnitTypeEnum.Mm)
                            If isFirmenkopf Then .ZOrder = HeaderZOrder
                            .BordersSplitHorzMode = BordersSplitMode.Inside ' ' Keine Border am Seitenumbruch nach unter auf nächste Seite und zurück nach oben...
                            .SplitHorzBehavior = SplitBehaviorEnum.Never
                        End With

                        ' Solid fills the rectangle with the frame colour and Transparent draws
                        ' only the border. Any other FillStyle adds nothing to raHead.
                        Select Case FeldVar.FillStyle
                            Case cFillStyle.Solid
                                Dim rr As RenderRectangle = New RenderRectangle(New Unit(0, UnitTypeEnum.Mm), New Unit(0, UnitTypeEnum.Mm), New Unit(FeldVar.Width, UnitTypeEnum.Mm), New Unit(FeldVar.Height, UnitTypeEnum.Mm), checkLineDef, farbe)
                                container.Children.Add(rr)
                                raHead.Children.Add(container)

                            Case cFillStyle.Transparent
                                Dim rr As RenderRectangle = New RenderRectangle(New Unit(0, UnitTypeEnum.Mm), New Unit(0, UnitTypeEnum.Mm), New Unit(FeldVar.Width, UnitTypeEnum.Mm), New Unit(FeldVar.Height, UnitTypeEnum.Mm), checkLineDef)
                                container.Children.Add(rr)
                                raHead.Children.Add(container)
                        End Select
                    ' Shape 4 draws a vertical line of length Height down from (Left, Top). Shape
                    ' 3 draws a horizontal line of length Width, and any other shape value draws
                    ' nothing.
                    Case 4 ' als Linie 
                        Dim r1 As RenderLine = New RenderLine(New Unit(FeldVar.Left, UnitTypeEnum.Mm), New Unit(FeldVar.Top, UnitTypeEnum.Mm), New Unit(FeldVar.Left, UnitTypeEnum.Mm), New Unit(FeldVar.Top + FeldVar.Height, UnitTypeEnum.Mm), checkLineDef)
                        If isFirmenkopf Then r1.ZOrder = HeaderZOrder
                        raHead.Children.Add(r1)
                    Case 3 ' als Linie
                        Dim r1 As RenderLine = New RenderLine(New Unit(FeldVar.Left, UnitTypeEnum.Mm), New Unit(FeldVar.Top, UnitTypeEnum.Mm), New Unit(FeldVar.Left + FeldVar.Width, UnitTypeEnum.Mm), New Unit(FeldVar.Top, UnitTypeEnum.Mm), checkLineDef)
                        If isFirmenkopf Then r1.ZOrder = HeaderZOrder
                        raHead.Children.Add(r1)
                End Select
                ' Y advances to the frame's bottom edge even when nothing was drawn; for example,
                ' Top 20 and Height 5 give 25.
                sgPrnRefY = FeldVar.Top + FeldVar.Height
                List_Header2Print = CType(sgPrnRefY, Single)

            ' Images and separators need a positive width and height. Unlike frames and text, they
            ' leave sgPrnRefY unchanged.
            Case cFTyp.Trenner, cFTyp.Bild
                'VBP ist ungleich ASC('/) und liegt in der Tabelle eine 'reine' Tabellenlinie vor
                VarX = FeldVar.VBild.BildName
                'mit und ohne Rahmen
                'we can not differentiate on print by RenderArea so we have to check which field is printed and set ZOrder accordingly
                If (bOK And FeldVar.Width > 0 And FeldVar.Height > 0) = False Then Return CType(sgPrnRefY, Single)

                Dim bild As System.Drawing.Image
                ' Each BildName is decoded once from its BinaryDataCol bytes and then reused from
                ' cBitmapImageCol. The stream is left open, because a GDI+ image created from a
                ' stream needs that stream for its lifetime.
                If cBitmapImageCol.Contains(VarX) = False Then
                    bild = System.Drawing.Image.FromStream(New System.IO.MemoryStream(BinaryDataCol.Item(VarX), False))
                    'Die Bitmaps nicht mehr packen, da
                    'das jedesmal die Performance stark beinträchtigt
                    cBitmapImageCol.Add(bild, VarX, Nothing, Nothing)
                Else
                    bild = CType(cBitmapImageCol.Item(VarX), System.Drawing.Image)
                End If


                Dim r As RenderImage
                r = New RenderImage
                ' The image is stretched without keeping its aspect ratio, so it fills the field
                ' box exactly.
                r.Style.ImageAlign.StretchHorz = True
                r.Style.ImageAlign.StretchVert = True
                r.Style.ImageAlign.KeepAspectRatio = False
                r.Image = bild
                r.Y = New Unit(FeldVar.Top, UnitTypeEnum.Mm)
                r.X = New Unit(FeldVar.Left, UnitTypeEnum.Mm)
                r.Width = New Unit(FeldVar.Width, UnitTypeEnum.Mm)
                r.Height = New Unit(FeldVar.Height, UnitTypeEnum.Mm)
                If isFirmenkopf Then r.ZOrder = HeaderZOrder
                raHead.Children.Add(r)


            Case Else
                System.Windows.Forms.Application.DoEvents()

                'Nummerische Felder als Trennzeile behandeln

                If (FeldVar.FeldTyp = cFTyp.SchlNr Or FeldVar.FeldTyp = cFTyp.StatischDyn Or FeldVar.FeldTyp = cFTyp.SysSteu) Then
                    HsString = Inhalt

                    Select Case (FeldVar.DataType)
                        Case cFDT.Bool
                            If bOK Then
                                HsString = ""
                            End If
                        Case cFDT.Anmerk
                            HsString = "LangText"
                        Case cFDT.Vnum
                            HsString = Trim(Left(HsString, 10))
                        Case Else
                            HsString = Inhalt
                    End Select

                ElseIf FeldVar.FeldTyp = cFTyp.StatischRein Then
                    ' Pure static text prints FeldText raw when nPurHead is 1; otherwise the text
                    ' goes through TrtCached.
                    If FeldVar.nPurHead = 1 Then
                        HsString = FeldVar.FeldText
                    Else
                        HsString = TrtCached(FeldVar.FeldText)
                    End If
                Else
                    HsString = FeldVar.FeldText
                End If

                ' bRechtext is class state set on every text field. It is True only for the three
                ' split-label fields and ZLSUM when they have a value, and False for every other
                ' text field.
                If ((UCase(FeldVar.DataFeld) = "SSPLITBEZ1" Or UCase(FeldVar.DataFeld) = "SSPLITBEZ2" Or UCase(FeldVar.DataFeld) = "SSPLITBEZ3" Or UCase(FeldVar.DataFeld) = "ZLSUM") And (Inhalt <> "")) Then
                    bRechtext = True
                Else
                    bRechtext = False
                End If
                System.Windows.Forms.Application.DoEvents()

                ' Any DataFeld containing SEITE in any case is trimmed, including
                ' SYSTEMWERT.SEITEN.
                If InStr(UCase(FeldVar.DataFeld), "SEITE") Then
                    HsString = Trim(HsString)
                End If

                ' FeldVar is ByRef, so a negative Top also becomes positive in the caller's field,
                ' and the returned Y uses the positive value.
                If FeldVar.Top < 0 Then FeldVar.Top = FeldVar.Top * -1


                Dim rr As New RenderText()
                System.Windows.Forms.Application.DoEvents()

                If bOK Then
                    ' setFontStyles runs after getFont and sets font name, size and style flags
                    ' again from the field, so the field's flags override the fallback style
                    ' getFont chose.
                    rr.Style.Font = getFont(FeldVar.FontName, FeldVar.FontSize)
                    rr.Style.TextColor = System.Drawing.ColorTranslator.FromOle(FeldVar.Farbe)
                    setFontStyles(rr.Style, FeldVar)

                    rr.Text = HsString

                    rr.Height = "auto"
                    rr.Y = New Unit(FeldVar.Top, UnitTypeEnum.Mm)

                    ' Only fields with Collect <= 0 get an X here; for Collect > 0, neither X nor
                    ' Width is set.
                    If FeldVar.Collect <= 0 Then

                        If FeldVar.Align = cAlign.Left Then
                            rr.X = New Unit(FeldVar.Left, UnitTypeEnum.Mm)
                            rr.Width = New Unit(FeldVar.Width, UnitTypeEnum.Mm)
                            ' The text is added to Body only so CalcSize can measure it, and it is
                            ' removed again before going into raHead.
                            m_C1DOC.Body.Children.Add(rr)

                            Dim sizeD = rr.CalcSize("auto", UnitTypeEnum.Pixel)
                            Dim breite = m_C1DOC.FromRU(sizeD.Width, Global.C1.C1Preview.UnitTypeEnum.Mm)
                            ' A page field holds a tag whose text length differs from the printed
                            ' number, so the width is measured with FeldText and the tag is then
                            ' put back.
                            If FeldVar.DataFeld.ToUpper = "SYSTEMWERT.SEITEN" Or FeldVar.DataFeld.ToUpper = "SYSTEMWERT.SEITE" Or FeldVar.Gruppe = -4 Then
                                rr.Text = FeldVar.FeldText
                                sizeD = rr.CalcSize("auto", UnitTypeEnum.Pixel)
                                breite = m_C1DOC.FromRU(sizeD.Width, Global.C1.C1Preview.UnitTypeEnum.Mm)
                                rr.Text = HsString
                            End If
                            ' When the text is wider than the box, the box grows to the left and
                            ' keeps its right edge. For example, Left 10, Width 20 and 30 mm of
                            ' text give X 0 and Width 30, with the right edge still at 30.
                            If rr.Width.Value < breite Then
                                rr.X = New Unit(FeldVar.Left + FeldVar.Width - breite, UnitTypeEnum.Mm)
                                rr.Width = New Unit(breite, UnitTypeEnum.Mm)
                            End If
                            m_C1DOC.Body.Children.Remove(rr)
                            ' The text is right-aligned inside the box, which matches the right
                            ' edge kept above.
                            rr.Style.TextAlignHorz = AlignHorzEnum.Right

                        Else
                            ' Other alignments set only X from Left and leave the width unset.
                            rr.X = New Unit(FeldVar.Left, UnitTypeEnum.Mm)
                        End If
                    End If


                    If isFirmenkopf Then rr.ZOrder = HeaderZOrder
                    raHead.Children.Add(rr)

                End If

                ' Y advances by the field's Height, not by the measured text height. Exit Function
                ' keeps control from running into ErrHand.
                sgPrnRefY = FeldVar.Top + FeldVar.Height
                List_Header2Print = CType(sgPrnRefY, Single)
                Exit Function

        End Select
        ' Frames and images reach this line.
        Return CType(sgPrnRefY, Single)

' On any runtime error, a message naming the field is shown. The function returns whatever value
' was already assigned to it, or 0.
ErrHand:
        VarX = ""
        If FeldVar.feldname IsNot Nothing Then VarX = " bei Feld " & FeldVar.feldname.ToString
        MsgBox("Fehler bei List_Header2Print" & VarX & vbCrLf & Err.Description, MsgBoxStyle.Critical)

    End Function

    ''' <summary>
    ''' Picks the first style the family supports, in the order Regular, Bold, Italic, Strikeout,
    ''' Underline, because creating a font in an unsupported style throws. An unknown family, or any
    ''' other error, falls back to Arial at the same point size.
    ''' </summary>
    Private Function getFont(FontName As String, FontSize As Short) As Drawing.Font

        Try
            Dim family As FontFamily = New FontFamily(FontName)

            If family.IsStyleAvailable(Drawing.FontStyle.Regular) Then
                Return New Drawing.Font(FontName, FontSize, Drawing.FontStyle.Regular)
            ElseIf family.IsStyleAvailable(Drawing.FontStyle.Bold) Then
                Return New Drawing.Font(FontName, FontSize, Drawing.FontStyle.Bold)
            ElseIf family.IsStyleAvailable(Drawing.FontStyle.Italic) Then
                Return New Drawing.Font(FontName, FontSize, Drawing.FontStyle.Italic)
            ElseIf family.IsStyleAvailable(Drawing.FontStyle.Strikeout) Then
                Return New Drawing.Font(FontName, FontSize, Drawing.FontStyle.Strikeout)
            ElseIf family.IsStyleAvailable(Drawing.FontStyle.Underline) Then
                Return New Drawing.Font(FontName, FontSize, Drawing.FontStyle.Underline)
            Else
                Return New Drawing.Font("ARIAL", CType(FontSize, Single))
            End If
        Catch
            Return New Drawing.Font("ARIAL", CType(FontSize, Single))
        End Try

    End Function


    Private Sub setFontStyles(ByRef style As Style, ByRef FeldVar As FeldType)
        ' Resume Next lets each property be set independently: a failing assignment is skipped and
        ' the rest still apply.
        On Error Resume Next

        style.FontBold = FeldVar.FontBold
        style.FontName = FeldVar.FontName
        style.FontSize = CType(FeldVar.FontSize, Single)
        style.FontUnderline = FeldVar.FontUnderline
        style.FontStrikeout = FeldVar.FontStrikethru
        style.FontItalic = FeldVar.FontItalic

    End Sub

    ''' <summary>
    ''' Calls List_HeaderDruck with recPDS and a local Y of 0, so any Y written back is discarded.
    ''' </summary>
    Public Sub List_HeaderfromNewPage()

        Dim dSgPrnRefY As Single
        List_HeaderDruck(recPDS, dSgPrnRefY)

    End Sub

    ''' <summary>
    ''' Prints the whole m_C1DOC on a printer chosen by fixed name, scaling each page to fit the
    ''' paper.
    ''' </summary>
    Sub FormSend2Print()
        Dim manager As C1.C1Preview.C1PrintManager

        manager = New C1.C1Preview.C1PrintManager
        manager.PrintOptions.PageScaling = Global.C1.C1Preview.PageScalingEnum.Fit

        manager.Document = m_C1DOC

        Dim setting As System.Drawing.Printing.PrinterSettings = New System.Drawing.Printing.PrinterSettings
        setting.PrinterName = "HP Laserjet 4L"

        manager.Print(setting)

    End Sub

    ''' <summary>
    ''' Stores a table-of-contents entry for hierarchy level iStufe (1 to 5) from the pending
    ''' sMerkHier arrays, then resets the pending state so the next entry starts clean.
    ''' </summary>
    Private Sub InhaltHierMerken(ByVal iStufe As Integer)

        ' A level whose number equals the last stored one is skipped and its pending values are
        ' cleared. VB compares Nothing equal to "", so the Is Nothing test makes a Nothing last
        ' value count as unchanged, while an empty-string last value does not.
        If sMerkHierNr(iStufe) = sLastMerkHier(iStufe) And (sLastMerkHier(iStufe) <> "" Or sLastMerkHier(iStufe) Is Nothing) Then
            sMerkHierB(iStufe) = ""
            sMerkHierT(iStufe) = ""
            sMerkHierNr(iStufe) = ""
            Exit Sub
        End If

        ' sLV is also part of the cache key used in ListInhaltCacheSpeichern.
        m_clsInhalt.sLV = sMerkLV
        m_clsInhalt.sLVBez = sMerkLVBez

        Dim sMerkHier As String = ""
        Dim sMerkHierDarstellung As String = ""
        ' The display text is the title followed by the number right-aligned in 4 characters; for
        ' example, title Teil and number 7 give "Teil:    7". Longer numbers keep their last 4
        ' characters, and a dotted number without a title is used unpadded.
        If Trim(sMerkHierT(iStufe)) > "" Then
            sMerkHierDarstellung = Trim(sMerkHierT(iStufe)) & ": " & Right(Space(5) & sMerkHierNr(iStufe), 4)
        ElseIf InStr(sMerkHierNr(iStufe), ".") > 0 Then
            sMerkHierDarstellung = sMerkHierNr(iStufe)
        Else
            sMerkHierDarstellung = Right(Space(5) & sMerkHierNr(iStufe), 4)
        End If

        ' The current level's number ends the path, and each higher level adds its pending number
        ' with a dot. If the current number is empty, the last stored numbers are used instead,
        ' and gaps become four spaces; for example, level 3 with pending numbers 2, empty, 5 gives
        ' "2.    5".
        For i As Integer = 1 To iStufe
            If i = iStufe Then
                sMerkHier = sMerkHier & sMerkHierNr(i)
            ElseIf sMerkHierNr(iStufe) > "" Then
                If sMerkHierNr(i) > "" Then
                    sMerkHier = sMerkHier & sMerkHierNr(i) & "."
                Else
                    sMerkHier = sMerkHier & "    "
                End If
            ElseIf sLastMerkHier(i) > "" Then
                sMerkHier = sMerkHier & sLastMerkHier(i) & "."
            Else
                sMerkHier = sMerkHier & "    "
            End If
        Next
        Select Case iStufe
            Case 1
                m_clsInhalt.sHier1T = sMerkHierDarstellung
                m_clsInhalt.sHier1N = sMerkHier
                m_clsInhalt.sHier1B = sMerkHierB(iStufe)
            Case 2
                m_clsInhalt.sHier2T = sMerkHierDarstellung
                m_clsInhalt.sHier2N = sMerkHier
                m_clsInhalt.sHier2B = sMerkHierB(iStufe)
            Case 3
                m_clsInhalt.sHier3T = sMerkHierDarstellung
                m_clsInhalt.sHier3N = sMerkHier
                m_clsInhalt.sHier3B = sMerkHierB(iStufe)
            Case 4
                m_clsInhalt.sHier4T = sMerkHierDarstellung
                m_clsInhalt.sHier4N = sMerkHier
                m_clsInhalt.sHier4B = sMerkHierB(iStufe)
            Case 5
                m_clsInhalt.sHier5T = sMerkHierDarstellung
                m_clsInhalt.sHier5N = sMerkHier
                m_clsInhalt.sHier5B = sMerkHierB(iStufe)
        End Select

        ' Stores the page as printed; for example, AktSeite 3 with nStartPageNum 10 gives "12".
        m_clsInhalt.sSeite = (AktSeite + nStartPageNum - 1).ToString
        m_clsInhalt.sKenn = "H" & iStufe

        ' Without fast rendering the entry is saved through Speichern; otherwise it goes to the
        ' in-memory InhaltCache.
        If UseFastRendering = False Then
            m_clsInhalt.Speichern()
        Else
            ListInhaltCacheSpeichern()
        End If

        ' Keeps this level's number for the duplicate test and clears all pending numbers and
        ' labels. It also clears the last numbers of deeper levels, so those levels are stored
        ' again under a new parent.
        sLastMerkHier(iStufe) = sMerkHierNr(iStufe)

        For i As Integer = 1 To 5
            sMerkHierNr(i) = ""
            sMerkHierB(i) = ""
            If i > iStufe Then sLastMerkHier(i) = ""
        Next

    End Sub

    ''' <summary>
    ''' Copies 24 values of a cDRtblInhalt into a Hashtable under upper-case keys, including
    ''' SSEITENANZAHL, which the column list below omits. A default Hashtable is case-sensitive, so
    ''' lookups must use these exact keys. The local recPDS hides the class member of the same name.
    ''' </summary>
    Private Function DRtblInhalt2HashTable(ByVal clsInhalt As cDRtblInhalt) As System.Collections.Hashtable

        Dim recPDS As New System.Collections.Hashtable

        'Bezeichnung: Spalte: Text:
        'SKENN        0   Inhaltskennung
        'SHIER1T      1   Hierarchisches Merkmal (Text)
        'SHIER1N      2   Hierarchisches Merkmal (Nummer)
        'SHIER1B      3   Hierarchisches Merkmal (Bezeichnung)
        'SHIER2T      4   Hierarchisches Merkmal (Text)
        'SHIER2N      5   Hierarchisches Merkmal (Nummer)
        'SHIER2B      6   Hierarchisches Merkmal (Bezeichnung)
        'SHIER3T      7   Hierarchisches Merkmal (Text)
        'SHIER3N      8   Hierarchisches Merkmal (Nummer)
        'SHIER3B      9   Hierarchisches Merkmal (Bezeichnung)
        'SHIER4T      10  Hierarchisches Merkmal (Text)
        'SHIER4N      11  Hierarchisches Merkmal (Nummer)
        'SHIER4B      12  Hierarchisches Merkmal (Bezeichnung)
        'SHIER5T      13  Hierarchisches Merkmal (Text)
        'SHIER5N      14  Hierarchisches Merkmal (Nummer)
        'SHIER5B      15  Hierarchisches Merkmal (Bezeichnung)
        'SDECKBLATT   16  Inhaltskennung
        'SZUS         17  Zusatzinformation (z. B. Zyklusnummer)
        'SSeite       18  Seitennummerierung (Seite)
        'SSeiteD      19  Seitennummerierung (Seite-Dach)
        'SSeiteZ      20  Seitennummerierung Siehe hierzu: Seitenluecke - ZeichenFolge bei weitergefuehrten Texten wie z. B. ../..
        'SLV           21  Lehrveranstaltungs-Längen
        'SLVBez        22  Lehrveranstaltungs-Bezeichnung
        With clsInhalt
            recPDS.Add("SKENN", .sKenn)
            recPDS.Add("SHIER1T", .sHier1T)
            recPDS.Add("SHIER1N", .sHier1N)
            recPDS.Add("SHIER1B", .sHier1B)
            recPDS.Add("SHIER2T", .sHier2T)
            recPDS.Add("SHIER2N", .sHier2N)
            recPDS.Add("SHIER2B", .sHier2B)
            recPDS.Add("SHIER3T", .sHier3T)
            recPDS.Add("SHIER3N", .sHier3N)
            recPDS.Add("SHIER3B", .sHier3B)
            recPDS.Add("SHIER4T", .sHier4T)
            recPDS.Add("SHIER4N", .sHier4N)
            recPDS.Add("SHIER4B", .sHier4B)
            recPDS.Add("SHIER5T", .sHier5T)
            recPDS.Add("SHIER5N", .sHier5N)
            recPDS.Add("SHIER5B", .sHier5B)
            recPDS.Add("SDECKBLATT", .sDeckblatt)
            recPDS.Add("SZUS", .sZus)
            recPDS.Add("SSEITE", .sSeite)
            recPDS.Add("SSEITED", .sSeiteD)
            recPDS.Add("SSEITEZ", .sSeiteZ)
            recPDS.Add("SLV", .sLV)
            recPDS.Add("SLVBEZ", .sLVBez)

            recPDS.Add("SSEITENANZAHL", .sSeitenanzahl)

        End With
        DRtblInhalt2HashTable = recPDS

    End Function

    ''' <summary>
    ''' Caches the current m_clsInhalt under the key record_sLV_kind; for example, record 42, sLV
    ''' "A" and kind H2 give "42_A_H2".
    ''' </summary>
    Private Sub ListInhaltCacheSpeichern()
        'Für weitergeführte Texte, Kennung=H1,H2,H3, Merkmalsnummer (harte Positionen)
        'werden Datensätze anlässlich des nächsten Eintrags nach vorne kopiert

        If InhaltCache.Contains(CStr(lAktDatensatz) & "_" & m_clsInhalt.sLV & "_" & m_clsInhalt.sKenn) Then
            ' An existing entry is changed only outside partial printing, or from record
            ' PartialMerkId on, and only when its page differs. Then only sSeite is updated, and
            ' m_clsInhalt is switched to the cached entry, so the other values just set on
            ' m_clsInhalt are dropped.
            If IsPartialPrint = False _
            Or lAktDatensatz >= PartialMerkId Then
                If DirectCast(InhaltCache.Item(CStr(lAktDatensatz) & "_" & m_clsInhalt.sLV & "_" & m_clsInhalt.sKenn), cDRtblInhalt).sSeite <> m_clsInhalt.sSeite Then

                    DirectCast(InhaltCache.Item(CStr(lAktDatensatz) & "_" & m_clsInhalt.sLV & "_" & m_clsInhalt.sKenn), cDRtblInhalt).sSeite = m_clsInhalt.sSeite
                    m_clsInhalt = DirectCast(InhaltCache.Item(CStr(lAktDatensatz) & "_" & m_clsInhalt.sLV & "_" & m_clsInhalt.sKenn), cDRtblInhalt)

                End If
            End If

        Else
            ' New entries are stored only outside partial printing, with Id set to the record
            ' number. m_clsInhalt is then read back from the cache under the same key.
            If IsPartialPrint = False Then
                m_clsInhalt.Id = CInt(lAktDatensatz)

                InhaltCache.Add(m_clsInhalt, CStr(lAktDatensatz) & "_" & m_clsInhalt.sLV & "_" & m_clsInhalt.sKenn)
                m_clsInhalt = DirectCast(InhaltCache.Item(CStr(lAktDatensatz) & "_" & m_clsInhalt.sLV & "_" & m_clsInhalt.sKenn), cDRtblInhalt)

            End If

        End If

    End Sub

End Class
