' Fills one field description (FeldType) from a Hashtable of layout settings whose keys are
' upper-case column names, upper-casing most values as they are copied. Fields of type 3 also
' store their image bytes in the shared BinaryDataCol collection under a generated key, and that
' key becomes the picture name. The shared MaxGruppe value rises to the highest group seen over
' all calls.
Imports bp_Runtime
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports C1.C1Word
Imports C1.C1Pdf
Imports C1.Win.C1Report

Partial Public Class cRosaTool_bas


    ''' <summary>
    ''' Returns -1 for every field type on success. On any error it shows a message and returns 0,
    ''' the Integer default, because no result was assigned.
    ''' </summary>
    Public Function List_ControlLoad(ByRef dsList As Hashtable, ByRef PicVar As FeldType, ByRef FldNr As Int16, ByRef bIsKopfFuss As Int16) As Integer
        On Error GoTo L0
        System.Windows.Forms.Application.DoEvents()
        PicVar.Used = -1
        ' Keys are built with ToUpper, so the Hashtable must use upper-case keys. A missing key
        ' makes ToString fail on Nothing, which jumps to L0.
        PicVar.Format = UCase(dsList("Format".ToUpper).ToString)
        PicVar.Gruppe = UCase(dsList("Gruppe".ToUpper))
        PicVar.Top = UCase(dsList("Top".ToUpper))
        PicVar.Left = UCase(dsList("Left".ToUpper))
        PicVar.Height = UCase(dsList("Heigth".ToUpper))
        PicVar.Width = UCase(dsList("Width".ToUpper))
        PicVar.FeldTyp = UCase(dsList("Typ".ToUpper))
        PicVar.FontName = UCase(dsList("FONTNAME").ToString)
        PicVar.FontSize = UCase(dsList("Size".ToUpper))
        PicVar.FontBold = UCase(dsList("Bold".ToUpper))
        PicVar.FontItalic = UCase(dsList("Italic".ToUpper))
        PicVar.FontUnderline = UCase(dsList("Underline".ToUpper))
        PicVar.FontStrikethru = UCase(dsList("StrikeThru".ToUpper))
        PicVar.Tag = UCase(dsList("Tag".ToUpper))
        ' The field text is the only value that keeps its original case.
        PicVar.FeldText = dsList("TEXT").ToString
        PicVar.DataFeld = UCase(dsList("DATAFIELD").ToString)
        PicVar.Farbe = UCase(dsList("Farbe".ToUpper))
        PicVar.DataType = UCase(dsList("DataType".ToUpper))
        PicVar.Align = UCase(dsList("Align".ToUpper))
        PicVar.Collect = UCase(dsList("Collect".ToUpper))
        PicVar.Shape = UCase(dsList("Shape".ToUpper))
        PicVar.BorderStyle = UCase(dsList("Borderstyle".ToUpper))
        PicVar.FillStyle = UCase(dsList("FillStyle".ToUpper))
        PicVar.BorderWidth = UCase(dsList("BorderWidth".ToUpper))
        PicVar.PictureLoaded = 0
        PicVar.PrintGruppExact = UCase(dsList("PrintGruppExact".ToUpper()))

        PicVar.DruckNotNull = UCase(dsList("DruckNotNull".ToUpper))
        PicVar.LookGrupAhead = UCase(dsList("LookGrupAhead".ToUpper))
        PicVar.FeldRefNr = UCase(dsList("FeldRefNr".ToUpper))
        PicVar.IstSummenFeld = UCase(dsList("IstSummenFeld".ToUpper))
        PicVar.ForcePageBreak = UCase(dsList("ForcePageBreak".ToUpper))
        PicVar.LineDelete = UCase(dsList("KeineZeileWennLeer".ToUpper))
        ' ReDim without Preserve drops the old contents, leaving a single empty slot on each call.
        ReDim sBitMapFile(0)
        'Finelinie überschreibt sich...  und ist größte Gruppe 
        MaxGruppe = IIf(PicVar.Gruppe > MaxGruppe, PicVar.Gruppe, MaxGruppe)


        If PicVar.FeldTyp = 3 Then
            PicVar.VBild.BildName = UCase(NameForBitmap())
            PicVar.VBild.PicRect.Right = dsList("PWidth".ToUpper)
            PicVar.VBild.PicRect.bottom = dsList("PHeight".ToUpper)
            PicVar.VBild.PicRect.Top = 0
            PicVar.VBild.PicRect.Left = 0


            Dim bildkey As String

            ' The counter persists between calls, so successive pictures get keys K1, K2 and so
            ' on; for example, the third picture is stored as "K3".
            BinaryDataColKeyNr += 1
            bildkey = "K" & BinaryDataColKeyNr.ToString
            BinaryDataCol.Add(dsList("bildinhalt".ToUpper), bildkey)
            PicVar.VBild.BildName = bildkey
        Else
            PicVar.Used = -1
            List_ControlLoad = -1
            Exit Function
        End If
        List_ControlLoad = -1
        Exit Function
' The message names the field number so the faulty layout row can be found.
L0:
        MsgBox("Fehler bei List_ControlLoad bei Feld " & FldNr.ToString & vbCrLf & Err.Description, MsgBoxStyle.Critical)
        Exit Function


    End Function


End Class
