Imports System.ComponentModel
Imports bp_FlexCalcGrid
Imports bp_FlexCalcGrid.FlexCalcGrid
Imports Qualevia.Allgemein.Base
Imports System.Threading


''' <summary>
''' Caller sets the parameters, directly or as XML through EPSCalcParamStr, then calls Show and
''' reads the returned nAction. Dispose clears the parameters and shuts down the translation server.
''' </summary>
Public Class clsEPSCalc
    Implements IDisposable

    ' This should really be called asynchronusly to make it "work" like a Control
    Friend Property EPSCalcParam() As clsEPSCalcParam
        Get
            Return _EPSCalcParam
        End Get
        Set(ByVal value As clsEPSCalcParam)
            _EPSCalcParam = value
        End Set
    End Property
    Private _EPSCalcParam As clsEPSCalcParam

    ''' <summary>
    ''' _EPSCalcParam starts as Nothing, so reading this before any parameters are set throws. The
    ''' setter replaces the whole parameter object.
    ''' </summary>
    Public Property EPSCalcParamStr() As String
        Get
            Return _EPSCalcParam.ToString
        End Get
        Set(ByVal Value As String)
            _EPSCalcParam = clsEPSCalcParam.DeSerialize(Value)
        End Set
    End Property

    ''' <summary>
    ''' A theme registration failure is only reported in design mode. Otherwise the form opens
    ''' without the theme.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        _Disposed = False
        _EPSCalcParam = Nothing

        ' Den Themenbehandler anwerfen sonst sehen die Cols kacke aus
        If modThemeZeug.RegisterTheme("QualeviaEPSCalc") = False Then
            If modDebug.IsDesignNET() Then
                MsgBox("Beim Laden des passenden Themes zum bpEPSCalc ist ein Feher aufgetreten." & vbNewLine _
                & "Möglicherweise fehlt die datei ""QualeviaEPSCalc.c1theme"" im PROGRAMM-Pfad Unterverzeichnis ""Styles""." & vbNewLine _
                & "Oder der Name des Themes in der XML-Datei ""QualeviaEPSCalc.c1theme"" differiert von ""QualeviaEPSCalc"".", _
                        MsgBoxStyle.Information, "bp_EPSCalc.dll")
            End If
        End If

    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Dispose() wird aufgerufen, wenn Sie die Ressourcen des Objekts löschen wollen.
        Dispose(True)
        GC.SuppressFinalize(Me) ' Finalize() wird durch SuppressFinalize() aufgerufen, damit der Garbage Collector verhindert, dass der Aufruf ausgeführt wird Finalize(). 
    End Sub
    ''' <summary>
    ''' Shows the window modally on the caller's thread and returns nAction as it stands after the
    ''' form is gone.
    ''' </summary>
    Public Function Show() As Integer
        ' Parameters must be assigned before Show.
        If IsNothing(_EPSCalcParam) Then
            Throw New NullReferenceException
        End If

        ' The window runs on the caller's thread. On a worker thread, while the caller pumps
        ' messages with DoEvents, two threads read the X events at once, and libX11 crashes (Mono).
        DoShowForm()

        Return _EPSCalcParam.nAction
    End Function

    ''' <summary>
    ''' With bDontShowGrid the grid is exported directly and the column layout is not saved.
    ''' Otherwise the layout is saved only after the modal dialog closes.
    ''' </summary>
    Private Sub DoShowForm()
        Dim MfrmMain As frmMain

        MfrmMain = New frmMain(Me)

        Try
            ' Alle Daten reinstopfen
            LoadDataToFlex(MfrmMain.Flex)
            MfrmMain.Text = $"{ModAllgTranNet.Trt("Preisspiegel")}: {_EPSCalcParam.sProjekt}_{_EPSCalcParam.sLv}"
            MfrmMain.DoUpdateRibbon()
            MfrmMain.Flex.Font = New Font(_EPSCalcParam.sFont, _EPSCalcParam.sgFontSize)
            If EPSCalcParam.bDontShowGrid = False Then
                ' Show() und Dialog(). Je nach dem soll es modal sein oder nicht.
                MfrmMain.ShowDialog()
                ' Saving ohne anzeigen
                SaveFlexConfig(MfrmMain.Flex)
            Else
                MfrmMain.ExportAs()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            MfrmMain.Dispose()
            MfrmMain = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Columns are built before the data is filled, and formula templates are resolved after the
    ''' data. Width optimisation runs last, once all cell content is in place.
    ''' </summary>
    Private Sub LoadDataToFlex(ByVal AFlexCalcGrid As FlexCalcGrid)

        ' The tag "LOAD_AGAIN_ORIG" passes True as ADefault. SaveFlexConfig passes the same flag,
        ' so saving uses the same mode as loading.
        MakeColumns(AFlexCalcGrid, _EPSCalcParam.sEPSTag = "LOAD_AGAIN_ORIG")
        FillData(AFlexCalcGrid)

        ResolveFormulaTemplates(AFlexCalcGrid)
        SetGridProperties(AFlexCalcGrid)

        OptimizeColumnsWidth(AFlexCalcGrid)
    End Sub

    ''' <summary>
    ''' Each step catches and shows its own exception, so a failure in one step does not stop the
    ''' steps after it.
    ''' </summary>
    Private Sub FillData(ByVal AFlexCalcGrid As FlexCalcGrid)
        Dim clsFG As clsFlexCalcGridFillData = New clsFlexCalcGridFillData(Me)
        Try
            clsFG.Execute(AFlexCalcGrid)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            clsFG.Dispose()
            clsFG = Nothing
        End Try
    End Sub
    Private Sub MakeColumns(ByVal AFlexCalcGrid As FlexCalcGrid, Optional ByVal ADefault As Boolean = False)
        Dim clsFG As clsFlexCalcGridMakeColumns = New clsFlexCalcGridMakeColumns(Me)
        Try
            clsFG.Execute(AFlexCalcGrid, ADefault)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            clsFG.Dispose()
            clsFG = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' ReadOnly is the inverse of bAllowEditing. With the default False, the grid is read-only.
    ''' </summary>
    Private Sub SetGridProperties(ByVal AFlexCalcGrid As FlexCalcGrid)
        Dim clsFG As clsFlexCalcGridProps = New clsFlexCalcGridProps(AFlexCalcGrid)
        clsFG.ReadOnly = Not _EPSCalcParam.bAllowEditing
    End Sub
    Private Sub SaveFlexConfig(ByVal AFlexCalcGrid As FlexCalcGrid)
        Dim clsFG As clsFlexCalcGridMakeColumns = New clsFlexCalcGridMakeColumns(Me)
        Try
            clsFG.SaveColumnWith(AFlexCalcGrid, _EPSCalcParam.sEPSTag = "LOAD_AGAIN_ORIG")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            clsFG.Dispose()
            clsFG = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Cleanup runs at most once and only when called from Dispose(). _Disposed is set in both
    ''' cases.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me._Disposed Then
            If disposing Then
                CleanUp()
            End If
        End If
        Me._Disposed = True
    End Sub

    ''' <summary>
    ''' Also tears down the translation server used by Trt for the form title.
    ''' </summary>
    Private Sub CleanUp()
        _EPSCalcParam = Nothing
        ModAllgTranNet.DestroyTranslateServer()
    End Sub
    Private Sub OptimizeColumnsWidth(ByVal AFlexCalcGrid As FlexCalcGrid)
        Dim clsFG As clsFlexCalcGridProps = New clsFlexCalcGridProps(AFlexCalcGrid)
        clsFG.OptimizeColumnsWidth()
    End Sub

    Private Sub ResolveFormulaTemplates(ByVal AFlexCalcGrid As FlexCalcGrid)
        Dim clsFG As clsFlexCalcGridFormulaTemplateResolver = New clsFlexCalcGridFormulaTemplateResolver(Me)
        Try
            clsFG.Execute(AFlexCalcGrid)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            clsFG.Dispose()
            clsFG = Nothing
        End Try
    End Sub

    Protected _Disposed As Boolean
End Class
