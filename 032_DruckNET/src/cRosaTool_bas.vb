' Starts a list print job in a C1 print document. StartDruck parses the semicolon-separated
' command string through GetPrintParameter and treats the first parameter as the path of the list
' file. It prepares the preview form's document as zero-margin portrait A4 in millimetres, creates
' a TX Text Control server instance and hands the file to List_DateiDruck. The fields hold state
' shared by the print run: header, footer and body field arrays, group collections,
' table-of-contents markers and partial-document bookkeeping. FixHeaderPosition moves header
' fields to a start position, TransferPageSettings updates the preview pane's page settings, and
' AbbruchHandler raises the cancel flag read through Abbruch.
Imports C1.C1Pdf
Imports C1.C1Report
Imports C1.C1Preview
Imports System.Drawing.Printing
Imports System.IO
Imports TXTextControl
Imports System.Drawing.Imaging
Imports C1.Win.C1Ribbon


Partial Public Class cRosaTool_bas
	Public PartialDocuments As New List(Of PartialDocumentInfo)
	Dim PartialDocument As PartialDocumentInfo
	Dim FirmenKopfWaterMark As New clsFirmenKopfWaterMark(Nothing)
	Dim m_ResDruckbeschr As List(Of Hashtable)
	Public sgAktUnten As Single
	Public Kopfzeile() As FeldType
	Public Fusszeile() As FeldType
	Public Felder() As FeldType
	Private sTempFiles(0) As String
	Public bErstesMal As Boolean
	Public sPrevPrintParm2 As String
	Public sPrevPrintParm3 As String
	Private sPrevPage As String
	Private ldiffPageHeight As Integer
	Private nAnzCollectHead As Integer
	Private nAnzCollectFoot As Integer
	Public sRoedelText As String
	Private lListenIds() As Integer
	Private lListenTypenIds() As Integer
	Private sListenNamen() As String
	Private b_quer As Boolean
	Public bKillAfterPrint As Boolean
	Private bPrintIsEasy As Boolean
	Public lIsAdr As Integer ' Anzeige Zahl an anz. Zeilen
	Public lProjId As Integer
	Public lAdrId As Integer
	Public Pagesatz() As String
	Private CollectGrup() As CollectMaxMin
	Private CollectGrupHead() As CollectMaxMin
	Private CollectGrupFoot() As CollectMaxMin
	Private CollectList(,) As Integer ' Wert und Feldnummer
	Private CollectListHead(,) As Integer ' Wert und Feldnummer
	Private CollectListFoot(,) As Integer ' Wert und Feldnummer
	Private nAnzCollect As Integer
	Public lZaehler As Integer
	Public sUeberschrift As String
	Public bNeueSeitenNummer As Short
	Public bAlteListeDrucken As Boolean
	Public sLetzteSeite As String
	Public nStartPageNum As Integer
	Public sDruckDatum As String
	Public sWaehrungEinheit As String
	Public sListenTyp As String
	Public lListenTypId As Long
	Private sListenName As String
	Private lListenNameId As Long
	Private nAnzFeld As Integer
	Private nAnzKopf As Integer
	Private nAnzFuss As Integer
	Private TopList() As Integer
	Private ToplistHead() As Integer
	Private TopListFoot() As Integer
	Private bDeckblattPrint As Boolean
	Private bZusPrint As Boolean
	Private sDeckblatt As String
	Private bMitInhalt As Boolean
	Public pSQL As String
	Public MaxGruppe As Short
	Public MinGruppe As Short
	Private nHead As Short
	Private nSheet As Integer
	Private nFoot As Short
	Private nErste As Boolean
	Public nBisZuGruppedrucken As Short
	Private sBitMapFile() As String
	Private sTempFilesKopfFuss() As String
	Private sgPrintHeightMm As Single
	Private lStartWert As Integer
	Private sPDFName As String
	Public bPDFOnly As Short
	Private bFixPage As Boolean = False
	Private dFixPage As Double = 0
	Private ProgressPercentageIncrease As Double


	Private iLvListePosition As Integer = -1 'dient der Bestimmung einer Postion in der Listview mit den vorhandenen Kopf bzw. Fuss-Reportdokumenten

	Private bVorschauOhneDlg As Boolean 'Dient der unterdrückung der Dialogbox bei öffnen der vorschau (Zusammenfassung)

	Private bAbbruch As Boolean = False
	''' <summary>
	''' Reports the cancel flag. AbbruchHandler sets it to True, and the code here never sets it
	''' back to False.
	''' </summary>
	Public ReadOnly Property Abbruch() As Boolean
		Get
			Return bAbbruch
		End Get
	End Property
	''' <summary>
	''' Fixes the document layout before anything is rendered: no margins, A4 portrait, millimetres
	''' as the default unit, no user reflow, and metafiles as EMF only.
	''' </summary>
	Private Sub InitDoc(ByRef CurrentDoc As C1PrintDocument)
		CurrentDoc.PageLayout.PageSettings.LeftMargin = 0
		CurrentDoc.PageLayout.PageSettings.RightMargin = 0
		CurrentDoc.PageLayout.PageSettings.TopMargin = 0
		CurrentDoc.PageLayout.PageSettings.BottomMargin = 0
		CurrentDoc.PageLayout.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
		CurrentDoc.DisableUserReflow = True
		CurrentDoc.DefaultUnit = UnitTypeEnum.Mm
		CurrentDoc.PageLayout.PageSettings.Landscape = False
		CurrentDoc.AllowNonReflowableDocs = True
		CurrentDoc.EmfType = System.Drawing.Imaging.EmfType.EmfOnly

	End Sub

	Private bNumInhalt As Boolean = False
	Private InhaltPosition As Integer = 0
	Public iInhaltSeite As Integer = 0
	Private lAktDatensatz As Long = 0
	Public cBitmapTempFileCol As New Collection
	Public cBitmapImageCol As New Collection
	Private dLastShapeHeaderTop As Double
	Private dHeaderDruckStartPos As Single
	Private bHasHeaderDruckStartPos As Boolean
	Private sFirstPageHeader As String = ""
	Private bForceNewWaterMark As Boolean = False
	Private PosBreiten() As String
	Private UseNewRendering As Boolean = True
	Public Property RtfSizeInfo As List(Of ClassRtfSizeInfo)
	Private ServerTextControlRtf As TXTextControl.ServerTextControl
	Private mdoc As New C1MultiDocument
	Private MaxRtfObjectsInDoc As Integer = 3000
	Private PageImagesChache As New List(Of Metafile)
	Public InhaltCache As New Collection
	Private BinaryDataCol As New Collection
	Private BinaryDataColKeyNr As Integer = 0
	Private IsPartialPrint As Boolean = False
	Private PartialFirstNewDoc As Boolean = False
	Private InhaltPartialCacheUpdated As Boolean = False
	Private currentPercentage As Double = 0
	Private iInhaltCount As Integer = 0
	Public ForceRestart As Boolean = False
	Private m_clsInhalt As cDRtblInhalt = Nothing
	Private sTempInhaltDatei As String
	Private sMerkPro As String
	Private sMerkProBez As String
	Private sMerkLV As String
	Private sMerkLVBez As String
	Public sTOCLName As String
	Private sH1 As String
	Private sH2 As String
	Private sH3 As String
	Private sH4 As String
	Private sLastMerkHier(5) As String
	Private sMerkHierNr(5) As String
	Private sMerkHierT(5) As String
	Private sMerkHierB(5) As String
	Public bInhaltNachVorne As Boolean
	Public bInhaltDruck As Boolean
	Public bAdrOpen As Boolean
	Public bProjOpen As Boolean
	Private m_ADR As List(Of Hashtable)
	Private m_Projekt As List(Of Hashtable)
	Private m_PDS As List(Of Hashtable)
	Private recPDS As Hashtable
	Public bShowOutline As Boolean = False
	Public bLangtextVerkleinern As Boolean
	Private RtfObjectsOnPage As Integer
	Private PartialNumber As Integer = 0
	Private PartialMerkId As Integer = 0
	Private HeaderZOrder As Integer = 0

	''' <summary>
	''' Returns False after a message if the file named by the first parameter does not exist, and
	''' returns False if List_DateiDruck fails. Otherwise it returns True.
	''' </summary>
	Public Function StartDruck(ByVal sCommPara As String) As Boolean
		'Druck.NET hier starten
		Dim sFile As String
		Dim sw As New Stopwatch
		sw.Start()
		StartDruck = True

		' GetPrintParameter rewrites sCommPara by reference to just its first parameter, so the
		' file check below uses only that part. For example, "LISTE.DAT;D;N" leaves sCommPara as
		' "LISTE.DAT".
		GetPrintParameter(sCommPara)
		m_C1DOC = frmPreview.C1Doc
		InitDoc(m_C1DOC)
		PartialNumber = 0

		C1PrintDocument.MeasurementDevice = MeasurementDeviceEnum.Screen
		' Read after InitDoc, so this is the height of portrait A4 in the document's millimetre
		' unit.
		sgPrintHeightMm = m_C1DOC.PageLayout.PageSettings.Height.Value

		ursprungswert = New Hashtable

		RtfSizeInfo = New List(Of ClassRtfSizeInfo)
		' The text control is created before the file check, so it exists even when the function
		' returns early.
		ServerTextControlRtf = New TXTextControl.ServerTextControl
		Call ServerTextControlRtf.Create()


		sFile = sCommPara
		If UexistNet(sFile, False, False) = False Then
			MsgBox(TrtCached("Datei nicht gefunden") & ": " & sFile, vbCritical, TrtCached("Listen Drucken"))
			StartDruck = False
			Exit Function
		End If

		If List_DateiDruck(sFile) = False Then
			StartDruck = False
		Else
			sw.Stop()
		End If

	End Function
	''' <summary>
	''' Splits the command string into the shared print parameters and then writes the first
	''' parameter back into the argument. With no separator, the second and third parameters take
	''' the defaults "V" and "N".
	''' </summary>
	Public Sub GetPrintParameter(ByRef sCommandParm As String)
        'Commandline-Parameter für die beiden String zerlegen
        '1. Die Print-Parameter und
        '2. Append-Mode ?
        Dim Retval As Boolean
        ' Counts the separators. For example, "liste.dat" gives 0 and becomes "LISTE.DAT".
        ' "liste.dat;d" gives 1, and only the first character after the separator is kept,
        ' uppercased, as "D".
        Select Case Zaehle(sCommandParm, ";")
            Case 0
                global_druck.sPrevPrintParm1 = UCase(sCommandParm) ''UCase ...

                sPrevPrintParm2 = "V" 'seitenweise durchblättern
                sPrevPrintParm3 = "N" 'Nicht weiter drucken (Abbrechen Button)

            Case 1
                global_druck.sPrevPrintParm1 = UCase(Left(sCommandParm, InStr(sCommandParm, ";") - 1))
                sPrevPrintParm2 = UCase(Mid(sCommandParm, InStr(sCommandParm, ";") + 1, 1)) 'im Vorschaumodus Drucker oder Export Drucken...
                sPrevPrintParm3 = "N" 'Nicht weiter drucken (Abbrechen Button)
            Case Is >= 2
                ' SplitString only decides whether the error path is taken. The Split result then
                ' overwrites the three fields without uppercasing them, and a fourth part, if
                ' present, becomes sPrevPage.
                Retval = SplitString(sCommandParm, ";", global_druck.sPrevPrintParm1, sPrevPrintParm2, sPrevPrintParm3, sPrevPage)
                Dim values As String() = sCommandParm.Split(";")
                global_druck.sPrevPrintParm1 = values(0)
                sPrevPrintParm2 = values(1)
                sPrevPrintParm3 = values(2)
                If values.Length > 3 Then
                    sPrevPage = values(3)
                End If
                If Retval = False Then GoTo Fehler
            Case Else
                GoTo Fehler
        End Select

Ende:
        ' Passes the first parameter back to the caller through the ByRef argument.
        sCommandParm = global_druck.sPrevPrintParm1
        Exit Sub

' The End statement after the message stops the whole application, so a rejected parameter string
' never returns to StartDruck.
Fehler:
        MsgBox(TrtCached("Fehler bei Parameter! ") & sCommandParm, vbOKOnly & vbInformation, TrtCached("Listen Drucken..."))
        End
    End Sub
    ''' <summary>
    ''' Splits at the first three separators. For example, "A;B;C;D" gives A, B, C and "D", and
    ''' "A;B;C" gives A, B, C and an empty fourth part. Returns False instead of raising an error.
    ''' </summary>
    Public Function SplitString(ByRef sOriginal As String, ByRef cTrenner As String, ByRef sBackOne As String, ByRef sBackTwo As String, ByRef sBackThree As String, ByRef sBackFour As String) As Boolean
        'Trennung der Parameter vom Aufrufstring

        Dim l1 As Integer
        Dim l2 As Integer
        Dim l3 As Integer
        Dim sLocal As String

        ' Any runtime error, such as a negative length passed to Left or Mid when separators are
        ' missing, jumps to Fehler and yields False.
        On Error GoTo Fehler

        sLocal = sOriginal
        l1 = InStr(sLocal, cTrenner)
        l2 = InStr(l1 + 1, sLocal, cTrenner)
        l3 = InStr(l2 + 1, sLocal, cTrenner)

        sBackOne = Left(sLocal, l1 - 1)
        sBackTwo = Mid(sLocal, l1 + 1, l2 - l1 - 1)
        ' With a third separator, the rest of the string after it becomes the fourth part. Without
        ' one, everything after the second separator is the third part.
        If l3 > 0 Then
            sBackThree = Mid(sLocal, l2 + 1, l3 - l2 - 1)
            sBackFour = Right(sLocal, Len(sLocal) - l3)
        Else
            sBackThree = Right(sLocal, Len(sLocal) - l2)
            sBackFour = ""
        End If

        SplitString = True
        Exit Function

Fehler:
        SplitString = False
        Exit Function
        Resume

    End Function


	Private Sub AbbruchHandler()
		bAbbruch = True
	End Sub

	''' <summary>
	''' Moves all header fields so the topmost used one starts at dHeaderDruckStartPos, and shrinks
	''' the header height by the same amount. For example, a smallest used Top of 25 with a start of
	''' 10 gives dMove 15, so a field at 40 moves to 25 and a height of 60 becomes 45.
	''' </summary>
	Public Sub FixHeaderPosition()
		Dim i As Integer
		Dim nStartPos As Integer = 10000
		Dim dMove As Single

		' Scans from index 1, so element 0 is ignored, and only fields marked Used count toward
		' the minimum.
		For i = 1 To UBound(Kopfzeile)
			If Kopfzeile(i).Top < nStartPos AndAlso Kopfzeile(i).Used = True Then
				nStartPos = Kopfzeile(i).Top
			End If
		Next i
		' If no field is used, the minimum stays at 10000 and is treated as 0. The shift then
		' moves every field down by dHeaderDruckStartPos.
		If nStartPos = 10000 Then nStartPos = 0
		dMove = nStartPos - dHeaderDruckStartPos
		For i = 1 To UBound(Kopfzeile)
			' Shifts every field, used or not, so the relative positions within the header stay
			' the same.
			Kopfzeile(i).Top = Kopfzeile(i).Top - dMove

		Next i
		sgHeaderHeight = sgHeaderHeight - dMove
	End Sub

	''' <summary>
	''' Copies paper source, colour and resolution from the given settings into the preview pane.
	''' Orientation comes from Ls instead, which defaults to portrait.
	''' </summary>
	Public Sub TransferPageSettings(ByVal Ps As System.Drawing.Printing.PageSettings, Optional ByVal Ls As Boolean = False)
		' Works on a clone and assigns it back as a whole, so the preview pane receives the change
		' as a new PageSettings object.
		Dim newPs As System.Drawing.Printing.PageSettings = frmPreview.C1Preview.PreviewPane.PageSettings.Clone
		newPs.PaperSource = Ps.PaperSource
		newPs.Color = Ps.Color
		newPs.PrinterResolution = Ps.PrinterResolution
		newPs.Landscape = Ls
		frmPreview.C1Preview.PreviewPane.PageSettings = newPs
	End Sub

End Class
