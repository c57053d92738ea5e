' Builds a GAEB quantity-determination document in memory through the toolbox object gGAEB and
' writes it to a file. Callers must run InitToolbox, then CreateGaebInfo and
' CreateQtyDetermination, and only then WriteHeader, because WriteHeader hangs the BoQ under the
' QtyDeterm element that CreateQtyDetermination creates. WriteHeader returns the top BoQ body. The
' Create methods below then add categories, item lists, items and take-off rows beneath bodies
' that the caller passes back in. Each builder creates a child, takes its id, seeks the accessor
' to that id and then sets attributes, and elements with an att_ID draw it from the shared counter
' iID.
Imports GXMLTBV32
Friend Class GAEBCreator
    Private gGAEB As New GXML_GAEB
    ''' <summary>
    ''' Running counter for att_ID values, shared by the BoQ, categories and items so each gets a
    ''' distinct "idN": the first BoQ gets "id0", the next stamped element "id1", and so on. The
    ''' methods' local iID variables shadow this field, which is why they write Me.iID explicitly.
    ''' </summary>
    Private iID As Integer = 0

#Region "Angebotsinformation"
    ''' <summary>
    ''' Reads the header record. Columns 160 to 172 declare the breakdown, and columns 319 to 321
    ''' switch on the split catalogs. The line must be at least 322 characters long, or Substring
    ''' throws.
    ''' </summary>
    Public Function WriteHeader(sLine As String) As GXML_BoQBodyQD
        ' ==============Angebotsinformation

        Dim sHierOut As String
        Dim lHier As String = Nothing
        Dim cDelimon As Char = Nothing

        '========BoqQD Element erzeugen=====
        CreateBoQ(gGAEB.QtyDeterm)


        '========Ebenendeklaration: LVL1 Länge 01, LVL2 Länge 02 ...
        '========Elementdeklaration: Item hierlevel="pos"
        '========Indexdeklaration: Hierlevel = "Index"
        sHierOut = sLine.Substring(160, 13).Trim
        ' Walks the code as runs of equal characters, and each run becomes one breakdown entry
        ' whose length is the run length. For example, "1122PPPPI" gives BoQLevel 2, BoQLevel 2,
        ' Item 4 and Index 1.
        cDelimon = sHierOut.ElementAt(0)
        lHier = sHierOut.ElementAt(0)

        For iHier As Integer = 1 To sHierOut.Length
            ' A run ends at a change of character or when iHier reaches Length. This way the final
            ' run is flushed in the same branch without reading past the string.
            If iHier = sHierOut.Length OrElse sHierOut.ElementAt(iHier) <> cDelimon Then
                Select Case lHier(0)
                    Case "1"c, "2"c, "3"c, "4"c, "5"c
                        CreateBoQBkdn(gGAEB.QtyDeterm.BoQ, "BoQLevel", lHier.Length)
                    Case "P"c
                        CreateBoQBkdn(gGAEB.QtyDeterm.BoQ, "Item", lHier.Length)
                    Case "I"c
                        CreateBoQBkdn(gGAEB.QtyDeterm.BoQ, "Index", lHier.Length)
                End Select
                ' The next run is started only when a character remains, so no index past the end
                ' is read.
                If iHier <> sHierOut.Length Then
                    cDelimon = sHierOut.ElementAt(iHier)
                    lHier = sHierOut.ElementAt(iHier)
                End If
            Else
                cDelimon = sHierOut.ElementAt(iHier)
                lHier += sHierOut.ElementAt(iHier)
            End If
        Next

        '========Ordnungsbegriff erzeugen=====
        Dim sSplit As String = sLine.Substring(319, 3)
        ' Each of the three flag characters enables its catalog only when it is "1".
        ' CreateCtlgAssign later refers to these catalogs by the IDs SPLIT1 to SPLIT3.
        If sSplit(0) = "1" Then
            CreateCtlg(gGAEB.QtyDeterm.BoQ, "SPLIT1", "locality", "örtliche Zuordnung")
        End If
        If sSplit(1) = "1" Then
            CreateCtlg(gGAEB.QtyDeterm.BoQ, "SPLIT2", "miscellaneous", "kostenmäßige Zuordnung")
        End If
        If sSplit(2) = "1" Then
            CreateCtlg(gGAEB.QtyDeterm.BoQ, "SPLIT3", "miscellaneous", "freie Zuordnung")
        End If

        '========Als rückgabewert den Boqbody liefern=====
        Return CreateBoQBody(gGAEB.QtyDeterm.BoQ)
    End Function

    'Dateischreiben
    Public Sub gWrite(sFilename As String)
        gGAEB.gWrite(sFilename)
    End Sub
