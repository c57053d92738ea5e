''' <summary>
''' Drives the late-bound COM object "bp_Stlb.Stlb" and turns the text, dimension and price it
''' returns into cKoBKBNetDetail positions. CallSTLB is the entry point: it preloads the object from
''' an existing position's cTextQuelleSTL entry or from a target LB name, then calls
''' CallSTLBSTLKSTLBY repeatedly while that returns 2. Each call either inserts a new position
''' beside or inside an anchor node, or overwrites and saves the position being edited. The object
''' is kept in the shared field clsSTLB, created when first needed and released at the end of
''' CallSTLB.
''' </summary>
Module modSTLB2KPL
    ''' <summary>
    ''' Untyped, so all member calls on it are late-bound; both methods share it, and CallSTLB sets
    ''' it back to Nothing after releasing it so each run starts with a new instance.
    ''' </summary>
    Public clsSTLB
    ''' <summary>
    ''' Runs one get_stlb round and, when Ok is set and Langtext is non-empty, writes the result
    ''' into the plan; returns clsSTLB.Ok as an Integer, or 0 if the object cannot be created, and
    ''' CallSTLB loops while this is 2.
    ''' </summary>
    Private Function CallSTLBSTLKSTLBY(parHWND As Integer,
                                       parSTLBPosToBearb As cKoBKBNetDetail,
                                       parBKBNetDetailPositionedOn As cKoBKBNetDetail,
                                       ByRef parReturnBKBNetDetailPos As cKoBKBNetDetail) As Integer
        Dim interim As Integer

        interim = 0
        If clsSTLB Is Nothing Then
            Try
                clsSTLB = CreateObject("bp_Stlb.Stlb", "")
            Catch ex As Exception
                If FunktionenNET.bIstEntwicklungNET Then MsgBox("modSTLB2KPL -> CallSTLBSTLKSTLBY: Fehler beim erstellen des Objektes 'bp_Stlb.Stlb'", MsgBoxStyle.SystemModal, "CallSTLBSTLKSTLBY")
            End Try
            If clsSTLB Is Nothing Then Return interim
        End If

        clsSTLB.get_stlb(parHWND)
        If clsSTLB.Ok And Len(clsSTLB.Langtext) > 0 Then
            Dim strDB As String = ""
            Dim strParent As String = ""
            Dim strTextSTLB As String = ""
            Dim strDimensionSTLB As String = ""
            Dim strKurztextSTLB As String = ""
            Dim bytesLangtextSTLB() As Byte = Nothing
            Dim dblEpSTLB As Double = 0.0
            Dim strTextQuelle As String = "S"

            Dim bSTLBIsNewPositionToPos As Boolean = True
            If Not parSTLBPosToBearb Is Nothing Then bSTLBIsNewPositionToPos = False

            ' Langtext is stored as bytes in the system default encoding; CallSTLB decodes with
            ' the same encoding when preloading, so the text round-trips.
            bytesLangtextSTLB = Text.Encoding.Default.GetBytes(clsSTLB.Langtext)
            strDB = UCase(FunktionenNET.OhnePfad(clsSTLB.DB, True))
            strKurztextSTLB = Trim(ModBpIniNET.Left(clsSTLB.Kurztext, 255)) ' aufpassen,  auf 255 begrenzen

            ' The DB file name must contain an underscore, because the prefix before the first "_"
            ' becomes strKuerzel, for example "112" from "112_STL…".
            Dim intPos As Integer = strDB.IndexOf("_"c)

            Dim strKuerzel As String = strDB.Substring(0, intPos)

            strTextQuelle = strKuerzel

            ' Zeilenumbruch aufheben, wenn es um TeilE geht (nur bei Leistungsbereich 10x - 19x)
            Dim lngKuerzel As Integer = 0
            ' Only numeric prefixes get line-break handling; for 100 to 199 the position of the
            ' first CRLF is kept so that one break can be restored after the others are flattened.
            If Integer.TryParse(strKuerzel, lngKuerzel) Then
                ' Zahl konnte umgewandelt werden
                Dim lngPosUmbruch As Integer = 0

                If lngKuerzel >= 100 And lngKuerzel < 200 Then
                    lngPosUmbruch = InStr(strKurztextSTLB, vbCrLf)
                End If
                If InStr(strKurztextSTLB, ")'") <= 0 Then
                    FunktionenNET.Ersetz(strKurztextSTLB, vbCrLf, " ", CompareMethod.Text)
                    If lngPosUmbruch > 0 Then
                        ' Each CRLF was replaced by a single space, so skipping one character at
                        ' the old position drops that space; for example "Wand\r\nBeton\r\nC25"
                        ' with prefix 112 gives position 5, is flattened to "Wand Beton C25", and
                        ' is rebuilt as "Wand" + CRLF + "Beton C25".
                        strKurztextSTLB = ModBpIniNET.Left(strKurztextSTLB, lngPosUmbruch - 1) + vbCrLf + Mid(strKurztextSTLB, lngPosUmbruch + 1)
                        FunktionenNET.Ersetz(strKurztextSTLB, "  ", " ", CompareMethod.Text)
                    End If
                End If
            End If

            strDimensionSTLB = Trim(clsSTLB.Dimension)
            ' "----" means no dimension, mirroring CallSTLB, which sends "----" when the dimension
            ' is empty; an empty result then becomes "psch" below.
            If strDimensionSTLB = "----" Then strDimensionSTLB = ""
            ' T1 to T5 joined form the STLB number; CallSTLB splits it back into pieces of 3, 2,
            ' 2, 2 and 2 characters.
            strTextSTLB = Trim(clsSTLB.T1 & clsSTLB.T2 & clsSTLB.T3 & clsSTLB.T4 & clsSTLB.T5)

            strParent = clsSTLB.Stlbjahr

            If clsSTLB.Preis <> 0 Then dblEpSTLB = clsSTLB.Preis

            If strDimensionSTLB = "" Then
                strDimensionSTLB = "psch"
            End If

            strTextQuelle = "S"
            ' With no position to edit, a new one is inserted relative to
            ' parBKBNetDetailPositionedOn; otherwise the given position is updated in place.
            If bSTLBIsNewPositionToPos Then
                Dim objInserted As cKoBKBNetDetail = Nothing

                Dim oParentKoBKBNet As cKoBKBNet = parBKBNetDetailPositionedOn.KoBKBNetParent
                Dim objTextquellen As New Collection
                Dim objTq As New cTextQuelleSTL(strTextSTLB, strDB, strKuerzel, strParent, strTextQuelle)

                objTextquellen.Add(objTq)

                Dim lngParentElementID As Integer = 0
                Dim lngLefElementID As Long = 0
                Dim lngRightElementID As Long = 0

                ' On a root, position or heading node, the new position becomes its next sibling:
                ' same parent, the node as left neighbour, and its following sibling (or 0) as
                ' right neighbour.
                If parBKBNetDetailPositionedOn.DetailIsROOTELEMENT OrElse
                    parBKBNetDetailPositionedOn.DetailIsPOSITION OrElse
                    parBKBNetDetailPositionedOn.DetailIsUEBERSCHRIFT Then

                    lngParentElementID = oParentKoBKBNet.GetParent(parBKBNetDetailPositionedOn).ID
                    Dim objesDetail As cKoBKBNetDetail = parBKBNetDetailPositionedOn
                    If Not objesDetail Is Nothing Then lngLefElementID = objesDetail.ID
                    Dim objRightDetail As cKoBKBNetDetail = oParentKoBKBNet.GetNachbarNext(parBKBNetDetailPositionedOn)
                    If Not objRightDetail Is Nothing Then lngRightElementID = objRightDetail.ID
                Else
                    ' Any other node becomes the parent, and the new position goes before its
                    ' first child, with the left ID left at 0.
                    Dim objPersentDetail As cKoBKBNetDetail = parBKBNetDetailPositionedOn
                    lngParentElementID = objPersentDetail.ID
                    Dim objLefDetail As cKoBKBNetDetail = oParentKoBKBNet.GetFirstChild(objPersentDetail)
                    If Not objLefDetail Is Nothing Then lngRightElementID = objLefDetail.ID
                End If

                Dim dblMENGE As Double = 1
                ' The unit price is rounded to 2 decimals on a Decimal, away from zero, so 12.345
                ' becomes 12.35; the quantity is always 1.
                objInserted = oParentKoBKBNet.insPosition(lngParentElementID, lngLefElementID, lngRightElementID, "", strKurztextSTLB, bytesLangtextSTLB,
                                                          strKuerzel, "STLB", "", "", "", "", "", "", Math.Round(CDec(dblEpSTLB), 2, MidpointRounding.AwayFromZero), strDimensionSTLB, 0.0,
                                                          "", objTextquellen, dblMENGE, 0.0)
                parReturnBKBNetDetailPos = objInserted
            Else
                parSTLBPosToBearb.Dimension = strDimensionSTLB
                parSTLBPosToBearb.Bezeichnung = strKurztextSTLB
                parSTLBPosToBearb.Langtext = bytesLangtextSTLB
                ' A price already set on the position is kept; only a zero price is filled from
                ' the result.
                If parSTLBPosToBearb.EP = 0 Then parSTLBPosToBearb.EP = Math.Round(CDec(dblEpSTLB), 2, MidpointRounding.AwayFromZero)

                ' The history is rebuilt with the new cTextQuelleSTL first, followed by every
                ' existing entry whose type name differs, so the old STLB entries are dropped and
                ' the other sources keep their order.
                Dim objCollOfTq As Collection = parSTLBPosToBearb.GetCollectionOfTextQuellen
                Dim objTq As New cTextQuelleSTL(strTextSTLB, strDB, strKuerzel, strParent, strTextQuelle)
                Dim objTextquellen As New Collection

                objTextquellen.Add(objTq)
                For Each objText In objCollOfTq
                    If Not objText.GetType.Name = GetType(cTextQuelleSTL).Name Then objTextquellen.Add(objText)
                Next
                parSTLBPosToBearb.TextQuelleHistory = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(objTextquellen)
                parSTLBPosToBearb.TextQuelle = "STLB"
                ' The edited position is saved right away; new positions are created by
                ' insPosition.
                parSTLBPosToBearb.Speichern()
                parReturnBKBNetDetailPos = parSTLBPosToBearb
            End If
        End If
        interim = clsSTLB.Ok
        Return interim
    End Function

    ''' <summary>
    ''' Opens the object for a new position or for editing parSTLBPosToBearb, fills
    ''' parCollOfNewPositions with each position returned, and releases the object at the end.
    ''' </summary>
    Public Sub CallSTLB(parHWND As Integer,
                        parSTLBPosToBearb As cKoBKBNetDetail,
                        parBKBNetDetailPositionedOn As cKoBKBNetDetail,
                        parLBToPosTo As String,
                        parCollOfNewPositions As Collection)

        ' Starts at 2 so the loop below runs at least once.
        Dim lngI As Integer = 2
        Dim strTextQuelleSTLB As String = ""
        Dim strStlbNr As String = ""

        Dim strDimensionSTLB As String = ""
        Dim strKurztextSTLB As String = ""
        Dim bytesLangtextSTLB As Byte() = Nothing

        If Not parSTLBPosToBearb Is Nothing Then
            strDimensionSTLB = parSTLBPosToBearb.Dimension
            strKurztextSTLB = parSTLBPosToBearb.Bezeichnung
            bytesLangtextSTLB = parSTLBPosToBearb.Langtext

            If Not parSTLBPosToBearb.TextQuelleHistory Is Nothing Then
                Dim objCollOfTq As Collection = parSTLBPosToBearb.GetCollectionOfTextQuellen()

                ' Only the first cTextQuelleSTL entry is used, and its TextQuelle and StlbNr
                ' values preload the object.
                For Each objTqi In objCollOfTq
                    If objTqi.GetType.Name = GetType(cTextQuelleSTL).Name Then
                        Dim objStlbTq As cTextQuelleSTL = CType(objTqi, cTextQuelleSTL)
                        strTextQuelleSTLB = objStlbTq.TextQuelle
                        Dim strMonatJahrSTLB As String = objStlbTq.StlbMonatJahr
                        strStlbNr = objStlbTq.StlbNr

                        Exit For
                    End If
                Next
            End If
        End If

        ' If creation fails here, the loop below still runs once; CallSTLBSTLKSTLBY tries again
        ' and returns 0, which ends the loop.
        If clsSTLB Is Nothing Then
            Try
                clsSTLB = CreateObject("bp_Stlb.Stlb", "")
            Catch ex As Exception
                If FunktionenNET.bIstEntwicklungNET Then MsgBox("modSTLB2KPL -> CallSTLB: Fehler beim erstellen des Objektes 'bp_Stlb.Stlb'", MsgBoxStyle.SystemModal, "CallSTLB")
            End Try
        End If

        If Not String.IsNullOrWhiteSpace(strTextQuelleSTLB) Then
            If Not strTextQuelleSTLB.Trim = "" Then
                If clsSTLB Is Nothing = False Then
                    ' The database path is the "LB" directory plus the stored source name plus
                    ' ".BP3LB".
                    clsSTLB.DB = ModBpIniNET.WinPfad("LB", False) & strTextQuelleSTLB & ".BP3LB"
                    clsSTLB.Dimension = strDimensionSTLB
                    If clsSTLB.Dimension = "" Then clsSTLB.Dimension = "----"
                    clsSTLB.Kurztext = strKurztextSTLB
                    If Not bytesLangtextSTLB Is Nothing Then
                        Dim strLangtext64STLB As String = Text.Encoding.Default.GetString(bytesLangtextSTLB)
                        clsSTLB.Langtext = strLangtext64STLB
                    End If
                    If strStlbNr.Trim <> "" Then
                        clsSTLB.T1 = Mid(strStlbNr, 1, 3)
                        clsSTLB.T2 = Mid(strStlbNr, 4, 2)
                        clsSTLB.T3 = Mid(strStlbNr, 6, 2)
                        clsSTLB.T4 = Mid(strStlbNr, 8, 2)
                        clsSTLB.T5 = Mid(strStlbNr, 10, 2)
                    End If
                End If
            End If
        Else
            ' Without a stored source, the target name is completed case-insensitively, so "112"
            ' becomes "112_STL.BP3LB" while "112_stl.BP3LB" is kept as given.
            If parLBToPosTo <> "" AndAlso Not clsSTLB Is Nothing Then
                If InStr(UCase(parLBToPosTo), "_STL") = 0 Then parLBToPosTo += "_STL.BP3LB"
                clsSTLB.DB = ModBpIniNET.WinPfad("LB", False) & parLBToPosTo
            End If
        End If

        Dim objParentDetail As cKoBKBNetDetail
        objParentDetail = parBKBNetDetailPositionedOn

        ' The collection is an output only; anything the caller put in it is removed first.
        parCollOfNewPositions.Clear()

        ' Each inserted position becomes the anchor for the next call, so positions from
        ' consecutive rounds are placed one after another.
        While lngI = 2
            Dim objInserted As cKoBKBNetDetail = Nothing
            lngI = CallSTLBSTLKSTLBY(parHWND, parSTLBPosToBearb, objParentDetail, objInserted)
            If Not objInserted Is Nothing Then
                parCollOfNewPositions.Add(objInserted)
                objParentDetail = objInserted
            End If
        End While

        ' The COM reference is released explicitly instead of waiting for garbage collection.
        If Not clsSTLB Is Nothing Then
            If Runtime.InteropServices.Marshal.IsComObject(clsSTLB) Then Runtime.InteropServices.Marshal.ReleaseComObject(clsSTLB)
            clsSTLB = Nothing
        End If
    End Sub
End Module
