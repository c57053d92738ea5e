' Lets the user create one new project in the embedded project control and hands the result back
' to the caller through the properties. Load restores the window layout and calls projektNeu,
' which tags the control "NEU" for an unsaved project. The second toolbar button saves without
' asking through projektSpeichern, reloads the saved project and builds OutAufrufparameter from
' its structure ID, ID and number. The ProjektSaved event also records the saved ID. After the
' form closes, the caller reads OutProjektID, StrukFilterID and OutAufrufparameter.
Partial Public Class frmCreateProjekt

#Region "Declarations"

    Private Const strKENNUNG As String = "PROJEKTTREE"

    ''' <summary>
    ''' Structure ID of the saved project, set from cBaseProjekt.StrukturId by the save button; a
    ''' value of 0 or less leaves the STRUKTURID entry out of OutAufrufparameter.
    ''' </summary>
    Private mvarStrukFilterID As Integer = 0
    ''' <summary>
    ''' Stays 0 until a save succeeds; both the save path and the ProjektSaved event write it, and
    ''' the save button builds output only when it is above 0.
    ''' </summary>
    Private mvarOutProjektID As Integer = 0
    ''' <summary>
    ''' Stays "" unless the save button could load the saved project, so an empty value means
    ''' nothing usable was created.
    ''' </summary>
    Private mvarOutAufrufparameter As String = ""
#End Region


#Region "Properties"
    Public Property StrukFilterID() As Integer
        Get
            StrukFilterID = mvarStrukFilterID
        End Get
        Set(ByVal Value As Integer)
            mvarStrukFilterID = Value
        End Set
    End Property

    Public Property OutProjektID() As Integer
        Get
            OutProjektID = mvarOutProjektID
        End Get
        Set(ByVal Value As Integer)
            mvarOutProjektID = Value
        End Set
    End Property

    Public ReadOnly Property OutAufrufparameter() As String
        Get
            OutAufrufparameter = mvarOutAufrufparameter
        End Get
    End Property

#End Region

#Region "Formevents"

    ''' <summary>
    ''' Saves the window layout before the two Destroy calls run, and does this on every close,
    ''' including after the save button.
    ''' </summary>
    Private Sub frmCreateProjekt_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveSetting_FRMStartLocationSize()
        DestroyLicenseServer()
        DestroyTranslateServer()
    End Sub

    ''' <summary>
    ''' Translates the form, restores its saved size and position, then starts with an empty
    ''' project.
    ''' </summary>
    Private Sub frmCreateProjekt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        TransForm(Me, Nothing)
        LoadSetting_FRMStartLocationSize()

        Me.Text = Trt("Projekt anlegen")

        '#############################################################
        'Status initialisieren
        '#############################################################

        projektNeu()
        
    End Sub
#End Region


#Region "Projektanlage"
    ''' <summary>
    ''' Reports the outcome through nRet: -1 for a new project that was saved, -2 for a failed save,
    ''' -3 for No and -4 for Cancel. Saving changes to an existing project leaves nRet unchanged.
    ''' bOhneFrage skips the question and acts as Yes. Because of On Error Resume Next, a failing
    ''' statement is skipped and the following lines still run.
    ''' </summary>
    Private Sub projektSpeichern(ByVal bOhneFrage As Boolean, ByRef nRet As Integer, _
                                    ByVal parClickInnerhalbDesTree As Boolean, Optional ByVal parInCloseForm As Boolean = False)

        Dim typ As MsgBoxResult
        Dim bNeuangelegt As Boolean

        '####################################################################
        'Speichern des eingelesenen bzw. neugewählten Projektes
        '####################################################################
        On Error Resume Next

        With Me.Axbp_Projekt1

            If .bDirty Then

                If bOhneFrage Then
                    typ = MsgBoxResult.Yes
                Else
                    ' A project counts as new when it has no positive ID yet or is still tagged
                    ' "NEU", so it gets the new-project question instead of the save-changes one.
                    If .lProjID <= 0 Or CStr(Me.Axbp_Projekt1.Tag) = "NEU" Then
                        typ = MsgBox(Trt("Neues Projekt speichern?"), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.SystemModal, _
                                Trt("Projekt speichern"))
                    Else
                        typ = MsgBox(Trt("Änderungen zum Projekt speichern?"), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.SystemModal, _
                                Trt("Projekt speichern"))
                    End If
                End If


                ' Taken before bSave, because a successful save gives the control a positive
                ' lProjID and this test would then fail.
                bNeuangelegt = (.lProjID <= 0 Or CStr(Me.Axbp_Projekt1.Tag) = "NEU")

                Select Case typ
                    Case MsgBoxResult.Yes
                        Dim bGespeichert As Boolean = False
                        bGespeichert = .bSave()
                        If bGespeichert = True Then

                            If bNeuangelegt = True Then

                                ' Gives the new project's number the logged-in user's rights and
                                ' stores them with SetBerechtigungenInDic under the "PR" key.
                                Dim lProjID = .lProjID
                                If lProjID > 0 Then
                                    mvarOutProjektID = lProjID
                                    Dim projekt As New cBaseProjekt
                                    projekt.ID = lProjID
                                    projekt.Laden()

                                    If projekt.ID > 0 Then

                                        Dim sNr = projekt.ProNr
                                        Dim bLesen As Boolean
                                        Dim bAendern As Boolean
                                        Dim bNeu As Boolean

                                        GetBerechtigungen(modUserVerwLoginNET.lLoggedInUserId,
                                                    "PR", sNr,
                                                    bLesen, bAendern, bNeu,
                                                    False)

                                        SetBerechtigungenInDic("PR", sNr,
                                                                                 bLesen, bAendern, bNeu, Nothing)

                                    End If
                                End If
                                Me.Axbp_Projekt1.Tag = ""
                                nRet = -1
                            End If
                            Exit Sub
                        Else
                            ' A failed save clears the dirty flag and the NEU tag, so the control
                            ' is no longer treated as holding unsaved changes.
                            nRet = -2
                            .bDirty = False
                            Me.Axbp_Projekt1.Tag = ""
                            Exit Sub
                        End If

                    ' Cancel also drops the dirty state, the same as a failed save, and only the
                    ' nRet code differs.
                    Case MsgBoxResult.Cancel
                        nRet = -4
                        .bDirty = False
                        Me.Axbp_Projekt1.Tag = ""
                        Exit Sub
                    ' No falls through to the code after Select and returns -3. Any other result
                    ' leaves at once and keeps nRet as it is.
                    Case MsgBoxResult.No
                    Case Else
                        Exit Sub
                End Select

                nRet = -3
                ' When the click happened inside the tree, declined changes are thrown away here,
                ' otherwise the control stays dirty.
                If parClickInnerhalbDesTree = True Then

                    .bDirty = False
                    Me.Axbp_Projekt1.Tag = ""
                End If
            End If
        End With

    End Sub

