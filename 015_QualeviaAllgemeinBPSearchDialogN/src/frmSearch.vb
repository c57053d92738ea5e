' A search-and-replace dialog that checks its two combo box inputs, keeps a newest-first history
' in each, and then signals its owner through events instead of searching itself. Each action
' button rejects empty input with a message box, records the terms in the history, and raises its
' event. The events carry no arguments, so a handler must read the combo box texts itself. Every
' way of closing the form raises PressedAbbrechen from FormClosed, which is why the cancel button
' only closes.
Imports BPCoreLib


Public Class frmSearch

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub


#Region "Events"

    Friend Event PressedSuchen()
    Friend Event PressedErsetzen()
    Friend Event PressedAlleErsetzen()
    Friend Event PressedAbbrechen()
    Friend Event PressedAlleMarkieren()

#End Region




    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' FormClosed fires for the cancel button, the title-bar close and any outside Close call
    ''' alike, so PressedAbbrechen is raised once per close, whatever the route.
    ''' </summary>
    Private Sub frmSearch_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        RaiseEvent PressedAbbrechen()

    End Sub

    ''' <summary>
    ''' Puts a new term first and keeps the old order after it, e.g. items {"b","c"} plus "a" become
    ''' {"a","b","c"}. A term already in the list (Items.Contains) keeps its place. Nothing, empty
    ''' or whitespace-only terms are ignored.
    ''' </summary>
    Private Sub ErweiterComboBoxList(ByVal parComboBox As ComboBox, ByVal parBegriff As String)
        Dim zwColl As Collection
        Dim vntTempCBItm As String
        Dim vntTempColl As String

        Select Case parBegriff
            Case Is <> vbNullString
                If parBegriff.Trim <> "" Then
                    If Not parComboBox.Items.Contains(parBegriff) Then
                        zwColl = New Collection
                        zwColl.Add(parBegriff)

                        For Each vntTempCBItm In parComboBox.Items
                            zwColl.Add(vntTempCBItm.ToString)
                        Next

                        ' The list is rebuilt from the collection because the new term has to come
                        ' first.
                        parComboBox.Items.Clear()

                        For Each vntTempColl In zwColl
                            parComboBox.Items.Add(vntTempColl)
                        Next
                    End If
                End If
        End Select
    End Sub

    Private Sub btnSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuchen.Click
        ' Only an exactly empty text is rejected; whitespace-only text still raises the event but
        ' is not added to the history.
        Select Case cboSucheNach.Text
            Case ""
                MsgBox(Trt("Eingabe fehlt!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Me.lblSucheNach.Text)

            Case Else
                ErweiterComboBoxList(Me.cboSucheNach, cboSucheNach.Text)

                'Search() NICHT schon hier, über EventRaise
                RaiseEvent PressedSuchen()

        End Select
    End Sub

    Private Sub btnErsetzen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErsetzen.Click
        Select Case cboSucheNach.Text
            Case ""
                MsgBox(Trt("Eingabe fehlt!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Me.lblSucheNach.Text)
                Exit Sub

            Case Else

        End Select

        Select Case cboErsetzenMit.Text
            Case ""
                MsgBox(Trt("Eingabe fehlt!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Me.lblErsetzenMit.Text)
                Exit Sub

            Case Else

        End Select


        ' The history is updated before the event is raised, so the handler already sees the
        ' extended lists.
        ErweiterComboBoxList(Me.cboSucheNach, cboSucheNach.Text)

        ErweiterComboBoxList(Me.cboErsetzenMit, cboErsetzenMit.Text)

        RaiseEvent PressedErsetzen()

    End Sub

    Private Sub btnAlleErsetzen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlleErsetzen.Click
        Select Case cboSucheNach.Text
            Case ""
                MsgBox(Trt("Eingabe fehlt!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Me.lblSucheNach.Text)
                Exit Sub

            Case Else

        End Select

        Select Case cboErsetzenMit.Text
            Case ""
                MsgBox(Trt("Eingabe fehlt!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Me.lblErsetzenMit.Text)
                Exit Sub

            Case Else

        End Select


        ErweiterComboBoxList(Me.cboSucheNach, cboSucheNach.Text)

        ErweiterComboBoxList(Me.cboErsetzenMit, cboErsetzenMit.Text)

        RaiseEvent PressedAlleErsetzen()

    End Sub

    Private Sub frmSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TransForm(Me, Nothing)
    End Sub

    Private Sub btnAlleMarkieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlleMarkieren.Click
        Select Case cboSucheNach.Text
            Case ""
                MsgBox(Trt("Eingabe fehlt!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Me.lblSucheNach.Text)
                Exit Sub

            Case Else

        End Select

        ' Only the search term is required here; an empty replacement text is simply skipped by
        ' ErweiterComboBoxList.
        ErweiterComboBoxList(Me.cboSucheNach, cboSucheNach.Text)

        ErweiterComboBoxList(Me.cboErsetzenMit, cboErsetzenMit.Text)

        RaiseEvent PressedAlleMarkieren()


    End Sub


End Class
