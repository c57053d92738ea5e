' Shows a project's cost positions in separate grid tabs, one per grouping view the caller selects
' (LB, the DIN variants, free cost groups, AKS). The constructor stores the seven view flags and
' removes every tab page whose flag is off. fillFlexGrids then walks the pages that remain and
' dispatches by page name to a small routine per view. Each of those routines calls fillFlex with
' a group key, which initialises the grid and then fills it with data. As a result, which grids
' get filled depends entirely on the tabs the constructor left in place. getKoKostenGrpHead loads
' a cost-group header by name and yields Nothing when no stored record matches.
Partial Public Class frmAnsichtLB_DIN
    Inherits System.Windows.Forms.Form

#Region "Member deklarieren"

    ''' <summary>
    ''' These flags are set once in the constructor and only decide which tab pages survive; after
    ''' that, filling is driven by the remaining pages, not by the flags.
    ''' </summary>
    Private _NachLB As Boolean = False
    Private _NachDIN18 As Boolean = False

    Private _NachDIN06 As Boolean = False
    Private _NachDIN93 As Boolean = False
    Private _NachDIN81 As Boolean = False

    Private _NachFreieKG As Boolean = False
    Private _NachAKS As Boolean = False


    ''' <summary>
    ''' Each semicolon-separated entry pairs a column key with three comma-separated values; the
    ''' keys include one number column per grouping view, matching the seven tabs.
    ''' </summary>
    Private sC1FlexGridXXX_Voreinstellung As String = "FIXEDCOL:25,0,True;" & "NR:103,1,True;" & "BEZEICHNUNG:208,2,True;" & "POSTYP:57,3,True;" & "LBNR:55,4,True;" & "DIN18NR:55,5,True;" & "DIN06NR:55,6,True;" & "DIN93NR:55,7,True;" & "DIN81NR:55,8,True;" & "FREIENR:55,9,True;" & "AKSNR:55,10,True;" & "DIMENSION:57,11,True;" & "GPSCHAETZ:70,12,True;" & "MENGE:72,13,True;" & "EP:70,14,True"

#End Region

#Region "Ereignisprozeduren - Sub New(), Resize, Load, Closing 22.11.2018"

    Public Sub New(parKoBKBNet As cKoBKBNet, parNachLB As Boolean, parNachDIN18 As Boolean, parNachDIN06 As Boolean, parNachDIN93 As Boolean, parNachDIN81 As Boolean, parNachFreieKG As Boolean, parNachAKS As Boolean)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.TabControlAnsichten.Dock = DockStyle.Fill

        ' Each grid fills its own tab page, and the tab control fills the form, so grids resize
        ' with the window.
        Me.C1FlexGridLB.Dock = DockStyle.Fill
        Me.C1FlexGridDIN18.Dock = DockStyle.Fill
        Me.C1FlexGridDIN06.Dock = DockStyle.Fill
        Me.C1FlexGridDIN93.Dock = DockStyle.Fill
        Me.C1FlexGridDIN81.Dock = DockStyle.Fill
        Me.C1FlexGridFreieKG.Dock = DockStyle.Fill
        Me.C1FlexGridAKS.Dock = DockStyle.Fill


        ' If parKoBKBNet is Nothing, _KoProjekt is not set here and the caption keeps its designer
        ' text; the free-group tab is then removed below even when parNachFreieKG is True.
        _KoBKBNet = parKoBKBNet
        If Not (_KoBKBNet Is Nothing) Then
            _KoProjekt = parKoBKBNet.KoProjektParent
            Me.Text = ModAllgTranNet.Trt("Übersicht(en)") & " " & ModAllgTranNet.Trt("für") & " " & _KoBKBNet.Bezeichnung
        End If

        _NachLB = parNachLB
        _NachDIN18 = parNachDIN18


        _NachDIN06 = parNachDIN06
        _NachDIN93 = parNachDIN93
        _NachDIN81 = parNachDIN81

        _NachFreieKG = parNachFreieKG
        _NachAKS = parNachAKS

#Region "Tabseiten entfernen die nicht benötigt werden"

        '   entferne Tabpages, die nicht benötgt oder weggelassen werden sollen:

        If Not _NachAKS Then
            ' Each removal is guarded by Contains, so a page that is already gone is simply
            ' skipped.
            If Me.TabControlAnsichten.TabPages.Contains(TabPageAKS) Then
                Me.TabControlAnsichten.TabPages.Remove(TabPageAKS)
            End If
        End If

        If Not _NachFreieKG Then
            If Me.TabControlAnsichten.TabPages.Contains(TabPageFreieKG) Then
                Me.TabControlAnsichten.TabPages.Remove(TabPageFreieKG)
            End If

        Else
            If Me.TabControlAnsichten.TabPages.Contains(TabPageFreieKG) Then
                ' The free-group tab needs both the flag and a non-blank project name; OrElse
                ' stops before KGFrei_Name1 is read when _KoProjekt is Nothing. For example, a
                ' flag of True with a name of "  " trims to "" and the page is removed.
                If _KoProjekt Is Nothing OrElse _KoProjekt.KGFrei_Name1 Is Nothing OrElse _KoProjekt.KGFrei_Name1.Trim = "" Then
                    Me.TabControlAnsichten.TabPages.Remove(TabPageFreieKG)
                Else
                    ' The tab caption takes the project's own name for its free cost groups.
                    Me.TabPageFreieKG.Text = _KoProjekt.KGFrei_Name1
                End If

            End If
        End If

        If Not _NachDIN81 Then
            If Me.TabControlAnsichten.TabPages.Contains(TabPageDIN81) Then
                Me.TabControlAnsichten.TabPages.Remove(TabPageDIN81)
            End If
        End If
        If Not _NachDIN93 Then
            If Me.TabControlAnsichten.TabPages.Contains(TabPageDIN93) Then
                Me.TabControlAnsichten.TabPages.Remove(TabPageDIN93)
            End If
        End If
        If Not _NachDIN06 Then
            If Me.TabControlAnsichten.TabPages.Contains(TabPageDIN06) Then
                Me.TabControlAnsichten.TabPages.Remove(TabPageDIN06)
            End If
        End If

        If Not _NachDIN18 Then
            If Me.TabControlAnsichten.TabPages.Contains(TabPageDIN18) Then
                Me.TabControlAnsichten.TabPages.Remove(TabPageDIN18)
            End If
        End If

        If Not _NachLB Then
            If Me.TabControlAnsichten.TabPages.Contains(TabPageLB) Then
                Me.TabControlAnsichten.TabPages.Remove(TabPageLB)
            End If
        End If

