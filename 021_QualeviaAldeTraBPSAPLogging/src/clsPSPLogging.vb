' Holds one PSP transfer entry and appends it as a tab-separated line to the import or export log.
' The log path comes from Frickle_Path_if_damaged. It also opens frmLookLog with that file loaded
' and rewrites the file after rows are deleted. NOW_Datum_Zeit must hold text that CDate can parse
' before Log_these_props runs.
Option Explicit On
Imports C1.Win.C1FlexGrid.Classic
Public Class clsPSPLogging
    Public Sub New()
        myUser = New clsMyUserNo2
    End Sub
    Dim myUser As clsMyUserNo2
    Private mvarNOW_Datum_Zeit As String
    Private mvarAusfuehrungsart As String
    Private mvarPSP_DateiName As String
    Private mvarStatus As String

    Public Property NOW_Datum_Zeit() As String
        Get
            NOW_Datum_Zeit = mvarNOW_Datum_Zeit
        End Get

        Set(ByVal value As String)
            mvarNOW_Datum_Zeit = value
        End Set
    End Property

    Public Property Ausfuehrungsart() As String
        Get
            Ausfuehrungsart = mvarAusfuehrungsart
        End Get

        Set(ByVal value As String)
            mvarAusfuehrungsart = value
        End Set
    End Property

    Public Property PSP_DateiName() As String
        Get
            PSP_DateiName = mvarPSP_DateiName
        End Get

        Set(ByVal value As String)
            mvarPSP_DateiName = FunktionenNET.OhnePfad(value, True)
        End Set
    End Property

    Public Property Status() As String
        Get
            Status = mvarStatus
        End Get

        Set(ByVal value As String)
            mvarStatus = value
        End Set
    End Property

    Function Log_these_props() As Boolean
        Dim Loggen As New clsPSPLogg_Work
        Dim Logg_c As String = ""
        Dim Logzeile_a As String = ""

        ' The date is written as dd.MM.yyyy and the time with a dot, like 14.30. No tab follows
        ' the status.
        Logg_c = Logg_c & Format(CDate(NOW_Datum_Zeit), "dd.MM.yyyy") & Chr(9)
        Logg_c = Logg_c & Format(CDate(NOW_Datum_Zeit), "HH.mm") & Chr(9)

        Logg_c = Logg_c & Ausfuehrungsart & Chr(9)
        Logg_c = Logg_c & PSP_DateiName & Chr(9)
        Logg_c = Logg_c & myUser.GetUserName & Chr(9)
        Logg_c = Logg_c & Status
        Logzeile_a = Loggen.Frickle_Path_if_damaged(Ausfuehrungsart)
        ' An empty path, from a cancelled dialog, writes nothing and returns False.
        If Logzeile_a <> "" Then
            Log_these_props = Loggen.log_this(True, Logzeile_a, Logg_c)
        End If
    End Function

    Function Show_Logs(ByVal LogTextdatei_PfadName As String) As Boolean
        Dim LogForm As New frmLookLog
        Dim Loggen As New clsPSPLogg_Work
        If FunktionenNET.UexistNet(LogTextdatei_PfadName, False, True) = True Then
            ' Columns are built before loading, and the form gets the path only after a successful
            ' load.
            Loggen.MakeNewDesign(LogForm.FlexLogg)
            If Loggen.FillFlex(LogForm.FlexLogg, LogTextdatei_PfadName) = True Then
                LogForm.Logdatei_PfadName = LogTextdatei_PfadName
                LogForm.Show()
            End If
        Else
            MsgBox("Log-Datei leer oder nicht vorhanden!", MsgBoxStyle.SystemModal, "Hinweis")
        End If
    End Function
    Function Delete_Logs(ByVal FlexLogg As C1FlexGridClassic, ByVal LogTextdatei_PfadName As String) As Boolean
        Dim Loggen As New clsPSPLogg_Work
        Loggen.DeleteRowsFromFlex(FlexLogg, LogTextdatei_PfadName)
        ' The file is deleted, rewritten from the grid and reloaded. Flex2Logdatei writes only
        ' while a data row remains, so deleting every row leaves no log file.
        FunktionenNET.UnserKillNET(LogTextdatei_PfadName, False, False, False)
        Loggen.Flex2Logdatei(FlexLogg, LogTextdatei_PfadName)
        Loggen.FillFlex(FlexLogg, LogTextdatei_PfadName)
    End Function

End Class
