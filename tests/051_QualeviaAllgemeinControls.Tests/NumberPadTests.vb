Imports System.Reflection
Imports System.Windows.Forms
Imports Qualevia.Allgemein.Controls
Imports Xunit

''' <summary>The number field and its pop-up pad, clicked as a user would.</summary>
Public Class NumberPadTests

    ''' <summary>
    ''' OnClick is protected, so it is called through reflection; this raises Click on any control,
    ''' field or pad key, without a real mouse.
    ''' </summary>
    Private Shared Sub ClickOn(control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub ThePadFeedsDigitsCommaSignBackAndClear()
        Using form As New Form, box As New NumericTextBox
            form.Controls.Add(box)
            ' The field's form is shown first: the pad is asserted to belong to it as its owner.
            form.Show()
            ClickOn(box)
            ' Single also proves that clicking the field opened exactly one pad.
            Dim pad As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "frmEingabehilfe")
            Assert.True(pad.Visible)
            Assert.Equal(form, pad.Owner)
            Dim typed As New List(Of String)
            ' The second comma leaves "12,5" as it is, and the sign key puts a minus in front.
            For Each key As String In {"ButtonNumber1", "ButtonNumber2", "ButtonKomma", "ButtonNumber5", "ButtonKomma", "ButtonVZ"}
                ClickOn(pad.Controls(key))
                typed.Add(box.Text)
            Next
            ' The comma goes in once; the sign turns.
            Assert.Equal({"1", "12", "12,", "12,5", "12,5", "-12,5"}, typed)
            ' A second press of the sign key takes the minus away again.
            ClickOn(pad.Controls("ButtonVZ"))
            Assert.Equal("12,5", box.Text)
            ' Back removes the last character only: "12,5" becomes "12,".
            ClickOn(pad.Controls("ButtonBack"))
            Assert.Equal("12,", box.Text)
            ClickOn(pad.Controls("ButtonDelete"))
            Assert.Equal("", box.Text)
            ' The keys take no focus away from the field.
            Assert.False(pad.Controls("ButtonNumber1").CanSelect)
        End Using
    End Sub
End Class