#End Region


    End Sub

#End Region

#Region "Grid füllen"
    Public Sub fillFlexGrids()
        Dim mTabPage As TabPage

        ' Pages are visited in tab order, and both sides are upper-cased so the comparison ignores
        ' case; a page with any other name is skipped without error.
        For Each mTabPage In Me.TabControlAnsichten.TabPages
            Select Case mTabPage.Name.ToUpper
                Case "TabPageLB".ToUpper
                    fillFlexLB()
                Case "TabPageDIN18".ToUpper
                    fillFlexDIN18()
                Case "TabPageDIN06".ToUpper
                    fillFlexDIN06()
                Case "TabPageDIN93".ToUpper
                    fillFlexDIN93()
                Case "TabPageDIN81".ToUpper
                    fillFlexDIN81()
                Case "TabPageFreieKG".ToUpper
                    fillFlexFreieKG()
                Case "TabPageAKS".ToUpper
                    fillFlexAKS()
            End Select
        Next


        ' After filling, the first remaining page is shown; if every flag was False, no page is
        ' left and nothing is selected.
        If Me.TabControlAnsichten.TabPages.Count > 0 Then
            Me.TabControlAnsichten.SelectedTab = Me.TabControlAnsichten.TabPages.Item(0)

        End If
    End Sub


    ''' <summary>
    ''' The same key goes first to initFlex and then to fillDataIntoFlex, so both steps work on the
    ''' same view.
    ''' </summary>
    Private Sub fillFlex(parKostenGrpHeadNameBzwFreieKG As String)

        initFlex(parKostenGrpHeadNameBzwFreieKG)


        Me.fillDataIntoFlex(parKostenGrpHeadNameBzwFreieKG)

    End Sub

    Private Sub fillFlexLB()
        fillFlex("LB")

    End Sub

    Private Sub fillFlexDIN18()
        fillFlex("DIN18")

    End Sub

    Private Sub fillFlexDIN06()
        fillFlex("DIN06")

    End Sub

    Private Sub fillFlexDIN93()
        fillFlex("DIN93")

    End Sub

    Private Sub fillFlexDIN81()
        fillFlex("DIN81")

    End Sub

    ''' <summary>
    ''' Unlike the other views, this one passes its key upper-cased ("FREIEKG"), while the others
    ''' pass mixed-case keys such as "DIN18".
    ''' </summary>
    Private Sub fillFlexFreieKG()
        '  FreieKostengruppen        KostenGrpHead.Name = "FreieKG"
        ' steht in KoPosition.relevanteKGDetailbezeichnung
        fillFlex("FreieKG".ToUpper)

    End Sub

    Private Sub fillFlexAKS()
        '  AKS        KostenGrpHead.Name = "AKS"
        ' steht in KoPosition.relevanteKGDetailbezeichnung
        fillFlex("AKS")

    End Sub


    ''' <summary>
    ''' A new header gets the name and is loaded; it is returned only when its ID is above zero, so
    ''' an unknown name yields Nothing. Exceptions are caught, a message box appears only when
    ''' bIstEntwicklungNET is True, and the result is still Nothing, so callers must check for it.
    ''' </summary>
    Private Function getKoKostenGrpHead(parKostenGrpHeadName As String) As cKoKostenGrpHead
        ' liefert die KoKostenGrpHead zum Namen parKostenGrpHeadName
        Dim mKoKostenGrpHead As cKoKostenGrpHead = Nothing
        Try
            Dim mKoKostenGrpHead_1 As New cKoKostenGrpHead
            mKoKostenGrpHead_1.Name = parKostenGrpHeadName
            mKoKostenGrpHead_1.Laden()
            If mKoKostenGrpHead_1.ID > 0 Then
                mKoKostenGrpHead = mKoKostenGrpHead_1
            End If
        Catch ex As Exception
            If bIstEntwicklungNET() Then
                MsgBox("getKoKostenGrpHead: " & ex.Message, Microsoft.VisualBasic.MsgBoxStyle.SystemModal, "frmAnsichtLB_DIN (KPL + ELE)")
            End If
        End Try
        Return mKoKostenGrpHead

    End Function

#End Region

End Class
