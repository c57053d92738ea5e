' Wraps the BIM COM servers in a COM-visible component that loads a project's model data,
' evaluates, creates, deletes or changes model projects, and returns quantity results as XML
' strings. Public entry points first make sure BimCurrentProjectData holds the requested project.
' They do this either by a plain lookup or through GetBimCurrentProjectData, which may also
' evaluate or build the model project. A quantity request then either reads a formula value for
' one CAD element or lets the user pick topologies in frmNewTopologies. The SrvApplication and
' BBModelEvaluation objects are created lazily by their properties and freed explicitly: BimAppl
' before server-side model work and the server after it, so later reads get fresh instances.
' Cached project data, topologies and the form are dropped when the project is switched or a model
' is rebuilt.
Imports System.Runtime.InteropServices
Imports bp_BimDataServer
Imports bp_AvaBimSrv
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Qualevia.Allgemein.Base
Imports bp_BimDataServerUI.IfcGuid.IfcGuid

''' <summary>
''' Exposed to COM through the three identifiers below; because it implements IDisposable, disposing
''' it releases the COM objects it holds.
''' </summary>
<ComClass(clsBimDataServerUI.ClassId, clsBimDataServerUI.InterfaceId, clsBimDataServerUI.EventsId)> Public Class clsBimDataServerUI
    Implements IDisposable

    ''' <summary>
    ''' These GUIDs identify the class, its interface and its event interface to COM clients, so
    ''' changing any of them breaks existing registrations.
    ''' </summary>
    Public Const ClassId As String = "da40e522-7eb2-4484-8840-0dddc72038be"
    Public Const InterfaceId As String = "2bc41af8-1d09-4530-84f2-e2aa4ddb18ad"
    Public Const EventsId As String = "d27bb506-47f9-4d8e-b93e-197500748e20"

    ''' <summary>
    ''' Created lazily through BimAppl and BimAppServer; the Free methods release them fully, so the
    ''' next property access builds a new instance.
    ''' </summary>
    Private _BimAppl As SrvApplication
    Private _BimAppServer As BBModelEvaluation

    ' Assign the basic bim data structure
    Private _BimCurrentProjectData As SrvProjectData
    ''' <summary>
    ''' Topology set read from the current project; it is cleared together with the project whenever
    ''' the project is switched.
    ''' </summary>
    Private _BimTopologies As SrvDataSet

    Public Sub New()
        MyBase.New()
        ' Sets the shared setting DK_L_NULL to Integer.MaxValue at each construction, before any
        ' other member runs.
        My.Settings.DK_L_NULL = Integer.MaxValue
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Does all release work now and suppresses finalization, since nothing is left for a
        ' finalizer to do.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Get the actual bim application server object
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property BimAppServer() As BBModelEvaluation
        Get
            ' Created on first access; FreeBimAppServer sets the field to Nothing, so each access
            ' after a free yields a new server object.
            If IsNothing(_BimAppServer) Then _BimAppServer = New BBModelEvaluationClass()

            Return _BimAppServer
        End Get
    End Property

    ''' <summary>
    ''' Get the actual bim application object
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property BimAppl() As SrvApplication
        Get
            ' Same lazy pattern as BimAppServer; after FreeBimAppl the next access creates a fresh
            ' application object.
            If IsNothing(_BimAppl) Then _BimAppl = New SrvApplicationClass()

            Return _BimAppl
        End Get
    End Property

    ''' <summary>
    ''' Get the actual bim data object
    ''' </summary>
    ''' <returns></returns>
    Public Property BimCurrentProjectData() As SrvProjectData
        Get
            Return _BimCurrentProjectData
        End Get
        Set(value As SrvProjectData)
            _BimCurrentProjectData = value
        End Set
    End Property

    ''' <summary>
    ''' Get the actual bim topology object
    ''' </summary>
    ''' <returns></returns>
    Public Property BimTopologies() As SrvDataSet
        Get
            Return _BimTopologies
        End Get
        Set(value As SrvDataSet)
            _BimTopologies = value
        End Set
    End Property

    ''' <summary>
    ''' Set once cleanup has run, so a second Dispose call returns at once instead of releasing
    ''' again.
    ''' </summary>
    Protected _Disposed As Boolean = False
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If _Disposed Then Exit Sub

        Dim lCnt As Integer

        ' Project data and topologies are released before the application and server objects they
        ' were obtained from.
        If Not IsNothing(_BimCurrentProjectData) Then
            Do
                ' ReleaseComObject returns the remaining reference count, so looping until it
                ' reaches zero drops every reference this wrapper holds; a non-COM object yields 0
                ' and ends the loop at once.
                lCnt = If(Marshal.IsComObject(_BimCurrentProjectData), Marshal.ReleaseComObject(_BimCurrentProjectData), 0)
            Loop Until (lCnt <= 0)
            _BimCurrentProjectData = Nothing
        End If

        If Not IsNothing(_BimTopologies) Then
            Do
                lCnt = If(Marshal.IsComObject(_BimTopologies), Marshal.ReleaseComObject(_BimTopologies), 0)
            Loop Until (lCnt <= 0)
            _BimTopologies = Nothing
        End If

        FreeBimAppl()

        FreeBimAppServer()

        _Disposed = True
    End Sub

    Private _TopologyForm As frmNewTopologies
    ''' <summary>
    ''' Built on first use with a reference back to this instance; several paths set _TopologyForm
    ''' to Nothing, so the next access builds a new form against newly evaluated data.
    ''' </summary>
    Private ReadOnly Property TopologyForm() As frmNewTopologies
        Get
            If IsNothing(_TopologyForm) Then _TopologyForm = New frmNewTopologies(Me)

            Return _TopologyForm
        End Get
    End Property

    ''' <summary>
    ''' Fully releases the application COM object; callers free it before the server evaluates,
    ''' creates, deletes or changes a model, and the next BimAppl access then creates a fresh
    ''' application.
    ''' </summary>
    Private Sub FreeBimAppl()
        ' Free the application objects
        If Not IsNothing(_BimAppl) Then
            Dim lCnt As Integer

            Do
                lCnt = If(Marshal.IsComObject(_BimAppl), Marshal.ReleaseComObject(_BimAppl), 0)
            Loop Until (lCnt <= 0)
            _BimAppl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Counterpart for the evaluation server; callers free it after each evaluation, deletion,
    ''' model change or evaluation check, several of them from a Finally block.
    ''' </summary>
    Private Sub FreeBimAppServer()
        ' Free the application objects
        If Not IsNothing(_BimAppServer) Then
            Dim lCnt As Integer
            Do
                lCnt = If(Marshal.IsComObject(_BimAppServer), Marshal.ReleaseComObject(_BimAppServer), 0)
            Loop Until (lCnt <= 0)
            _BimAppServer = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reads the project by number again and loads its topologies filtered by the selected IDs and
    ''' the variable name, wrapping each non-empty entry in a clsQuantityStatement. Returns False
    ''' when either lookup reports a nonzero status, and in that case ADatas is left untouched.
    ''' </summary>
    Private Function GetFilteredDataArray(APjNr As String, APosCaption As String, APosQU As String, ATopologyIds As String, ByRef AVarName As String, ByRef ADatas() As clsQuantityStatement) As Boolean
        Dim LTopologyDatas As SrvDataSet = Nothing
        Dim lResult As Boolean = False
        Dim lPjData As SrvProjectData = Nothing

        If BimAppl.ProjectManager.GetProject(New SrvDataFilterClass().CreatePjNrFilter(APjNr), lPjData) = 0 Then
            If lPjData.GetTopologies(New SrvDataFilterClass().CreateTopologiesFilter(ATopologyIds, AVarName), LTopologyDatas) = 0 Then
                ' ReDim with Count - 1 gives Count slots: 4 topologies give indices 0 to 3, and a
                ' Count of 0 gives an empty array.
                ReDim ADatas(LTopologyDatas.Count - 1)

                Dim lIndex As Integer = -1

                Dim LDataProxy As SrvDataProxy = LTopologyDatas.First
                ' Walks the set with First and Next until Next returns Nothing; lIndex advances
                ' only for non-empty proxies, so the filled entries are packed at the front and
                ' the slots of skipped proxies stay Nothing at the end.
                Do While Not IsNothing(LDataProxy)
                    If Not LDataProxy.Empty Then
                        lIndex = lIndex + 1
                        ADatas(lIndex) = New clsQuantityStatement(lPjData, LDataProxy.Data)
                    End If
                    LDataProxy = LTopologyDatas.Next
                Loop

                lResult = True
            End If
        End If

        Return lResult
    End Function

    ''' <summary>
    ''' Turns the quantity data into an XML string by serializing it into a memory stream and
    ''' reading that stream back as text.
    ''' </summary>
    Private Function SerializeData(AData As clsQuantityData) As String
        ' Serialize the data
        Dim lMemoryStream As New MemoryStream
        Dim lStreamWriter As New StreamWriter(lMemoryStream)
        Dim LSR As New StreamReader(lMemoryStream)

        Try
            ' Serialize the object     
            Dim lXmlFormatter As New XmlSerializer(AData.GetType())
            lXmlFormatter.Serialize(lStreamWriter, AData)
            ' Serialization leaves the stream position at its end, so the stream must be rewound
            ' before ReadToEnd or the returned text would be empty.
            lMemoryStream.Position = 0 'Reset stream start position
            SerializeData = LSR.ReadToEnd()
        Finally
            ' Closing the writer and the reader in Finally also closes the shared memory stream,
            ' even when serialization throws.
            lStreamWriter.Close()
            LSR.Close()
        End Try
    End Function


    ''' <summary>
    ''' Replaces superscript two and three with plain digits, so units such as m² and m³ become m2
    ''' and m3 before the form receives them.
    ''' </summary>
    Private Function GetValidQuantityUnit(APosQU As String) As String
        Return Replace(Replace(APosQU, "²", "2"), "³", "3")
    End Function

    Private Function MakeQuantityData(LDatas() As clsQuantityStatement) As clsQuantityData
        Return New clsQuantityData(LDatas)
    End Function

    ''' <summary>
    ''' Deserializes a CAD element request, asks the current project for the value of its variable
    ''' or formula on that element, and writes the adjusted request back as XML. AStatus receives
    ''' the server's selection status: statuses 3 and 4 take the calculated value directly, and any
    ''' other status becomes 1, or 2 when the stored quantity differs from the calculated one.
    ''' Nothing happens when no project is loaded or the request cannot be deserialized, and any
    ''' exception is shown in a message box.
    ''' </summary>
    Private Function DoGetActualQuantityData(ARequestXMLData As String, ByRef AResultXMLData As String, ByRef AStatus As Integer) As Boolean

        AStatus = 0

        Try
            Dim lVarName As String
            Dim lAsSelectdValue As TGetFormulaValueStatus

            If Not IsNothing(BimCurrentProjectData) Then
                ' The request arrives as the inner content of a CADInfo element, so it is wrapped
                ' in that element before deserializing; the reply is unwrapped the same way, so
                ' the caller gets back the shape it sent.
                ARequestXMLData = SetAsElement(ARequestXMLData, "CADInfo")
                Dim lCADelemQty As clsCADInfo = clsCADInfo.DeSerialize(ARequestXMLData)

                If Not IsNothing(lCADelemQty) Then
                    ' A variable name takes precedence; without one the formula is used, with any
                    ' trailing equals sign stripped.
                    lVarName = IIf(Not String.IsNullOrEmpty(lCADelemQty.VARNAME), lCADelemQty.VARNAME, ValidateFormula(lCADelemQty.VARFORMULA))
                    ' Get actual cadelement result by formula
                    Dim lCADELEMKEYGUID As String = IFCGUIDToGUID(lCADelemQty.CADELEMKEY)

                    ' Create the filter which fit for the current bim topology data object
                    Dim lDataFilter As SrvDataFilter = New SrvDataFilterClass().
                        CreateFormulaValueFilter(BimCurrentProjectData.Project.PjNr, lVarName, lCADELEMKEYGUID)

                    Dim lCalcValue As Double = 0
                    ' Get the calculated value
                    If BimCurrentProjectData.GetFormulaValue(lDataFilter, lCalcValue, lAsSelectdValue) = 0 Then
                        AStatus = CInt(lAsSelectdValue)

                        ' Statuses 3 and 4 take the calculated value rounded to three decimals and
                        ' clear VALFORMULA.
                        If AStatus = 3 Or AStatus = 4 Then
                            lCADelemQty.QTY = Math.Round(lCalcValue, 3)
                            lCADelemQty.VALFORMULA = ""
                        Else
                            AStatus = 1 ' Variable von fremden Element zugewiesen
                            ' Both quantities are rounded to three decimals, away from zero,
                            ' before the comparison, so only differences visible at that precision
                            ' count. For example, 12.3454 against 12.3456 gives 12.345 against
                            ' 12.346 and yields status 2, while 12.3451 against 12.3453 both give
                            ' 12.345 and keep status 1.
                            If Math.Round(lCADelemQty.QTY, 3, MidpointRounding.AwayFromZero) <> Math.Round(lCalcValue, 3, MidpointRounding.AwayFromZero) Then
                                AStatus = 2
                                ' On a mismatch the new quantity is stored and VALFORMULA gets the
                                ' resolved formula, looked up through the variable when the
                                ' request named one and through the formula text otherwise.
                                lCADelemQty.QTY = Math.Round(lCalcValue, 3)
                                If Not String.IsNullOrEmpty(lCADelemQty.VARNAME) Then
                                    lCADelemQty.VALFORMULA = GetDistraughtFormulaFromVariable(lCADelemQty.VARNAME, lCADELEMKEYGUID)
                                Else
                                    lCADelemQty.VALFORMULA = GetDistraughtFormulaFromFormula(lCADelemQty.VARFORMULA, lCADELEMKEYGUID)
                                End If
                            End If
                        End If

                        AResultXMLData = GetFromElement(clsCADInfo.Serialize(lCADelemQty), "CADInfo")
                    Else
                        AStatus = CInt(lAsSelectdValue)
                    End If

                End If
            End If
        Catch ex As Exception
            ' Errors are only reported to the user; AStatus keeps whatever value it had when the
            ' exception occurred.
            MsgBox(ex.Message, vbOKOnly + vbInformation, "Info")
        End Try

        Return AStatus
    End Function

    ''' <summary>
    ''' For example, data a with element CADInfo gives &lt;CADInfo&gt;a&lt;/CADInfo&gt;; nothing is
    ''' escaped, so the data must already be well-formed XML content.
    ''' </summary>
    Private Function SetAsElement(AXMLData As String, AElement As String) As String
        Return String.Format("<{0}>{1}</{0}>", AElement, AXMLData)
    End Function

    ''' <summary>
    ''' Parses the XML and joins the inner XML of every node that the XPath in AElement selects from
    ''' the document. With a bare element name this is the root element when its name matches;
    ''' otherwise the result is empty. A parse error is shown in a message box and also returns an
    ''' empty string.
    ''' </summary>
    Private Function GetFromElement(AXMLData As String, AElement As String) As String
        Dim LXDoc As New Xml.XmlDocument
        Dim LXElementData As String = String.Empty
        Try
            LXDoc.LoadXml(AXMLData)
            Dim LXElems As New List(Of String)
            For Each LXElement As Xml.XmlNode In LXDoc.SelectNodes(AElement)
                LXElems.Add(LXElement.InnerXml)
            Next
            For Each lItem In LXElems
                LXElementData &= lItem
            Next

        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly + vbInformation, "GetFromElement error")
        End Try
        Return LXElementData
    End Function


    ''' <summary>
    ''' Removes a trailing equals sign, so a formula such as L*B= becomes L*B; text without one is
    ''' returned unchanged.
    ''' </summary>
    Private Function ValidateFormula(AText As String) As String
        Dim lFormula As String = AText

        If Right(Trim(lFormula), 1) = "=" Then
            lFormula = Mid(lFormula, 1, lFormula.Length - 1)
        End If

        Return lFormula
    End Function

    ''' <summary>
    ''' Decodes a compressed IFC GUID with FromIfcGUID and returns the result as a standard GUID
    ''' string.
    ''' </summary>
    Private Function IFCGUIDToGUID(AValue As String) As String
        Return FromIfcGUID(AValue).ToString
    End Function

    ''' <summary>
    ''' Makes BimCurrentProjectData hold project APjNr with an evaluated model, evaluating the model
    ''' or building the model project when needed, and reports success. An empty project number
    ''' returns False at once. A project already loaded under the same number returns True without
    ''' being reloaded.
    ''' </summary>
    Private Function GetBimCurrentProjectData(APjNr As String, AModelName As String) As Boolean
        ' Rückgabewert ob erfolgreich
        GetBimCurrentProjectData = False

        If APjNr <> String.Empty Then
            GetBimCurrentProjectData = True

            ' Create the bim application server object
            Try

                ' Change the current project
                If (Not IsNothing(BimCurrentProjectData) AndAlso BimCurrentProjectData.Project.PjNr <> APjNr) Or
                    IsNothing(BimCurrentProjectData) Then

                    BimCurrentProjectData = Nothing
                    ' Topologies read for the previous project are not this one's
                    BimTopologies = Nothing
                    If Not IsNothing(_TopologyForm) Then _TopologyForm.DataValid = False
                    ' The project is looked up in the application's project manager; a zero return
                    ' means it exists.
                    GetBimCurrentProjectData = BimAppl.ProjectManager.GetProject(New SrvDataFilterClass().CreatePjNrFilter(APjNr), BimCurrentProjectData) = 0

                    If GetBimCurrentProjectData Then
                        Dim lProjectFullBimDirectory As String = BimCurrentProjectData.Project.Projektdirectory

                        ' The parent of a rooted project directory is used as the server's base
                        ' directory, so that this base plus the project number can be checked
                        ' below.
                        If Path.IsPathRooted(lProjectFullBimDirectory) Then
                            BimAppServer.ProjectBaseDirectory = Path.GetDirectoryName(lProjectFullBimDirectory)
                        End If

                        ' Without a base directory, the application's ObjektstammDirectory is used
                        ' instead.
                        If BimAppServer.ProjectBaseDirectory = "" Then
                            BimAppServer.ProjectBaseDirectory = GetBimBaseProjectPath()
                        End If

                        GetBimCurrentProjectData = True
                        ' If no folder named after the project number exists under that base, the
                        ' directory from GetAvaProjectDirectory is tried; when neither has one,
                        ' the evaluation check is skipped and the fallback below runs.
                        If Not Directory.Exists(Path.Combine(BimAppServer.ProjectBaseDirectory, APjNr)) Then
                            GetBimCurrentProjectData = False
                            BimAppServer.ProjectBaseDirectory = GetAvaProjectDirectory()

                            If Directory.Exists(Path.Combine(BimAppServer.ProjectBaseDirectory, APjNr)) Then
                                GetBimCurrentProjectData = True
                            Else
                                GetBimCurrentProjectData = False
                            End If
                        End If

                        If GetBimCurrentProjectData Then
                            ' A nonzero IsModelEvaluated result means the model still needs
                            ' evaluation.
                            GetBimCurrentProjectData = BimAppServer.IsModelEvaluated(APjNr, AModelName) = 0
                            If Not GetBimCurrentProjectData Then
                                ' Von hier an ist ein neues BimAppl notwendig, sonst keine zweite Auswertung möglich
                                FreeBimAppl()
                                _TopologyForm = Nothing

                                ' ModellProjekt vorhanden und noch nicht ausgewertet
                                GetBimCurrentProjectData = BimAppServer.Evaluate(APjNr, AModelName) = 0
                                If Not GetBimCurrentProjectData Then
                                    BimAppServer.DeleteModelProject(APjNr)
                                Else
                                    ' The project data came from the freed BimAppl: read the evaluated project from the new one
                                    GetBimCurrentProjectData = BimAppl.ProjectManager.GetProject(New SrvDataFilterClass().CreatePjNrFilter(APjNr), BimCurrentProjectData) = 0
                                End If
                            End If
                        End If

                    End If

                    ' Any failure up to here falls back to creating the model project anew and
                    ' evaluating it: a missing project, a missing folder or a failed evaluation.
                    If Not GetBimCurrentProjectData Then
                        _TopologyForm = Nothing

                        ' ModellProjekt noch NICHT vorhanden
                        ' Projekt reanimieren  z.B. nach einer aus WORD heraus erstellten neuen doc
                        GetBimCurrentProjectData = BuildNewProjectAndsEvaluate(APjNr, AModelName)
                    End If

                End If

            Finally
                ' Free the application server object
                FreeBimAppServer()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns APath unchanged when it has a root or a backslash as its second character; otherwise
    ''' it combines APath with the application's ObjektstammDirectory. For example, Models\A has no
    ''' root and its first backslash at index 6, so it is joined to that directory. The search
    ''' starts at index 1, so APath must not be empty.
    ''' </summary>
    Private Function BuildFullBIMProjectPath(APath As String) As String
        ' Feld bp_Ships.GazFileDirectory gleichzeitig übergeben an BeachAvanager BE-> Directory for generating models
        Dim lFindCh As Integer = APath.IndexOf("\", 1)
        Dim lFullPath As String = APath

        If String.IsNullOrEmpty(Path.GetPathRoot(APath)) And APath.IndexOf("\", 1) <> 1 Then
            lFullPath = Path.Combine(GetBimBaseProjectPath, APath)
        End If

        Return lFullPath
    End Function

    ''' <summary>
    ''' Frees the application and points the server at the GetAvaProjectDirectory directory, then
    ''' creates the model project. Only if creation returns zero is the model evaluated through
    ''' DoEvaluateOneModel; a creation failure is reported to the user and returns False.
    ''' </summary>
    Private Function BuildNewProjectAndsEvaluate(APjNr As String, AModelName As String) As Boolean
        ' Projekt neu aufbauen (falls nicht vorhanden)

        ' Falls das appObjekt aktiv ist neu anlegen
        FreeBimAppl()

        ' Create the bim application server object
        BimAppServer.ProjectBaseDirectory = GetAvaProjectDirectory()
        BuildNewProjectAndsEvaluate = BimAppServer.CreateModelProject(APjNr) = 0

        ' Evaluate the model
        If BuildNewProjectAndsEvaluate Then
            BuildNewProjectAndsEvaluate = DoEvaluateOneModel(APjNr, AModelName)
        Else
            MessageBox.Show(String.Format(Trt("Modell Projekt ") & """{0}""" & Trt(" konnte nicht angelegt werden"), APjNr))
        End If
    End Function

    ''' <summary>
    ''' Evaluates one model with the application released and a wait cursor shown, frees the server,
    ''' then loads the evaluated project through a newly created application object. A failed
    ''' evaluation or a failed later lookup is shown as a message and returns False.
    ''' </summary>
    Private Function DoEvaluateOneModel(APjNr As String, AModelName As String) As Boolean
        ' Free the application objects
        FreeBimAppl()

        ' Change the cursors
        Cursor.Current = Cursors.WaitCursor
        ' The Finally restores the default cursor even when Evaluate throws.
        Try
            ' Create the bim application server object
            BimAppServer.ProjectBaseDirectory = GetAvaProjectDirectory()
            DoEvaluateOneModel = BimAppServer.Evaluate(APjNr, AModelName) = 0
        Finally
            ' Change the cursors
            Cursor.Current = Cursors.Default
        End Try

        ' Free the application server object
        FreeBimAppServer()

        If (DoEvaluateOneModel) Then
            ' Get the relevant project object
            BimCurrentProjectData = Nothing
            DoEvaluateOneModel = BimAppl.ProjectManager.GetProject(New SrvDataFilterClass().CreatePjNrFilter(APjNr), BimCurrentProjectData) = 0

            If Not DoEvaluateOneModel Then
                MessageBox.Show(String.Format(Trt("Modell Projekt") & """{0}""" & Trt(" existiert nicht"), APjNr))
            End If
        Else
            MessageBox.Show(String.Format(Trt("Modell Auswertung ") & """{0}""" & Trt(" abgebrochen"), AModelName))
        End If
    End Function

    Private Function GetAvaProjectDirectory() As String
        ' Calls Calletra_Eintrag with Datei Verzeichnisse, MODEL and an empty string; the returned
        ' directory is the server base for creating, evaluating, deleting and changing models.
        Return Calletra_Eintrag("Datei Verzeichnisse", "MODEL", "")
    End Function

    ''' <summary>
    ''' Get the actual bim topology data object
    ''' </summary>
    ''' <returns></returns>
    Private Function GetCurrentTopologyData() As Boolean
        ' topology müssen für die actuelle projectDaten sein

        If Not IsNothing(BimTopologies) Then
            ' A nonzero Valid marks the cached set as outdated; the set is dropped and the form is
            ' told its data is no longer valid, so both reload.
            If BimTopologies.Valid <> 0 Then
                BimTopologies = Nothing
                If Not IsNothing(_TopologyForm) Then
                    _TopologyForm.DataValid = False
                End If
            End If
        End If

        ' Get the actual topology data
        If IsNothing(BimTopologies) Then
            ' Get the relevant topology object
            If BimCurrentProjectData.Topologies(BimTopologies) <> 0 Then
                ' Loading needs BimCurrentProjectData to be set already; a nonzero return makes
                ' the method report False.
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Extract quantity information from the given bim conform topology data for one single topology or
    ''' topology group.
    ''' </summary>
    ''' <param name="aCadPort">The interface port for the cad file</param>
    ''' <param name="APjNr"></param>
    ''' <param name="aPosQU">The quantity unit of the position covers this information.</param>
    ''' <param name="aVarName">The variable name to set the item quantity value</param>
    ''' <param name="aResultXMLData">The result as GBS compatible bim xml string</param>
    ''' <returns>True, if success otherwise false</returns>
    ''' <remarks>The bim quantity interface conform result returns serialized as GBS compatible bim xml string</remarks>
    Private Function GetBimQuantity(aCadPort As Integer, APjNr As String, aPosQU As String, aVarName As String, ByRef aResultXMLData As String) As Boolean
        ' The topologie form
        TopologyForm.PosQu = GetValidQuantityUnit(aPosQU)
        ' The form receives the unit, the variable name and the CAD port before it is shown; after
        ' OK, its VarName and SelectedTopologyIs drive the filtered read below.
        TopologyForm.VarName = aVarName
        TopologyForm.CadPort = aCadPort

        Dim lResult As DialogResult = DialogResult.Cancel

        ' Set result to ok if user has clicked ok
        lResult = TopologyForm.ShowDialog() = DialogResult.OK

        If lResult Then
            ' get the filtered data
            Dim lQuantityStatements() As clsQuantityStatement = Nothing

            ' Topologies are filtered by the IDs chosen in the form and by the VarName read back
            ' from the form rather than aVarName. Success then requires non-empty serialized XML;
            ' if the filtered read fails, the result stays at the dialog outcome.
            If GetFilteredDataArray(APjNr, "", aPosQU, TopologyForm.SelectedTopologyIs, TopologyForm.VarName, lQuantityStatements) Then
                ' Serialize the data
                aResultXMLData = SerializeData(MakeQuantityData(lQuantityStatements))
                lResult = aResultXMLData <> String.Empty
            End If
        End If

        Return lResult
    End Function

    Private Function GetBimBaseProjectPath() As String
        ' Creates BimAppl on demand if needed and returns the ObjektstammDirectory from its
        ' machine information.
        Return BimAppl.SystemInfo.MachineInfo.ObjektstammDirectory
    End Function

    ' Modell auswertung löschen
    Private Function DoDeleteModelProject(aPjNr As String) As Boolean
        ' Frees the application first, then asks the server, based at GetAvaProjectDirectory, to
        ' delete the model project; on success the cached project and topologies are dropped
        ' because they describe a deleted model.
        DoDeleteModelProject = False

        ' Free the application objects
        FreeBimAppl()

        Try
            ' Create the bim application server object
            BimAppServer.ProjectBaseDirectory = GetAvaProjectDirectory()
            DoDeleteModelProject = BimAppServer.DeleteModelProject(aPjNr) = 0

            If DoDeleteModelProject Then
                ' Free the current project
                BimCurrentProjectData = Nothing
                BimTopologies = Nothing
            End If
        Finally
            ' Free the application server object
            FreeBimAppServer()
        End Try

    End Function

    Private Function DoChangeModel(aPjNr As String, AOldModelName As String, aModelName As String) As Boolean

        ' Follows the same pattern as deletion: the application is freed and the server asked to
        ' change the model from AOldModelName to aModelName. On success the cached project and
        ' topologies are dropped, so the next request reloads them.
        DoChangeModel = False

        ' Free the application objects
        FreeBimAppl()

        Try
            ' Create the bim application server object
            BimAppServer.ProjectBaseDirectory = GetAvaProjectDirectory()
            DoChangeModel = BimAppServer.ChangeModel(aPjNr, AOldModelName, aModelName) = 0

            If DoChangeModel Then
                ' Free the current project
                BimCurrentProjectData = Nothing
                BimTopologies = Nothing
            End If
        Finally
            ' Free the application server object
            FreeBimAppServer()
        End Try

    End Function

    Public Function IsModelEvaluated(APjNr As String, AModelName As String) As Boolean

        ' Create the bim application server object
        BimAppServer.ProjectBaseDirectory = GetAvaProjectDirectory()
        ' Asks a server based at GetAvaProjectDirectory whether the model is evaluated, with zero
        ' meaning yes, then frees the server; the cached project is not touched.
        IsModelEvaluated = BimAppServer.IsModelEvaluated(APjNr, AModelName) = 0

        ' Free the application server
        FreeBimAppServer()
    End Function

    ''' <summary>
    ''' Public entry for a single element's quantity that uses whatever evaluation already exists:
    ''' it only looks the project up and never evaluates or creates a model project.
    ''' </summary>
    Public Function GetActualQuantityData(APjNr As String, ARequestXMLData As String, ByRef AResultXMLData As String, ByRef AStatus As Integer) As Boolean
        ' Auswahl des Projektes
        If APjNr = String.Empty Then
            ' With no project number the project dialog is shown, and cancelling it ends the
            ' request with False.
            If Not dlgProjects.DoDlgProjects(Me, "P", APjNr) Then Return False
        End If

        ' A project number that is still empty skips the lookup, and the request runs against the
        ' project already loaded, if any.
        If APjNr <> String.Empty Then
            ' Änderung des Projektes
            If (Not IsNothing(BimCurrentProjectData) AndAlso BimCurrentProjectData.Project.PjNr <> APjNr) Or
                    IsNothing(BimCurrentProjectData) Then

                BimCurrentProjectData = Nothing
                ' Topologies read for the previous project are not this one's
                BimTopologies = Nothing
                If Not IsNothing(_TopologyForm) Then _TopologyForm.DataValid = False
                ' A project that cannot be found is reported, and the request fails before any
                ' request XML is read.
                If BimAppl.ProjectManager.GetProject(New SrvDataFilterClass().CreatePjNrFilter(APjNr), BimCurrentProjectData) <> 0 Then
                    MessageBox.Show(String.Format(Trt("Modell Projekt ") & """{0}""" & Trt(" nicht vorhanden"), APjNr))
                    Return False
                End If
            End If
        End If

        Return DoGetActualQuantityData(ARequestXMLData, AResultXMLData, AStatus)
    End Function

    ''' <summary>
    ''' Unlike GetActualQuantityData, this variant goes through GetBimCurrentProjectData, so the
    ''' model is evaluated or the model project built when needed, and no project dialog is offered.
    ''' </summary>
    Public Function GetActualQuantityDataExtended(APjNr As String, AModelName As String, ARequestXMLData As String, ByRef AResultXMLData As String, ByRef AStatus As Integer) As Boolean
        ' Auswahl des Projektes
        GetActualQuantityDataExtended = False
        If GetBimCurrentProjectData(APjNr, AModelName) Then
            GetActualQuantityDataExtended = DoGetActualQuantityData(ARequestXMLData, AResultXMLData, AStatus)
        End If
    End Function

    ''' <summary>
    ''' Evaluation happens as part of loading the project; for a project that is not yet current,
    ''' True means it is loaded and its model evaluated.
    ''' </summary>
    Public Function EvaluateModel(APjNr As String, AModelName As String) As Boolean
        ' Justage der Auswertung
        Return GetBimCurrentProjectData(APjNr, AModelName)
    End Function

    Public Function DeleteModelProject(APjNr As String) As Boolean

        Return DoDeleteModelProject(APjNr)

    End Function

    Public Function ChangeModel(APjNr As String, AOldModelName As String, AModelName As String) As Boolean

        Return DoChangeModel(APjNr, AOldModelName, AModelName)

    End Function

    ''' <summary>
    ''' Loads and evaluates the project, then loads its topologies. If that fails, it evaluates the
    ''' model once more and retries before showing the selection dialog; when there are still no
    ''' topologies, the user is told the model project has no data.
    ''' </summary>
    Public Function GetQuantityDataExtended(ACadPort As Integer, APjNr As String, AModelName As String, APosQU As String, AVarName As String, ByRef AResultXMLData As String) As Boolean
        ' Get actual bim project
        GetQuantityDataExtended = False
        If GetBimCurrentProjectData(APjNr, AModelName) Then
            ' Get actual bim topologies
            GetQuantityDataExtended = GetCurrentTopologyData()
            If Not GetQuantityDataExtended Then
                ' The failed set is dropped, so the retry loads topologies from the re-evaluated
                ' project.
                BimTopologies = Nothing
                GetQuantityDataExtended = DoEvaluateOneModel(APjNr, AModelName)
                If GetQuantityDataExtended Then
                    GetQuantityDataExtended = GetCurrentTopologyData()
                End If
            End If

            If GetQuantityDataExtended Then
                ' Show the dialog to get the result user selection
                GetQuantityDataExtended = GetBimQuantity(ACadPort, APjNr, APosQU, AVarName, AResultXMLData)
            Else
                MessageBox.Show(String.Format(Trt("Modell Projekt") & """{0}""" & Trt(" enthält keine Daten"), APjNr))
            End If
        End If
    End Function

    ''' <summary>
    ''' Dialog-driven quantity selection without evaluation: the project is only looked up and
    ''' cached topologies are revalidated inline as GetCurrentTopologyData does. The topology form's
    ''' result is then serialized as in GetBimQuantity.
    ''' </summary>
    Public Function GetQuantityData(ACadPort As Integer, APjNr As String, APosQU As String, AVarName As String, ByRef AResultXMLData As String) As Boolean
        ' Auswahl des Projektes
        If APjNr = String.Empty Then
            If Not dlgProjects.DoDlgProjects(Me, "P", APjNr) Then Return False
        End If

        Dim lResult As DialogResult

        ' When no project number is known after the dialog step, the form is still shown against
        ' whatever project and topologies are already cached.
        If APjNr <> String.Empty Then
            ' Änderung des Projektes
            If (Not IsNothing(BimCurrentProjectData) AndAlso BimCurrentProjectData.Project.PjNr <> APjNr) Or
                    IsNothing(BimCurrentProjectData) Then

                BimCurrentProjectData = Nothing
                ' Topologies read for the previous project are not this one's
                BimTopologies = Nothing
                If Not IsNothing(_TopologyForm) Then _TopologyForm.DataValid = False
                If BimAppl.ProjectManager.GetProject(New SrvDataFilterClass().CreatePjNrFilter(APjNr), BimCurrentProjectData) <> 0 Then
                    MessageBox.Show(String.Format(Trt("Modell Projekt ") & """{0}""" & Trt(" nicht vorhanden"), APjNr))
                    Return False
                End If
            End If

            ' Assure the current topology data
            If Not IsNothing(BimTopologies) Then
                If BimTopologies.Valid <> 0 Then
                    BimTopologies = Nothing
                    If Not IsNothing(_TopologyForm) Then
                        _TopologyForm.DataValid = False
                    End If
                End If
            End If

            ' Get the actual topology data
            If IsNothing(BimTopologies) Then
                ' Get the relevant topology object
                If BimCurrentProjectData.Topologies(BimTopologies) <> 0 Then
                    ' Topologies that cannot be read end the request with False before the form
                    ' opens.
                    Return False
                End If
            End If
        End If

        ' The topologie form
        TopologyForm.PosQu = GetValidQuantityUnit(APosQU)
        TopologyForm.VarName = AVarName
        TopologyForm.CadPort = ACadPort

        ' Show the dialog to get the result user selection
        lResult = DialogResult.Cancel

        ' Set result to ok if user has clicked ok
        lResult = TopologyForm.ShowDialog() = DialogResult.OK

        If lResult Then
            ' get the filtered data
            Dim lQuantityStatements() As clsQuantityStatement = Nothing

            If GetFilteredDataArray(APjNr, "", APosQU, TopologyForm.SelectedTopologyIs, TopologyForm.VarName, lQuantityStatements) Then
                ' Serialize the data
                AResultXMLData = SerializeData(MakeQuantityData(lQuantityStatements))
                lResult = AResultXMLData <> String.Empty
            End If
        End If

        Return lResult
    End Function

    ''' <summary>
    ''' Looks up the variable by name on the given element and resolves its stored formula; an empty
    ''' string means the lookup or the resolution returned a nonzero status.
    ''' </summary>
    Private Function GetDistraughtFormulaFromVariable(AVarName As String, LCADELEMKEYGUID As String) As String
        GetDistraughtFormulaFromVariable = String.Empty
        Dim lFilter As SrvDataFilter = New SrvDataFilterClass().CreateVariable1Filter(AVarName, LCADELEMKEYGUID)
        Dim lVariableData As ISrvVariableData = Nothing
        If BimCurrentProjectData.GetVariable(lFilter, lVariableData) = 0 Then
            GetDistraughtFormulaFromVariable = GetDistraughtFormulaFromFormula(lVariableData.Statement.Formel, LCADELEMKEYGUID)
        End If
    End Function

    ''' <summary>
    ''' Asks the current project for the resolved form of the formula on the element with this GUID,
    ''' returning an empty string when the server reports a nonzero status.
    ''' </summary>
    Private Function GetDistraughtFormulaFromFormula(AFormula As String, LCADELEMKEYGUID As String) As String
        GetDistraughtFormulaFromFormula = String.Empty
        ' Create the necessary filter object
        Dim lFilter As SrvDataFilter = New SrvDataFilterClass().
            CreateFormulaValueFilter(BimCurrentProjectData.Project.PjNr, AFormula, LCADELEMKEYGUID)

        Dim lDistraughtFormula As String = String.Empty

        If BimCurrentProjectData.GetDistraughtFormula(lFilter, lDistraughtFormula) = 0 Then
            GetDistraughtFormulaFromFormula = lDistraughtFormula
        End If
    End Function

End Class
