' Runs a COM-visible session against an external catalogue server through
' dbduiFunctions.ProcessXML. Each private helper builds one small request document, sends it under
' the KatGUID of KatalogAktuell, and reads Status, Message and UserAbort from the response root;
' it signals failure by returning False or an empty string. ChooseDBDBauZKatalog (or a direct
' PropKatalogAktuell set) must come first, because every public workflow stops when KatalogAktuell
' is Nothing and every helper reads its KatGUID. The workflows chain the helpers in a fixed order
' (clear the RahmenLV, load it, optionally edit it, read it and its LBs back) and parse the
' replies into a fresh DBDRahmenVertrag. The two position workflows then clear, optionally import,
' edit and export the position list into a fresh DBDPosList, which callers read through
' PropRahmenVertrag and PropPosList.
Imports System.Xml

<ComClass("8fe1efbf-ddc0-4f5c-8ae5-a2f3a93dcb3e", "92fc9927-8c22-49e3-b31d-beee447825a7", _
"7dbea33b-3ff0-4750-807c-9e0edd79b38f")> Public Class XMLBauZ

    ''' <summary>
    ''' Used only in ChooseDBDBauZKatalog to release the unmanaged icon handle made by
    ''' Bitmap.GetHicon; Icon.FromHandle does not take ownership of that handle, so without this
    ''' call every dialog opening would leak one handle.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

#Region "Interface-Definition"

    '-- Dim Pointer to Class for calling functions
    Public Const ClassId As String = "8fe1efbf-ddc0-4f5c-8ae5-a2f3a93dcb3e"
    ''' <summary>
    ''' The three constants carry the same values as the ComClass attribute arguments above; change
    ''' them only together, or the published class and interface identities no longer match.
    ''' </summary>
    Public Const InterfaceId As String = "92fc9927-8c22-49e3-b31d-beee447825a7"
    Public Const EventsId As String = "7dbea33b-3ff0-4750-807c-9e0edd79b38f"

#End Region 'Interface-Definition