#End Region
#Region "Angebotsinformation Funktionen"

    ''' <summary>
    ''' Appends one breakdown entry to the BoQ info with the given type and digit length, and marks
    ''' it numeric with Num "Yes".
    ''' </summary>
    Public Sub CreateBoQBkdn(gBoQQD As GXML_BoQQD, sType As String, iLength As Integer)
        Dim iID As Integer = 0
        iID = gBoQQD.create_BoQBkdn()
        With gBoQQD.BoQBkdn
            .gSeekByObjID(iID)
            .Type = sType
            .Length = iLength
            .Num = "Yes"
        End With

    End Sub

    Public Sub CreateCtlg(gBoQ As GXML_BoQQD, sCtlgID As String, sCtlgType As String, sCtlgName As String)
        Dim iID As Integer = 0
        iID = gBoQ.create_Ctlg()
        With gBoQ.Ctlg
            .gSeekByObjID(iID)
            .CtlgID = sCtlgID
            .CtlgType = sCtlgType
            .CtlgName = sCtlgName
        End With

    End Sub

#End Region
#Region "Mengenermittlung"

    ''' <summary>
    ''' Creates the BoQ under the given quantity determination, stamps it with the next counter id
    ''' and then advances the counter.
    ''' </summary>
    Public Sub CreateBoQ(gQtyDetermination As GXML_QtyDetermination)
        Dim iID As Integer = 0
        Dim gBoQQD As New GXML_BoQQD

        iID = gQtyDetermination.create_BoQ()
        With gQtyDetermination.BoQ
            .gSeekByObjID(iID)
            .att_ID = "id" + Me.iID.ToString
        End With
        Me.iID += 1
    End Sub

    ''' <summary>
    ''' Returns the BoQ's own body accessor, positioned on the newly created body, so later calls
    ''' add their children to that body.
    ''' </summary>
    Public Function CreateBoQBody(gBoQ As GXML_BoQQD) As GXML_BoQBodyQD
        Dim iID As Integer = 0
        Dim gBoQBodyQD As New GXML_BoQBodyQD

        '========Eingangskategorie erzeugen=====
        iID = gBoQ.create_BoQBody()
        gBoQBodyQD = gBoQ.BoQBody
        gBoQBodyQD.gSeekByObjID(iID)
        Return gBoQBodyQD
    End Function

    ''' <summary>
    ''' Works like the BoQ overload but for a category, so each category gets its own body for
    ''' nested categories or an item list.
    ''' </summary>
    Public Function CreateBoQBody(gCtgy As GXML_BoQCtgyQD) As GXML_BoQBodyQD
        Dim iID As Integer = 0
        Dim gBoQBodyQD As New GXML_BoQBodyQD

        '========Eingangskategorie erzeugen=====
        iID = gCtgy.create_BoQBody()
        gBoQBodyQD = gCtgy.BoQBody
        gBoQBodyQD.gSeekByObjID(iID)
        Return gBoQBodyQD
    End Function

    ''' <summary>
    ''' Creates a category with the given part number and stamps it with the next counter id. It
    ''' returns the category's new body rather than the category, so callers can nest further. On
    ''' any exception it shows the exception text in a message box and returns Nothing, and the
    ''' counter is not advanced if the failure comes before that step.
    ''' </summary>
    Public Function CreateBoQCtgy(gBoQBody As GXML_BoQBodyQD, sRNoPart As String) As GXML_BoQBodyQD
        Dim iID As Integer = 0

        Try
            '========BoQCtgy erzeugen=====
            iID = gBoQBody.create_BoQCtgy()
            Dim gCtgy As GXML_BoQCtgyQD = gBoQBody.BoQCtgy
            gCtgy.gSeekByObjID(iID)
            gCtgy.att_ID = "id" & Me.iID
            gCtgy.att_RNoPart = sRNoPart
            Me.iID += 1
            Return CreateBoQBody(gCtgy)
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds an item list to the body and returns it positioned on the new list. Errors are handled
    ''' as in the other Create functions here: a message box shows the exception and Nothing is
    ''' returned.
    ''' </summary>
    Public Function CreateItemlist(gBoQBody As GXML_BoQBodyQD) As GXML_ItemlistQD

        Dim iID As Integer = 0

        Try
            iID = gBoQBody.create_Itemlist()
            Dim gItemlist As GXML_ItemlistQD = gBoQBody.Itemlist
            gItemlist.gSeekByObjID(iID)
            Return gItemlist
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds an item with the next counter id. The index attribute is written only when sRNoIndex
    ''' holds non-blank text, so items without an index carry no RNoIndex.
    ''' </summary>
    Public Function CreateItem(lItemlist As GXML_ItemlistQD, sRNoPart As String, sRNoIndex As String) As GXML_ItemQD

        Dim iID As Integer = 0

        Try
            iID = lItemlist.create_Item()
            Dim gItem As GXML_ItemQD = lItemlist.Item
            gItem.gSeekByObjID(iID)
            gItem.att_ID = "id" & Me.iID
            gItem.att_RNoPart = sRNoPart
            If Not String.IsNullOrWhiteSpace(sRNoIndex) Then
                gItem.att_RNoIndex = sRNoIndex
            End If
            Me.iID += 1
            Return gItem
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the item's quantity determination, under which CreateQtyDetermItem later adds one
    ''' entry per take-off line.
    ''' </summary>
    Public Function CreateQtyDeterm(lItem As GXML_ItemQD) As GXML_QtyDeterm
        Dim iID As Integer = 0

        ' Anlegen der Mengenermittlung
        Try
            iID = lItem.create_QtyDeterm()
            Dim gQtyDeterm As GXML_QtyDeterm = lItem.QtyDeterm
            gQtyDeterm.gSeekByObjID(iID)
            Return gQtyDeterm
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    Public Function CreateQtyDetermItem(lQtyDeterm As GXML_QtyDeterm) As GXML_QDetermItem
        Dim iID As Integer = 0
        Try
            iID = lQtyDeterm.create_QDetermItem()
            Dim gQDetermItem As GXML_QDetermItem = lQtyDeterm.QDetermItem
            gQDetermItem.gSeekByObjID(iID)
            Return gQDetermItem
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Stores the raw take-off text from the input line as the entry's att_Row attribute.
    ''' </summary>
    Public Function CreateQTakeOff(lQtyDetermitem As GXML_QDetermItem, Row As String) As GXML_QTakeoff
        Dim iID As Integer = 0
        Try
            iID = lQtyDetermitem.create_QTakeoff()
            Dim gQTakeoff As GXML_QTakeoff = lQtyDetermitem.QTakeoff
            gQTakeoff.gSeekByObjID(iID)
            gQTakeoff.att_Row = Row
            Return gQTakeoff
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds a custom object of kind BVBS/Explanation under the entry and sets its text. Failures
    ''' only produce a message box, since there is no return value.
    ''' </summary>
    Public Sub CreateBVBSExplanation(lQtyDetermitem As GXML_QDetermItem, BvbsExplanation As String)
        Dim iID As Integer = 0
        Try
            iID = lQtyDetermitem.create_Object("BVBS", "Explanation")
            With lQtyDetermitem.[object]

                .gSeekByObjID(iID)
                .gSetValue(BvbsExplanation)

            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Links the entry to one of the split catalogs declared in WriteHeader, using the catalog ID
    ''' and the code from the input line.
    ''' </summary>
    Public Function CreateCtlgAssign(lQtyDetermitem As GXML_QDetermItem, CtlgID As String, CtlgCode As String) As GXML_CtlgAssign
        Dim iID As Integer = 0
        Try
            iID = lQtyDetermitem.create_CtlgAssign()
            Dim gCtlgAssign As GXML_CtlgAssign = lQtyDetermitem.CtlgAssign

            gCtlgAssign.gSeekByObjID(iID)

            gCtlgAssign.CtlgID = CtlgID
            gCtlgAssign.CtlgCode = CtlgCode

            Return gCtlgAssign
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try

    End Function

