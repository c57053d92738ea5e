Imports BPCoreLib
Imports torviNex

Public Class Form1
    ''' <summary>
    ''' Character code that separates the items packed into the first command-line argument.
    ''' </summary>
    Private Const BP_SEP_ITEM As Short = 158    ' Chr-Code Trennzeichen Items 

    ''' <summary>
    ''' Only reached without arguments in development, where this form stays open for manual
    ''' testing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim frmKat As New FormElementKatalog
        frmKat.ReceiverName = TextBox1.Text
        If CheckBoxFilter.Checked Then
            frmKat.InitialFilter = ComboBox1.SelectedIndex
        End If
        If CheckBoxGUID.Checked Then
            frmKat.InitialSelectedGUID = TextBoxGUID.Text
        End If
        If CheckBoxNummer.Checked Then
            frmKat.InitialSelectedNummer = TextBoxNummer.Text
        End If
        frmKat.Show()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Index 0 is the executable path; the host's arguments follow it.
        OpenKatalog(Environment.GetCommandLineArgs.Skip(1).ToList())
    End Sub

    ''' <summary>
    ''' Opens the catalogue as the arguments ask. The first start comes here from Load, and every
    ''' further start of the single-instance program from My.MyApplication's StartupNextInstance.
    ''' </summary>
    Friend Sub OpenKatalog(args As IList(Of String))

        If args.Count > 0 Then
            ' von Konsole mit Args starten:
            Dim sArgs() As String = Split(args(0), Chr(BP_SEP_ITEM).ToString)

            Dim CmdFormKat As New FormElementKatalog

            ' alle Argumente durchgehen:
            For iArgs As Integer = 0 To sArgs.Length - 1

                ' Only the text between the first and second "=" is used as the value; unknown
                ' keys are ignored, and a known key without "=" throws.
                Dim sAttributDefine As String() = sArgs(iArgs).Split("="c)
                Select Case sAttributDefine(0)
                    Case "elenr"
                        CmdFormKat.InitialSelectedNummer = sAttributDefine(1)
                    Case "eleguid"
                        CmdFormKat.InitialSelectedGUID = sAttributDefine(1)
                    Case "filter"
                        ' CInt throws if the value is not numeric.
                        CmdFormKat.InitialFilter = CInt(sAttributDefine(1))
                    Case "receiver"
                        CmdFormKat.ReceiverName = sAttributDefine(1)
                End Select
            Next

            CmdFormKat.Show()
            ' Show must come first so the window exists; toggling TopMost brings it to the front
            ' without keeping it above other windows.
            FunktionenNET.Form_SetTopMost(CmdFormKat, True, True)
            CmdFormKat.TopMost = True
            FunktionenNET.Form_SetActiveWindow(CmdFormKat)
            CmdFormKat.TopMost = False
            Me.Close()

        Else    ' es wird irgendwie via Exe unmittelbar gestartet

            ' keine Args vorhanden, Form wird normal gestartet:

            If FunktionenNET.bIstEntwicklungNET() = False Then

                Dim frmKat As New FormElementKatalog

                frmKat.Show()
                FunktionenNET.Form_SetTopMost(frmKat, True, True)
                frmKat.TopMost = True
                FunktionenNET.Form_SetActiveWindow(frmKat)
                frmKat.TopMost = False
                Me.Close()

            End If

        End If

    End Sub
End Class