#Region "Objekt-Variable"

    '-- Public Objects
    Dim KatalogAktuell As DBDKatalog
    ''' <summary>
    ''' Replaced by a new instance at the start of every public workflow, before any check, so a
    ''' failed call still discards the previous contract and leaves an empty or partly filled object
    ''' behind.
    ''' </summary>
    Dim RahmenVertrag As DBDRahmenVertrag
    ''' <summary>
    ''' Only the two position workflows replace this; RahmenVertragNeu and RahmenVertragEdit leave
    ''' the previous position list untouched.
    ''' </summary>
    Dim PosList As DBDPosList

    '-- Private Objects
    Dim BauZ_GUID As String
    ''' <summary>
    ''' Read only for the message shown when the catalogue pinned by BauZ_GUID is no longer
    ''' installed; it plays no part in matching.
    ''' </summary>
    Dim BauZ_Name As String

#End Region 'Objekt-Variable

#Region "Properties"
    '-------------------------------------------------------------------------------------------
    '-- PROPERTIES
    '-------------------------------------------------------------------------------------------

    '-- Functions to change or give back properties of the object; in VB.NET they are implemented as public Properties in Class
    <System.Runtime.InteropServices.ComVisible(True)> Public Property PropKatalogAktuell() As DBDKatalog
        Get
            ' Nothing until a catalogue is chosen or set, and again after a failed or cancelled
            ' ChooseDBDBauZKatalog.
            PropKatalogAktuell = KatalogAktuell
        End Get
        Set(ByVal Value As DBDKatalog)
            ' Setting this directly skips ChooseDBDBauZKatalog; the workflows only test for
            ' Nothing, so any DBDKatalog with a usable KatGUID is accepted.
            KatalogAktuell = Value
        End Set
    End Property
    <System.Runtime.InteropServices.ComVisible(True)> Public ReadOnly Property PropRahmenVertrag() As _
        DBDRahmenVertrag
        Get
            ' Nothing before the first workflow call; afterwards it is the instance created by the
            ' most recent call, filled only if that call reached FillRahmenVertrag.
            PropRahmenVertrag = Me.RahmenVertrag
        End Get
    End Property
    <System.Runtime.InteropServices.ComVisible(True)> Public ReadOnly Property PropPosList() As _
        DBDPosList
        Get
            ' Nothing until RahmenLVPositionenNeu or RahmenLVPositionEdit has run; filled only
            ' when PosList_Edit succeeded.
            PropPosList = Me.PosList
        End Get
    End Property

    '-- only write
    <System.Runtime.InteropServices.ComVisible(True)> Public WriteOnly Property PropBauZ_GUID() As String
        Set(ByVal Value As String)
            ' An empty value makes ChooseDBDBauZKatalog offer the latest catalogue in a selection
            ' dialog when several are installed; a non-empty value makes it search silently for
            ' this exact KatGUID instead.
            BauZ_GUID = Value
        End Set
    End Property
    <System.Runtime.InteropServices.ComVisible(True)> Public WriteOnly Property PropBauZ_Name() As String
        Set(ByVal Value As String)
            BauZ_Name = Value
        End Set
    End Property


#End Region 'Properties

#Region "Functions"

    '-------------------------------------------------------------------------------------------
    '-- FUNCTIONS
    '-------------------------------------------------------------------------------------------

    '-- Functions are all defined as public Functions in Class; return can also be defined in Parameters
    <System.Runtime.InteropServices.ComVisible(True)> Public Function RahmenVertragNeu(ByVal parRahmenLVNr As String, _
        ByVal parRahmenLVName As String) As Boolean

        Dim locRahmenvertragOutXML As String
        Dim locRahmenvertragGetLBsXML As String

        ' Created before the catalogue check, so PropRahmenVertrag returns an empty object, not
        ' the previous contract, even when this call returns False at once.
        RahmenVertrag = New DBDRahmenVertrag

        If KatalogAktuell Is Nothing Then
            MsgBox("Kein STLB-BauZ-Katalog ausgewählt", MsgBoxStyle.Information, "Rahmenvertrag neu")
            Return False
        End If

        If RahmenLV_Clear() = False Then Return False

        ' The empty third argument makes RahmenLV_In omit the RahmenLV element, so the server
        ' starts from number and name alone.
        If RahmenLV_In(parRahmenLVNr, parRahmenLVName, "") = False Then Return False

        ' Reading back happens only after the user edit succeeded; a cancelled edit (UserAbort
        ' "Yes") or an error ends the call with False and the new contract stays empty.
        If RahmenLV_Edit() = True Then
            ' RahmenLV_Out and RahmenLV_GetLBs return "" after a failure; an empty contract
            ' read-out ends the call with False, while the GetLBs result is still passed on
            ' to FillRahmenVertrag.
            locRahmenvertragOutXML = RahmenLV_Out()
            If locRahmenvertragOutXML = "" Then Return False
            locRahmenvertragGetLBsXML = RahmenLV_GetLBs()
            Call Me.FillRahmenVertrag(locRahmenvertragOutXML, locRahmenvertragGetLBsXML)
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Follows the same sequence as RahmenVertragNeu, except that the stored DBD string is sent in
    ''' so the user edits the existing contract rather than a blank one.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> Public Function RahmenVertragEdit( _
        ByVal parRahmenLVNr As String, _
        ByVal parRahmenLVName As String, _
        ByVal parRahmenLVDBDStr As String) As Boolean

        Dim locRahmenvertragOutXML As String
        Dim locRahmenvertragGetLBsXML As String

        RahmenVertrag = New DBDRahmenVertrag

        If KatalogAktuell Is Nothing Then
            MsgBox("Kein STLB-BauZ-Katalog ausgewählt", MsgBoxStyle.Information, "Rahmenvertrag neu")
            Return False
        End If

        If RahmenLV_Clear() = False Then Return False

        ' parRahmenLVDBDStr is typically the text that FillRahmenVertrag stored in
        ' mvarRahmenLVDBDStr on an earlier call; an empty value behaves like RahmenVertragNeu.
        If RahmenLV_In(parRahmenLVNr, parRahmenLVName, parRahmenLVDBDStr) = False Then Return False

        If RahmenLV_Edit() = True Then
            locRahmenvertragOutXML = RahmenLV_Out()
            If locRahmenvertragOutXML = "" Then Return False
            locRahmenvertragGetLBsXML = RahmenLV_GetLBs()
            Call Me.FillRahmenVertrag(locRahmenvertragOutXML, locRahmenvertragGetLBsXML)
        Else
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Looks only in the top level of the SystemRoot directory. GetFiles with a name and no
    ''' wildcard can match that one file or nothing, so the Length = 1 test is the actual presence
    ''' check. An unset SystemRoot or an unreadable directory raises an exception to the caller
    ''' instead of returning False.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> Public Function IsDBDXMLInstalled() As Boolean
        Dim FileName As String = "dbdui.redirect.dll"
        Dim DirSysRoot As New System.IO.DirectoryInfo(Environment.GetEnvironmentVariable("SystemRoot"))
        Dim locFiles() As System.IO.FileInfo

        locFiles = DirSysRoot.GetFiles(FileName)

        If Not locFiles Is Nothing Then
            If locFiles.Length = 1 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Chooses KatalogAktuell from the installed "BauZ" catalogues. With none it becomes Nothing.
    ''' With exactly one, that one is taken without looking at BauZ_GUID. With several, a non-empty
    ''' BauZ_GUID selects the matching catalogue silently; otherwise a dialog preselecting the
    ''' latest catalogue lets the user pick. The result is True only when a catalogue ends up set.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Function ChooseDBDBauZKatalog() As Boolean

        Dim locKatalogs As DBDKatalogs
        Dim loc_Katalog As DBDKatalog
        Dim myForm As frmKatalogWahl
        Dim locFound As Boolean
        Dim locSymbol As Bitmap
        Dim locIcon As Icon

        locKatalogs = New DBDKatalogs
        locKatalogs.Fill("BauZ")

        ' No installed catalogue clears any earlier selection, so the function returns False.
        If locKatalogs.Items.Count = 0 Then
            KatalogAktuell = Nothing
        ElseIf locKatalogs.Items.Count = 1 Then
            ' A single catalogue wins even when BauZ_GUID names a different one; the GUID check
            ' below is never reached in that case.
            KatalogAktuell = locKatalogs.Items(1)
        Else

            'search GUID
            locFound = False
            ' An empty string counts as "no pinned catalogue"; any other value must equal a
            ' KatGUID exactly, with no fallback to the latest catalogue.
            If BauZ_GUID <> "" Then
                For Each loc_Katalog In locKatalogs.Items
                    If loc_Katalog.KatGUID = BauZ_GUID Then
                        KatalogAktuell = loc_Katalog
                        locFound = True
                        Exit For
                    End If
                Next
                ' KatalogAktuell is reset when no catalogue matches, so the function returns
                ' False.
                If Not locFound Then
                    KatalogAktuell = Nothing
                    MsgBox("STLB-BauZ Version: '" & BauZ_Name & "' mit der dieser Rahmenvertrag erstellt wurde ist nicht mehr installiert!!! Rahmenvertrag kann nicht mehr bearbeitet werden.", _
                        MsgBoxStyle.Information, "eltaVex")
                End If
            Else
                ' The latest catalogue only sets the preselected entry and the dialog icon; the
                ' final choice comes from the dialog.
                KatalogAktuell = locKatalogs.GetLatestKatalog("BauZ")

                ' KatIconPath must name a readable image file, otherwise the Bitmap constructor
                ' raises an exception and no dialog is shown.
                locSymbol = New Bitmap(KatalogAktuell.KatIconPath)
                myForm = New frmKatalogWahl
                ' The clone gives the form an icon that owns its own data, so the raw handle can
                ' be destroyed and the bitmap disposed straight away.
                Dim hIcon As IntPtr = locSymbol.GetHicon()
                locIcon = CType(Icon.FromHandle(hIcon).Clone(), Icon)
                DestroyIcon(hIcon)
                locSymbol.Dispose()
                myForm.Icon = locIcon
                ' Fill the combobox with the available DBD-catalogs
                For Each loc_Katalog In locKatalogs.Items
                    ' The catalogue objects themselves are added, so the text shown in the list
                    ' and the SelectedItem read back below are those same DBDKatalog instances.
                    myForm.ComboBoxKataloge.Items.Add(loc_Katalog)
                Next
                ' Take as default the latest Katalog
                myForm.ComboBoxKataloge.SelectedItem = KatalogAktuell
                ' Show form to choose catalog
                myForm.ShowDialog()
                ' based on user wahl fill corresponding Angebot
                If myForm.OkPressed Then
                    ' Whatever entry is selected when OK is pressed replaces the preselection;
                    ' cancelling clears KatalogAktuell so the caller gets False.
                    KatalogAktuell = myForm.ComboBoxKataloge.SelectedItem
                Else
                    ' don't do anything if user canceled
                    KatalogAktuell = Nothing
                End If
                ' The selection is read before disposal. The cloned icon is freed only after the
                ' form that used it.
                myForm.Dispose()
                locIcon.Dispose()
                myForm = Nothing
            End If
        End If

        If Not KatalogAktuell Is Nothing Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Loads the given contract without the interactive RahmenLV_Edit step, reads it back into a
    ''' new DBDRahmenVertrag, then opens the position list for editing with OneItemOnly="No". The
    ''' edited list is fetched as GAEB output and parsed into a new DBDPosList. Any step that fails
    ''' or is cancelled ends the call with False, and the objects built so far stay in place.
    ''' </summary>
    Public Function RahmenLVPositionenNeu(ByVal parRahmenLVNr As String, _
        ByVal parRahmenLVName As String, _
        ByVal parRahmenLVDBDStr As String) As Boolean

        Dim locRahmenvertragOutXML As String
        Dim locRahmenvertragGetLBsXML As String
        Dim locPosListGAEBOutXMLStr As String

        RahmenVertrag = New DBDRahmenVertrag
        ' Both result objects are replaced up front, so a failure at any later step leaves
        ' PropPosList empty rather than stale.
        PosList = New DBDPosList

        If KatalogAktuell Is Nothing Then
            MsgBox("Kein STLB-BauZ-Katalog ausgewählt", MsgBoxStyle.Information, "Rahmenvertrag neu")
            Return False
        End If

        If RahmenLV_Clear() = False Then Return False

        If RahmenLV_In(parRahmenLVNr, parRahmenLVName, parRahmenLVDBDStr) = False Then Return False

        ' Read straight after RahmenLV_In; an empty reply means the server call failed, and the
        ' method stops before FillRahmenVertrag could try to parse an empty string.
        locRahmenvertragOutXML = RahmenLV_Out()
        If locRahmenvertragOutXML = "" Then Return False
        locRahmenvertragGetLBsXML = RahmenLV_GetLBs()
        Call Me.FillRahmenVertrag(locRahmenvertragOutXML, locRahmenvertragGetLBsXML)

        ' The list is cleared after the contract is loaded, so the position edit starts empty and
        ' works in the context of this contract.
        If PosList_Clear() = False Then Return False

        ' False is sent as OneItemOnly="No"; RahmenLVPositionEdit passes True for a
        ' single-position edit.
        If PosList_Edit(False) = True Then
            locPosListGAEBOutXMLStr = PosList_GAEBOut()
            ' PosList_GAEBOut returns "" after an error, and that empty string is still handed to
            ' FillPositions; the call itself then still returns True.
            Call Me.FillPosList(locPosListGAEBOutXMLStr)
        Else
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Same contract loading as RahmenLVPositionenNeu, but before editing it imports the position
    ''' numbers in STLNR and opens the edit with OneItemOnly="Yes". STLNR may hold several numbers
    ''' separated by semicolons; see PosList_GAEBIn.
    ''' </summary>
    Public Function RahmenLVPositionEdit(ByVal parRahmenLVNr As String, _
       ByVal parRahmenLVName As String, _
       ByVal parRahmenLVDBDStr As String, _
       ByVal STLNR As String) As Boolean

        Dim locRahmenvertragOutXML As String
        Dim locRahmenvertragGetLBsXML As String
        Dim locPosListGAEBOutXMLStr As String

        RahmenVertrag = New DBDRahmenVertrag
        PosList = New DBDPosList

        If KatalogAktuell Is Nothing Then
            MsgBox("Kein STLB-BauZ-Katalog ausgewählt", MsgBoxStyle.Information, "Rahmenvertrag neu")
            Return False
        End If

        If RahmenLV_Clear() = False Then Return False

        If RahmenLV_In(parRahmenLVNr, parRahmenLVName, parRahmenLVDBDStr) = False Then Return False

        locRahmenvertragOutXML = RahmenLV_Out()
        If locRahmenvertragOutXML = "" Then Return False
        locRahmenvertragGetLBsXML = RahmenLV_GetLBs()
        Call Me.FillRahmenVertrag(locRahmenvertragOutXML, locRahmenvertragGetLBsXML)

        If PosList_Clear() = False Then Return False

        ' The import must follow PosList_Clear and precede PosList_Edit; in the other order the
        ' edit would start on an empty list.
        If PosList_GAEBIn(STLNR) = False Then Return False

        ' True is sent as OneItemOnly="Yes".
        If PosList_Edit(True) = True Then
            locPosListGAEBOutXMLStr = PosList_GAEBOut()
            Call Me.FillPosList(locPosListGAEBOutXMLStr)
        Else
            Return False
        End If

        Return True

    End Function

#Region "Private-Functions"


    ''' <summary>
    ''' Passes the exported item-list XML unchanged to PosList.FillPositions; PosList must already
    ''' be the instance created by the calling workflow, or this call raises a null reference.
    ''' </summary>
    Private Function FillPosList(ByVal parResponseDataGAEBOut As String) As Boolean
        Call Me.PosList.FillPositions(parResponseDataGAEBOut)
    End Function

    ''' <summary>
    ''' Parses the RahmenLV_Out response into number, name and DBD string of RahmenVertrag, then
    ''' lets RahmenVertrag read the LBs from the second reply. The caller has already rejected an
    ''' empty first reply; the LBs reply can still be empty here.
    ''' </summary>
    Private Function FillRahmenVertrag( _
        ByVal locRahmenVertragOutXML As String, _
        ByVal locRahmenVertragGetLBsXML As String _
        ) As Boolean

        ' get a DOMDocument Instanz from rahmenvertrag XMLStr
        Dim locRahmenVertragDoc As System.Xml.XmlDocument
        Dim locNode As System.Xml.XmlNode

        'Hinweis: Das XML einmal ohne NameSpace versucht auf das ohne verzichtet!!!

        locRahmenVertragDoc = New System.Xml.XmlDocument
        ' LoadXml raises an XmlException on an empty or malformed string and nothing here catches
        ' it, which is why the callers test the RahmenLV_Out result for "" first.
        locRahmenVertragDoc.LoadXml(locRahmenVertragOutXML)
        Dim locNSMngr As New XmlNamespaceManager(locRahmenVertragDoc.NameTable)
        ' XPath 1.0 has no default namespace, so unprefixed names would only match elements
        ' without one; binding the prefix to whatever URI the root element carries keeps the paths
        ' below working for the namespace the server sends.
        locNSMngr.AddNamespace("STLBBauZ", locRahmenVertragDoc.DocumentElement.NamespaceURI)

        ' The path starts at the Response root that RahmenLV_Out returns whole, including its
        ' status attributes.
        locNode = locRahmenVertragDoc.SelectSingleNode("/STLBBauZ:Response/STLBBauZ:RahmenLV_Out/STLBBauZ:RahmenLVNumber", locNSMngr)
        RahmenVertrag.mvarRahmenLVNr = dbduiFunctions.checkNothing(locNode, True)

        locNode = locRahmenVertragDoc.SelectSingleNode("/STLBBauZ:Response/STLBBauZ:RahmenLV_Out/STLBBauZ:RahmenLVName", locNSMngr)
        RahmenVertrag.mvarRahmenLVName = dbduiFunctions.checkNothing(locNode, True)

        locNode = locRahmenVertragDoc.SelectSingleNode("/STLBBauZ:Response/STLBBauZ:RahmenLV_Out/STLBBauZ:RahmenLV", locNSMngr)
        ' This stored string is what a caller passes back to RahmenVertragEdit or the position
        ' workflows to reload the same contract.
        RahmenVertrag.mvarRahmenLVDBDStr = dbduiFunctions.checkNothing(locNode, True)

        'Umlagen einlesen
        Call RahmenVertrag.FillLBs(locRahmenVertragGetLBsXML)

    End Function

    ''' <summary>
    ''' Sends an empty RahmenLV_Clear request. The helpers below follow the same pattern. A
    ''' ProcessXML result other than 0 is reported as a connection problem. Otherwise a Status other
    ''' than "0" shows the server's status and message and fails. A UserAbort of "Yes" fails without
    ''' any message.
    ''' </summary>
    Private Function RahmenLV_Clear() As Boolean

        Const locMyName As String = "eltavex.RahmenLV_Clear"

        'parameter for dbdfunctions.ProcessXML
        Dim locKatGUID As Object
        Dim locRequestData As Object
        Dim locRequestDataLong As Object
        Dim locResponseData As Object
        Dim locResponseDataLong As Object
        Dim locErgebnis As Integer 'dbd_mode
        Dim locStatus As String
        Dim locMessage As String
        Dim locUserAbort As String

        'laden der Variablen
        locKatGUID = KatalogAktuell.KatGUID
        ' The request, long request and both response variables are all primed with "" before the
        ' call; the values read afterwards come from ProcessXML.
        locRequestData = ""
        locRequestDataLong = ""
        locResponseData = ""
        locResponseDataLong = ""

        'besetzen der Requestdaten
        locRequestData = "<?xml version=""1.0"" encoding=""UTF-8"" ?>"
        ' The Request element carries the namespace as default, so the command element inside it
        ' is in that namespace too.
        locRequestData = locRequestData.ToString & "<Request xmlns=""http://www.dbd.de/ProcessXML-BauZ"">"
        locRequestData = locRequestData.ToString & "<RahmenLV_Clear />"
        locRequestData = locRequestData.ToString & "</Request>"

        'Call selvetec.dbdfunctions.ProcessXML
        locErgebnis = dbduiFunctions.ProcessXML(locKatGUID, locRequestData, locRequestDataLong, locResponseData, locResponseDataLong)
        If locErgebnis = 0 Then
            Call Me.GetResponseStatusMessage(locResponseData, locStatus, locMessage, locUserAbort)
            ' Status is compared as text, so only the exact string "0" counts as success.
            If locStatus <> "0" Then
                MsgBox("Fehler beim clear des RahmenLV (RahmenLV_Clear): " & locStatus & "/" & locMessage)
                Return False
            End If
            ' A user cancel is reported silently; the caller just receives False and stops its
            ' sequence.
            If locUserAbort = "Yes" Then
                Return False
            End If
        Else
            MsgBox("RahmenLV_Clear -> ProcessXML: Vermutlich konnte keine Verbindung zum DBDXMLServer aufgebaut werden")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Asks the server to open the loaded RahmenLV in writable mode (ReadOnly="No"); only a Status
    ''' of "0" without UserAbort "Yes" lets RahmenVertragNeu or RahmenVertragEdit go on to read the
    ''' result back.
    ''' </summary>
    Private Function RahmenLV_Edit() As Boolean

        Const locMyName As String = "eltavex.RahmenLV_Edit"

        'parameter for dbdfunctions.ProcessXML
        Dim locKatGUID As Object
        Dim locRequestData As Object
        Dim locRequestDataLong As Object
        Dim locResponseData As Object
        Dim locResponseDataLong As Object
        Dim locErgebnis As Integer 'dbd_mode
        Dim locStatus As String
        Dim locMessage As String
        Dim locUserAbort As String

        'laden der Variablen
        locKatGUID = KatalogAktuell.KatGUID
        locRequestData = ""
        locRequestDataLong = ""
        locResponseData = ""
        locResponseDataLong = ""

        'besetzen der Requestdaten
        locRequestData = "<?xml version=""1.0"" encoding=""UTF-8"" ?>"
        locRequestData = locRequestData.ToString & "<Request xmlns=""http://www.dbd.de/ProcessXML-BauZ"">"
        locRequestData = locRequestData.ToString & "<RahmenLV_Edit " & "ReadOnly=""No""" & " />"
        locRequestData = locRequestData.ToString & "</Request>"

        'Call selvetec.dbdfunctions.ProcessXML
        locErgebnis = dbduiFunctions.ProcessXML(locKatGUID, locRequestData, locRequestDataLong, locResponseData, locResponseDataLong)
        If locErgebnis = 0 Then
            Call Me.GetResponseStatusMessage(locResponseData, locStatus, locMessage, locUserAbort)
            If locStatus <> "0" Then
                MsgBox("Fehler beim editieren des RahmenLV (RahmenLV_Edit): " & locStatus & "/" & locMessage)
                Return False
            End If
            If locUserAbort = "Yes" Then
                Return False
            End If
        Else
            MsgBox("RahmenLV_Edit -> ProcessXML: Vermutlich konnte keine Verbindung zum DBDXMLServer aufgebaut werden")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Loads a RahmenLV into the server from number, name and, when not empty, the stored DBD
    ''' string.
    ''' </summary>
    Private Function RahmenLV_In(ByVal parRahmenLVNr As String, ByVal parRahmenLVName As String, ByVal parRahmenLV As String) As Boolean

        Const locMyName As String = "eltavex.RahmenLV_In"

        'parameter for dbdfunctions.ProcessXML
        Dim locKatGUID As Object
        Dim locRequestData As Object
        Dim locRequestDataLong As Object
        Dim locResponseData As Object
        Dim locResponseDataLong As Object
        Dim locErgebnis As Integer 'dbd_mode
        Dim locStatus As String
        Dim locMessage As String
        Dim locUserAbort As String

        'laden der Variablen
        locKatGUID = KatalogAktuell.KatGUID
        locRequestData = ""
        locRequestDataLong = ""
        locResponseData = ""
        locResponseDataLong = ""

        'besetzen der Requestdaten
        locRequestData = "<?xml version=""1.0"" encoding=""UTF-8"" ?>"
        locRequestData = locRequestData.ToString & "<Request xmlns=""http://www.dbd.de/ProcessXML-BauZ"">"
        locRequestData = locRequestData.ToString & "<RahmenLV_In>"
        ' Number and name are escaped; the DBD string is inserted without escaping, so it must
        ' not contain XML markup characters.
        locRequestData = locRequestData.ToString & "<RahmenLVNumber>" & System.Security.SecurityElement.Escape(parRahmenLVNr) & "</RahmenLVNumber>"
        locRequestData = locRequestData.ToString & "<RahmenLVName>" & System.Security.SecurityElement.Escape(parRahmenLVName) & "</RahmenLVName>"
        ' An empty parRahmenLV leaves out the whole element instead of sending an empty one;
        ' RahmenVertragNeu relies on this to start a new contract.
        If parRahmenLV <> "" Then
            locRequestData = locRequestData.ToString & "<RahmenLV>" & parRahmenLV & "</RahmenLV>"
        End If
        locRequestData = locRequestData.ToString & "</RahmenLV_In>"
        locRequestData = locRequestData.ToString & "</Request>"

        'Call selvetec.dbdfunctions.ProcessXML
        locErgebnis = dbduiFunctions.ProcessXML(locKatGUID, locRequestData, locRequestDataLong, locResponseData, locResponseDataLong)
        If locErgebnis = 0 Then
            Call Me.GetResponseStatusMessage(locResponseData, locStatus, locMessage, locUserAbort)
            If locStatus <> "0" Then
                MsgBox("Fehler beim import des RahmenLV (RahmenLV_In): " & locStatus & "/" & locMessage)
                Return False
            End If
            If locUserAbort = "Yes" Then
                Return False
            End If
        Else
            MsgBox("RahmenLV_In -> ProcessXML: Vermutlich konnte keine Verbindung zum DBDXMLServer aufgebaut werden")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the complete short response, root element included, because FillRahmenVertrag
    ''' selects its nodes from /Response/RahmenLV_Out; on any failure it returns "", which every
    ''' caller treats as the stop signal.
    ''' </summary>
    Private Function RahmenLV_Out() As String

        Const locMyName As String = "eltavex.RahmenLV_Out"

        'parameter for dbdfunctions.ProcessXML
        Dim locKatGUID As Object
        Dim locRequestData As Object
        Dim locRequestDataLong As Object
        Dim locResponseData As Object
        Dim locResponseDataLong As Object
        Dim locErgebnis As Integer 'dbd_mode
        Dim locStatus As String
        Dim locMessage As String
        Dim locUserAbort As String

        'laden der Variablen
        locKatGUID = KatalogAktuell.KatGUID
        locRequestData = ""
        locRequestDataLong = ""
        locResponseData = ""
        locResponseDataLong = ""

        'besetzen der Requestdaten
        locRequestData = "<?xml version=""1.0"" encoding=""UTF-8"" ?>"
        locRequestData = locRequestData.ToString & "<Request xmlns=""http://www.dbd.de/ProcessXML-BauZ"">"
        locRequestData = locRequestData.ToString & "<RahmenLV_Out />"
        locRequestData = locRequestData.ToString & "</Request>"

        'Call selvetec.dbdfunctions.ProcessXML
        locErgebnis = dbduiFunctions.ProcessXML(locKatGUID, locRequestData, locRequestDataLong, locResponseData, locResponseDataLong)
        If locErgebnis = 0 Then
            Call Me.GetResponseStatusMessage(locResponseData, locStatus, locMessage, locUserAbort)
            If locStatus <> "0" Then
                MsgBox("Fehler beim Out des RahmenLV (RahmenLV_Out): " & locStatus & "/" & locMessage)
                Return ""
            End If
            If locUserAbort = "Yes" Then
                Return ""
            End If
        Else
            MsgBox("RahmenLV_Out -> ProcessXML: Vermutlich konnte keine Verbindung zum DBDXMLServer aufgebaut werden")
            Return ""
        End If

        'Return Response-Data
        Return locResponseData.ToString

    End Function

    ''' <summary>
    ''' Fetches the LBs of the loaded RahmenLV as the complete short response; "" marks failure but
    ''' its callers pass it on to RahmenVertrag.FillLBs unchecked.
    ''' </summary>
    Private Function RahmenLV_GetLBs() As String

        Const locMyName As String = "eltavex.RahmenLV_GetLBs"

        'parameter for dbdfunctions.ProcessXML
        Dim locKatGUID As Object
        Dim locRequestData As Object
        Dim locRequestDataLong As Object
        Dim locResponseData As Object
        Dim locResponseDataLong As Object
        Dim locErgebnis As Integer 'dbd_mode
        Dim locStatus As String
        Dim locMessage As String
        Dim locUserAbort As String

        'laden der Variablen
        locKatGUID = KatalogAktuell.KatGUID
        locRequestData = ""
        locRequestDataLong = ""
        locResponseData = ""
        locResponseDataLong = ""

        'besetzen der Requestdaten
        locRequestData = "<?xml version=""1.0"" encoding=""UTF-8"" ?>"
        locRequestData = locRequestData.ToString & "<Request xmlns=""http://www.dbd.de/ProcessXML-BauZ"">"
        locRequestData = locRequestData.ToString & "<RahmenLV_GetLBs />"
        locRequestData = locRequestData.ToString & "</Request>"

        'Call selvetec.dbdfunctions.ProcessXML
        locErgebnis = dbduiFunctions.ProcessXML(locKatGUID, locRequestData, locRequestDataLong, locResponseData, locResponseDataLong)
        If locErgebnis = 0 Then
            Call Me.GetResponseStatusMessage(locResponseData, locStatus, locMessage, locUserAbort)
            If locStatus <> "0" Then
                MsgBox("Fehler beim GetLBs des RahmenLV (RahmenLV_GetLBs): " & locStatus & "/" & locMessage)
                Return ""
            End If
            If locUserAbort = "Yes" Then
                Return ""
            End If
        Else
            MsgBox("RahmenLV_GetLBs -> ProcessXML: Vermutlich konnte keine Verbindung zum DBDXMLServer aufgebaut werden")
            Return ""
        End If

        'Return Response-Data
        Return locResponseData.ToString

    End Function

    ''' <summary>
    ''' Empties the server's position list; must precede PosList_GAEBIn and PosList_Edit, or
    ''' positions from an earlier run would remain in the list.
    ''' </summary>
    Private Function PosList_Clear() As Boolean

        Const locMyName As String = "eltavex.PosList_Clear"

        'parameter for dbdfunctions.ProcessXML
        Dim locKatGUID As Object
        Dim locRequestData As Object
        Dim locRequestDataLong As Object
        Dim locResponseData As Object
        Dim locResponseDataLong As Object
        Dim locErgebnis As Integer 'dbd_mode
        Dim locStatus As String
        Dim locMessage As String
        Dim locUserAbort As String

        'laden der Variablen
        locKatGUID = KatalogAktuell.KatGUID
        locRequestData = ""
        locRequestDataLong = ""
        locResponseData = ""
        locResponseDataLong = ""

        'besetzen der Requestdaten
        locRequestData = "<?xml version=""1.0"" encoding=""UTF-8"" ?>"
        locRequestData = locRequestData.ToString & "<Request xmlns=""http://www.dbd.de/ProcessXML-BauZ"">"
        locRequestData = locRequestData.ToString & "<PosList_Clear />"
        locRequestData = locRequestData.ToString & "</Request>"

        'Call selvetec.dbdfunctions.ProcessXML
        locErgebnis = dbduiFunctions.ProcessXML(locKatGUID, locRequestData, locRequestDataLong, locResponseData, locResponseDataLong)
        If locErgebnis = 0 Then
            Call Me.GetResponseStatusMessage(locResponseData, locStatus, locMessage, locUserAbort)
            If locStatus <> "0" Then
                MsgBox("Fehler beim clear der PositionsListe (PosList_Clear): " & locStatus & "/" & locMessage)
                Return False
            End If
            If locUserAbort = "Yes" Then
                Return False
            End If
        Else
            MsgBox("PosList_Clear -> ProcessXML: Vermutlich konnte keine Verbindung zum DBDXMLServer aufgebaut werden")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Opens the server's position list for editing; OneItemOnly is sent as the attribute value
    ''' "Yes" or "No".
    ''' </summary>
    Private Function PosList_Edit(ByVal OneItemOnly As Boolean) As Boolean

        Const locMyName As String = "eltavex.PosList_Edit"

        'parameter for dbdfunctions.ProcessXML
        Dim locKatGUID As Object
        Dim locRequestData As Object
        Dim locRequestDataLong As Object
        Dim locResponseData As Object
        Dim locResponseDataLong As Object
        Dim locErgebnis As Integer 'dbd_mode
        Dim locStatus As String
        Dim locMessage As String
        Dim locUserAbort As String

        'laden der Variablen
        locKatGUID = KatalogAktuell.KatGUID
        locRequestData = ""
        locRequestDataLong = ""
        locResponseData = ""
        locResponseDataLong = ""

        'besetzen der Requestdaten
        locRequestData = "<?xml version=""1.0"" encoding=""UTF-8"" ?>"
        locRequestData = locRequestData.ToString & "<Request xmlns=""http://www.dbd.de/ProcessXML-BauZ"">"
        ' IIf returns Object, so ToString turns the chosen literal into text for the
        ' concatenation.
        locRequestData = locRequestData.ToString & "<PosList_Edit " & "OneItemOnly=""" & IIf(OneItemOnly, "Yes", "No").ToString & """ />"
        locRequestData = locRequestData.ToString & "</Request>"

        'Call selvetec.dbdfunctions.ProcessXML
        locErgebnis = dbduiFunctions.ProcessXML(locKatGUID, locRequestData, locRequestDataLong, locResponseData, locResponseDataLong)
        If locErgebnis = 0 Then
            Call Me.GetResponseStatusMessage(locResponseData, locStatus, locMessage, locUserAbort)
            If locStatus <> "0" Then
                MsgBox("Fehler beim editieren der PositionsListe (PosList_Edit): " & locStatus & "/" & locMessage)
                Return False
            End If
            If locUserAbort = "Yes" Then
                Return False
            End If
        Else
            MsgBox("PosList_Edit -> ProcessXML: Vermutlich konnte keine Verbindung zum DBDXMLServer aufgebaut werden")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Unlike the other helpers, this one returns the long response channel, where the server puts
    ''' the exported position list; the short response is used only for the status check.
    ''' </summary>
    Private Function PosList_GAEBOut() As String

        Const locMyName As String = "eltavex.PosList_GAEBOut"

        'parameter for dbdfunctions.ProcessXML
        Dim locKatGUID As Object
        Dim locRequestData As Object
        Dim locRequestDataLong As Object
        Dim locResponseData As Object
        Dim locResponseDataLong As Object
        Dim locErgebnis As Integer 'dbd_mode
        Dim locStatus As String
        Dim locMessage As String
        Dim locUserAbort As String

        'laden der Variablen
        locKatGUID = KatalogAktuell.KatGUID
        locRequestData = ""
        locRequestDataLong = ""
        locResponseData = ""
        locResponseDataLong = ""

        'besetzen der Requestdaten
        locRequestData = "<?xml version=""1.0"" encoding=""UTF-8"" ?>"
        locRequestData = locRequestData.ToString & "<Request xmlns=""http://www.dbd.de/ProcessXML-BauZ"">"
        locRequestData = locRequestData.ToString & "<PosList_GAEBOut />"
        locRequestData = locRequestData.ToString & "</Request>"

        'Call selvetec.dbdfunctions.ProcessXML
        locErgebnis = dbduiFunctions.ProcessXML(locKatGUID, locRequestData, locRequestDataLong, locResponseData, locResponseDataLong)
        If locErgebnis = 0 Then
            Call Me.GetResponseStatusMessage(locResponseData, locStatus, locMessage, locUserAbort)
            If locStatus <> "0" Then
                MsgBox("Fehler beim GAEBOut der PositionsList (PosList_GAEBOut): " & locStatus & "/" & locMessage)
                Return ""
            End If
            If locUserAbort = "Yes" Then
                Return ""
            End If
        Else
            MsgBox("PosList_GAEBOut -> ProcessXML: Vermutlich konnte keine Verbindung zum DBDXMLServer aufgebaut werden")
            Return ""
        End If

        'Return Response-Data
        Return locResponseDataLong.ToString

    End Function

    ''' <summary>
    ''' Imports the given position numbers into the server's position list as an item list sent
    ''' through the long request channel. The short request carries only the command and, unlike the
    ''' other helpers, no XML declaration.
    ''' </summary>
    Private Function PosList_GAEBIn(ByVal parTNumbers As String) As Boolean

        Const locMyName As String = "eltavex.PosList_GAEBIn"

        'parameter for dbdfunctions.ProcessXML
        Dim locKatGUID As Object
        Dim locRequestData As Object
        Dim locRequestDataLong As Object
        Dim locResponseData As Object
        Dim locResponseDataLong As Object
        Dim locErgebnis As Integer 'dbd_mode
        Dim locStatus As String
        Dim locMessage As String
        Dim locUserAbort As String
        Dim locTNumbers() As String
        Dim strTNum As String
        Dim locCount As Integer

        'laden der Variablen
        locKatGUID = KatalogAktuell.KatGUID
        locRequestData = ""
        locRequestDataLong = ""
        locResponseData = ""
        locResponseDataLong = ""

        'besetzen der Requestdaten
        'changed 01.08.2002: added PosList_GAEBIn to xml-part
        locRequestData = locRequestData.ToString & "<Request xmlns=""http://www.dbd.de/ProcessXML-BauZ"">"
        locRequestData = locRequestData.ToString & "<PosList_GAEBIn />"
        locRequestData = locRequestData.ToString & "</Request>"

        'changed: 11.04.2002: TNumbers could contain several semicolon separated TNumbers
        locTNumbers = parTNumbers.Split(";"c)
        ' Split always yields at least one element, so this branch always runs: an empty
        ' parTNumbers yields one item with an empty StLNo, and a trailing semicolon adds one more
        ' empty item.
        If locTNumbers.Length > 0 Then
            ' The item list uses the GAEB DA XML namespace, separate from the request namespace
            ' used in the short data.
            locRequestDataLong = "<Itemlist xmlns=""http://www.gaeb.de/GAEB_DA_XML/200407"">"
            locCount = 1
            For Each strTNum In locTNumbers
                ' IDs and RNoPart values are numbered from 1 in input order; for example "A;B"
                ' gives Item ID "dbd1" with RNoPart "1" for A and Item ID "dbd2" with RNoPart "2"
                ' for B.
                locRequestDataLong = locRequestDataLong.ToString & "<Item ID=""" & "dbd" & locCount.ToString & """" _
                    & " RNoPart=""" & locCount.ToString & """" & ">"
                locRequestDataLong = locRequestDataLong.ToString & "<Description>"
                ' The number is inserted without escaping, so each part of parTNumbers must be
                ' free of XML markup characters.
                locRequestDataLong = locRequestDataLong.ToString & "<StLNo>" & strTNum & "</StLNo>"
                locRequestDataLong = locRequestDataLong.ToString & "<CompleteText>"
                locRequestDataLong = locRequestDataLong.ToString & "<DetailTxt>"
                locRequestDataLong = locRequestDataLong.ToString & "</DetailTxt>"
                locRequestDataLong = locRequestDataLong.ToString & "</CompleteText>"
                locRequestDataLong = locRequestDataLong.ToString & "</Description>"
                locRequestDataLong = locRequestDataLong.ToString & "</Item>"
                locCount += 1
            Next
            locRequestDataLong = locRequestDataLong.ToString & "</Itemlist>"
        End If

        'Call selvetec.dbdfunctions.ProcessXML
        locErgebnis = dbduiFunctions.ProcessXML(locKatGUID, locRequestData, locRequestDataLong, locResponseData, locResponseDataLong)

        If locErgebnis = 0 Then
            Call Me.GetResponseStatusMessage(locResponseData, locStatus, locMessage, locUserAbort)
            If locStatus <> "0" Then
                MsgBox("Fehler beim import der Positionsliste (PosList_GAEBIn): " & locStatus & "/" & locMessage)
                Return False
            End If
            If locUserAbort = "Yes" Then
                Return False
            End If
        Else
            MsgBox("PosList_GAEBIn -> ProcessXML: Vermutlich konnte keine Verbindung zum DBDXMLServer aufgebaut werden")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Reads the Status, Message and UserAbort attributes of the response root into the ByRef
    ''' parameters through checkNothing. The response must be well-formed XML; LoadXml raises an
    ''' exception otherwise, and no helper catches it.
    ''' </summary>
    Private Sub GetResponseStatusMessage(ByVal parResponse As Object, ByRef parStatus As String, _
        ByRef parMessage As String, ByRef parUserAbort As String)

        Dim locResponse As System.Xml.XmlDocument
        Dim locDocElem As System.Xml.XmlNode

        locResponse = New System.Xml.XmlDocument
        locResponse.LoadXml(parResponse.ToString)
        locDocElem = locResponse.DocumentElement

        ' Only root-level attributes are read, so nested status information in the reply is
        ' ignored.
        parStatus = dbduiFunctions.checkNothing(locDocElem.Attributes("Status"), False)
        parMessage = dbduiFunctions.checkNothing(locDocElem.Attributes("Message"), False)
        parUserAbort = dbduiFunctions.checkNothing(locDocElem.Attributes("UserAbort"), False)

    End Sub


#End Region 'Private-Functions

#End Region 'Functions

End Class
