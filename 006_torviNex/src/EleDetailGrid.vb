' Shows one catalog container in a tree grid and writes cell edits back to it. SetUpGrid loads the
' column schema and the drag settings. FillElement replaces all rows with the given container and
' tints its row. The AfterEdit handler copies an edited value onto the container property of the
' same name by reflection, saves it through _ElementKatalog and calls the Notify refresh methods.
' UpdatePreis re-reads the price columns after a Preis or Faktor change. The highlight style is
' created in New, so it exists before FillElement applies it.
Option Explicit On
Option Infer Off


Imports torviNex.ModAllgTranNet
Imports C1.Win.C1FlexGrid
Imports torviNex.frmAnsicht
Imports bpEleKatBase
Partial Public Class EleDetailGrid
    Inherits ElementKatalogGrid

    ''' <summary>
    ''' Highlight style for the top data row. It is created in New and applied by FillElement.
    ''' </summary>
    Private _rowstyleAktElement As CellStyle

    Sub SetUpGrid()
        Try


            ' Removes all data rows, leaving only the fixed header row 0.
            Rows.Count = 1
            SolteVikLoadSCHEMA("ElementKatalogDetailGrid", "")
            Tree.Column = 1

            '' Drag & Drop settings

            DragMode = DragModeEnum.Automatic
            DropMode = DropModeEnum.Manual



            ' Captions go through Trt only while Kurztext still shows its raw caption, so a
            ' repeated SetUpGrid call does not pass them through Trt a second time.
            If Cols("Kurztext").Caption = "Kurztext" Then
                Dim colEle As Column
                For Each colEle In Cols
                    Dim sTMP As String = Trt(colEle.Caption)
                    colEle.Caption = sTMP
                Next
            End If

        Catch ex As Exception
            ' Errors are shown to the user, not rethrown. The inner exception text is appended
            ' when there is one.
            MessageBox.Show(ex.Message & vbNewLine & If(ex.InnerException Is Nothing, "", ex.InnerException.ToString))
        End Try

    End Sub


    Public Overrides Sub UpdatePreis()
        ' Row 0 is the header, so data rows run from 1 to Count - 1.
        For intZeilen As Integer = 1 To Me.Rows.Count - 1
            Dim aktEle As bpEleKat.ClassContainer = GetElement(intZeilen)
            ' Heading and group items keep their price cells unchanged.
            If Not (TypeOf aktEle.Item Is bpEleKat.ClassInnerUeberschrift Or TypeOf aktEle.Item Is bpEleKat.ClassInnerGruppe) Then
                Me(intZeilen, Me.Cols("Preis").Index) = aktEle.Preis
                Me(intZeilen, Me.Cols("GesamtPreis").Index) = aktEle.GesamtPreis
            End If
        Next
    End Sub

    Public Sub FillElement(aktEle As bpEleKat.ClassContainer)

        Redraw = False

        ' Drops the previous content. FillGridRow then adds the container as row 1, which is why
        ' row 1 gets the node image and the highlight.
        Rows.Count = 1
        FillGridRow(aktEle, Nothing, 0, False)
        setNodeImage(aktEle.Item, Rows(1).Node, True)
        Rows(1).Style = _rowstyleAktElement
        Redraw = True

    End Sub

    Private Sub EleDetailGrid_AfterEdit(sender As Object, e As RowColEventArgs) Handles Me.AfterEdit


        ' The GUID column identifies the container behind the edited row.
        Dim ID As String = CStr(Me(e.Row, GUIDCol))
        Dim aktEle As bpEleKat.ClassContainer = _ElementKatalog.GetContainer(ID)
        Dim colname As String = Cols(e.Col).Name
        Dim fieldtype As System.Type
        Try
            ' The column name must match a property of the container. Otherwise GetProperty
            ' returns Nothing, and the resulting exception cancels the edit in the Catch block.
            fieldtype = aktEle.GetType().GetProperty(colname).PropertyType

            ' Nothing is saved when the converted cell value equals the current property value.
            If aktEle.GetType().GetProperty(colname).GetValue(aktEle, Nothing) <> Convert.ChangeType(Me(e.Row, e.Col), fieldtype) Then

                ' Container ändern
                If colname = "Nummer" Then

                    ' Only an inner element that is used by more than one container asks whether
                    ' all its occurrences should be renamed.
                    If TypeOf aktEle.Item Is bpEleKat.ClassInnerElement And DirectCast(aktEle.Item, bpEleKat.ClassInnerBasis).Containers.Count > 1 Then
                        Dim vbAnswer As MsgBoxResult = MsgBox("Sie haben das Element " & aktEle.Nummer & " umbenannt. Möchten Sie alle Vorkommen des Elements umbenennen?", MsgBoxStyle.YesNoCancel)
                        If vbAnswer = MsgBoxResult.No Then                    ' Answer No 

                            ' No: this row's container gets a copy under the new number, so the
                            ' other occurrences keep the old one.
                            _ElementKatalog.ReplaceElementByCopy(aktEle, CType(Me(e.Row, e.Col), String))
                            Me.NotifyElementInhaltOnlyNeedsRefreshGUID(aktEle.GUID)
                            _ElementKatalog.SaveElementToDB(aktEle)
                        ElseIf vbAnswer = MsgBoxResult.Yes Then

                            ' Yes: the shared element itself is renamed, and the old number is
                            ' kept so that views still showing it can be refreshed.
                            Dim altnummer As String = aktEle.Nummer
                            aktEle.Nummer = CType(Me(e.Row, e.Col), String)
                            Me.NotifyElementInhaltOnlyNeedsRefresh(altnummer)
                            _ElementKatalog.SaveElementToDB(aktEle)

                        Else
                            ' Cancel puts the old number back into the cell and skips saving.
                            Me(e.Row, e.Col) = aktEle.Nummer
                            Exit Sub

                        End If

                    Else

                        Dim altnummer As String = aktEle.Nummer
                        aktEle.Nummer = CType(Me(e.Row, e.Col), String)
                        Me.NotifyElementInhaltOnlyNeedsRefresh(altnummer)
                        _ElementKatalog.SaveElementToDB(aktEle)
                    End If
                Else

                    ' Other columns are converted to the property's type before being set; for
                    ' example, cell text "3" becomes 3 for an Integer property.
                    aktEle.GetType().GetProperty(colname).SetValue(aktEle, Convert.ChangeType(Me(e.Row, e.Col), fieldtype), Nothing)
                    If colname = "Preis" Or colname = "Faktor" Then

                        'ggf: Anzeige Preis anpassen:
                        UpdatePreis()
                    End If

                    _ElementKatalog.SaveElementToDB(aktEle)

                    ' Steht noch nicht in DB
                    If aktEle.Nummer <> "" Then
                        Me.NotifyElementInhaltOnlyNeedsRefresh(aktEle.Nummer)
                    Else

                        ' With an empty number, the element is identified by its GUID instead.
                        Me.NotifyElementInhaltOnlyNeedsRefreshGUID(aktEle.GUID)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure in conversion, reflection or saving rejects the edit.
            e.Cancel = True
        End Try

    End Sub

    Public Sub New()
        ' Named style "RowAktEle" with a light pink background.
        _rowstyleAktElement = Me.Styles.Add("RowAktEle")
        _rowstyleAktElement.BackColor = Color.LightPink

    End Sub

End Class
