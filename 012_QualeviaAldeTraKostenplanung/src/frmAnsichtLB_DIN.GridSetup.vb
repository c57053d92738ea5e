' Prepares one of seven C1FlexGrid controls on the form to list cost positions, choosing the grid
' by a key string. The chosen grid is cut back to a single fixed header row and a single fixed
' column. It then gets a set of named cell styles and fourteen named columns with translated or
' looked-up header texts, and tree and selection behaviour are set. Finally, the column that
' matches the key is moved to the first scrollable position. Painting is switched off for the
' whole rebuild and switched back on at the end.
Imports C1.Win.C1FlexGrid
Imports BPGemeinsameFunktionenNET
Imports System.Windows.Forms
Imports System.Drawing
Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL

Partial Public Class frmAnsichtLB_DIN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The key is matched without regard to case, because both sides are uppercased. Any key other
    ''' than the seven listed leaves tmpFlex as Nothing, so the With block below raises a
    ''' NullReferenceException on its first member access.
    ''' </summary>
    Private Sub initFlex(ByVal parKostenGrpHeadNameBzwFreieKG As String)
        Dim tmpFlex As C1.Win.C1FlexGrid.C1FlexGrid
        tmpFlex = Nothing

        Select Case parKostenGrpHeadNameBzwFreieKG.ToUpper
            Case "LB".ToUpper
                tmpFlex = C1FlexGridLB

            Case "DIN18".ToUpper
                tmpFlex = C1FlexGridDIN18

            Case "DIN06".ToUpper
                tmpFlex = C1FlexGridDIN06

            Case "DIN93".ToUpper
                tmpFlex = C1FlexGridDIN93

            Case "DIN81".ToUpper
                tmpFlex = C1FlexGridDIN81

            Case "FreieKG".ToUpper
                tmpFlex = C1FlexGridFreieKG

            Case "AKS".ToUpper
                tmpFlex = C1FlexGridAKS

        End Select

        With tmpFlex
            Dim stlFixedAlignRight, stlAlignRight As CellStyle

            ' Setting the count to 1 drops every existing data row, and the one row left becomes
            ' the header row. That row is tagged "FIXED" in UserData so it can be told apart from
            ' data rows.
            .Rows.Count = 1
            .Rows.Fixed = 1
            .Rows(.Rows.Fixed - 1).UserData = "FIXED"

            ' Only the fixed column survives this line; it is then set to 25 pixels wide, leaving
            ' a narrow row-header strip.
            .Cols.Count = 1

            .Cols(.Cols.Fixed - 1).Width = 25
            .Cols.Fixed = 1
            .ExtendLastCol = True
            ' Painting stays off until Redraw is set back to True at the end, so the grid does not
            ' repaint after each style and column change.
            .Redraw = False
            ' Styles given a base style, such as Normal here, start from that style's settings and
            ' override only what is assigned afterwards.
            .Styles.Add("POSOHNEGP", .Styles.Normal).Font = New Drawing.Font(tmpFlex.Font, FontStyle.Italic)
            .Styles.Add("POS", .Styles.Normal)

            With .Styles.Add("KGLB")
                .BackColor = Drawing.Color.FromArgb(224, 224, 224)
                .ForeColor = Drawing.Color.FromArgb(51, 153, 255)

                .Font = New Drawing.Font(tmpFlex.Font, FontStyle.Bold)
            End With

            With .Styles.Add("SEPARATOR")
                .BackColor = Drawing.Color.FromArgb(235, 235, 235)
                .ForeColor = Drawing.Color.FromArgb(36, 128, 8)

                .Font = New Drawing.Font(tmpFlex.Font, FontStyle.Bold)
            End With

            With .Styles.Add("KGOHNEGP", .Styles.Normal)
                .ForeColor = Drawing.Color.FromArgb(0, 255, 0)
                .Font = New Drawing.Font(tmpFlex.Font, FontStyle.Italic)
            End With

            .Styles.Add("KG", .Styles.Normal).ForeColor = Drawing.Color.FromArgb(36, 128, 8)
            With .Styles.Add("KGONLY")
                .BackColor = Drawing.Color.FromArgb(224, 224, 224)
                .ForeColor = Drawing.Color.FromArgb(36, 128, 8)

                .Font = New Drawing.Font(tmpFlex.Font, FontStyle.Bold)
            End With
            ' The header variant is based on the Fixed style, so numeric column headers keep the
            ' header look while aligning right like their values.
            stlFixedAlignRight = .Styles.Add("FixedAlignRight".ToUpper, .Styles.Fixed)
            stlFixedAlignRight.TextAlign = TextAlignEnum.RightCenter
            stlAlignRight = .Styles.Add("AlignRight".ToUpper, .Styles.Normal)
            stlAlignRight.TextAlign = TextAlignEnum.RightCenter
            .Styles.Alternate.BackColor = Drawing.Color.FromArgb(255, 255, 225)
            ' Each block appends a column and then reaches it through Cols.Count - 1. Header text
            ' goes into row Rows.Fixed - 1, which is row 0. The order gives NR at index 1,
            ' BEZEICHNUNG at 2, LBNR at 3, and so on up to POSTYP at 14.
            With tmpFlex
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "NR"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = Trt("PosNr.")
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "BEZEICHNUNG"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = Trt("Kurztext")
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "LBNR"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = Trt("LBNr.")
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "DIN18NR"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                ' The DIN column headers come from cKoKostenGrpHead.GetAnzeigeNameFromName rather
                ' than from Trt. The free column's header is taken from the current project's
                ' KGFrei_Name1.
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = cKoKostenGrpHead.GetAnzeigeNameFromName("DIN18")
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "DIN06NR"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = cKoKostenGrpHead.GetAnzeigeNameFromName("DIN06")
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "DIN93NR"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = cKoKostenGrpHead.GetAnzeigeNameFromName("DIN93")
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "DIN81NR"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = cKoKostenGrpHead.GetAnzeigeNameFromName("DIN81")
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "FREIENR"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = _KoProjekt.KGFrei_Name1
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "AKSNR"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = Trt("AKSNr.")
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "DIMENSION"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = Trt("Dim.")
                ' MENGE, EP and GPSCHAETZ get no DataType. The column style right-aligns their
                ' values, and SetCellStyle applies the right-aligned header style to their header
                ' cell.
                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "MENGE"
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = Trt("Menge")
                .SetCellStyle(.Rows.Fixed - 1, .Cols.Count - 1, stlFixedAlignRight)
                .Cols(.Cols.Count - 1).Style = stlAlignRight

                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "EP"
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = Trt("Preis")
                .SetCellStyle(.Rows.Fixed - 1, .Cols.Count - 1, stlFixedAlignRight)
                .Cols(.Cols.Count - 1).Style = stlAlignRight

                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "GPSCHAETZ"
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = Trt("GB")
                .SetCellStyle(.Rows.Fixed - 1, .Cols.Count - 1, stlFixedAlignRight)
                .Cols(.Cols.Count - 1).Style = stlAlignRight

                .Cols.Add()
                .Cols(.Cols.Count - 1).Name = "POSTYP"
                .Cols(.Cols.Count - 1).DataType = GetType(String)
                .Item(.Rows.Fixed - 1, .Cols.Count - 1) = Trt("PosTyp")

            End With

            ' The tree lines are drawn in the column at index Cols.Fixed, which is the first
            ' scrollable column.
            .Tree.Column = .Cols.Fixed

            .Tree.Style = TreeStyleFlags.Complete
            .AllowMerging = AllowMergingEnum.None
            .AllowResizing = AllowResizingEnum.Columns
            .SelectionMode = SelectionModeEnum.Row

            ' The same key as above picks one number column and moves it to index 1, and the
            ' columns before it shift one place right. For "DIN93", DIN93NR moves from index 6 to
            ' index 1, and NR through DIN06NR move to indexes 2 to 6.
            Select Case parKostenGrpHeadNameBzwFreieKG.ToUpper
                Case "LB".ToUpper
                    .Cols("LBNR").Move(.Cols.Fixed)
                Case "DIN18".ToUpper
                    .Cols("DIN18NR").Move(.Cols.Fixed)
                Case "DIN06".ToUpper
                    .Cols("DIN06NR").Move(.Cols.Fixed)
                Case "DIN93".ToUpper
                    .Cols("DIN93NR").Move(.Cols.Fixed)
                Case "DIN81".ToUpper
                    .Cols("DIN81NR").Move(.Cols.Fixed)
                Case "FreieKG".ToUpper
                    .Cols("FREIENR".ToUpper).Move(.Cols.Fixed)
                Case "AKS".ToUpper
                    .Cols("AKSNR").Move(.Cols.Fixed)

            End Select

            ' Painting resumes, so the rebuilt grid is drawn once with all styles and columns in
            ' place.
            .Redraw = True

        End With
    End Sub

End Class