#End Region

#Region "Togolbar-Sub"

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Me.Close()
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Dim nRet As Integer = 0
        ' Passes True so no question is shown; if the control is not dirty, nothing is saved and
        ' the ID check below relies on an earlier save.
        projektSpeichern(True, nRet, False, False)
        If mvarOutProjektID > 0 Then
            Dim projekt As New cBaseProjekt
            projekt.ID = mvarOutProjektID
            projekt.Laden()

            If projekt.ID > 0 Then
                mvarStrukFilterID = projekt.StrukturId

                Dim sNr = projekt.ProNr
                ' Example: StrukturId 5, ID 12, ProNr "P1" give "#0", "STRUKTURID:5", "PRJID:12"
                ' and "PRJ:P1", joined by Chr(158). With StrukturId 0 the STRUKTURID part is left
                ' out.
                mvarOutAufrufparameter = "#0" & Chr(158)
                If mvarStrukFilterID > 0 Then
                    mvarOutAufrufparameter &= "STRUKTURID:" & CStr(mvarStrukFilterID) & Chr(158)
                End If
                mvarOutAufrufparameter &= "PRJID:" & CStr(mvarOutProjektID) & Chr(158)
                mvarOutAufrufparameter &= "PRJ:" & sNr
            End If
        End If
        Me.Close()

    End Sub
#End Region

    Private Sub Axbp_Projekt1_ProjektSaved(ByVal sender As System.Object, ByVal e As Axbp_Pro.__bp_Projekt_ProjektSavedEvent) Handles Axbp_Projekt1.ProjektSaved
        ' Keeps the output ID current even when the control saves itself outside projektSpeichern.
        mvarOutProjektID = Axbp_Projekt1.lProjID
    End Sub

    ''' <summary>
    ''' Sets the project control to a new, empty project; "NEU" marks it as not saved yet.
    ''' </summary>
    Private Sub projektNeu()
        Me.Axbp_Projekt1.Tag = "NEU"
        Me.Axbp_Projekt1.lNeu()
    End Sub

    Private Sub LoadSetting_FRMStartLocationSize()
        Dim sIniSect As String
        Dim sIniEintrag As String
        Dim sInhaltIni As String
        sIniSect = "bp_ProjTreeNet"
        sIniEintrag = "FRMCreateProjekt"
        ' Reads the stored layout string from the bp_ProjTreeNet section under the entry that
        ' SaveSetting_FRMStartLocationSize writes.
        sInhaltIni = Bechwin_Eintrag(sIniSect, sIniEintrag, "")
        LoadSettingStringToForm(Me, sInhaltIni)
    End Sub

    Private Sub SaveSetting_FRMStartLocationSize()
        ' Skips saving while minimized, so the layout stored last is kept.
        If Me.WindowState <> FormWindowState.Minimized Then
            Dim sInhaltIni As String = BuildSettingsStringOfForm(Me)
            Dim sIniSect As String = "bp_ProjTreeNet"
            Dim sIniEintrag As String = "FRMCreateProjekt"
            Bechwin_Schreiben(sIniSect, sIniEintrag, sInhaltIni)
        End If

    End Sub

End Class
