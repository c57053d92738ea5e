' Wraps the project tree dialog and project creation for a calling program. A caller sets the In…
' properties and then calls ShowTree, which copies them into a frmProjTree, shows it modally, and
' copies the window position, the size and the OutAufrufparameter string back. CreateProjekt
' checks the current project count against InMaxAnzProjs before it hands creation to clsCreaProj,
' and it keeps that object's OutAufrufparameter on success. The constructor makes sure the project
' database exists and has a root structure node. CallBeforeSetNothing tears down the license and
' translate servers.
Option Strict Off
Option Explicit On

Imports bp_CreateProjekt
Imports System.Runtime.InteropServices
Imports Qualevia.Allgemein.DB

Public Class clsProjTree
    Public ReadOnly Property OutAufrufparameter() As String
        Get
            OutAufrufparameter = mvarOutAufrufparameter
        End Get
    End Property

    Public Property InIsStudent() As Boolean
        Get
            InIsStudent = mvarInIsStudent
        End Get
        Set(ByVal Value As Boolean)
            mvarInIsStudent = Value
        End Set
    End Property


    Public Property InProjektIdToPositionTo() As Integer
        Get
            InProjektIdToPositionTo = mvarInProjektIdToPositionTo
        End Get
        Set(ByVal Value As Integer)
            mvarInProjektIdToPositionTo = Value
        End Set
    End Property


    Public Property InFormPosX() As Integer
        Get
            InFormPosX = mvarInFormPosX
        End Get
        Set(ByVal Value As Integer)
            mvarInFormPosX = Value
        End Set
    End Property


    Public Property InFormPosY() As Integer
        Get
            InFormPosY = mvarInFormPosY
        End Get
        Set(ByVal Value As Integer)
            mvarInFormPosY = Value
        End Set
    End Property

    Public Property InFormHeight() As Integer
        Get
            InFormHeight = mvarInFormHeight
        End Get
        Set(ByVal Value As Integer)
            mvarInFormHeight = Value
        End Set
    End Property

    Public Property InFormWidth() As Integer
        Get
            InFormWidth = mvarInFormWidth
        End Get
        Set(ByVal Value As Integer)
            mvarInFormWidth = Value
        End Set
    End Property


    Public Property InMaxAnzProjs() As Integer
        Get
            InMaxAnzProjs = mvarInMaxAnzProjs
        End Get
        Set(ByVal Value As Integer)
            mvarInMaxAnzProjs = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the dialog closes with an empty OutAufrufparameter, and True otherwise.
    ''' The position and size are written back into the fields, so the next ShowTree on the same
    ''' instance reopens the form where the user left it.
    ''' </summary>
    Public Function ShowTree(ByVal parStartmenueMenuKonstante As Integer) As Boolean
        ShowTree = True

        Dim objProjTree As New frmProjTree
        objProjTree.StartmenueKonstante = parStartmenueMenuKonstante
        objProjTree.InIsStudent = mvarInIsStudent
        objProjTree.InProjektIdToPositionTo = mvarInProjektIdToPositionTo
        objProjTree.InFormPosX = mvarInFormPosX
        objProjTree.InFormPosY = mvarInFormPosY
        objProjTree.InFormWidth = mvarInFormWidth
        objProjTree.InFormHeight = mvarInFormHeight
        objProjTree.InMaxAnzProjs = mvarInMaxAnzProjs

        objProjTree.ShowDialog()

        ' The form's properties are read after ShowDialog returns and before Dispose, because they
        ' are only available while the form still exists.
        mvarInFormPosX = objProjTree.InFormPosX
        mvarInFormPosY = objProjTree.InFormPosY

        mvarInFormWidth = objProjTree.InFormWidth
        mvarInFormHeight = objProjTree.InFormHeight

        mvarOutAufrufparameter = objProjTree.OutAufrufparameter
        objProjTree.Dispose()

        If mvarOutAufrufparameter = "" Then
            ShowTree = False
        End If
    End Function

    ''' <summary>
    ''' Returns the new project ID, or 0 when the limit blocks creation or clsCreaProj returns an ID
    ''' of 0 or less. For example, with InMaxAnzProjs = 5 and 5 existing projects, a message appears
    ''' and 0 is returned. With InMaxAnzProjs = 0, no limit is checked.
    ''' </summary>
    Public Function CreateProjekt(ByVal parStukturfilterID As Integer) As Integer

        CreateProjekt = 0

        Dim lAktProjektAnzahl As Integer
        lAktProjektAnzahl = lGetProjektAnzahl()

        If mvarInMaxAnzProjs > 0 Then
            If (lAktProjektAnzahl >= mvarInMaxAnzProjs) Then
                MsgBox(Trt("Maximale Projektanzahl überschritten! ") + Trt(" Anz.: ") + CStr(mvarInMaxAnzProjs) + vbNewLine + Trt("Projekt kann nicht angelegt werden.") + vbNewLine _
                    + vbNewLine + Trt("Eine unbegrenzte Anzahl steht Ihnen bei der Professional-Edition zur Verfügung.") + vbNewLine + Trt("Bitte wenden Sie sich an unseren Vertrieb!"), _
                    vbSystemModal Or vbInformation, Trt("Projekte-Maximum überschritten"))
                Exit Function
            End If
        End If

        Dim rCreaProj As clsCreaProj
        ' The concrete clsCreaProjClass is held through the clsCreaProj type, so it can be
        ' released below as a COM object.
        rCreaProj = New clsCreaProjClass
        rCreaProj.StrukFilterID = parStukturfilterID

        Dim lID As Integer = rCreaProj.CreateProjekt(parStukturfilterID)

        ' OutAufrufparameter is only replaced on success. A failed attempt leaves the value from
        ' an earlier call in place.
        If lID > 0 Then
            mvarOutAufrufparameter = rCreaProj.OutAufrufparameter
            CreateProjekt = lID
        End If

        ' The release runs whether or not creation succeeded. It happens only when the object
        ' really is a COM wrapper.
        If Marshal.IsComObject(rCreaProj) Then Marshal.ReleaseComObject(rCreaProj)
        rCreaProj = Nothing

    End Function

    ''' <summary>
    ''' Does no real work. Calling it forces this assembly to load, and it returns True unless the
    ''' Sleep throws.
    ''' </summary>
    Public Function JustToLoadThisDll() As Boolean
        JustToLoadThisDll = False

        Try
            Threading.Thread.Sleep(1)
            JustToLoadThisDll = True
        Catch ex As Exception
            JustToLoadThisDll = False
        End Try
    End Function

    ''' <summary>
    ''' Ensures the project database and structure file exist, then adds a root node when the table
    ''' has no entry with ParentKey &lt;= 0.
    ''' </summary>
    Public Sub New()
        Dim strPfadProjDB As String = WinPfad("Projekt", False) & "PROJEKT.BP3DB"
        Dim strPfadStrukDB As String = "PRJSTRUK.BP3DB"

        DateiVorhandenOrStruktur(strPfadProjDB, strPfadStrukDB)

        Dim rVorhanden As New cBaseProjektverwaltung
        Dim strSql As String

        strSql = "SELECT COUNT(*) AS STRUKTURANZ FROM Projektverwaltung WHERE ParentKey <= 0"
        Dim collHashtable As List(Of Hashtable)
        ' The count is read from the first returned row. A Nothing result or an empty list leaves
        ' blnToInsert False, so nothing is inserted in that case.
        collHashtable = BPDBEngine.SetUpSELECT(rVorhanden.FullDatabaseName, strSql)

        Dim hashTab As Hashtable
        Dim blnToInsert As Boolean = False
        If collHashtable Is Nothing = False Then
            If collHashtable.Count > 0 Then
                hashTab = collHashtable(0)
                If IsDBNull(hashTab("STRUKTURANZ")) = False Then
                    If CInt(hashTab("STRUKTURANZ")) = 0 Then
                        'Strukturfilterwurzel darf nicht gelöscht werden
                        '--> als notwendiger Startnoden einfügen
                        blnToInsert = True
                    End If
                Else
                    'wertlos
                    blnToInsert = True
                End If
            End If
        End If

        If blnToInsert = True Then
            ' The new root gets ParentKey 0, which the query above counts as a root, so a later
            ' construction will not insert it again.
            rVorhanden.StrukturBez = "Projektorganisation"
            rVorhanden.ParentKey = 0
            rVorhanden.LFDNR = 0
            rVorhanden.ProjektVorhanden = False
            rVorhanden.Aktualisierung = Date.Now
            rVorhanden.LastUser = 0
            rVorhanden.Speichern()
        End If

        rVorhanden = Nothing
        hashTab = Nothing
    End Sub

    Public Sub CallBeforeSetNothing()

        ' Tears down the license server and then the translate server, and pauses 200 ms after
        ' both calls.
        DestroyLicenseServer()

        DestroyTranslateServer()

        System.Threading.Thread.Sleep(200)

    End Sub
#Region "Properties ProjektTree"

    'lokale Variable(n) zur Eigenschaftenspeicherung
    Private mvarOutAufrufparameter As String = ""
    ''' <summary>
    ''' All inputs default to 0 or False. An InMaxAnzProjs of 0 turns off the project limit in
    ''' CreateProjekt.
    ''' </summary>
    Private mvarInIsStudent As Boolean = False
    Private mvarInProjektIdToPositionTo As Integer = 0
    Private mvarInFormPosX As Integer = 0
    Private mvarInFormPosY As Integer = 0
    Private mvarInFormHeight As Integer = 0
    Private mvarInFormWidth As Integer = 0
    Private mvarInMaxAnzProjs As Integer = 0

#End Region


End Class
