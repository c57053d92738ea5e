' Shows a dialog for creating a new catalog element. On load it fills a dimension combo from the
' dimensions table and hides every column whose caption lacks "Dim". It then lists element types,
' starting at the level set by the parameterized constructor, so that constructor must run before
' Load reads _firstAllowedElementType. OK needs ParentWindow to have been set, because the parent
' window checks the entered number.
Imports bpEleKatDB
Imports C1.Win.C1List


Public Class FormNeuesElement

    Friend WriteOnly Property ParentWindow() As FormElementKatalog
        Set(ByVal value As FormElementKatalog)
            _Parent = value
        End Set
    End Property

    Private Sub FormNeuesElement_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim MyDB As New ClassElementKatalog_DB_Dimensionen
        MyDB.Laden()

        Me.C1ComboDimension.DataSource = MyDB.Contents

        Dim t As Int32

        'alle Speltten außer Dimension ausblenden
        For t = 0 To Me.C1ComboDimension.Columns.Count - 1
            ' InStr returns 0 when "Dim" does not occur in the caption, so only columns whose
            ' caption contains it stay visible.
            If InStr(Me.C1ComboDimension.Columns.Item(t).Caption, "Dim") <= 0 Then
                Me.C1ComboDimension.Splits.Item(0).DisplayColumns.Item(t).Visible = False
            End If
        Next

        Me.C1ComboDimension.DropDownWidth = 220
        Me.C1ComboDimension.MaxDropDownItems = 10

        Me.C1ComboDimension.DisplayMember = "Dimension"

        Me.C1ComboDimension.LimitToList = False

        With Me.ComboBoxElementtyp
            .Items.Clear()

            ' Types below _firstAllowedElementType are left out, so list indices shift. For
            ' example, a start of 2 lists only Grobelement at index 0 and Feinelement at index 1.
            For elementType As Int32 = _firstAllowedElementType To 3
                Select Case elementType
                    Case 0
                        .Items.Add("Gebäudeelement")
                    Case 1
                        .Items.Add("Makroelement")
                    Case 2
                        .Items.Add("Grobelement")
                    Case 3
                        .Items.Add("Feinelement")
                End Select
            Next

            'letzten Eintrag vorauswählen
        End With
        ' The loop always ends at type 3, so this selects Feinelement. The list is never empty,
        ' because the start value set in this class is at most 3.
        ComboBoxElementtyp.SelectedIndex = ComboBoxElementtyp.Items.Count - 1

        TransForm(Me, Nothing)
    End Sub

    Private Sub C1Combo2_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1List.FetchCellStyleEventArgs) Handles C1Combo2.FetchCellStyle
        If e.Col = 0 Then
            e.CellStyle.ForeGroundPicturePosition = C1.Win.C1List.ForeGroundPicturePositionEnum.LeftOfText

            ' The image index is offset by 4, so row 0 shows image 4 and row 1 shows image 5.
            e.CellStyle.ForegroundImage = ImageList1.Images.Item(e.Row + 4)
        End If
    End Sub

    Private Sub ComboBoxElementtyp_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBoxElementtyp.DrawItem
        If e.Index <> -1 Then
            e.DrawBackground()
            ' The image is looked up by a key equal to the item text. If no image has that key,
            ' the lookup yields Nothing, and only the text is drawn.
            Dim itemImage As Image = ImageList1.Images.Item(ComboBoxElementtyp.Items.Item(e.Index).ToString)
            If itemImage IsNot Nothing Then
                e.Graphics.DrawImage(itemImage, _
                    e.Bounds.Left, e.Bounds.Top)
            End If
            ' The text starts 20 pixels right of the item's left edge, which leaves room for the
            ' image drawn at that edge.
            e.Graphics.DrawString(ComboBoxElementtyp.Items.Item(e.Index).ToString, ComboBoxElementtyp.Font, _
                Brushes.Black, New RectangleF(e.Bounds.X + 20, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            e.DrawFocusRectangle()
        End If
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click

        ' If the parent rejects the number, DialogResult stays unset, so the dialog remains open
        ' for correction.
        If _Parent.CheckElementNumber(Me.TextBoxNummer.Text) = True Then
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub C1ComboDimension_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1ComboDimension.TextChanged

    End Sub

    Public Sub New()
        InitializeComponent()

    End Sub

    Public Sub New(ByVal parentElement As bpEleKatBase.bpEleKat.ClassInnerElement, ByVal maxeElementLock As Boolean)

        Me.InitializeComponent()
        _firstAllowedElementType = 0
        ' With the lock on, the list starts one level below the parent's type. For example, a
        ' MakroElement parent starts at Grobelement. Any other parent type keeps the full list
        ' from 0.
        If maxeElementLock = True Then
            Select Case parentElement.Typ
                Case bpEleKatBase.bpEleKat.ClassElementSubTyp.GebauedeElement
                    _firstAllowedElementType = 1
                Case bpEleKatBase.bpEleKat.ClassElementSubTyp.MakroElement
                    _firstAllowedElementType = 2
                Case bpEleKatBase.bpEleKat.ClassElementSubTyp.GrobElement
                    _firstAllowedElementType = 3
            End Select
        Else
            Select Case parentElement.Typ
                Case bpEleKatBase.bpEleKat.ClassElementSubTyp.GebauedeElement
                    _selectedIndex = 0
                Case bpEleKatBase.bpEleKat.ClassElementSubTyp.MakroElement
                    _selectedIndex = 1
                Case bpEleKatBase.bpEleKat.ClassElementSubTyp.GrobElement
                    _selectedIndex = 2
                Case Else
                    _selectedIndex = 3
            End Select
        End If
    End Sub

    Private _firstAllowedElementType As Int32 = 0
    Private _selectedIndex As Int32 = 0

    Private _Parent As FormElementKatalog
End Class
