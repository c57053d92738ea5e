' Renders one list-layout field into the shared C1PrintDocument m_C1DOC at a running vertical
' offset, choosing the drawing path by field type. RTF text is handed to RTF_Liste_Druck_LT_Pre,
' images and shapes are drawn directly, type 9 text is laid out as a paragraph, and the remaining
' types become RenderText objects in the body flow. The caller passes sgPrnRefY in millimetres and
' gets it back updated where text grows downward; other branches leave it unchanged. When type 9
' text runs past the footer, a scratch document with the same page setup measures where it ends
' and how many page breaks to insert, and AktSeite and sSeitenNr are advanced to match. KURZTEXT
' fields record their positions in _RtfSizeInfo, and position and text fields build one outline
' entry per record, tracked in ursprungswert.
Option Explicit On
Imports ANRClientLookup_NET
Imports System.Data.SqlClient
Imports BPCoreLib
Imports WordProcessor.UserControls
Imports System.IO
Imports C1.C1Report
Imports C1.C1Pdf
Imports C1.C1Word
Imports bp_Runtime
Imports System.Drawing.Printing
Imports System.Environment
Imports WebDAVClient_NET
Imports BPCoreLib.Enumerations
Imports WordProcessor.Classes
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Globalization.CultureInfo

Partial Public Class cRosaTool_bas

    'Private Variablen
    Private AktSeite As Short
    ''' <summary>
    ''' Holds the most recent empty page-break object added to m_C1DOC's body during overflow
    ''' handling; each new break replaces the previous reference.
    ''' </summary>
    Private lBreak As C1.C1Preview.RenderEmpty

    ''' <summary>
    ''' Set True for RECHENTEXT type 9 fields and for non-empty SSPLITBEZ1-3 or ZLSUM fields, and
    ''' reset to False by every other type 9 or fallback field, so it reflects the last such field
    ''' drawn.
    ''' </summary>
    Public bRechtext As Boolean '---> Flag das Rechentext gedruckt wird
    ''' <summary>
    ''' Target document for all output: images, shapes and type 9 text go in through RenderDirect,
    ''' fallback text and page breaks are appended to its Body, and outline entries are added to its
    ''' Outlines.
    ''' </summary>
    Private m_C1DOC As C1.C1Preview.C1PrintDocument
    ''' <summary>
    ''' Page number held as a string; it is parsed with CLng and incremented once per inserted page
    ''' break, so it must hold an integer or the increment raises an error that ends in the message
    ''' box.
    ''' </summary>
    Public sSeitenNr As String

    ''' <summary>
    ''' Draws one list field at the vertical offset sgPrnRefY, in millimetres. Type 9 text sets
    ''' sgPrnRefY to the bottom of the printed text and returns it.
    ''' </summary>
    Function List_Control2Print(ByRef FeldVar As FeldType, ByRef sgPrnRefY As Double, ByRef Inhalt As String, ByRef bIsFooter As Boolean) As Single
        ' Any runtime error jumps to the handler at the end, which shows a message box and returns
        ' 0 without rethrowing, so the caller continues with sgPrnRefY as last assigned.
        On Error GoTo Err_List_Control2Print
        Dim sRtf As String
        Dim bBStyle As C1.C1Preview.LineDef
        Dim varbMode As Short
        Dim bColor As Color
        Dim PrnRefY As C1.C1Preview.Unit = Nothing
        Dim PrnRefX As C1.C1Preview.Unit = Nothing
        ' varbMode is -1, which is True in the If tests below and, used as a bit mask, keeps every
        ' bit of FeldVar.Used.
        varbMode = -1

        If FeldVar.Gruppe < 0 Then
            On Error GoTo Err_List_Control2Print
        End If

        ' Lets the Windows message loop run so the UI stays responsive while many fields are
        ' printed; any event handled here runs before this field is drawn.
        System.Windows.Forms.Application.DoEvents()
        If Inhalt = "Menge:" Then
        End If
        Select Case FeldVar.FeldTyp
            Case 4 'Rtf Feld Akt-Pos.
                ' Hands RTF fields to RTF_Liste_Druck_LT_Pre with sgPrnRefY passed along, and
                ' returns sgPrnRefY as it stands after that call.
                RTF_Liste_Druck_LT_Pre(Inhalt, sgPrnRefY, FeldVar, True)
                Return sgPrnRefY
            Case 3, 13   'Image-Box oder Image-Feld
                Dim sPicFile As String
                sPicFile = FeldVar.VBild.BildName
                If varbMode Then
                    ' The image bytes come from BinaryDataCol under the picture name; the
                    ' MemoryStream is read-only and left open, which Image.FromStream requires for
                    ' the image's lifetime.
                    Dim img As Image = Image.FromStream(New MemoryStream(DirectCast(BinaryDataCol(sPicFile), Byte()), False))
                    ' The image is kept in cBitmapImageCol, so it stays referenced after this
                    ' method ends while the document still uses it.
                    cBitmapImageCol.Add(img)
                    Dim RI As New C1.C1Preview.RenderImage()
                    ' Both stretch flags with KeepAspectRatio off scale the picture to exactly
                    ' Width by Height millimetres, distorting it if the proportions differ.
                    RI.Style.ImageAlign.StretchHorz = True
                    RI.Style.ImageAlign.StretchVert = True
                    RI.Style.ImageAlign.KeepAspectRatio = False
                    RI.Image = img
                    RI.Width = New C1.C1Preview.Unit(FeldVar.Width, C1.C1Preview.UnitTypeEnum.Mm)
                    RI.Height = New C1.C1Preview.Unit(FeldVar.Height, C1.C1Preview.UnitTypeEnum.Mm)
                    ' The image branch does not return, so control reaches Exit Function and the
                    ' result is 0 while sgPrnRefY stays as passed in.
                    m_C1DOC.RenderDirect(New C1.C1Preview.Unit(FeldVar.Left, C1.C1Preview.UnitTypeEnum.Mm), New C1.C1Preview.Unit((sgPrnRefY + FeldVar.Top), C1.C1Preview.UnitTypeEnum.Mm), RI)
                End If
            Case 8  '--- Linie/Rechteck/Ellipse
                'Linie/Rechteck/Ellipse nur drucken, wenn über das Var-File, "Druck-of-empty=1" eingestellt ist.
                If (FeldVar.Used And varbMode) <> 0 Then
                    bColor = System.Drawing.ColorTranslator.FromOle(FeldVar.Farbe)
                    ' BorderWidth is multiplied by ten and read as points, so a BorderWidth of 1
                    ' gives a 10 pt line in the field colour.
                    bBStyle = New C1.C1Preview.LineDef(New C1.C1Preview.Unit(FeldVar.BorderWidth * 10, C1.C1Preview.UnitTypeEnum.Point), bColor)

                    Select Case FeldVar.Shape
                        Case Shapes.Rectangle
                            Select Case FeldVar.FillStyle
                                Case 0   '--- geschlossene Fläche
                                    ' Fill style 0 passes bColor as the fill as well, so the
                                    ' rectangle is filled with its border colour; a fill style
                                    ' other than 0 or 1 draws nothing.
                                    Dim rrec0 = New C1.C1Preview.RenderRectangle(New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Mm),
                                                                                 New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Mm),
                                                                                 New C1.C1Preview.Unit(FeldVar.Width, C1.C1Preview.UnitTypeEnum.Mm),
                                                                                 New C1.C1Preview.Unit(FeldVar.Height, C1.C1Preview.UnitTypeEnum.Mm),
                                                                                 bBStyle, bColor)

                                    ' Shape coordinates are relative to the object, which
                                    ' RenderDirect places at Left and at Top below the running
                                    ' offset sgPrnRefY.
                                    m_C1DOC.RenderDirect(New C1.C1Preview.Unit(FeldVar.Left, C1.C1Preview.UnitTypeEnum.Mm), New C1.C1Preview.Unit(FeldVar.Top + sgPrnRefY, C1.C1Preview.UnitTypeEnum.Mm), rrec0)

                                Case 1   '--- nicht gefüllte Fläche
                                    ' Fill style 1 omits the fill colour, giving an outline only.
                                    Dim rrec1 = New C1.C1Preview.RenderRectangle(New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Mm),
                                                                                 New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Mm),
                                                                                 New C1.C1Preview.Unit(FeldVar.Width, C1.C1Preview.UnitTypeEnum.Mm),
                                                                                 New C1.C1Preview.Unit(FeldVar.Height, C1.C1Preview.UnitTypeEnum.Mm),
                                                                                 bBStyle)
                                    m_C1DOC.RenderDirect(New C1.C1Preview.Unit(FeldVar.Left, C1.C1Preview.UnitTypeEnum.Mm), New C1.C1Preview.Unit(FeldVar.Top + sgPrnRefY, C1.C1Preview.UnitTypeEnum.Mm), rrec1)
                            End Select
                        Case Shapes.Line   'vertikal
                            ' A vertical line runs from the object origin straight down by Height;
                            ' Width is ignored.
                            Dim rvLine As New C1.C1Preview.RenderLine(New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Mm),
                                                                      New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Mm),
                                                                      New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Mm),
                                                                      New C1.C1Preview.Unit(FeldVar.Height, C1.C1Preview.UnitTypeEnum.Mm),
                                                                      bBStyle)
                            m_C1DOC.RenderDirect(New C1.C1Preview.Unit(FeldVar.Left, C1.C1Preview.UnitTypeEnum.Mm), New C1.C1Preview.Unit(FeldVar.Top + sgPrnRefY, C1.C1Preview.UnitTypeEnum.Mm), rvLine)
                        Case Shapes.HLine   'horizontal
                            ' A horizontal line runs from the origin to the right by Width at zero
                            ' height; Height is ignored.
                            Dim rhLine As New C1.C1Preview.RenderLine(New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Mm),
                                                                      New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Mm),
                                                                      New C1.C1Preview.Unit(FeldVar.Width, C1.C1Preview.UnitTypeEnum.Mm),
                                                                      New C1.C1Preview.Unit(0, C1.C1Preview.UnitTypeEnum.Mm),
                                                                      bBStyle)
                            m_C1DOC.RenderDirect(New C1.C1Preview.Unit(FeldVar.Left, C1.C1Preview.UnitTypeEnum.Mm), New C1.C1Preview.Unit(FeldVar.Top + sgPrnRefY, C1.C1Preview.UnitTypeEnum.Mm), rhLine)
                    End Select
                    ' Shapes never move the running offset; the same sgPrnRefY is returned.
                    Return sgPrnRefY
                End If
            Case 9  '--- Zahlenwert, Datum, Text oder Zeit
                ' Empty content exits before any drawing, returning 0 and leaving sgPrnRefY
                ' unchanged.
                If Inhalt = "" Then Exit Function
                sRtf = Inhalt
                If UCase(FeldVar.DataFeld) = "RECHENTEXT" Then
                    bRechtext = True
                    Dim LenPos As Short = InStr(Inhalt, "ELLING")
                    ' Makes a lone line feed right before ELLING into CR LF. For example, with
                    ' "ab" & vbLf & "ELLING", LenPos is 4, the character at 3 is LF and the one at
                    ' 2 is not CR, so sRtf becomes "ab" & vbNewLine & "ELLING"; text already
                    ' holding CR LF there is left as it is, and LenPos > 2 guards the lookup two
                    ' characters back.
                    If LenPos > 1 Then
                        If Not ((Asc(Mid(Inhalt, LenPos - 1, 1)) = 10) AndAlso LenPos > 2 AndAlso (Asc(Mid(Inhalt, LenPos - 2, 1)) = 13)) Then
                            If Asc(Mid(Inhalt, LenPos - 1, 1)) = 10 Then
                                sRtf = Left(Inhalt, LenPos - 2) & vbNewLine & Mid(Inhalt, LenPos)
                            End If
                        End If
                    End If
                Else
                    bRechtext = False  '--drucken als Rechtext deaktivieren
                End If
                '-------------------------------------------------------------------------------------
                Dim pagetmp As Integer = AktSeite
                Dim posXNow As Double = FeldVar.Left
                Dim PosYNow As Double = sgPrnRefY + FeldVar.Top
                Dim posWidthNow As Double = FeldVar.Width
                Dim rxtext As New C1.C1Preview.RenderParagraph
                ' Auto splitting lets the paragraph break across pages when it reaches the bottom
                ' of the body.
                rxtext.SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.Auto
                rxtext.Style.TextColor = System.Drawing.ColorTranslator.FromOle(FeldVar.Farbe)
                rxtext.Style.FontBold = FeldVar.FontBold
                rxtext.Style.FontName = FeldVar.FontName
                rxtext.Style.FontSize = FeldVar.FontSize
                rxtext.Style.FontUnderline = FeldVar.FontUnderline
                rxtext.Style.FontStrikeout = FeldVar.FontStrikethru
                rxtext.Style.FontItalic = FeldVar.FontItalic
                rxtext.Width = New C1.C1Preview.Unit(FeldVar.Width, C1.C1Preview.UnitTypeEnum.Mm)
                PrnRefY = New C1.C1Preview.Unit(FeldVar.Top + sgPrnRefY, C1.C1Preview.UnitTypeEnum.Mm)
                PrnRefX = New C1.C1Preview.Unit(FeldVar.Left, C1.C1Preview.UnitTypeEnum.Mm)
                ' Alignment is set only when Collect is 0: a nonzero Align means left, Align 0
                ' means right; with Collect nonzero the default alignment applies.
                If Not (FeldVar.Collect <> 0) Then
                    If FeldVar.Align <> 0 Then
                        rxtext.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
                    Else
                        rxtext.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
                    End If
                End If
                rxtext.Text = sRtf
                ' The paragraph is drawn directly into m_C1DOC first; its last fragment is then
                ' measured to see where the text ended.
                m_C1DOC.RenderDirect(PrnRefX, PrnRefY, rxtext)

                'nach Testdruck checken, ob Element über das Seitenende hinausgeht---------------
                Dim iHeight As Double = m_C1DOC.FromRU(rxtext.LastFragment.Bounds.Height, C1.C1Preview.UnitTypeEnum.Mm)
                Dim bNeue As Boolean = False
                ' Two overflow tests against the usable bottom, page height minus sgFooterHeight:
                ' the last fragment's bottom, or the start Y plus the last fragment's height. For
                ' example, on a 297 mm page with a 20 mm footer the limit is 277 mm, so text
                ' starting at 260 mm whose last fragment is 25 mm high overflows.
                If m_C1DOC.FromRU(rxtext.LastFragment.Bounds.Height, C1.C1Preview.UnitTypeEnum.Mm) + m_C1DOC.FromRU(rxtext.LastFragment.Bounds.Y, C1.C1Preview.UnitTypeEnum.Mm) > m_C1DOC.PageLayout.PageSettings.Height.Value - sgFooterHeight Then
                    'Element geht bereits im Testdruck über das Seitenende hinaus
                    bNeue = True
                ElseIf PrnRefY.Value + iHeight > m_C1DOC.PageLayout.PageSettings.Height.Value - sgFooterHeight Then
                    bNeue = True
                Else
                    'wieder zurück auf den alten Stand der Y-Position
                    sgPrnRefY = m_C1DOC.FromRU(rxtext.LastFragment.Bounds.Height, C1.C1Preview.UnitTypeEnum.Mm) + m_C1DOC.FromRU(rxtext.LastFragment.Bounds.Y, C1.C1Preview.UnitTypeEnum.Mm)
                End If

                If bNeue Then
                    ' The scratch document copies orientation, size and all four margins, and gets
                    ' a header block of sgHeaderHeight and a clone of the footer, so the text is
                    ' laid out against a body area of the same height as in m_C1DOC.
                    Dim Cdh2 As New C1.C1Preview.C1PrintDocument
                    Cdh2.DefaultUnit = C1.C1Preview.UnitTypeEnum.Mm
                    Cdh2.PageLayout.PageSettings.Landscape = m_C1DOC.PageLayout.PageSettings.Landscape
                    Cdh2.PageLayout.PageSettings.Height = m_C1DOC.PageLayout.PageSettings.Height
                    Cdh2.PageLayout.PageSettings.Width = m_C1DOC.PageLayout.PageSettings.Width
                    Cdh2.PageLayout.PageSettings.BottomMargin = m_C1DOC.PageLayout.PageSettings.BottomMargin
                    Cdh2.PageLayout.PageSettings.TopMargin = m_C1DOC.PageLayout.PageSettings.TopMargin
                    Cdh2.PageLayout.PageSettings.LeftMargin = m_C1DOC.PageLayout.PageSettings.LeftMargin
                    Cdh2.PageLayout.PageSettings.RightMargin = m_C1DOC.PageLayout.PageSettings.RightMargin

                    '------------------neu fürs Fußfeld
                    Dim rRechtport = New C1.C1Preview.RenderRectangle(New C1.C1Preview.Unit(100, C1.C1Preview.UnitTypeEnum.Mm), New C1.C1Preview.Unit(sgHeaderHeight, C1.C1Preview.UnitTypeEnum.Mm))
                    rRechtport.X = 0 '----> x ist die erste Spalte
                    rRechtport.Y = 0 '----> y ist die erste Zeile
                    Cdh2.PageLayout.PageHeader = New C1.C1Preview.RenderArea()
                    Cdh2.PageLayout.PageHeader.Children.Add(rRechtport)
                    Cdh2.PageLayout.PageFooter = m_C1DOC.PageLayout.PageFooter.Clone() 'nur neu
                    '---------------------------------------------------
                    Cdh2.AllowNonReflowableDocs = True
                    ' rxt repeats rxtext's styles, width, alignment and position so the scratch
                    ' layout matches the text already drawn.
                    Dim rxt = New C1.C1Preview.RenderParagraph
                    rxt.SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.Auto
                    rxt.Style.TextColor = System.Drawing.ColorTranslator.FromOle(FeldVar.Farbe)
                    rxt.Style.FontBold = FeldVar.FontBold
                    rxt.Style.FontName = FeldVar.FontName
                    rxt.Style.FontSize = FeldVar.FontSize
                    rxt.Style.FontUnderline = FeldVar.FontUnderline
                    rxt.Style.FontStrikeout = FeldVar.FontStrikethru
                    rxt.Style.FontItalic = FeldVar.FontItalic
                    rxt.Width = New C1.C1Preview.Unit(FeldVar.Width, C1.C1Preview.UnitTypeEnum.Mm)
                    rxt.Y = PrnRefY
                    rxt.X = PrnRefX
                    If Not (FeldVar.Collect <> 0) Then
                        If FeldVar.Align <> 0 Then
                            rxt.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
                        Else
                            rxt.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
                        End If
                    End If
                    rxt.Text = sRtf
                    Cdh2.Body.Children.Add(rxt)
                    ' Generate lays out Cdh2 so its page count and the last fragment's bounds can
                    ' be read.
                    Cdh2.Generate()
                    ' After an overflow, the new reference Y is the bottom of the text's last
                    ' fragment on the last page of Cdh2, in millimetres from that page's top.
                    sgPrnRefY = Cdh2.FromRU(rxt.LastFragment.Bounds.Height, C1.C1Preview.UnitTypeEnum.Mm) + Cdh2.FromRU(rxt.LastFragment.Bounds.Y, C1.C1Preview.UnitTypeEnum.Mm)
                    ' One page break is appended to m_C1DOC for every page of Cdh2 after the
                    ' first, keeping AktSeite and sSeitenNr in step. For example, text spanning
                    ' three pages in Cdh2 adds two breaks and raises AktSeite by 2; text on one
                    ' page adds none. Cdh2's content itself is never copied into m_C1DOC.
                    For p As Integer = 1 To Cdh2.Pages.Count - 1
                        Dim rempty As New C1.C1Preview.RenderEmpty
                        rempty.BreakBefore = C1.C1Preview.BreakEnum.Page
                        m_C1DOC.Body.Children.Add(rempty)
                        AktSeite += 1
                        sSeitenNr = (CLng(sSeitenNr) + 1).ToString
                        lBreak = rempty
                    Next
                    Cdh2.Dispose()
                    Dim seite As String = TrtCached("Seite")
                    ' Publishes the translated page word with the new page number through
                    ' bp_M.SetSeite.
                    bp_M.SetSeite(seite & " " & AktSeite.ToString)
                Else
                    ' Same end position as the no-overflow test above: the last fragment's bottom
                    ' in m_C1DOC.
                    sgPrnRefY = m_C1DOC.FromRU(rxtext.LastFragment.Bounds.Height, C1.C1Preview.UnitTypeEnum.Mm) + m_C1DOC.FromRU(rxtext.LastFragment.Bounds.Y, C1.C1Preview.UnitTypeEnum.Mm)
                End If
                '-------------------------------------------------------------------------------------
                If Left(FeldVar.DataFeld, 8).ToUpper = "KURZTEXT" Then
                    ' This is the usable body height per page. For example, a 297 mm A4 page
                    ' with a 20 mm footer and a 30 mm header leaves 247 mm.
                    Dim PageHeight As Double = m_C1DOC.PageLayout.PageSettings.Height.Value - sgFooterHeight - sgHeaderHeight
                    ' Fields whose DataFeld starts with KURZTEXT log PartialNumber, their page
                    ' span, start and end Y, X, width, usable page height, header height and
                    ' record number into _RtfSizeInfo.
                    Dim sRtfInfo As New ClassRtfSizeInfo(PartialNumber, pagetmp, AktSeite, PosYNow, sgPrnRefY, posXNow, posWidthNow, PageHeight, sgHeaderHeight, lAktDatensatz)
                    _RtfSizeInfo.Add(sRtfInfo)
                End If
                ' Type 9 returns the updated offset, which is also written back through sgPrnRefY.
                Return sgPrnRefY
            Case Else
                System.Windows.Forms.Application.DoEvents()
                Dim b As C1.C1Preview.RenderText

                ' Tag, barcode and graphic fields take their text from Inhalt, transformed by
                ' DataType; Or evaluates all three comparisons.
                If FeldVar.FeldTyp = FeldTypen.Tag Or FeldVar.FeldTyp = FeldTypen.Barcode Or FeldVar.FeldTyp = FeldTypen.Graphic Then
                    sRtf = Inhalt
                    Select Case FeldVar.DataType
                        Case -2
                            If varbMode = 0 Then
                                Exit Select
                            End If

                            ' DataType -2 treats Inhalt as an image file path, draws the picture
                            ' at the field size and then clears sRtf so the text object created
                            ' below stays empty.
                            Dim img As Image = Image.FromFile(sRtf)
                            cBitmapImageCol.Add(img)
                            Dim RI As New C1.C1Preview.RenderImage()
                            RI.Image = img
                            RI.Width = New C1.C1Preview.Unit(FeldVar.Width, C1.C1Preview.UnitTypeEnum.Mm)
                            RI.Height = New C1.C1Preview.Unit(FeldVar.Height, C1.C1Preview.UnitTypeEnum.Mm)
                            m_C1DOC.RenderDirect(New C1.C1Preview.Unit(FeldVar.Left, C1.C1Preview.UnitTypeEnum.Mm), New C1.C1Preview.Unit(FeldVar.Top + sgPrnRefY, C1.C1Preview.UnitTypeEnum.Mm), RI)
                            sRtf = ""
                            Exit Select
                        Case 12
                            ' DataType 12 prints the literal word LangText instead of the content.
                            sRtf = "LangText"
                            Exit Select
                        Case 8
                            ' DataType 8 keeps the first ten characters, trimmed; for example
                            ' "ABCDEFGHIJKL" becomes "ABCDEFGHIJ".
                            sRtf = Trim(Left(sRtf, 10))
                            Exit Select
                        Case Else
                            sRtf = Inhalt
                            Exit Select
                    End Select
                ElseIf FeldVar.FeldTyp = FeldTypen.FixedText Then
                    ' Fixed texts are passed through TrtCached; every other type prints FeldText
                    ' unchanged and ignores Inhalt.
                    sRtf = TrtCached(FeldVar.FeldText)
                Else
                    sRtf = FeldVar.FeldText 'es sollen Wahrheit-, Versionsvermerk- und Variablen-Texte mit Inhalt gedruckt werden, alles andere wird nicht gedruckt
                End If

                ' The flag is on only when DataFeld is one of these four names and Inhalt is
                ' non-empty; the test runs for every field type in this branch.
                If (UCase(FeldVar.DataFeld) = "SSPLITBEZ1" Or UCase(FeldVar.DataFeld) = "SSPLITBEZ2" Or UCase(FeldVar.DataFeld) = "SSPLITBEZ3" Or UCase(FeldVar.DataFeld) = "ZLSUM") And Inhalt <> "" Then
                    bRechtext = True  '--drucken als Rechtext aktivieren
                Else
                    bRechtext = False  '--drucken als Rechtext deaktivieren
                End If
                '-------------------------------------------------------------------------------------
                System.Windows.Forms.Application.DoEvents()
                ' InStr returns the match position, so any DataFeld containing SEITE in any case
                ' is trimmed; a zero position counts as False.
                If InStr(UCase(FeldVar.DataFeld), "SEITE") Then
                    sRtf = Trim(sRtf)
                End If

                'Kein negativer Wert bei "Top" zulassen---------------------------------------------
                'natürlich nur positiv, denn die Tops der Felder sind ja einer der Sortierkriterien
                'der Listenfelder, d.h. sie sind immer positiv.
                If FeldVar.Top < 0 Then FeldVar.Top = FeldVar.Top * (-1)
                '---------------------------------------------------------------------------------

                b = New C1.C1Preview.RenderText

                ' Because FeldVar is ByRef, the sign flip of Top above also changes the caller's
                ' field; for example a Top of -5 is drawn and kept as 5.
                System.Windows.Forms.Application.DoEvents()
                If varbMode Then
                    ' Font and colour come from the field; getFont and setFontStyles fill in the
                    ' remaining style.
                    b.Style.Font = getFont(FeldVar.FontName, FeldVar.FontSize)
                    b.Style.TextColor = System.Drawing.ColorTranslator.FromOle(FeldVar.Farbe)
                    setFontStyles(b.Style, FeldVar)

                    b.Text = sRtf
                    ' Height auto lets the text object grow with its content; X and Y place it at
                    ' Left and at Top below sgPrnRefY in the body.
                    b.Height = "auto"
                    b.X = New C1.C1Preview.Unit(FeldVar.Left, C1.C1Preview.UnitTypeEnum.Mm)
                    b.Y = New C1.C1Preview.Unit(FeldVar.Top + sgPrnRefY, C1.C1Preview.UnitTypeEnum.Mm)
                    ' The text joins the body flow here, so with Collect above 0 it stays there
                    ' and the method returns 0 at Exit Function without outline entries or
                    ' UserData.
                    m_C1DOC.Body.Children.Add(b)
                    PrnRefY = New C1.C1Preview.Unit(FeldVar.Top + sgPrnRefY, C1.C1Preview.UnitTypeEnum.Mm)
                    If FeldVar.Collect <= 0 Then
                        ' Right-aligned text is measured, taken out of the body and drawn directly
                        ' so its right edge lands at Left + Width. For example, Left 150, Width
                        ' 25 and text 15 mm wide give X 160.
                        If FeldVar.Align = 0 Then
                            'wenn rechtsbündig, dann anderen Objektaufbau verwenden

                            Dim sSize1 As C1.C1Preview.SizeD = Nothing
                            ' CalcSize with auto width and height measures the text's natural size
                            ' in document units, converted to millimetres below.
                            sSize1 = b.CalcSize("auto", "auto")
                            Dim Hoehe As Double = m_C1DOC.FromRU(sSize1.Height, C1.C1Preview.UnitTypeEnum.Mm)
                            Dim Breite As Double = m_C1DOC.FromRU(sSize1.Width, C1.C1Preview.UnitTypeEnum.Mm)

                            ' Removing b from the body before RenderDirect keeps it from being
                            ' output twice.
                            m_C1DOC.Body.Children.Remove(b)
                            PrnRefX = New C1.C1Preview.Unit(FeldVar.Left + FeldVar.Width - Breite, C1.C1Preview.UnitTypeEnum.Mm)
                            m_C1DOC.RenderDirect(PrnRefX, PrnRefY, b)
                        End If

                        'Lesezeichen setzen
                        If UCase(FeldVar.DataFeld) = "POSNRFORM" Or UCase(FeldVar.DataFeld) = "POSNRFORMLT" Then
                            ' Outline entries are kept per record: ursprungswert maps "N" plus
                            ' lAktDatensatz to the entry, so the first field of a record adds one
                            ' and later fields edit the caption of the last entry in Outlines.
                            If ursprungswert.Contains("N" & lAktDatensatz) Then
                                'des Hascodes wegen - wirft eine exe
                                If Me.m_C1DOC.Outlines(Me.m_C1DOC.Outlines.Count - 1).Caption <> TrtCached("Text") & " " & TrtCached("Vorbemerkung") Then
                                    sRtf = Mid(Me.m_C1DOC.Outlines(Me.m_C1DOC.Outlines.Count - 1).Caption, Len(TrtCached("Text")) + 2) & " " & sRtf
                                End If
                                Me.m_C1DOC.Outlines(Me.m_C1DOC.Outlines.Count - 1).Caption = TrtCached("Position") & " " & sRtf
                            Else
                                ' Outlines.Add returns the new entry's index, which is used to
                                ' store that entry in ursprungswert under the record key.
                                Dim test As Integer = Me.m_C1DOC.Outlines.Add(TrtCached("Position") & " " & sRtf, b)
                                ursprungswert.Add("N" & lAktDatensatz, Me.m_C1DOC.Outlines(test))
                            End If
                        ElseIf UCase(FeldVar.DataFeld) = "GAEBBEZ" Then
                            If ursprungswert.Contains("N" & lAktDatensatz) Then
                                ' When the last caption starts with the Position word, the
                                ' description is appended after the number, so "Position 01.02"
                                ' and sRtf "Wall" give "Position 01.02 Wall"; otherwise the
                                ' caption becomes the Text word and the description.
                                If Left(Me.m_C1DOC.Outlines(Me.m_C1DOC.Outlines.Count - 1).Caption, Len(TrtCached("Position"))) = TrtCached("Position") Then
                                    sRtf = Mid(Me.m_C1DOC.Outlines(Me.m_C1DOC.Outlines.Count - 1).Caption, Len(TrtCached("Position")) + 2) & " " & sRtf
                                    Me.m_C1DOC.Outlines(Me.m_C1DOC.Outlines.Count - 1).Caption = TrtCached("Position") & " " & sRtf
                                Else
                                    Me.m_C1DOC.Outlines(Me.m_C1DOC.Outlines.Count - 1).Caption = TrtCached("Text") & " " & sRtf
                                End If
                            Else
                                Dim test As Integer = Me.m_C1DOC.Outlines.Add(TrtCached("Text") & " " & sRtf, b)
                                ursprungswert.Add("N" & lAktDatensatz, Me.m_C1DOC.Outlines(test))
                            End If
                        ElseIf UCase(FeldVar.DataFeld) = "LFDNRSTR" Then
                            ' Running-number fields only create a missing entry and never edit
                            ' one; sLFDNrPos picks the caption word, with Vorbemerkung for any
                            ' value not listed.
                            If Not ursprungswert.Contains("N" & lAktDatensatz) Then
                                Dim Artikel As String = TrtCached("Vorbemerkung")
                                Select Case sLFDNrPos
                                    Case "999999"
                                        Artikel = TrtCached("Deckblatt")
                                    Case "999990"
                                        Artikel = TrtCached("Anfangstext")
                                    Case "800000"
                                        Artikel = TrtCached("Endtext")
                                End Select
                                Dim test As Integer = Me.m_C1DOC.Outlines.Add(TrtCached("Text") & " " & Artikel, b)
                                ursprungswert.Add("N" & lAktDatensatz, Me.m_C1DOC.Outlines(test))
                            End If
                        End If

                        ' UserData ties the rendered text to the record number lAktDatensatz.
                        b.UserData = lAktDatensatz

                        ' Returns the offset unchanged; text in this branch never moves sgPrnRefY.
                        Return sgPrnRefY
                    End If
                End If
        End Select
        ' Paths that fall out of the Select, such as images, shapes with Used at 0, or text with
        ' Collect above 0, end here and return the default 0.
        System.Windows.Forms.Application.DoEvents()
        Exit Function
Err_List_Control2Print:
        Dim sFeldSource As String = ""
        ' The field name is added to the message only when present, so a field without a name
        ' still gets a message.
        If FeldVar.feldname IsNot Nothing Then
            sFeldSource = " bei Feld " & FeldVar.feldname.ToString
        End If
        ' The error is shown and swallowed; the function returns 0 and the caller keeps printing.
        MsgBox("Fehler bei List_Control2print" & sFeldSource & vbNewLine & Err.Description, MsgBoxStyle.Critical)
    End Function
End Class
