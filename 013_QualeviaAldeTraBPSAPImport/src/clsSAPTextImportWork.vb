' Holds one parsed line of an SAP text import in its properties and writes it into the project,
' PSP header and detail, and cost group header and detail tables. The methods share state through
' fields: makeProject sets ProjektID and MerkProjektNr, makePSP_Header sets PSP_Header_ID, and
' makeKostenGRP_Header sets KostenGrpHead_ID, so these must run before the methods that read those
' values. A level-2 row sets Bauteil, and deeper rows cut the project number and that Bauteil off
' their SAP ID to get the DIN number. cleanImportStatus empties every detail status,
' makePSP_Detail marks each row it sees as "OK", and KillNull deletes the rows still left empty.
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB
Imports System.Text
Imports System.IO

Friend Class clsSAPTextImportWork
    Private myUser As New clsMyUser
    ''' <summary>
    ''' DIN numbers already handled in this run, indexed by hierarchy level, so that a deeper row
    ''' can find its parent at the level above. Indexes 0 to 5 exist, and a higher level throws.
    ''' </summary>
    Private MerkArrDinNr(5) As String
    Private mvarSAPIDNummer As String
    Private mvarProjektBezeichnung As String
    Private mvarErfasser As String
    Private mvarErfassungsDatum As String
    Private mvarProjektleiterName As String
    Private mvarHierarchiestufe As String
    Private mvarSystemStatus As String
    Private mvarImportDateiName As String
    Private mvarProjektID As Integer
    Private mvarPSP_Header_ID As Integer
    Private mvarKostenGrpHead_ID As Integer
    Private mvarMwst As Double
    Private mvarDin_Nr As String
    Private mvarBauteil As String
    Private mvarMerkProjektNr As String
    Private mvarHinweis As String
    Private mvarParentDIN_Nr As String

    Private mvarisGlobalError As Boolean
    ''' <summary>
    ''' Highest numeric Bauteil seen by makePSP_Detail.
    ''' </summary>
    Private mvarMaxBTNr As Integer

    Public Property isGlobalError() As Boolean
        Get
            Return Me.mvarisGlobalError
        End Get
        Set(ByVal value As Boolean)
            Me.mvarisGlobalError = value
        End Set
    End Property
    Public Property MerkProjektNr() As String
        Get
            Return Me.mvarMerkProjektNr
        End Get
        Set(ByVal value As String)
            Me.mvarMerkProjektNr = value
        End Set
    End Property

    Public Property Bauteil() As String
        Get
            Return Me.mvarBauteil
        End Get
        Set(ByVal value As String)
            Me.mvarBauteil = value
        End Set
    End Property
    Public Property MaxBTNr() As Integer
        Get
            Return Me.mvarMaxBTNr
        End Get
        Set(ByVal value As Integer)
            Me.mvarMaxBTNr = value
        End Set
    End Property

    Public Property Din_Nr() As String
        Get
            Return Me.mvarDin_Nr
        End Get
        Set(ByVal value As String)
            Me.mvarDin_Nr = value
        End Set
    End Property
    Public Property Mwst() As Double
        Get
            Return Me.mvarMwst
        End Get
        Set(ByVal value As Double)
            Me.mvarMwst = value
        End Set
    End Property
    Public Property KostenGrpHead_ID() As Integer
        Get
            Return Me.mvarKostenGrpHead_ID
        End Get
        Set(ByVal value As Integer)
            Me.mvarKostenGrpHead_ID = value
        End Set
    End Property
    Public Property ImportDateiName() As String
        Get
            Return Me.mvarImportDateiName
        End Get
        Set(ByVal value As String)
            Me.mvarImportDateiName = value
        End Set
    End Property
    Public Property Erfasser() As String
        Get
            Return Me.mvarErfasser
        End Get
        Set(ByVal value As String)
            Me.mvarErfasser = value
        End Set
    End Property
    Public Property ErfassungsDatum() As String
        Get
            Return Me.mvarErfassungsDatum
        End Get
        Set(ByVal value As String)
            Me.mvarErfassungsDatum = value
        End Set
    End Property
    Public Property ProjektleiterName() As String
        Get
            Return Me.mvarProjektleiterName
        End Get
        Set(ByVal value As String)
            Me.mvarProjektleiterName = value
        End Set
    End Property
    Public Property Hierarchiestufe() As String
        Get
            Return Me.mvarHierarchiestufe
        End Get
        Set(ByVal value As String)
            Me.mvarHierarchiestufe = value
        End Set
    End Property
    Public Property SystemStatus() As String
        Get
            Return Me.mvarSystemStatus
        End Get
        Set(ByVal value As String)
            Me.mvarSystemStatus = value
        End Set
    End Property
    Public Property PSP_Header_ID() As Integer
        Get
            Return Me.mvarPSP_Header_ID
        End Get
        Set(ByVal value As Integer)
            Me.mvarPSP_Header_ID = value
        End Set
    End Property

    Public Property ProjektID() As Integer
        Get
            Return Me.mvarProjektID
        End Get
        Set(ByVal value As Integer)
            Me.mvarProjektID = value
        End Set
    End Property

    Public Property SAPIDNummer() As String
        Get
            Return Me.mvarSAPIDNummer
        End Get
        Set(ByVal value As String)
            Me.mvarSAPIDNummer = value
        End Set
    End Property

    Public Property ProjektBezeichnung() As String
        Get
            Return Me.mvarProjektBezeichnung
        End Get
        Set(ByVal value As String)
            Me.mvarProjektBezeichnung = value
        End Set
    End Property

    Public Property Hinweis() As String
        Get
            Return Me.mvarHinweis
        End Get
        Set(ByVal value As String)
            Me.mvarHinweis = value
        End Set
    End Property

    Public Property ParentDIN_Nr() As String
        Get
            Return Me.mvarParentDIN_Nr
        End Get
        Set(ByVal value As String)
            Me.mvarParentDIN_Nr = value
        End Set
    End Property
    ''' <summary>
    ''' Creates the project if ProNr is not found. An existing project takes ProjektBezeichnung as its
    ''' ProBez, and is saved, only when the first 40 characters of its stored ProBez differ from it.
    ''' </summary>
    Public Function makeProject() As Boolean
        Dim tmpProjekt As New cBaseProjekt()

        tmpProjekt.ProNr = SAPIDNummer
        tmpProjekt.ProBez = Me.ProjektBezeichnung
        tmpProjekt.KGFrei_Name1 = "GEWO_276"
        tmpProjekt.KGFrei_Name2 = ""
        ' Code point 8364 is the euro sign.
        tmpProjekt.ProWaehrung = ChrW(8364)
        tmpProjekt.ProMwst = Mwst
        tmpProjekt.Projektstatus = True
        tmpProjekt.Aktualisierung = Now()

        If tmpProjekt.Exist() > 0 Then
            tmpProjekt.Laden()
            If Left$(tmpProjekt.ProBez, 40) <> Me.ProjektBezeichnung Then
                tmpProjekt.ProBez = Me.ProjektBezeichnung
                tmpProjekt.Speichern()
            End If
        Else
            tmpProjekt.Speichern()
        End If
        ' makePSP_Header reads ProjektID, so this method must run first.
        Me.ProjektID = tmpProjekt.ID
        ' MakeBauteil and MakeDIN_NR use the length of this value to cut the project prefix off
        ' later SAP IDs.
        MerkProjektNr = SAPIDNummer
    End Function

    ''' <summary>
    ''' Loads the header by project ID. A PSPH_ID of 0 or less means no header was found, so the
    ''' ByRef flag reports it as new. The import fields are overwritten and saved either way.
    ''' </summary>
    Public Function makePSP_Header(Optional ByRef bPSP_HeaderWasNew As Boolean = False) As Boolean
        Dim tmpPSP_Header As New cBasePSPHeader()
        tmpPSP_Header.PSPH_ProjektID = Me.ProjektID
        tmpPSP_Header.Laden()
        If tmpPSP_Header.PSPH_ID <= 0 Then
            bPSP_HeaderWasNew = True
        Else
            bPSP_HeaderWasNew = False
        End If
        tmpPSP_Header.PSPH_KostenName = "GEWO_276"
        tmpPSP_Header.PSPH_ImportKennung = "GEWO_SAP"
        tmpPSP_Header.PSPH_ImportDatum = Now()
        tmpPSP_Header.PSPH_ImportDatei = ImportDateiName
        tmpPSP_Header.PSPH_ImportUser = myUser.UserName()
        tmpPSP_Header.PSPH_ImportStatus = "OK"     'Initial Status

        tmpPSP_Header.PSPH_ProErfasser = Erfasser
        tmpPSP_Header.PSPH_ProErfassDat = ErfassungsDatum
        tmpPSP_Header.PSPH_Projektleiter = ProjektleiterName

        tmpPSP_Header.Speichern()
        ' cleanImportStatus, KillNull and makePSP_Detail all filter on this ID.
        PSP_Header_ID = tmpPSP_Header.PSPH_ID
    End Function

    Public Function cleanImportStatus() As Boolean
        Dim mytmpPSPDetail As New cBasePSPDetail()
        ' Run before the details are processed, so that only rows re-marked "OK" in this run keep
        ' a status.
        Dim strCommand As String = "UPDATE PSPDETAIL SET PSPD_ImportStatus='' WHERE PSPD_HeaderID=" & PSP_Header_ID
        BPDBEngine.SetUpNonSELECT(mytmpPSPDetail.FullDatabaseName, strCommand)
    End Function

    Public Function SetImportStatus_OHNE_BT(Optional ByVal bOhneBT As Boolean = True) As Boolean
        Dim mytmpPSPDetail As New cBasePSPDetail()
        Dim strCommand As String
        Dim ImportStatus As String
        If bOhneBT = True Then
            ImportStatus = "OK" & ";" & "OHNE_BT"
        Else
            ImportStatus = "OK"
        End If
        ' The detail object is used here only for its database name. The update matches on the
        ' project ID, not on PSP_Header_ID.
        strCommand = "UPDATE PSPHEADER SET PSPH_ImportStatus='" & ImportStatus & "' WHERE PSPH_ProjektID=" & Me.ProjektID
        BPDBEngine.SetUpNonSELECT(mytmpPSPDetail.FullDatabaseName, strCommand)
    End Function

    Public Function KillNull() As Boolean

        Dim mytmpPSPDetail As New cBasePSPDetail()
        ' Must run after every makePSP_Detail call for the file. Otherwise rows not yet reached
        ' still have an empty status and are deleted.
        Dim strCommand As String = "DELETE FROM PSPDETAIL WHERE PSPD_ImportStatus='' AND PSPD_HeaderID=" & PSP_Header_ID
        BPDBEngine.SetUpNonSELECT(mytmpPSPDetail.FullDatabaseName, strCommand)

    End Function

    ''' <summary>
    ''' Passing True when the header was just created skips Laden, because a new header cannot have
    ''' any details yet.
    ''' </summary>
    Public Function makePSP_Detail(Optional ByVal bPSP_HeaderWasNew As Boolean = False) As Boolean
        Dim myTmpPSPDetail As New cBasePSPDetail()

        ' IsNumeric guards Int32.Parse. A non-numeric level skips Bauteil, and Val turns it into
        ' 0, which gives an empty DIN number.
        If IsNumeric(Hierarchiestufe) = True Then
            If Int32.Parse(Hierarchiestufe) = 2 Then
                Bauteil = MakeBauteil(Me.SAPIDNummer, Hierarchiestufe)
            End If
        End If
        Din_Nr = MakeDIN_NR(Me.SAPIDNummer, Hierarchiestufe)
        myTmpPSPDetail.PSPD_HeaderID = PSP_Header_ID
        myTmpPSPDetail.PSPD_Nr = SAPIDNummer
        If bPSP_HeaderWasNew = False Then
            myTmpPSPDetail.Laden()
        End If

        ' An existing row gets only its text, level and status updated, and its BT and KG stay as
        ' stored. Only a new row gets Bauteil and Din_Nr.
        If myTmpPSPDetail.PSPD_ID > 0 Then
            If Not myTmpPSPDetail.PSPD_Kt = ProjektBezeichnung OrElse _
                Not myTmpPSPDetail.PSPD_Status = SystemStatus OrElse _
                Not myTmpPSPDetail.PSPD_Stufe = CShort(Val(Hierarchiestufe)) Then
                'Änderungen Projektbezeichnung/Status/Hierarchiestufe
                myTmpPSPDetail.PSPD_Kt = ProjektBezeichnung
                myTmpPSPDetail.PSPD_Stufe = Val(Hierarchiestufe)
                myTmpPSPDetail.PSPD_Status = SystemStatus
                myTmpPSPDetail.PSPD_ImportStatus = "OK"
                myTmpPSPDetail.Speichern()
            Else
                'Sonst nur ImportStatus=OK
                myTmpPSPDetail.PSPD_ImportStatus = "OK"
                myTmpPSPDetail.Speichern()
            End If
        Else
            'Erwartungsgemäß neuladen geht nicht
            myTmpPSPDetail.PSPD_Kt = ProjektBezeichnung
            myTmpPSPDetail.PSPD_Stufe = Val(Hierarchiestufe)
            myTmpPSPDetail.PSPD_Status = SystemStatus
            myTmpPSPDetail.PSPD_ImportStatus = "OK"
            myTmpPSPDetail.PSPD_BT = Bauteil
            myTmpPSPDetail.PSPD_KG = Din_Nr
            myTmpPSPDetail.Speichern()
        End If
        ' Val makes the Bauteil "01" count as 1. An empty Bauteil gives 0 and so never raises the
        ' maximum.
        If Val(Bauteil) > MaxBTNr Then
            MaxBTNr = Val(Bauteil)
        End If
    End Function

    ''' <summary>
    ''' Reuses the "GEWO_276" cost group head only when it is found with a structure depth of 4.
    ''' Otherwise it fills in the fields and saves. The ByRef flag tells the caller which case
    ''' happened.
    ''' </summary>
    Public Function makeKostenGRP_Header(Optional ByRef bKostenGRP_HeaderWasNew As Boolean = False) As Boolean

        Dim tmpKostenGrpHead As New cBaseKostenGrpHead()
        tmpKostenGrpHead.Name = "GEWO_276"
        tmpKostenGrpHead.Laden()
        'Kann tmpKostenGrpHead.ID gefunden werden?
        If tmpKostenGrpHead.ID > 0 And tmpKostenGrpHead.StrukTiefe = 4 Then
            'Schön im Prinzip vorhanden
            bKostenGRP_HeaderWasNew = False
        Else
            bKostenGRP_HeaderWasNew = True
            tmpKostenGrpHead.Name = "GEWO_276"
            tmpKostenGrpHead.Bezeichnung = "ZENVIVO interne KG nach DIN 276"
            tmpKostenGrpHead.StrukTiefe = 4
            tmpKostenGrpHead.VonKunde = True
            tmpKostenGrpHead.Aktualisierung = Now()
            tmpKostenGrpHead.Speichern()
        End If
        ' makeKostenGRP_Detail uses this ID as HeadID.
        KostenGrpHead_ID = tmpKostenGrpHead.ID
    End Function

    Public Function makeKostenGRP_Detail(Optional ByVal collExistingGrpDetail As Collection = Nothing) As Boolean
        Dim tmpKostenGrpDetail As New cBaseKostenGrpDetail()
        Din_Nr = MakeDIN_NR(Me.SAPIDNummer, Hierarchiestufe)
        ' The entry is stored even when it is empty. For example, a level-2 row stores "" at index
        ' 2, and a following level-3 row then takes "" as its parent.
        MerkArrDinNr(Val(Hierarchiestufe)) = Din_Nr
        If Din_Nr <> "" Then
            ' A match in the caller's collection, on the DIN number and on the first 40 characters
            ' of the name ignoring case, returns early and skips the database lookup.
            If Not collExistingGrpDetail Is Nothing Then
                Dim CurrExistingGrpDetail As New cBaseKostenGrpDetail()
                For Each CurrExistingGrpDetail In collExistingGrpDetail
                    If CurrExistingGrpDetail.DINNummer = Din_Nr And _
                        UCase(Left(CurrExistingGrpDetail.Bezeichnung, 40)) = UCase(ProjektBezeichnung) Then
                        Return True
                    End If
                Next
            End If
            tmpKostenGrpDetail.HeadID = KostenGrpHead_ID
            tmpKostenGrpDetail.DINNummer = Din_Nr
            tmpKostenGrpDetail.Laden()
            ' Saves when no row exists for this head and DIN number, or when its stored name
            ' differs in its first 40 characters, ignoring case.
            If Not (tmpKostenGrpDetail.ID > 0 And _
               UCase(Left(tmpKostenGrpDetail.Bezeichnung, 40)) = UCase(ProjektBezeichnung)) Then
                tmpKostenGrpDetail.Bezeichnung = ProjektBezeichnung
                tmpKostenGrpDetail.MWSt = Mwst
                tmpKostenGrpDetail.Aktualisierung = Now()
                ' Level 3 is stored as Stufe 1, and level 4 as Stufe 2.
                tmpKostenGrpDetail.Stufe = Val(Hierarchiestufe) - 2
                ' A parent that is already stored is kept. Only an empty one is filled from the
                ' DIN number remembered one level up.
                If tmpKostenGrpDetail.ParentDINNummer = "" Then
                    tmpKostenGrpDetail.ParentDINNummer = MerkArrDinNr(Val(Hierarchiestufe) - 1)
                End If
                tmpKostenGrpDetail.Speichern()

            End If

        End If
    End Function

    ''' <summary>
    ''' Reads the whole file at once. Each element is one line without its line break, kept in file
    ''' order.
    ''' </summary>
    Public Function TXT2ListOfString(ByVal FullPath As String) As List(Of String)
        ' The file is ANSI (code page 1252). A missing file throws.
        ' An empty file gives an empty list.
        TXT2ListOfString = New List(Of String)
        'https://www.dotnetperls.com/streaming-file-read
        TXT2ListOfString.AddRange(File.ReadAllLines(FullPath, Encoding.GetEncoding(1252)))
    End Function

    ''' <summary>
    ''' Example: SAP ID "P100101300" with MerkProjektNr "P1001" and Bauteil "01" starts at position
    ''' 1+5+2=8 and gives "300". MerkProjektNr and Bauteil must be set before a level above 2
    ''' arrives, or .Length on Nothing throws.
    ''' </summary>
    Private Function MakeDIN_NR(ByVal sText As String, Hierarchiestufe As String) As String
        'DIN-Nummer ist mit Hierarchiestufe > 2 aus der SAPIDNummer
        'abzüglich ProjektIDNummer und Bauteil herauszulösen
        Dim DinNrStr As String = ""
        Dim HelpStr As String

        ' Val of an empty or non-numeric level is 0, so such rows get an empty DIN number.
        If CInt(Val(Hierarchiestufe)) > 2 Then
            'Irgendwelche ProjektID Merkmale ausklammern
            'z.B. Haltestellen
            DinNrStr = Mid(sText, 1 + MerkProjektNr.Length + Bauteil.Length)
            If InStr(DinNrStr, "-") > 0 Then
                ' When a hyphen is present, only what ParseStringRueck returns for index 0 is
                ' kept.
                HelpStr = ParseStringRueck(0, DinNrStr, "-", False, False)
                DinNrStr = HelpStr
            End If

        End If
        Return DinNrStr

    End Function

    Private Function MakeBauteil(ByVal sProNr As String, Hierarchiestufe As String) As String
        'Bauteil=Hier 2
        Dim BauteilStr As String
        ' This local String hides the Integer property ProjektID inside this function.
        Dim ProjektID As String = ""
        ProjektID = sProNr.Trim
        BauteilStr = ""

        If CInt(Val(Hierarchiestufe)) = 2 Then
            ' The ID after the project number: "P1001" gives "1" and "P10001" gives "01".
            BauteilStr = Mid(ProjektID, MerkProjektNr.Length + 1)
            ' Also sets the Bauteil property, which MakeDIN_NR reads for the deeper rows that
            ' follow.
            Bauteil = BauteilStr
        End If
        Return BauteilStr

    End Function

    Public Function PSP_Logging(sDateiname As String) As Boolean
        Dim MyPSP_Logging As New BPSAPLogging.clsPSPLogging()
        MyPSP_Logging.NOW_Datum_Zeit = Now.ToString
        MyPSP_Logging.Ausfuehrungsart = "Import PSP"
        MyPSP_Logging.PSP_DateiName = sDateiname
        ' isGlobalError must be set before this call, because it alone decides the logged status.
        If Me.isGlobalError = True Then
            MyPSP_Logging.Status = "Fehler"
        Else
            MyPSP_Logging.Status = "k.Fehler"
        End If
        MyPSP_Logging.Log_these_props()
    End Function

End Class
