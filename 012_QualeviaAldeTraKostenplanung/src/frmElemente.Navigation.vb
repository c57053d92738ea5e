' Provides toolbar navigation for the element detail grid of frmElemente. Four move buttons change
' the grid's current row, either one row at a time or by jumping between rows whose detail entry
' has a chosen ELENR type. The move handler reads the selected index of TSCBMoveTo, which
' fill_TSCBMoveTo fills as "---", Überschrift, Position and then the sub-levels allowed under the
' root element, so the combo's item order must stay aligned with the handler's index cases. Each
' row is resolved to its detail object through getKoBKBNetDetailByRowIdx, which uses the grid's
' RowData as a key into the current estimate's collection. fill_TSDDBCollapseGridDetail builds the
' collapse dropdown, whose item tags are tree levels counted from the root element's node.
Imports BPCOMLib
Imports bp_DElement = bp_dXML_components.DElement

Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form

#Region "Member"


#End Region


#Region "XXX Move TSBMoveXXXX_Click"
    ''' <summary>
    ''' Shared click handler for the four move buttons. Each button is identified by its Name,
    ''' compared case-insensitively, so if a button is renamed without updating the Case labels
    ''' below, its click falls into Case Else and does nothing.
    ''' </summary>
    Private Sub TSBMoveXXXX_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles TSBMoveFirst.Click, TSBMovePrev.Click, TSBMoveNext.Click, TSBMoveLast.Click

        ' The combo index picks the mode. Index 0 steps one row arithmetically, and 1 to 6 search
        ' for rows of a particular element type. An index of -1, meaning nothing is selected,
        ' matches no case, so ret keeps the starting row and nothing moves.
        Dim LastGefundenerIdx As Integer
        LastGefundenerIdx = TSCBMoveTo.SelectedIndex
        ' DirectCast throws InvalidCastException if the sender is not a ToolStripButton. The Name
        ' read from it is what tells the buttons apart.
        Dim btn As ToolStripButton = DirectCast(sender, ToolStripButton)

        With Me.C1FlexRootElementDetail

            Dim ret As Integer
            ' mind holds the row at the time of the click, and ret starts equal to it. Any branch
            ' that finds no target leaves ret unchanged, and the final check treats ret = mind as
            ' "stay here".
            Dim mind As Integer = .Row
            ret = mind
            Dim typ As String = ""
            ' Turns the button name into one keyword (FIRST, PREV, NEXT, LAST) so that every mode
            ' below can branch on the same four values.
            Select Case btn.Name.ToUpper
                Case "TSBMoveFirst".ToUpper
                    typ = "FIRST"
                Case "TSBMovePrev".ToUpper
                    typ = "PREV"
                Case "TSBMoveNext".ToUpper
                    typ = "NEXT"
                Case "TSBMoveLast".ToUpper
                    typ = "LAST"
                Case Else
                    Exit Sub
            End Select

            ' The mode cases match the combo positions: 1 Überschrift, 2 Position, and then, in
            ' the order fill_TSCBMoveTo appends them, 3 Feinelement, 4 Grobelement, 5
            ' Makroelement.
            Select Case LastGefundenerIdx
                Case 0
                    ' In plain mode the target is computed without checking bounds here. The range
                    ' test at the end of the method rejects results that fall outside the data
                    ' rows.
                    Select Case typ.ToUpper
                        Case "FIRST".ToUpper
                            ' FIRST goes to the first non-fixed row. For example, with one header
                            ' row (FixedRows = 1) the target is row 1.
                            ret = .FixedRows
                        Case "PREV".ToUpper


                            ' PREV at the top data row gives FixedRows - 1. For example, Row 1
                            ' with FixedRows 1 gives 0, which the final range check rejects, so
                            ' the cursor stays put.
                            ret = .Row - 1
                        Case "NEXT".ToUpper

                            ' NEXT on the last row gives Rows, which is one past the end. The
                            ' final range check discards it, so there is no wrap-around.
                            ret = .Row + 1
                        Case "LAST".ToUpper
                            ' LAST goes to the final grid row, Rows - 1. If the grid has no data
                            ' rows, this is below FixedRows and is ignored.
                            ret = .Rows - 1
                        Case Else
                            Exit Sub
                    End Select

                ' Each typed mode scans rows and stops at the first one whose detail has Kennung
                ' "ELENR" and the mode's ELENRTyp. Rows that have no detail entry
                ' (getKoBKBNetDetailByRowIdx returns Nothing) are skipped. The same four scan
                ' patterns repeat below for each type; only the type string changes.
                Case 1 'Überschrift
                    Select Case typ.ToUpper
                        Case "FIRST".ToUpper
                            ' FIRST scans forward from the first data row. If the current row is
                            ' already the first match, ret equals mind and the click has no
                            ' visible effect.
                            For i As Integer = .FixedRows To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "UEBERSCHRIFT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        ' PREV scans backward starting just above the current row. If the cursor
                        ' is already on FixedRows, the loop range is empty and ret stays at mind.
                        Case "PREV".ToUpper
                            For i As Integer = .Row - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "UEBERSCHRIFT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        ' NEXT scans forward from the row below the cursor to the end. If no later
                        ' row matches, ret is unchanged and the cursor does not move.
                        Case "NEXT".ToUpper
                            For i As Integer = .Row + 1 To .Rows - 1 Step 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "UEBERSCHRIFT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        ' LAST scans backward from the final row, so it finds the bottom-most
                        ' match without walking the whole grid.
                        Case "LAST".ToUpper
                            For i As Integer = .Rows - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "UEBERSCHRIFT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case Else
                            Exit Sub
                    End Select
                ' Same four scans as above, matching the ELENRTyp "POSITION".
                Case 2 'Position
                    Select Case typ.ToUpper
                        Case "FIRST".ToUpper
                            For i As Integer = .FixedRows To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "POSITION" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        ' Backward search from the row above the cursor. It stops at the nearest
                        ' earlier position row.
                        Case "PREV".ToUpper
                            For i As Integer = .Row - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "POSITION" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        ' Forward search from the row below the cursor. It stops at the nearest
                        ' later position row.
                        Case "NEXT".ToUpper
                            For i As Integer = .Row + 1 To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "POSITION" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case "LAST".ToUpper

                            For i As Integer = .Rows - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "POSITION" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case Else
                            Exit Sub
                    End Select

                ' Same scans, matching "FEINELEMENT". fill_TSCBMoveTo places this choice at index
                ' 3 for GROBELEMENT, MAKROELEMENT and GEBAEUDEELEMENT roots.
                Case 3 'Feinelement

                    Select Case typ.ToUpper
                        Case "FIRST".ToUpper

                            For i As Integer = .FixedRows To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "FEINELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case "PREV".ToUpper

                            For i As Integer = .Row - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "FEINELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case "NEXT".ToUpper

                            For i As Integer = .Row + 1 To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "FEINELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case "LAST".ToUpper

                            For i As Integer = .Rows - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "FEINELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case Else
                            Exit Sub
                    End Select

                ' Same scans, matching "GROBELEMENT". The combo holds this choice at index 4 only
                ' for MAKROELEMENT and GEBAEUDEELEMENT roots.
                Case 4 'Grobelement

                    Select Case typ.ToUpper
                        Case "FIRST".ToUpper

                            For i As Integer = .FixedRows To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "GROBELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case "PREV".ToUpper

                            For i As Integer = .Row - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "GROBELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next

                        Case "NEXT".ToUpper

                            For i As Integer = .Row + 1 To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "GROBELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case "LAST".ToUpper

                            For i As Integer = .Rows - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "GROBELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case Else
                            Exit Sub
                    End Select
                ' Same scans, matching "MAKROELEMENT". The combo holds this choice at index 5 only
                ' when the root is a GEBAEUDEELEMENT.
                Case 5 'Makroelement

                    Select Case typ.ToUpper
                        Case "FIRST".ToUpper

                            For i As Integer = .FixedRows To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "MAKROELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next

                        Case "PREV".ToUpper

                            For i As Integer = .Row - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "MAKROELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case "NEXT".ToUpper

                            For i As Integer = .Row + 1 To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "MAKROELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case "LAST".ToUpper

                            For i As Integer = .Rows - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "MAKROELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case Else
                            Exit Sub
                    End Select
                ' Same scans, matching "GEBAEUDEELEMENT".
                Case 6 'Gebäude-Element

                    Select Case typ.ToUpper
                        Case "FIRST".ToUpper

                            For i As Integer = .FixedRows To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "GEBAEUDEELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next

                        Case "PREV".ToUpper

                            For i As Integer = .Row - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "GEBAEUDEELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case "NEXT".ToUpper

                            For i As Integer = .Row + 1 To .Rows - 1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "GEBAEUDEELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case "LAST".ToUpper

                            For i As Integer = .Rows - 1 To .FixedRows Step -1
                                Dim elem As cKoBKBNetDetail = getKoBKBNetDetailByRowIdx(i)
                                If Not elem Is Nothing Then
                                    If elem.Kennung = "ELENR" And elem.ELENRTyp = "GEBAEUDEELEMENT" Then
                                        ret = i
                                        Exit For
                                    End If
                                End If
                            Next
                        Case Else
                            Exit Sub
                    End Select

            End Select

            ' The empty branch is the "no target found / already there" case. Otherwise the target
            ' must lie between FixedRows and Rows - 1, so out-of-range results from plain stepping
            ' are dropped. The target is first scrolled into view through Flex_MakeRowVisible, and
            ' then it becomes the current row.
            If ret = mind Then

            ElseIf ret <= .Rows - 1 And ret >= .FixedRows Then
                Flex_MakeRowVisible(Me.C1FlexRootElementDetail, ret)
                .Row = ret
            End If
        End With


    End Sub
#End Region


    ''' <summary>
    ''' Maps a grid row to its detail object. The row's RowData is turned into a string key and
    ''' looked up in the current estimate's KoBKBNetDetailCol. Returns Nothing when no estimate is
    ''' loaded or the key is not in the collection, and the move handler relies on this to skip
    ''' rows.
    ''' </summary>
    Private Function getKoBKBNetDetailByRowIdx(ByVal parRowIdx As Integer) As cKoBKBNetDetail
        Dim ret As cKoBKBNetDetail = Nothing

        With Me.C1FlexRootElementDetail
            ' IIf is an ordinary function, so both arms are evaluated and RowData is read twice. A
            ' row with no RowData becomes an empty key instead of a null reference, and ToString
            ' makes any stored value usable as a key.
            Dim RowKEY As String = IIf(.RowData(parRowIdx) Is Nothing, "", .RowData(parRowIdx)).ToString

            ' The estimate may be unset. In that case every row resolves to Nothing.
            If Not Me.schaetzungAktuell Is Nothing Then
                ' Checking Contains first means rows whose key is not in the collection never
                ' reach the keyed lookup.
                If Me.schaetzungAktuell.KoBKBNetDetailCol.Contains(RowKEY) Then
                    ret = Me.schaetzungAktuell.KoBKBNetDetailCol(RowKEY)
                End If
            End If

        End With

        ' Returns the result by assigning to the function name, which has the same effect as
        ' Return ret.
        getKoBKBNetDetailByRowIdx = ret

    End Function


    ''' <summary>
    ''' Refills the mode combo that the move handler reads. It changes nothing unless the root
    ''' element exists and has Kennung "ELENR", so a different root leaves the previous items in
    ''' place.
    ''' </summary>
    Private Sub fill_TSCBMoveTo()
        If Not Me.mvarElementRoot Is Nothing AndAlso Me.mvarElementRoot.Kennung = "ELENR" Then

            With Me.TSCBMoveTo

                ' Clearing first prevents entries from piling up on repeated calls. The three
                ' fixed entries always take indexes 0 (plain stepping), 1 (Überschrift) and 2
                ' (Position).
                .Items.Clear()
                .Items.Add("---")
                .Items.Add(Trt("Überschrift"))
                .Items.Add(Trt("Position"))

                ' Adds only the levels below the root's own type, always in the order Fein, Grob,
                ' Makro, so that they land on indexes 3, 4 and 5 as the move handler expects. For
                ' example, a MAKROELEMENT root gets five entries, and indexes 3 and 4 search for
                ' Fein and Grob rows.
                Select Case mvarElementRoot.ELENRTyp.Trim.ToUpper

                    Case "GEBAEUDEELEMENT"

                        .Items.Add(Trt("Feinelemnent"))

                        .Items.Add(Trt("Grobelement"))

                        .Items.Add(Trt("Makroelement"))

                    Case "MAKROELEMENT"

                        .Items.Add(Trt("Feinelemnent"))

                        .Items.Add(Trt("Grobelement"))

                    Case "GROBELEMENT"

                        .Items.Add(Trt("Feinelemnent"))


                    ' Other root types, such as FEINELEMENT or POSITION, keep only the three fixed
                    ' entries.
                    Case Else


                End Select

                ' Resetting to index 0 puts the buttons back into plain row stepping after every
                ' refill.
                .SelectedIndex = 0

            End With

        End If

    End Sub


    ''' <summary>
    ''' Builds the collapse dropdown with one entry for each hierarchy level, from the root
    ''' element's level down to Positionsebene. Each entry's Tag holds a tree level number, and
    ''' every entry is wired to TSMICollapseDetailGrid_Click.
    ''' </summary>
    Private Sub fill_TSDDBCollapseGridDetail()

        ' Disabled up front, so that a missing or non-ELENR root leaves the dropdown unusable.
        Me.TSDDBCollapseGridDetail.Enabled = False

        If Not Me.mvarElementRoot Is Nothing AndAlso Me.mvarElementRoot.Kennung = "ELENR" Then
            Me.TSDDBCollapseGridDetail.Enabled = True

            'Nicht die Root-Ebene anbieten nur 1 level tiefer
            Dim nodeKey As String = "D" & Me.mvarElementRoot.ID
            ' Level used when the root's node cannot be found in the detail tree. The menu tags
            ' then start at 1.
            Dim arrMinLevel As Integer = 1

            Try '|| Nicht immer findbar, besonders nicht im Position->Beistellung davon muss eventuell ausgegangen werden!!
                ' Nodes.Find with searchAllChildren True returns every node named nodeKey, and (0)
                ' takes the first. An empty result throws IndexOutOfRangeException, and a missing
                ' estimate throws NullReferenceException. The Catch swallows both, so arrMinLevel
                ' keeps its default.
                arrMinLevel = Me.schaetzungAktuell.TvDetailTree.Nodes.Find(nodeKey, True)(0).Level
            Catch ex As Exception


            End Try

            'Jeden TSMI einzeln ansteuern
            Select Case mvarElementRoot.ELENRTyp.Trim.ToUpper

                ' A building element offers five levels: its own, then Makro, Grob, Fein and
                ' Position.
                Case "GEBAEUDEELEMENT"

                    Dim mis As System.Windows.Forms.ToolStripItem() = Nothing
                    Dim maxI As Integer = 5

                    ' ReDim sets the upper bound, so maxI - 1 gives exactly maxI slots, one for
                    ' each loop pass.
                    ReDim mis(maxI - 1)
                    For i As Integer = 0 To maxI - 1
                        Dim tsmi As New ToolStripMenuItem

                        Dim text As String = ""

                        ' The index maps to the label from the top level down. The last entry is
                        ' always Positionsebene.
                        Select Case i
                            Case 0
                                text = Trt("Gebäudelementebene")
                            Case 1
                                text = Trt("Makroelementebene")

                            Case 2
                                text = Trt("Grobelementebene")

                            Case 3
                                text = Trt("Feinelemnentebene")

                            Case 4
                                text = Trt("Positionsebene")

                        End Select
                        ' Names run TSMIHierarchie1 to TSMIHierarchieN, matching the entry's
                        ' position in the list.
                        tsmi.Name = "TSMIHierarchie" & (i + 1)
                        tsmi.Text = text

                        ' The tag is the tree level this entry stands for. For example, if the
                        ' root node is found at Level 2, the five tags are 2 to 6; if the lookup
                        ' failed, they are 1 to 5.
                        tsmi.Tag = i + arrMinLevel

                        ' New items are created on every call, and each one gets the shared click
                        ' handler.
                        AddHandler tsmi.Click, AddressOf TSMICollapseDetailGrid_Click
                        mis(i) = tsmi

                    Next

                    ' Clearing before AddRange replaces the previous level list instead of
                    ' appending to it.
                    Me.TSDDBCollapseGridDetail.DropDownItems.Clear()
                    If Not mis Is Nothing Then
                        Me.TSDDBCollapseGridDetail.DropDownItems.AddRange(mis)
                    Else
                        Me.TSDDBCollapseGridDetail.Enabled = False
                    End If

                ' A Makroelement root offers four levels: Makro, Grob, Fein and Position. Tags
                ' start at the root node's level, as in the branch above.
                Case "MAKROELEMENT"

                    Dim mis As System.Windows.Forms.ToolStripItem() = Nothing
                    Dim maxI As Integer = 4

                    ReDim mis(maxI - 1)

                    For i As Integer = 0 To maxI - 1
                        Dim tsmi As New ToolStripMenuItem

                        Dim text As String = ""

                        Select Case i


                            Case 0
                                text = Trt("Makroelementebene")

                            Case 1
                                text = Trt("Grobelementebene")

                            Case 2
                                text = Trt("Feinelemnentebene")

                            Case 3
                                text = Trt("Positionsebene")

                        End Select
                        tsmi.Name = "TSMIHierarchie" & (i + 1)
                        tsmi.Text = text

                        tsmi.Tag = i + arrMinLevel

                        AddHandler tsmi.Click, AddressOf TSMICollapseDetailGrid_Click
                        mis(i) = tsmi

                    Next

                    Me.TSDDBCollapseGridDetail.DropDownItems.Clear()
                    If Not mis Is Nothing Then
                        Me.TSDDBCollapseGridDetail.DropDownItems.AddRange(mis)
                    Else
                        Me.TSDDBCollapseGridDetail.Enabled = False
                    End If

                ' A Grobelement root offers three levels: Grob, Fein and Position.
                Case "GROBELEMENT"

                    Dim mis As System.Windows.Forms.ToolStripItem() = Nothing
                    Dim maxI As Integer = 3

                    ReDim mis(maxI - 1)
                    For i As Integer = 0 To maxI - 1
                        Dim tsmi As New ToolStripMenuItem

                        Dim text As String = ""

                        Select Case i


                            Case 0
                                text = Trt("Grobelementebene")

                            Case 1
                                text = Trt("Feinelemnentebene")

                            Case 2
                                text = Trt("Positionsebene")

                        End Select
                        tsmi.Name = "TSMIHierarchie" & (i + 1)
                        tsmi.Text = text

                        tsmi.Tag = i + arrMinLevel

                        AddHandler tsmi.Click, AddressOf TSMICollapseDetailGrid_Click
                        mis(i) = tsmi

                    Next

                    Me.TSDDBCollapseGridDetail.DropDownItems.Clear()
                    If Not mis Is Nothing Then
                        Me.TSDDBCollapseGridDetail.DropDownItems.AddRange(mis)
                    Else
                        Me.TSDDBCollapseGridDetail.Enabled = False
                    End If


                ' A Feinelement root offers only its own level and the position level.
                Case "FEINELEMENT"

                    Dim mis As System.Windows.Forms.ToolStripItem() = Nothing
                    Dim maxI As Integer = 2

                    ReDim mis(maxI - 1)
                    For i As Integer = 0 To maxI - 1
                        Dim tsmi As New ToolStripMenuItem

                        Dim text As String = ""

                        Select Case i
                            Case 0
                                text = Trt("Feinelemnentebene")

                            Case 1
                                text = Trt("Positionsebene")


                        End Select
                        tsmi.Name = "TSMIHierarchie" & (i + 1)
                        tsmi.Text = text

                        ' For example, with the root node at Level 3, the two tags are 3 and 4.
                        tsmi.Tag = i + arrMinLevel

                        AddHandler tsmi.Click, AddressOf TSMICollapseDetailGrid_Click
                        mis(i) = tsmi

                    Next

                    Me.TSDDBCollapseGridDetail.DropDownItems.Clear()
                    If Not mis Is Nothing Then
                        Me.TSDDBCollapseGridDetail.DropDownItems.AddRange(mis)
                    Else
                        Me.TSDDBCollapseGridDetail.Enabled = False
                    End If

                ' For other root types the button remains enabled, and the dropdown keeps whatever
                ' items it already had.
                Case Else


            End Select

        End If

    End Sub

End Class