#End Region
#Region "Versions und Projektinformation"

    ''' <summary>
    ''' Date and Time come from the local clock at call time, formatted yyyy-MM-dd and HH:mm:ss.
    ''' Returns False if any step throws and True otherwise.
    ''' </summary>
    Public Function CreateGaebInfo() As Boolean
        Try
            Dim iID As Integer = 0

            iID = gGAEB.create_GAEBInfo()
            With gGAEB.GAEBInfo

                .gSeekByObjID(iID)
                .Version = "3.2"
                .VersDate = "2013-10"
                .Date = DateTime.Now.ToString("yyyy-MM-dd")
                .Time = DateTime.Now.ToString("HH:mm:ss")
                .ProgName = "Qualevia AVA"

            End With
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

#End Region

#Region "4.2.2 Zuweisung der Mengenermittlung nach DP"

    ''' <summary>
    ''' Creates the document's quantity determination element, which WriteHeader needs for its BoQ,
    ''' and attaches the method information to it.
    ''' </summary>
    Public Sub CreateQtyDetermination()
        Dim iID As Integer = 0

        iID = gGAEB.create_QtyDeterm()
        Dim gQtyDetermination As GXML_QtyDetermination = gGAEB.QtyDeterm
        gQtyDetermination.gSeekByObjID(iID)

        gQtyDetermination.DP = "31"
        CreateQtyDeterminationInfo(gQtyDetermination)
    End Sub

    Public Sub CreateQtyDeterminationInfo(gQtyDetermination As GXML_QtyDetermination)
        Dim iID As Integer = 0
        Dim gQtyDetermInfo As New GXML_QtyDetermInfo
        iID = gQtyDetermination.create_QtyDetermInfo()
        With gQtyDetermination.QtyDetermInfo
            .gSeekByObjID(iID)
            .MethodDescription = "REB23003-2009"
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Clears any content the toolbox holds and sets its serial number. False means one of these
    ''' steps threw, and the caller then converts nothing.
    ''' </summary>
    Public Function InitToolbox() As Boolean
        Try
            gGAEB.gFlush()
            gGAEB.gSetSerialNumber("XXXX-XXXX-XXXX-XXXX-XXXX")
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Used by the tree when it makes a new category node. It returns the category's body, or
    ''' Nothing after an error.
    ''' </summary>
    Public Function BuildCategory(lBoQBody As GXML_BoQBodyQD, HierNr As String) As GXML_BoQBodyQD

        Try
            Return CreateBoQCtgy(lBoQBody, HierNr)
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try

    End Function

End Class
