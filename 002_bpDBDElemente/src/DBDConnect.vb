' Connects a host application to a building-element catalog through one of two back ends, chosen
' by WhatInterface: an HTML browser component driven by XML requests ("DBD"), or a DBD-BIM proxy
' session ("BIM"). OpenDBDGUIInterface is the entry point. For "DBD" it runs EditBT, which picks
' the newest installed product, connects, sends request templates from resources and turns the
' response and GAEB XML into a DBDElement with variables and positions. For "BIM" it logs in
' through Connect, opens the BIM GUI and builds the element in DataAvailable. Both paths hand the
' element to the caller through the DBDElementeDataAvailable event rather than a return value, and
' Disconnect tears down both back ends. GetLangtexteOfPosCollection separately enriches existing
' positions with long texts, prices and catalog codes through a late-bound COM catalog object
' configured from the LV-Opts "QZ" entry.
Imports System.Windows.Forms
Imports nsHTMLBrowserFramework
Imports System.Runtime.InteropServices
Imports System.Xml
Imports bp_DBDBimClientLibraryV2
Imports Qualevia.Allgemein.Base


''' <summary>
''' Verbindung zu KIOS-Elemententool, oder DBD-BIM
''' </summary>
''' <remarks>
''' letzte Änderungen:<para />
''' 2021-02-08 -> Umstellung IsVaL auf IsValid, IsCompl auf IsComplete<para />
''' 2023-04-12 CStr(Chr(BP_SEP_ITEM)) anstelle von Chr(BP_SEP_ITEM)
''' </remarks>
<ComClass()>
Public Class DBDConnect

#Region "private Variablen"

    ''' <summary>
    ''' Character code used as separator inside element identifiers: BTInRequest_XML reads the part
    ''' after the first occurrence, and GetLangtexteOfPosCollection drops everything up to it before
    ''' passing an ident on.
    ''' </summary>
    Const BP_SEP_ITEM As Integer = 158

    ''' <summary>
    ''' Both browser objects are created only by the constructor, and only for the "DBD" interface;
    ''' otherwise they stay Nothing, and EditBT and the DBD branch of Connect then do nothing.
    ''' </summary>
    Private HTMLBrowserUI As nsHTMLBrowserFramework.THTMLBrowserUIExt = Nothing
    Private ProductBrowserUI As nsHTMLBrowserFramework.TProductBrowserUI = Nothing
    ''' <summary>
    ''' Replaced with a fresh list each time GetProducts parses a product list.
    ''' </summary>
    Private InstalledProducts As System.Collections.Generic.List(Of DBDProduct) = Nothing
    ''' <summary>
    ''' Chosen by GetProducts as the newest product and never reset afterwards, so GetKatalog
    ''' fetches the product list at most once per instance.
    ''' </summary>
    Private CurrentProduct As DBDProduct = Nothing
    ''' <summary>
    ''' GUID of the product the HTML browser is currently connected to; an empty string means no
    ''' open connection, which Connect and Disconnect both rely on.
    ''' </summary>
    Private connectedGUID As String = ""

    ''' <summary>
    ''' Starts as True and is only set to False by the constructor, when the DBD browser objects
    ''' cannot be created.
    ''' </summary>
    Private _dbdInstalled As Boolean = True

    'Mögliches Interface zu DBD, "DBD" od "BIM", Standard = "DBD"
    Private _WhatInterface As String = "DBD"

#End Region

#Region "private Variablen DBD-BIM"

    Const BP_BIM_DefaultUser As String = "bim.user@firma.example"
    Const BP_BIM_DefaultUserPw As String = "<PASSWORD>"


#End Region


#Region "Objekteigenschaften"

''' <summary>
''' Raised by OpenDBDGUIInterface on the "DBD" path, where the element may be Nothing, and by
''' DataAvailable on the "BIM" path once the BIM client delivers data.
''' </summary>
Public Event DBDElementeDataAvailable(ByVal parDBDElement As DBDElement)

''' <summary>
''' Property Standardwert: "DBD" ; Wert = "DBD" =  Interface zu KIOS-Elemententool, alter Bestand; Wert = "BIM" = Interface zu DBD-BIM 
''' </summary>
''' <remarks>
''' </remarks>
Public Property WhatInterface() As String
    Get
        Return _WhatInterface
    End Get
    Set(ByVal value As String)
        ' The comparison is case-sensitive, so "bim" or "Dbd" are rejected. A rejected value
        ' leaves the old setting in place and shows a system-modal message box instead of
        ' throwing.
        If value = "DBD" Or value = "BIM" Then
            _WhatInterface = value
        Else
            MsgBox("Es wurde versucht einen nicht definierten Wert (""" & value & """) " & _
                   "an das Shared Property ""WhatInterface"" der DBDConnect-Klasse der bpDBDElemente-DLL zuzuweisen. " & _
                   "Der Wert wurde nicht übernommen und bleibt auf: """ & _WhatInterface & """", MsgBoxStyle.OkOnly Or MsgBoxStyle.SystemModal, "Programmierer Information")
        End If
    End Set
End Property


#Region "DBD-Connection"

    Private _aktBKBNetDetailParentID As Integer = 0
    Private _aktBKBNetID As Integer = 0

    Public Property aktBKBNetDetailParentID() As Integer
        Get
            Return _aktBKBNetDetailParentID
        End Get
        Set(ByVal Value As Integer)
            _aktBKBNetDetailParentID = Value
        End Set
    End Property

    Public Property aktBKBNetID() As Integer
        Get
            Return _aktBKBNetID
        End Get
        Set(ByVal Value As Integer)
            _aktBKBNetID = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until EditBT has run GetKatalog under the "DBD" interface and found at least one
    ''' installed product.
    ''' </summary>
    Public ReadOnly Property OutCurrentProduct() As DBDProduct
        Get
            Return CurrentProduct
        End Get
    End Property

    ''' <summary>
    ''' Reflects only the outcome of the constructor; under "BIM" it is set to True without any
    ''' check.
    ''' </summary>
    Public ReadOnly Property DBDInstalled() As Boolean
        Get
            Return _dbdInstalled
        End Get
    End Property

#End Region

#End Region

#Region "DBD Objekt DBD-BIM"

    '****************************************************
    'Eigenschaften für DBD-BIM Verbindung ohne Element-Katalog
    Private _BIMProxy As TBIMProxy = Nothing

    ''' <summary>
    ''' Creates the proxy lazily. Disconnect sets the field back to Nothing after ending a session,
    ''' so the next access builds a new proxy.
    ''' </summary>
    Private ReadOnly Property BIMProxy() As TBIMProxy
        Get
            If _BIMProxy Is Nothing Then
                _BIMProxy = New TBIMProxy
            End If
            Return _BIMProxy
        End Get
    End Property

    Private DBDBIMErsetzModusOn As Boolean = False
    ''' <summary>
    ''' Public fields that carry the preset string and the ask flag from OpenDBDGUIInterface to the
    ''' later DataAvailable callback, which has no parameters for them.
    ''' </summary>
    Public VariablenStrVorbelegung As String = ""
    Public AskForVariablen As Boolean = True

    ''' <summary>
    ''' Callback for the BIM client's DataAvail notification, also called directly with 1 in replace
    ''' mode. It uses the _BIMProxy field instead of the property, so it depends on Connect having
    ''' already created the proxy.
    ''' </summary>
    Private Sub DataAvailable(ByVal AAvailable As Integer)

        Dim bpBim_DBDBIMData As TBPBIMGetData = Nothing
        Dim tmpbauteil As DBDElement = Nothing

        ' A non-zero AAvailable counts as True. GetData fills bpBim_DBDBIMData through its
        ' argument, and the rest of the method runs only when that call reports success.
        If AAvailable AndAlso _BIMProxy.GetData(bpBim_DBDBIMData) Then

            ' Daten abholen
            If Not bpBim_DBDBIMData Is Nothing AndAlso Not bpBim_DBDBIMData Is Nothing Then
                With bpBim_DBDBIMData
                    ' If CreateBauteilBIM returns Nothing (no data or blank BIMKey), the
                    ' exceptions inside SetVariables_BIM and AddPositionsBauteilBIM are caught
                    ' there, and the event below is raised with Nothing.
                    tmpbauteil = New DBDElement
                    ' Bauteil erzeugen
                    tmpbauteil = CreateBauteilBIM(bpBim_DBDBIMData, True)
                    'Variablen
                    SetVariables_BIM(tmpbauteil, AskForVariablen, VariablenStrVorbelegung)

                    'Positionen
                    If Not .ElementDetailPricing Is Nothing AndAlso .ElementDetailPricing.WorkItemsCount > 0 AndAlso Not .ElementDetailPricing.WorkItems Is Nothing Then
                        ' Positions are added only when pricing exists, reports at least one work
                        ' item and the item array is present.
                        AddPositionsBauteilBIM(.ElementDetailPricing.WorkItems, tmpbauteil)
                    End If

                    ' Raised after the variables have been filled, including any dialog input, and
                    ' after the positions have been added, so handlers receive the finished
                    ' element.
                    RaiseEvent DBDElementeDataAvailable(tmpbauteil)
                End With
            End If
        End If
    End Sub

#End Region

#Region "private Functions"

    ''' <summary>
    ''' Converts catalog flag text: "YES"/"NO" in any case and with surrounding blanks, then
    ''' anything Convert.ToBoolean accepts ("True"/"false"). Any other text, for example "1", throws
    ''' inside Convert and yields False.
    ''' </summary>
    Private Function toBool(ByVal sBool As String) As Boolean
        If UCase(Trim(sBool)) = "YES" Then
            Return True
        ElseIf UCase(Trim(sBool)) = "NO" Then
            Return False
        End If
        ' Convert.ToBoolean returns False for a Nothing string rather than throwing.
        Try
            Return Convert.ToBoolean(sBool)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the response to the BTOut request. Any missing node or attribute throws, and the
    ''' Catch turns that into Nothing without showing a message, so only the explicit invalid or
    ''' incomplete case can produce a message box.
    ''' </summary>
    Private Function CreateBauteil(ByVal BauteilXML As String, Optional ByVal bMsgIfnotComplete As Boolean = True) As DBDElement
        Dim bauteil As DBDElement = New DBDElement
        Try
            Dim eleDocument As New XmlDocument
            eleDocument.LoadXml(BauteilXML)
            Dim eleManager As New XmlNamespaceManager(eleDocument.NameTable)
            ' The prefix "ns" is bound to the response namespace from resources; every XPath below
            ' depends on this prefix.
            eleManager.AddNamespace("ns", My.Resources.ResponseNamespaceValue)

            Dim Element As XmlElement
            Element = eleDocument.SelectSingleNode("/ns:Response/ns:Bauteil", eleManager)
            ' Both flags are read first, because the element is accepted only when it is valid and
            ' complete at the same time.
            bauteil.IsValid = toBool(Element.Attributes("IsValid").Value)
            bauteil.IsComplete = toBool(Element.Attributes("IsComplete").Value)

            ' Example: IsValid "YES" and IsComplete "NO" give True And False, so the method
            ' returns Nothing after an optional message.
            If Not (bauteil.IsValid And bauteil.IsComplete) Then
                If bMsgIfnotComplete Then
                    MsgBox("Ein Bauteil ist nicht vollständig" + Chr(10) + "Übernahme nicht möglich!", _
                           MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "Übernahme Bauteil")
                End If
                ' Nothing here is what makes EditBT skip the GAEB export and the position import.
                Return Nothing
            Else
                Element = eleDocument.SelectSingleNode("/ns:Response/ns:Bauteil/ns:BTG", eleManager)
                bauteil.Caption = Element.Attributes("Caption").Value
                bauteil.CatalogName = Element.Attributes("CatalogName").Value
                ' ID, Caption and the other BTG attributes are copied verbatim as strings; a
                ' missing one throws and discards the whole element.
                bauteil.ID = Element.Attributes("ID").Value
                bauteil.OutlTxt = Element.Attributes("OutlTxt").Value
                bauteil.Version = Element.Attributes("Version").Value

                Dim APRelement As XmlElement
                ' Each APR node becomes one DBDAPR, in document order; no APR nodes leaves the
                ' list empty.
                For Each APRelement In eleDocument.SelectNodes("/ns:Response/ns:Bauteil/ns:APR", eleManager)
                    Dim APR As DBDAPR = New DBDAPR
                    APR.BSM_ID = APRelement.Attributes("BSM_ID").Value
                    APR.Lage_ID = APRelement.Attributes("Lage_ID").Value
                    APR.APR_ID = APRelement.Attributes("APR_ID").Value
                    APR.BSM_Caption = APRelement.Attributes("BSM_Caption").Value
                    APR.Lage_Caption = APRelement.Attributes("Lage_Caption").Value
                    APR.APR_Caption = APRelement.Attributes("APR_Caption").Value
                    bauteil.APRs.Add(APR)
                Next

                Dim VariableElement As XmlElement
                For Each VariableElement In eleDocument.SelectNodes("/ns:Response/ns:Bauteil/ns:Var", eleManager)
                    Dim Variable As DBDVar = New DBDVar
                    Variable.Name = VariableElement.Attributes("Name").Value
                    Variable.Caption = VariableElement.Attributes("Caption").Value
                    Variable.Unit = VariableElement.Attributes("Unit").Value
                    ' Values start at 0 here and are set to 1 or a preset value later by
                    ' SetVariables_XML.
                    Variable.Wert = 0
                    bauteil.Vars.Add(Variable)
                Next
            End If

            Return bauteil
        Catch ex As Exception
            ' Also reached when BauteilXML is empty or not well formed, because LoadXml throws.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' übersetzt das BIM-Element aus der DBD-BIM-Library in unser Bauteil aus dem Storage();
    ''' unsere Bauteile haben ein Storage.
    ''' </summary>
    ''' <param name="parBIMBauteil">das Bauteil aus DBD-BIM, was übersetzt werden soll</param>
    ''' <param name="bMsgIfnotComplete"></param>
    ''' <returns>das übersetzte Bauteil aus dem bpDBDElemente-Storage()</returns>
    ''' <remarks></remarks>
    Private Function CreateBauteilBIM(ByVal parBIMBauteil As TBPBIMGetData, Optional ByVal bMsgIfnotComplete As Boolean = True) As DBDElement

        Dim BIMbauteil As TBPBIMGetData = Nothing

        ' A missing element or one whose BIMKey is blank gives Nothing, without a message box.
        If (parBIMBauteil Is Nothing OrElse parBIMBauteil.BIMKey.Trim = "") Then
            Return Nothing
        Else
            BIMbauteil = parBIMBauteil
        End If

        Dim bauteil As DBDElement = New DBDElement
        Try
            ' The BIM key is kept on the element so that a later call can reopen it in replace
            ' mode through OpenDBDGUIInterface.
            bauteil.BIMKey = parBIMBauteil.BIMKey
            bauteil.IsValid = True
            bauteil.IsComplete = True

            If Not (bauteil.IsValid And bauteil.IsComplete) Then
                If bMsgIfnotComplete = True Then
                    MsgBox("Ein Bauteil ist nicht vollständig" + Chr(10) + "Übernahme nicht möglich!", _
                           MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "Übernahme Bauteil")
                End If
                Return Nothing
            Else
                bauteil.Caption = BIMbauteil.ElementDescription.Caption
                ' The catalog name, ID and an empty version are fixed values for every element
                ' built from BIM data.
                bauteil.CatalogName = "DBD-BIM"
                bauteil.ID = "0001"
                bauteil.OutlTxt = BIMbauteil.ElementDescription.ShortText
                bauteil.Version = ""

                ' All element taxonomies are copied as name/value pairs before the quantity unit
                ' is derived from them.
                If Not IsNothing(BIMbauteil.Taxonomies) Then
                    Dim TaxonomieAnzahl As Integer = BIMbauteil.Taxonomies.Length
                    For Each taxonomie As IBPBIMTaxonomy In BIMbauteil.Taxonomies
                        Dim tmpBauteilTaxonomieElement As DBDBIMTaxonomie = New DBDBIMTaxonomie
                        tmpBauteilTaxonomieElement.Name = taxonomie.Type.Name
                        tmpBauteilTaxonomieElement.Value = taxonomie.Value
                        bauteil.Taxonomies.Add(tmpBauteilTaxonomieElement)
                    Next
                End If

                ' Mengeneinheit des Bauteils aus der Taxonomie "BaseQuantities";
                ' ohne Taxonomiewert wird "flatrate" vorbelegt
                Dim MengenEinheitBauteilTaxonomie As DBDBIMTaxonomie = Nothing
                ' Only the first "BaseQuantities" taxonomy is used, because of the Exit For.
                For Each bimTaxonomie As DBDBIMTaxonomie In bauteil.Taxonomies
                    If bimTaxonomie.Name = "BaseQuantities" Then
                        MengenEinheitBauteilTaxonomie = New DBDBIMTaxonomie
                        MengenEinheitBauteilTaxonomie.Name = "BaseQuantities"
                        MengenEinheitBauteilTaxonomie.Value = bimTaxonomie.Value
                        Exit For
                    End If
                Next
                ' Example: an element without a "BaseQuantities" taxonomy gets the value
                ' "flatrate", which then forces the unit "psch" below.
                If MengenEinheitBauteilTaxonomie Is Nothing Then
                    MengenEinheitBauteilTaxonomie = New DBDBIMTaxonomie
                    MengenEinheitBauteilTaxonomie.Name = "BaseQuantities"
                    MengenEinheitBauteilTaxonomie.Value = "flatrate"
                End If
                If Not MengenEinheitBauteilTaxonomie Is Nothing Then
                    Dim MengenEinheitBauteil As New DBDVar

                    MengenEinheitBauteil.Name = MengenEinheitBauteilTaxonomie.Name
                    MengenEinheitBauteil.Caption = MengenEinheitBauteilTaxonomie.Value

                    ' QuantityUnit für den MengenSchalter bestimmen
                    If Not BIMbauteil.ElementDetailPricing Is Nothing Then
                        ' The unit stays unset when ElementDetailPricing itself is Nothing; with
                        ' pricing but no QuantityUnit it becomes "psch".
                        If Not BIMbauteil.ElementDetailPricing.QuantityUnit Is Nothing Then

                            ' IIf evaluates both branches, which is only possible here because
                            ' QuantityUnit was just checked for Nothing. Example: caption "m2"
                            ' with QuantityUnit "m2" gives "m2"; caption "flatrate" gives "psch"
                            ' whatever the pricing unit is.
                            MengenEinheitBauteil.Unit = IIf(MengenEinheitBauteil.Caption = "flatrate", "psch", BIMbauteil.ElementDetailPricing.QuantityUnit).ToString
                        Else
                            MengenEinheitBauteil.Unit = "psch"
                        End If
                    End If

                    ' This quantity variable is the only variable a BIM element gets;
                    ' SetVariables_BIM then sets it to 1 or a preset value and may ask the user
                    ' for it.
                    MengenEinheitBauteil.Wert = 0

                    ' Flatrate als Bauteilvariable für Positionsvariable
                    bauteil.Vars.Add(MengenEinheitBauteil)
                End If
            End If

            Return bauteil
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Parses the product list and picks the newest product as CurrentProduct. It is only called
    ''' while CurrentProduct is Nothing, so the first product seeds the comparison.
    ''' </summary>
    Private Sub GetProducts(ByVal ProductListXML As String)
        Dim ProductDocument As New XmlDocument
        ProductDocument.LoadXml(ProductListXML)
        ' A missing attribute on any product throws out of this method; GetKatalog does not catch
        ' it.
        InstalledProducts = New List(Of DBDProduct)

        Dim ProductElement As XmlElement
        For Each ProductElement In ProductDocument.SelectNodes("/ProductList/Product")
            Dim Product As DBDProduct = New DBDProduct
            Product.GUID = ProductElement.Attributes("GUID").Value
            Product.Type = ProductElement.Attributes("Type").Value
            Product.Caption = ProductElement.Attributes("Caption").Value
            Product.VersionMonth = ProductElement.Attributes("VersM").Value
            Product.VersionYear = ProductElement.Attributes("VersY").Value
            Product.Catalog = ProductElement.Attributes("Catalog").Value
            InstalledProducts.Add(Product)
            ' CurrentProduct can only be Nothing here for the first product of the list.
            If CurrentProduct Is Nothing Then
                CurrentProduct = Product
            Else
                ' And binds tighter than Or, so this reads: a later year, or the same year with a
                ' later month. Example: products 11/2020 then 03/2021 select the second; 03/2021
                ' then 11/2021 also select the second.
                If Product.VersionYear > CurrentProduct.VersionYear Or _
                   Product.VersionYear = CurrentProduct.VersionYear And _
                   Product.VersionMonth > CurrentProduct.VersionMonth Then
                    CurrentProduct = Product
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The product list is fetched at most once. After a product has been chosen,
    ''' later calls only reconnect to it if the connection was closed.
    ''' </summary>
    Private Sub GetKatalog()
        ' Once a product is known, only Connect runs, and Connect returns early when that GUID is
        ' still connected, so the list is not fetched again.
        If Not CurrentProduct Is Nothing Then
            Connect(CurrentProduct.GUID)
            Exit Sub
        End If

        ' With an empty list, GetProducts leaves CurrentProduct Nothing, and the exit below leaves
        ' the browser unconnected.
        Dim ProductList As String = ProductBrowserUI.GetBTProductList()
        GetProducts(ProductList)
        If CurrentProduct Is Nothing Then
            Exit Sub
        End If
        Connect(CurrentProduct.GUID)
    End Sub

    ''' <summary>
    ''' Builds the SetVariables request by adding one Variable element per element variable to the
    ''' template. It returns Nothing on any failure, including a Nothing element, and the caller
    ''' still sends that result to the browser.
    ''' </summary>
    Private Function SetVariables_XML(ByVal SetVariablesXML As String, ByVal bauteil As DBDElement, _
                                      ByVal parAskForVariables As Boolean, ByVal parVariablenVorbelegungStr As String) As String
        Try
            Dim setVarDocument As New XmlDocument
            setVarDocument.LoadXml(SetVariablesXML)
            Dim setVarManager As New XmlNamespaceManager(setVarDocument.NameTable)
            setVarManager.AddNamespace("ns", My.Resources.ResponseNamespaceValue)

            Dim askVarForm As frmAskForVar
            Dim Attr As XmlAttribute

            ' The preset string is parsed once, before the loop; see
            ' getCollectionOfDBDVarsFromString for its format.
            Dim VariablenCollection As Collection = getCollectionOfDBDVarsFromString(parVariablenVorbelegungStr)

            ' Each variable first becomes 1 and is then replaced by the first preset entry with
            ' the same Name; preset entries whose Name matches no variable are ignored.
            For Each DBDVar As DBDVar In bauteil.Vars
                ' Variablen belegen???
                DBDVar.Wert = 1
                ' The name comparison is exact and case-sensitive.
                For Each DBDVar_Vorbelegung As DBDVar In VariablenCollection
                    If DBDVar.Name = DBDVar_Vorbelegung.Name Then
                        DBDVar.Wert = DBDVar_Vorbelegung.Wert
                        Exit For
                    End If
                Next

                ' Element name and namespace match the template's namespace, so the XPath used
                ' when appending finds the right parent.
                Dim VarElem As XmlNode = setVarDocument.CreateNode(XmlNodeType.Element, "Variable", _
                                                                   My.Resources.ResponseNamespaceValue)
                ' The dialog receives the variable object itself; whatever Wert holds after the
                ' modal dialog closes is what gets written.
                If parAskForVariables Then
                    askVarForm = New frmAskForVar
                    askVarForm.MyDBDVar = DBDVar
                    askVarForm.FormTitle = "Eingabevariable für DBD-Element: " & bauteil.Caption()
                    askVarForm.TopMost = True
                    askVarForm.ShowDialog()
                    askVarForm.Dispose()
                End If

                ' The value is written before the name, so each Variable element carries Value
                ' first and then Name.
                Attr = setVarDocument.CreateAttribute("Value")
                Dim sWert As String = DBDVar.Wert.ToString
                ' ToString uses the current culture. Example: under a German culture 2.5 prints as
                ' "2,5" and is sent as "2.5"; only the comma is replaced.
                sWert = sWert.Replace(",", ".")
                Attr.Value = sWert
                VarElem.Attributes.Append(Attr)

                Attr = setVarDocument.CreateAttribute("Name")
                Attr.Value = DBDVar.Name
                VarElem.Attributes.Append(Attr)

                ' The parent node is looked up again for every variable; a template without
                ' ns:Request/ns:SetVariables throws and the method returns Nothing.
                setVarDocument.SelectSingleNode("ns:Request/ns:SetVariables", setVarManager).AppendChild(VarElem)
            Next

            ' Returns the complete request document, template content included.
            Return setVarDocument.OuterXml

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sets the same defaults, presets and optional dialog as SetVariables_XML, but only on the
    ''' element's objects, with no request XML. It returns True once every variable has been
    ''' processed and False when an exception stops it, for example with a Nothing element.
    ''' </summary>
    Private Function SetVariables_BIM(ByVal bauteil As DBDElement, ByVal parAskForVariables As Boolean, ByVal parVariablenVorbelegungStr As String) As Boolean
        Dim rV As Boolean = False

        Try
            ' Bauteilvariablen kopieren für Positionsvariablen
            Dim askVarForm As frmAskForVar
            ' Parsed once per call; an empty preset string yields an empty collection, so every
            ' variable keeps the value 1.
            Dim VariablenCollection As Collection = getCollectionOfDBDVarsFromString(parVariablenVorbelegungStr)
            For Each DBDVar As DBDVar In bauteil.Vars
                ' Variablen belegen???
                DBDVar.Wert = 1
                For Each DBDVar_Vorbelegung As DBDVar In VariablenCollection
                    If DBDVar.Name = DBDVar_Vorbelegung.Name Then
                        DBDVar.Wert = DBDVar_Vorbelegung.Wert
                        Exit For
                    End If
                Next
                ' One modal dialog per variable; for BIM elements this is normally just the
                ' quantity variable added by CreateBauteilBIM.
                If parAskForVariables = True Then
                    askVarForm = New frmAskForVar
                    askVarForm.MyDBDVar = DBDVar
                    askVarForm.FormTitle = "Mengeneingabe für DBD-BIM Element " & bauteil.Caption()
                    askVarForm.TopMost = True
                    askVarForm.ShowDialog()
                    askVarForm.Dispose()
                End If
            Next
            ' Only reached after the loop completes without an exception.
            rV = True

            Return rV
        Catch ex As Exception
            Return rV
        End Try

    End Function

    ''' <summary>
    ''' Parses presets written as entries separated by ";", each with the fields
    ''' Caption=Name=Unit=Value. Entries with fewer than four fields are skipped, and fields after
    ''' the fourth are ignored.
    ''' </summary>
    Private Function getCollectionOfDBDVarsFromString(ByVal parVariablenString As String) As Collection
        Dim col As New Collection

        ' An empty string splits into one empty entry with a single field, which the length check
        ' discards.
        Dim tmpStr() As String = parVariablenString.Split(";")
        For Each varString As String In tmpStr
            Dim tmpVar() As String = varString.Split("=")
            ' Example: "Length=L=m=2,5;broken" keeps one variable, because "broken" has only one
            ' field.
            If tmpVar.Length >= 4 Then
                Dim tmpDBDVar As New DBDVar
                tmpDBDVar.Caption = tmpVar(0).ToString
                tmpDBDVar.Name = tmpVar(1).ToString
                tmpDBDVar.Unit = tmpVar(2).ToString

                ' The value is normalised to German notation before parsing, because parsing uses
                ' de-DE.
                Dim wertasstring As String = tmpVar(3).ToString
                ' With a comma present, dots count as thousands separators: "1.234,5" becomes
                ' "1234,5", which is 1234.5.
                If wertasstring.Contains(",") Then
                    wertasstring = wertasstring.Replace(".", "")
                Else
                    wertasstring = wertasstring.Replace(".", ",")
                End If

                ' Without a comma, dots become decimal commas: "2.5" becomes "2,5", which is 2.5,
                ' and "1.234" becomes "1,234", which is 1.234, not 1234.
                If Not Decimal.TryParse(wertasstring.ToString, Globalization.NumberStyles.Number, New Globalization.CultureInfo("de-DE"), tmpDBDVar.Wert) Then
                    ' A value that does not parse, such as "abc", falls back to 1, the same
                    ' default the setters use.
                    tmpDBDVar.Wert = 1
                End If

                col.Add(tmpDBDVar)
            End If
        Next

        Return col
    End Function

    ''' <summary>
    ''' fügt ein Bauteil, welches aus dem Katalog stammt ( PositionsXML as String ) dem bauteil ( Object ) bei
    ''' </summary>
    ''' <param name="PositionsXML"></param>
    ''' <param name="bauteil"></param>
    ''' <remarks></remarks>
    Private Sub AddPositionsBauteil(ByVal PositionsXML As String, ByVal bauteil As DBDElement)
        ' Reads GAEB items into DBDPositions. The outer Catch drops everything when the XML cannot
        ' be loaded, and the inner Catch skips single broken positions.
        Try
            Dim PosDocument As New XmlDocument
            PosDocument.LoadXml(PositionsXML)
            Dim PosManager As New XmlNamespaceManager(PosDocument.NameTable)
            ' Three prefixes are bound: "ns" for GAEB, plus the STLBBau and DBDBT extension
            ' namespaces used for the math term, catalog assignments and the price extension.
            PosManager.AddNamespace("ns", My.Resources.GAEBNamespaceValue)
            PosManager.AddNamespace("STLBBau", My.Resources.STLBBauNamespaceValue)
            PosManager.AddNamespace("DBDBT", My.Resources.DBDBTNamespaceValue)

            ' Only items directly under the BoQ body item list are read; items inside nested
            ' structures are not matched by this path.
            Dim PositionElements As XmlNodeList = PosDocument.SelectNodes("/ns:GAEB/ns:Award/ns:BoQ/ns:BoQBody/ns:Itemlist/ns:Item", PosManager)
            For Each PositionElement As XmlElement In PositionElements
                Dim Pos As New DBDPosition
                Try

                ' The short text is first looked up under Description/OutlineText, then under
                ' Description/CompleteText/OutlineText.
                Dim TextElement = PositionElement.SelectSingleNode("ns:Description/ns:OutlineText/ns:OutlTxt/ns:TextOutlTxt/ns:span", PosManager)
                If TextElement Is Nothing Then
                    TextElement = PositionElement.SelectSingleNode("ns:Description/ns:CompleteText/ns:OutlineText/ns:OutlTxt/ns:TextOutlTxt/ns:span", PosManager)
                End If


                ' A missing required node throws here or below, and only this position is
                ' skipped.
                Pos.DescriptionText = TextElement.InnerText
                Pos.Qty = PositionElement.SelectSingleNode("ns:Qty", PosManager).InnerText
                Pos.QU = PositionElement.SelectSingleNode("ns:QU", PosManager).InnerText
                Pos.QtyMathTerm = PositionElement.SelectSingleNode("ns:Description/ns:STLBBau/DBDBT:QtyMathTerm", PosManager).InnerText
                Pos.Group = PositionElement.SelectSingleNode("ns:Description/ns:STLBBau/ns:STLBBauCtlg/ns:Group", PosManager).InnerText
                Pos.RNoPart = PositionElement.Attributes("RNoPart").Value

                Dim CtlgElems As XmlElement
                ' Catalog assignments are collected from both the GAEB namespace and the STLBBau
                ' namespace into the same list, GAEB ones first.
                For Each CtlgElems In PositionElement.SelectNodes("ns:CtlgAssign", PosManager)
                    Dim Ctlg As DBDCatalog = New DBDCatalog
                    Ctlg.CtlgID = CtlgElems.SelectSingleNode("ns:CtlgID", PosManager).InnerText
                    Ctlg.CtlgCode = CtlgElems.SelectSingleNode("ns:CtlgCode", PosManager).InnerText
                    Pos.Catalogs.Add(Ctlg)
                Next
                ' Each assignment must contain both ID and code in the same namespace; otherwise
                ' the position is skipped.
                For Each CtlgElems In PositionElement.SelectNodes("STLBBau:CtlgAssign", PosManager)
                    Dim Ctlg As DBDCatalog = New DBDCatalog
                    Ctlg.CtlgID = CtlgElems.SelectSingleNode("STLBBau:CtlgID", PosManager).InnerText
                    Ctlg.CtlgCode = CtlgElems.SelectSingleNode("STLBBau:CtlgCode", PosManager).InnerText
                    Pos.Catalogs.Add(Ctlg)
                Next

                Pos.WCtg = PositionElement.SelectSingleNode("ns:Description/ns:STLBBau/ns:STLBBauCtlg/ns:WCtg", PosManager).InnerText

                ' GrpID and BasisPrice both come from the DBDPrice node, looked up once for each
                ' value; a missing node skips the position.
                Pos.GrpID = PositionElement.SelectSingleNode("ns:Description/ns:STLBBau/STLBBau:STLBBauExtension/STLBBau:DBDPrice", PosManager).Attributes("GrpID").Value
                Pos.BasisPrice = PositionElement.SelectSingleNode("ns:Description/ns:STLBBau/STLBBau:STLBBauExtension/STLBBau:DBDPrice", PosManager).Attributes("BasisPrice").Value
                Pos.WCtgCaption = PositionElement.SelectSingleNode("ns:Description/ns:STLBBau/STLBBau:STLBBauExtension", PosManager).Attributes("WCtgCaption").Value
                Pos.IsValid = toBool(PositionElement.SelectSingleNode("ns:Description/ns:STLBBau/STLBBau:STLBBauExtension", PosManager).Attributes("IsValid").Value)

                Dim STLBBauIdentElements As XmlElement
                For Each STLBBauIdentElements In PositionElement.SelectNodes("ns:Description/ns:STLBBau/ns:STLBBauID", PosManager)
                    Dim STLBBauIdent As DBDStlbBauIdent = New DBDStlbBauIdent
                    STLBBauIdent.ArtChrIdent = STLBBauIdentElements.SelectSingleNode("ns:ArtChrIdent", PosManager).InnerText
                    STLBBauIdent.ArtChIdx = 0
                    ' ArtChIdx and ChVIdent are optional and stay 0 when absent, whereas a missing
                    ' ArtChrIdent skips the whole position.
                    Dim ArtChIdxElement As XmlNode = STLBBauIdentElements.SelectSingleNode("ns:ArtChIdx", PosManager)
                    If Not ArtChIdxElement Is Nothing Then STLBBauIdent.ArtChIdx = ArtChIdxElement.InnerText
                    STLBBauIdent.ChVIdent = 0
                    Dim ChVIdentElement As XmlNode = STLBBauIdentElements.SelectSingleNode("ns:ChVIdent", PosManager)
                    If Not ChVIdentElement Is Nothing Then STLBBauIdent.ChVIdent = ChVIdentElement.InnerText
                    Pos.StlbBauIdent.Add(STLBBauIdent)
                Next
                ' A position is added only after all of its fields were read, so a skipped
                ' position leaves no partial entry in the list.
                bauteil.Positions.Add(Pos)
                Catch posEx As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps DBD-BIM work items to DBDPositions and appends them to the element. An exception ends
    ''' the loop, but positions added up to that point stay on the element.
    ''' </summary>
    Private Sub AddPositionsBauteilBIM(ByVal parListOfPositions() As IBPBIMElementWorkItemPricing, ByVal bauteil As DBDElement)

        ' A Nothing or empty array returns without touching the element.
        If parListOfPositions Is Nothing OrElse Not (parListOfPositions.Length > 0) Then Return

        Try

            ' Fields without a BIM counterpart (math term, RNoPart, WCtgCaption) are set to empty
            ' strings rather than left unset.
            For Each posBIM As IBPBIMElementWorkItemPricing In parListOfPositions
                Dim PosnewDBD As New DBDPosition
                PosnewDBD.DescriptionText = posBIM.CaptionShort         ' Kurztext einer Position

                PosnewDBD.Qty = posBIM.Quantity                         ' Anzahl
                PosnewDBD.QU = posBIM.QuantityUnit                      ' Mengeneinheit
                PosnewDBD.QtyMathTerm = ""                              ' MengenFormel
                ' The group ID serves as Group here and, as a string, as GrpID further down.
                PosnewDBD.Group = posBIM.Group.GroupID                  ' ARTCHRIDENT siehe unten im STLBBauIdent ArtChrIdent
                PosnewDBD.RNoPart = ""                                  ' RNoPart - Anstelle der Ordnungszahl

                If Not IsNothing(posBIM.Taxonomies) Then
                    Dim TaxonomieAnzahl As Integer = posBIM.Taxonomies.Length
                    For Each taxonomie As IBPBIMTaxonomy In posBIM.Taxonomies
                        Dim tmpTaxonomieElement As DBDBIMTaxonomie = New DBDBIMTaxonomie
                        tmpTaxonomieElement.Name = taxonomie.Type.Name
                        tmpTaxonomieElement.Value = taxonomie.Value

                        PosnewDBD.Taxonomies.Add(tmpTaxonomieElement)
                    Next
                End If

                ' WorkCategory- und DIN276-Taxonomien
                Dim WorkCategoryTaxonomie As DBDBIMTaxonomie = Nothing
                Dim din276_2008_Taxonomie As DBDBIMTaxonomie = Nothing
                Dim din276_2018_Taxonomie As DBDBIMTaxonomie = Nothing
                ' There is no Exit For, so when a name occurs more than once the last occurrence
                ' wins for each of the three taxonomies.
                For Each bimTaxonomie As DBDBIMTaxonomie In PosnewDBD.Taxonomies
                    If bimTaxonomie.Name = "WorkCategory" Then
                        WorkCategoryTaxonomie = New DBDBIMTaxonomie
                        WorkCategoryTaxonomie.Name = "WorkCategory"
                        WorkCategoryTaxonomie.Value = bimTaxonomie.Value
                    End If
                    If bimTaxonomie.Name = "DIN276" Then
                        din276_2008_Taxonomie = New DBDBIMTaxonomie
                        din276_2008_Taxonomie.Name = "DIN276"
                        din276_2008_Taxonomie.Value = bimTaxonomie.Value
                    End If
                    If bimTaxonomie.Name = "DIN276-2018" Then
                        din276_2018_Taxonomie = New DBDBIMTaxonomie
                        din276_2018_Taxonomie.Name = "DIN276-2018"
                        din276_2018_Taxonomie.Value = bimTaxonomie.Value
                    End If
                Next
                ' WCtg stays unset when there is no WorkCategory taxonomy.
                If Not WorkCategoryTaxonomie Is Nothing Then
                    PosnewDBD.WCtg = WorkCategoryTaxonomie.Value.ToString
                End If
                ' DIN276 Nummer aus der Taxonomie
                If Not din276_2008_Taxonomie Is Nothing Then
                    ' The catalog IDs "idDIN276_2008" and "idDIN276_2018" are the same ones
                    ' getDIN276_OfDBDPosition looks up, so these codes are found when long texts
                    ' are fetched later.
                    Dim Ctlg As New DBDCatalog
                    Ctlg.CtlgID = "idDIN276_2008"
                    Ctlg.CtlgCode = din276_2008_Taxonomie.Value
                    PosnewDBD.Catalogs.Add(Ctlg)
                End If
                If Not din276_2018_Taxonomie Is Nothing Then
                    Dim Ctlg As New DBDCatalog
                    Ctlg.CtlgID = "idDIN276_2018"
                    Ctlg.CtlgCode = din276_2018_Taxonomie.Value
                    PosnewDBD.Catalogs.Add(Ctlg)
                End If

                ' The price is stored via ToString, so its text follows the current culture.
                PosnewDBD.GrpID = posBIM.Group.GroupID.ToString         ' Gruppe - als PositionsGruppe in der DBD-Library verfügbar
                PosnewDBD.BasisPrice = posBIM.Price.ToString            ' Basispreis der Position
                PosnewDBD.WCtgCaption = ""                              ' WCtgCaption - Gruppenbezeichnung der WorkCategorie
                PosnewDBD.IsValid = True                                ' Gültigkeitstest der Position
                ' BIM positions are marked valid but not complete.
                PosnewDBD.IsComplete = False                            ' Gültigkeitstest der Position

                ''STLB_BauIdent
                For Each prop As IBPSTLBProperty In posBIM.Group.Properties
                    Dim tmpSTLB_BauIdent As DBDStlbBauIdent = New DBDStlbBauIdent

                    tmpSTLB_BauIdent.ArtChrIdent = prop.Id.ToString
                    tmpSTLB_BauIdent.ArtChIdx = prop.Idx.ToString

                    Dim tmp_ChVIdent As String = ""
                    Dim tmp_STLBTextPartItemValue As String = ""
                    Dim tmp_TextPartItemType As String = ""
                    Dim tmp_PLANERorBIDDER As String = ""
                    Dim tmp_StartPosTextergaenzung As String = "0"  ' Textpositionierung
                    Dim tmp_EndPosTextergaenzung As String = "0"    ' Textpositionierung
                    Dim tmp_TextBeforeTextergaenzung As String = "" ' Textpositionierung
                    Dim tmp_TextAfterTextergaenzung As String = ""  ' Textpositionierung

                    ' One STLB ident per group property; the property's concrete interface decides
                    ' how ChVIdent, the text value, the text part type and planner/bidder are
                    ' filled.
                    If TypeOf prop Is IBPSTLBDomainProperty Then 'Domain-Property
                        ' Domain properties carry only a value ID, and their start and end text
                        ' positions are cleared to empty strings instead of "0".
                        tmp_ChVIdent = CType(prop, IBPSTLBDomainProperty).ValueId.ToString
                        tmp_StartPosTextergaenzung = ""
                        tmp_EndPosTextergaenzung = ""
                    ElseIf TypeOf prop Is IBPSTLBNumericProperty Then 'Freitext-Property
                        ' Numeric properties are stored as text of type "-1" with ChVIdent "0" and
                        ' keep the start and end positions "0".
                        tmp_ChVIdent = "0"
                        tmp_STLBTextPartItemValue = CType(prop, IBPSTLBNumericProperty).NumericValue.ToString
                        tmp_TextPartItemType = "-1"                 ' -> Platzhalteranalyse
                        tmp_PLANERorBIDDER = "PLANER"
                        tmp_StartPosTextergaenzung = tmp_StartPosTextergaenzung
                        tmp_EndPosTextergaenzung = tmp_EndPosTextergaenzung
                        tmp_TextBeforeTextergaenzung = tmp_TextBeforeTextergaenzung
                        tmp_TextAfterTextergaenzung = tmp_TextAfterTextergaenzung
                    ElseIf TypeOf prop Is IBPSTLBComplementProperty Then 'Eigenen Text bearbeiten
                        tmp_ChVIdent = "0"             ' ChVNormalText = 0
                        tmp_STLBTextPartItemValue = ""
                        ' Only span parts are concatenated in order; other text part types
                        ' contribute nothing to the value.
                        For Each textpart As IBPSTLBTextPartItem In CType(prop, IBPSTLBComplementProperty).EditableText
                            If TypeOf textpart Is IBPSTLBSpan Then
                                tmp_STLBTextPartItemValue &= CType(textpart, IBPSTLBSpan).Text
                            End If
                        Next
                        tmp_TextPartItemType = "0"          ' Ergänzungtext = 0, Platzhalteranalyse = -1
                        tmp_PLANERorBIDDER = "PLANER"
                        ' Complement type 0 marks the text as the bidder's; every other type
                        ' leaves "PLANER".
                        If CType(prop, IBPSTLBComplementProperty).Type = 0 Then
                            tmp_PLANERorBIDDER = "BIDDER"
                        End If

                        tmp_StartPosTextergaenzung = tmp_StartPosTextergaenzung
                        tmp_EndPosTextergaenzung = tmp_EndPosTextergaenzung
                        tmp_TextBeforeTextergaenzung = tmp_TextBeforeTextergaenzung
                        tmp_TextAfterTextergaenzung = tmp_TextAfterTextergaenzung
                    Else ' nicht definiert
                        ' Unknown property kinds get an empty ChVIdent and otherwise keep the
                        ' defaults: empty texts and positions "0".
                        tmp_ChVIdent = String.Empty
                    End If

                    tmpSTLB_BauIdent.ChVIdent = tmp_ChVIdent
                    tmpSTLB_BauIdent.STLBTextPartItemValue = tmp_STLBTextPartItemValue
                    tmpSTLB_BauIdent.TextPartItemType = tmp_TextPartItemType
                    tmpSTLB_BauIdent.PLANERorBIDDER = tmp_PLANERorBIDDER

                    tmpSTLB_BauIdent.StartPosTextergaenzung = tmp_StartPosTextergaenzung
                    tmpSTLB_BauIdent.EndPosTextergaenzung = tmp_EndPosTextergaenzung
                    tmpSTLB_BauIdent.TextAfterTextergaenzung = tmp_TextAfterTextergaenzung
                    tmpSTLB_BauIdent.TextBeforeTextergaenzung = tmp_TextBeforeTextergaenzung

                    ' Idents are added in the order of posBIM.Group.Properties.
                    PosnewDBD.StlbBauIdent.Add(tmpSTLB_BauIdent)
                Next

                bauteil.Positions.Add(PosnewDBD)
            Next

        Catch ex As Exception
            ' The message appears only with a debugger attached; otherwise the failure is silent
            ' and the element keeps only the positions added so far.
            If System.Diagnostics.Debugger.IsAttached Then
                MsgBox("Exception occured in DBDConnect->AddPositionBauteilBIM:" & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Fills the BTIn request template with the element ID, the catalog name and APR entries taken
    ''' from DBDIdent. It returns Nothing on any failure, which makes EditBT skip the BTIn step.
    ''' </summary>
    Private Function BTInRequest_XML(ByVal xmlBTInRequest As String, ByVal DBDIdent As String) As String
        Try
            Dim rXMLDoc As New XmlDocument
            rXMLDoc.LoadXml(xmlBTInRequest)
            Dim rXMLNSMngr As New XmlNamespaceManager(rXMLDoc.NameTable)
            rXMLNSMngr.AddNamespace("ns", My.Resources.ResponseNamespaceValue)

            ' DBDIdent must contain the separator: the text after its first occurrence is split on
            ' "||". Without a separator, index 1 is out of range and the method returns Nothing.
            Dim ida() As String = Split(Split(DBDIdent, CStr(Chr(BP_SEP_ITEM)))(1), "||")

            Dim element As String = ida(0)

            Dim Att As XmlAttribute
            Att = rXMLDoc.CreateAttribute("ID")
            Att.Value = element
            rXMLDoc.SelectSingleNode("ns:Request/ns:BTIn/ns:BTG", rXMLNSMngr).Attributes.Append(Att)
            Att = rXMLDoc.CreateAttribute("CatalogName")
            Dim KatalogName As String = ""
            ' Without a current product or catalog name the default catalog "DBD-BT" is written.
            If CurrentProduct Is Nothing OrElse
               CurrentProduct.Catalog = "" Then
                KatalogName = "DBD-BT"
            Else
                KatalogName = CurrentProduct.Catalog
            End If
            Att.Value = KatalogName
            rXMLDoc.SelectSingleNode("ns:Request/ns:BTIn/ns:BTG", rXMLNSMngr).Attributes.Append(Att)

            ' Entries after the element ID are APR triples. Example: "E1||B1|L1|A1||" gives ID
            ' "E1", one APR with BSM_ID "B1", Lage_ID "L1" and APR_ID "A1", and stops at the
            ' trailing empty entry.
            For i As Integer = 1 To ida.Length - 1
                If ida(i) = "" Then Exit For
                Dim APRele As XmlNode = rXMLDoc.CreateNode(XmlNodeType.Element, "APR", My.Resources.ResponseNamespaceValue)
                ' A triple with fewer than three parts makes the indexing below throw, and the
                ' whole request becomes Nothing.
                Dim APR() As String = Split(ida(i), "|")

                Dim aBSM_ID As String = APR(0)
                Dim aLage_ID As String = APR(1)
                Dim aAPR_ID As String = APR(2)

                Att = rXMLDoc.CreateAttribute("BSM_ID")
                Att.Value = aBSM_ID
                APRele.Attributes.Append(Att)

                Att = rXMLDoc.CreateAttribute("Lage_ID")
                Att.Value = aLage_ID
                APRele.Attributes.Append(Att)

                Att = rXMLDoc.CreateAttribute("APR_ID")
                Att.Value = aAPR_ID
                APRele.Attributes.Append(Att)

                rXMLDoc.SelectSingleNode("ns:Request/ns:BTIn", rXMLNSMngr).AppendChild(APRele)
            Next

            ' The APR elements are appended to ns:Request/ns:BTIn after the BTG element of the
            ' template.
            Return rXMLDoc.OuterXml
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' öffnet das bpDBDElemente Interface, entweder DBD oder DBD-BIM, in Abhängigkeit vom Wert der Property "WhatInterface"
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenDBDGUIInterface(Optional ByVal DBDIdent As String = "", Optional ByVal DBDBIMKey As String = "", _
                                        Optional ByVal parVariablenStringVorbelegung As String = "", _
                                        Optional ByVal parAskForVariablen As Boolean = False) As Boolean

        ' No path changes this value, so the call returns True even when nothing was taken over;
        ' callers get the element only through the event.
        OpenDBDGUIInterface = True      ' - Optimismus auf erfolgreiche Aktion

        Dim tmpBauteil As DBDElement = Nothing

        ' The DBD path runs synchronously and raises the event even when EditBT returns Nothing.
        If _WhatInterface = "DBD" Then
            tmpBauteil = EditBT(DBDIdent, parVariablenStringVorbelegung, True)
            ' EditBT is called with True as its third argument, so on this path every variable is
            ' presented in a dialog, whatever parAskForVariablen says.
            RaiseEvent DBDElementeDataAvailable(tmpBauteil)
        ElseIf _WhatInterface = "BIM" Then
            ' akt. Identifikaton -> typ = Element; key = ElementKey
            Dim tmpKey As String = DBDBIMKey
            ' Stored in fields because DataAvailable runs later, as a callback, and reads them
            ' from there.
            VariablenStrVorbelegung = parVariablenStringVorbelegung
            AskForVariablen = parAskForVariablen
            Dim ersetzModusOn As Boolean = False
            ' A non-blank key means an existing BIM element is reopened for editing (replace
            ' mode); a blank key starts a new selection.
            If Not (tmpKey.Trim = "") Then ersetzModusOn = True
            DBDBIMErsetzModusOn = ersetzModusOn
            Try
                ' Connect("") ignores the GUID under "BIM"; it ends any previous session and logs
                ' in again, and returns False only when the user cancels the login dialog.
                If Connect("") Then
                    ' Bauteil über bpDBDElemente -> DBD-BIM öffnen
                    Dim bpBim_DBD As New TBPBIMSetData
                    bpBim_DBD.BIMKey = tmpKey
                    bpBim_DBD.Edit = ersetzModusOn

                    ' In replace mode the data is fetched directly once OpenGUI succeeds, instead
                    ' of through the DataAvail callback.
                    If ersetzModusOn Then
                        AddHandler bpBim_DBD.DataAvail, Nothing
                    Else 'normale Übernahme; nach schließen von DBDBIM soll übernommen werden
                        ' In normal mode DataAvailable is attached to DataAvail, so the element is
                        ' built when the BIM client reports data.
                        AddHandler bpBim_DBD.DataAvail, New TBPBIMSetData.TDataAvailableDelegate(AddressOf DataAvailable)
                    End If

                    ' The property is used here, so a proxy exists even if the Connect loop ended
                    ' without creating one.
                    If BIMProxy.OpenGUI(bpBim_DBD) Then

                        ' Daten abholen
                        If ersetzModusOn Then DataAvailable(1)

                    Else
                        ' A False result is only reported while debugging; the method still
                        ' returns True.
                        If System.Diagnostics.Debugger.IsAttached Then
                            MsgBox("bpDBDElemente-DBDConnect-OpenDBDGUIInterface -> " & _
                                   "DBD-BIM wurde vom User watscheins geschlossen!", MsgBoxStyle.SystemModal, "Just in DebugMode")
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Exceptions from login, GUI start or data transfer all end in this single
                ' message.
                MsgBox("bpDBDElemente-DBDConnect-OpenDBDGUIInterface -> Fehler beim Verbindungsaufbau zu DBD-BIM!", MsgBoxStyle.SystemModal, "Fehler - DBD-BIM")
            End Try
        End If

    End Function


    ''' <summary>
    ''' Runs the DBD request sequence against the HTML browser: optional BTIn, Edit, BTOut,
    ''' SetVariables and GAEBOut. It returns the finished element or Nothing.
    ''' </summary>
    Private Function EditBT(Optional ByVal DBDIdent As String = "", Optional ByVal parVariablenStringVorbelegung As String = "", _
                            Optional ByVal parAskForVariablen As Boolean = False) As DBDElement
        Dim rV As DBDElement = Nothing

        ' Only the DBD interface is served here. With "BIM" or without browser objects the result is Nothing.
        If _WhatInterface = "DBD" AndAlso Not HTMLBrowserUI Is Nothing AndAlso Not ProductBrowserUI Is Nothing Then 'Interface zu KIOS-Elemententool, alter Bestand
            ' This connects once a current product exists, and reconnects after a Disconnect.
            Call GetKatalog()

            ' All request documents come from resources as fixed templates; only BTIn and
            ' SetVariables are filled in by code.
            Dim xmlBTInRequest As String = My.Resources.xmlBTInRequestValue
            Dim xmlEditRequest As String = My.Resources.xmlEditRequestValue
            Dim xmlBTOutRequest As String = My.Resources.xmlBTOutRequestValue
            Dim xmlGAEBOutRequest As String = My.Resources.xmlGAEBOutRequestValue
            Dim xmlSetVariablesRequest As String = My.Resources.xmlSetVariablesRequestValue

            Dim ReturnXML As String = ""
            Dim GAEBxml As String = ""
            Dim tmpStr As String = ""
            Dim BTXML As String = ""

            ' With a DBDIdent the existing element is first loaded through the BTIn request; an
            ' unparsable ident only skips this step, and the editor then opens without it.
            If Not DBDIdent = "" Then
                BTXML = BTInRequest_XML(xmlBTInRequest, DBDIdent)
                If (BTXML Is Nothing = False) Then
                    HTMLBrowserUI.ProcessXML(BTXML, tmpStr, ReturnXML, GAEBxml)
                End If
            End If

            ' Edit must come before BTOut; ReturnXML is read only after the BTOut call, and that
            ' value is the one CreateBauteil parses.
            HTMLBrowserUI.ProcessXML(xmlEditRequest, tmpStr, ReturnXML, GAEBxml)
            HTMLBrowserUI.ProcessXML(xmlBTOutRequest, tmpStr, ReturnXML, GAEBxml)

            ' Bauteile in das Kostenelement packen
            rV = CreateBauteil(ReturnXML)

            ' Variablen belegen mittels DBDVarFrm
            Dim setVar As String = SetVariables_XML(xmlSetVariablesRequest, rV, parAskForVariablen, parVariablenStringVorbelegung)
            ' This runs even when rV is Nothing, in which case setVar is Nothing as well.
            HTMLBrowserUI.ProcessXML(setVar, tmpStr, ReturnXML, GAEBxml)
            ' GAEB output is requested only for an accepted element and only after the variable
            ' values have been sent.
            If Not rV Is Nothing Then
                HTMLBrowserUI.ProcessXML(xmlGAEBOutRequest, tmpStr, ReturnXML, GAEBxml)
                AddPositionsBauteil(GAEBxml, rV)
            End If

        End If

        ' Nothing under "BIM", without browser objects, for an incomplete or invalid element, or
        ' when parsing fails.
        Return rV
    End Function

#End Region

#Region "New"

    ''' <summary>
    ''' Any argument other than "BIM" selects the DBD interface.
    ''' </summary>
    Public Sub New(ByVal parWhatInterface As String)
        MyBase.New()
        'bpDBDelemente-Interface zu KIOS-Elemententool, alter Bestand = "DBD" (Standard);
        'oder neuer Bestand DBD-BIM = "BIM"
        _WhatInterface = "DBD"
        If parWhatInterface = "BIM" Then 'Interface zu DBD-BIM
            _WhatInterface = "BIM"
        End If

        ' Browser objects are created only for "DBD". If WhatInterface is switched to "DBD"
        ' later, they stay Nothing, and EditBT then returns Nothing.
        If Not _WhatInterface = "BIM" Then 'Interface zu KIOS-Elemententool, alter Bestand
            Try
                HTMLBrowserUI = New THTMLBrowserUIExt
                ProductBrowserUI = New TProductBrowserUI
                ' For the DBD interface, DBDInstalled depends only on whether both browser objects
                ' could be created here.
                If HTMLBrowserUI Is Nothing OrElse ProductBrowserUI Is Nothing Then
                    _dbdInstalled = False
                Else
                    _dbdInstalled = True
                End If
            Catch ex As Exception
                Dim tmp_ErrorMsgText As String = ""
                Dim tmp_ErrorMsgtInnerException As String = ""
                If Not ex.Message Is Nothing Then
                    tmp_ErrorMsgText = ex.Message
                End If
                If Not ex.InnerException Is Nothing AndAlso Not ex.InnerException.ToString Is Nothing Then
                    tmp_ErrorMsgtInnerException = ex.InnerException.ToString
                End If
                If System.Diagnostics.Debugger.IsAttached Then
                    MsgBox("Exception -> """ & tmp_ErrorMsgText & """" & _
                           "inner Exception -> """ & tmp_ErrorMsgtInnerException & """" & Chr(13) & Chr(10) & _
                           "bpDBDElemente.dll -> DBDConnect schlug fehl!", MsgBoxStyle.SystemModal)
                End If
                ' This message is shown whether or not a debugger is attached; the detailed one
                ' above only appears while debugging.
                MsgBox("Fehler beim Verbindungsaufbau zu DBD-Kostenelemente!", MsgBoxStyle.SystemModal, "Fehler - DBD-Kostenelemente")
                _dbdInstalled = False
            End Try
        Else 'Interface zu DBD-BIM
            ' No check is made for BIM here; login problems only show up in Connect.
            _dbdInstalled = True
        End If

    End Sub

#End Region

#Region "public APIs"

    ''' <summary>
    '''  Verbindung mittels GUID zum HTML-Browser aufbauen (alter Bestand) oder zu DBD-BIM
    ''' </summary>
    ''' <param name="aProductGUID">Verbindung zum HTML-BrowserInterface ID</param>
    ''' <returns>Boolean - verlief die Verbindungsaufnahme erfolgreich</returns>
    ''' <remarks></remarks>
    Private Function Connect(ByVal aProductGUID As String) As Boolean

        ' On the DBD branch the result stays True on every path; only a cancelled BIM login sets
        ' it to False.
        Connect = True      ' - Optimismus auf erfolgreiche Aktion

        ' The property and the field hold the same value; the setter only lets "DBD" or "BIM"
        ' through.
        If WhatInterface = "DBD" Then 'alter Bestand
            If HTMLBrowserUI Is Nothing Then
                aProductGUID = ""
                Exit Function
            End If
            ' Reconnecting to the GUID that is already connected is skipped, which is what makes
            ' repeated GetKatalog calls cheap.
            If connectedGUID = aProductGUID Then Exit Function
            ' The old product is disconnected before the new GUID is recorded and connected, so at
            ' most one product connection is open.
            If connectedGUID <> "" Then HTMLBrowserUI.Disconnect()
            connectedGUID = aProductGUID
            HTMLBrowserUI.Connect(aProductGUID)

        ElseIf WhatInterface = "BIM" Then 'DBD-BIM Katalogverbindung in Sicherheit bringen
            ' Any running BIM session is ended first. Disconnect also drops a proxy with a session,
            ' so BIMProxy then creates a fresh one before the login data is set.
            Me.Disconnect()

            ' Login, bzw. Zugang zu DBD-BIM testen
            Dim tmpSession As Integer = 1
            ' The loop repeats the login while a started session counts as ended and the user does
            ' not decline.
            Dim ErneutVersuchen As Boolean = True ' ggf. mehrfach..., per Anmeldeformular abgefragt...
            Dim TestSessionBeendet As Boolean = False

            While ErneutVersuchen = True
                Dim tmpBIMuser As String = ""
                Dim tmpBIMpw As String = ""
                Dim tmpBIMurl As String = ""
                Dim usr_pw_SpeichernOK As Boolean = False

                ' Reloads the offline and online settings on each pass, so values saved in an
                ' earlier pass are picked up.
                DBDCatalog.SetDBDBIMInfoVariables() 'Neue Variable für OffLineServer
                ' Offline mode with a client installation uses the stored offline login and URL;
                ' offline mode without a client installation uses no credentials, only the service
                ' URL; otherwise the stored online login is used with an empty URL.
                If DBDCatalog.DBDBIMOfflineAvailable AndAlso DBDCatalog.DBDBIMOfflineIsToUse Then
                    If DBDCatalog.DBDBIMOfflineClientSetupInstallation Then
                        tmpBIMuser = DBDCatalog.DBDBIMOfflineUser
                        tmpBIMpw = DBDCatalog.DBDBIMOfflineUserPW
                        tmpBIMurl = DBDCatalog.DBDBIMOfflineServiceUrl
                        ' The login dialog appears when no user is stored, or on a retry after a
                        ' failed session; cancelling it ends the loop with Connect = False.
                        If tmpBIMuser = "" OrElse TestSessionBeendet Then
                            If DBDCatalog.AskForDBDBIMLoginData(True, tmpBIMuser, tmpBIMpw, usr_pw_SpeichernOK) Then
                                If usr_pw_SpeichernOK Then
                                    DBDCatalog.SetDBDBIMOfflineUserInfo(tmpBIMuser, tmpBIMpw)
                                End If
                            Else
                                'Vom User abgebrochen
                                ErneutVersuchen = False
                                Connect = False
                            End If
                        End If
                    Else
                        ' This branch allows no dialog, and it clears the retry flag for now; a
                        ' failed session below can still set it again.
                        tmpBIMuser = ""
                        tmpBIMpw = ""
                        tmpBIMurl = DBDCatalog.DBDBIMOfflineServiceUrl
                        ErneutVersuchen = False
                    End If
                Else
                    ' An empty URL is passed for the online service.
                    tmpBIMuser = DBDCatalog.DBDBIMOnlineUser
                    tmpBIMpw = DBDCatalog.DBDBIMOnlineUserPW
                    tmpBIMurl = ""
                    If tmpBIMuser = "" OrElse TestSessionBeendet Then
                        If DBDCatalog.AskForDBDBIMLoginData(False, tmpBIMuser, tmpBIMpw, usr_pw_SpeichernOK) Then
                            If usr_pw_SpeichernOK Then
                                DBDCatalog.SetDBDBIMOnlineUserInfo(tmpBIMuser, tmpBIMpw)
                            End If
                        Else
                            'Anwahl DBD-BIM mit Cancel beendet -> Verlassen der Anwahl
                            Connect = False
                            ErneutVersuchen = False
                        End If
                    End If
                End If

                ' Session setup is skipped after a cancelled dialog, which is also what ends the
                ' loop.
                If Connect Then
                    ' weitermachen

                    BIMProxy.SetLoginData(tmpBIMuser, tmpBIMpw)
                    BIMProxy.SetServiceUrl(tmpBIMurl)
                    ' tmpSession is handed over with the value 1.
                    BIMProxy.BeginSession(tmpSession)

                    If Not _BIMProxy Is Nothing AndAlso Not _BIMProxy.SessionID Is Nothing Then
                        Dim SessionIDStr As String = "0"

                        ' The ID is tested numerically with the dashes removed. An ID that
                        ' evaluates to 0 counts as an ended session and causes a retry; one that
                        ' cannot be read as a number throws, becomes -1 and is accepted.
                        SessionIDStr = _BIMProxy.SessionID
                        ' the dashes have to be removed
                        SessionIDStr = SessionIDStr.Replace("-", "")
                        Dim sessionn As Integer = -1
                        Try
                            sessionn = Int(SessionIDStr)
                        Catch ex As Exception
                            sessionn = -1
                            TestSessionBeendet = False
                        End Try
                        ' Example: "12-34" becomes "1234", is not 0 and does not change the flag.
                        If sessionn = 0 Then TestSessionBeendet = True
                    End If
                    ' When the proxy has no SessionID the flag keeps its previous value.
                    If Not TestSessionBeendet Then
                        ErneutVersuchen = False
                    Else
                        ErneutVersuchen = True
                        ' Only offline mode without a client installation asks whether to retry;
                        ' the other modes go straight back to the login dialog, where Cancel ends
                        ' the loop.
                        If (DBDCatalog.DBDBIMOfflineAvailable AndAlso DBDCatalog.DBDBIMOfflineIsToUse AndAlso Not DBDCatalog.DBDBIMOfflineClientSetupInstallation) AndAlso
                           MsgBox(ModAllgTranNet.Trt("Es konnte keine Verbindung zu DBD-BIM Einzelplatz aufgebaut werden!") & Chr(13) & Chr(10) & _
                                  ModAllgTranNet.Trt("Noch einmal Versuchen?"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, _
                                  ModAllgTranNet.Trt("DBD-BIM Verbindungsfehler")) = MsgBoxResult.No Then
                            ErneutVersuchen = False
                        End If
                    End If
                End If
            End While

        End If
    End Function

    ''' <summary>
    ''' Ends both back ends independently: the browser product connection when a GUID is recorded,
    ''' and the BIM session when the proxy holds a non-blank session ID.
    ''' </summary>
    Public Sub Disconnect()
        ' alter Bestand
        If Not connectedGUID.Trim = "" Then
            connectedGUID = ""
            ' connectedGUID is cleared first, so a later Connect reconnects even if this call
            ' fails.
            If Not HTMLBrowserUI Is Nothing Then HTMLBrowserUI.Disconnect()
        End If
        ' DBD-BIM: bestehende Session beenden
        If Not _BIMProxy Is Nothing AndAlso Not _BIMProxy.SessionID Is Nothing AndAlso Not _BIMProxy.SessionID.Trim = "" Then
            Dim sessionEnded As Boolean = False
            sessionEnded = _BIMProxy.EndSession()
            ' The proxy is discarded only when a session was ended; a proxy without a session is
            ' kept.
            _BIMProxy = Nothing ' - Papierkorb
            If System.Diagnostics.Debugger.IsAttached Then
                MsgBox("_BIMProxy.EndSession() -> """ & sessionEnded.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.SystemModal, "Just visible while Debugging!!!")
            End If
        End If
    End Sub

#End Region

#Region "DBD-Connection"

    ''' <summary>
    ''' Reads the catalog name from field 11 of the pipe-separated LV-Opts "QZ" entry, falling back
    ''' to "STLB BAU ONLINE" when the entry is missing, blank or has fewer than 12 fields.
    ''' </summary>
    Private Function useSTLB_BauKatalogName() As String

        Dim rV As String = "STLB BAU ONLINE"

        'Vorbelegung suchen
        Try
            Dim tmp As String

            tmp = Bechwin_Eintrag("LV-Opts", "QZ", "")
            If Not (tmp Is Nothing) Then
                tmp = tmp.Trim
                If Not tmp = "" Then
                    ' Field indexes are zero-based, so field 11 is the twelfth field of the entry.
                    Dim tmpa() As String = tmp.Split("|")
                    If Not tmpa.Length < 12 Then
                        Dim katalogName As String = tmpa(11)
                        Dim versionFlag As String = If(tmpa.Length > 12, tmpa(12), "")
                        If Not katalogName Is Nothing Then
                            rV = katalogName
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
            If bIstEntwicklungNET() Then MsgBox("Es ist ein Fehler beim auslesen der AldeTra.ini [LV-Opts] ""QZ"" aufgetreten", MsgBoxStyle.SystemModal, "bpDBDElemente.DBDConnect.useSTLB_BauNewVersion()")
        End Try

        Return rV
    End Function

    ''' <summary>
    ''' Decides from the "QZ" entry whether the newer catalog access is used. It needs at least 13
    ''' fields; field 12 is the flag and field 11 the catalog name.
    ''' </summary>
    Private Function useSTLB_BauNewVersion() As Boolean

        Dim rV As Boolean = False

        'Vorbelegung suchen
        Try
            Dim tmp As String

            tmp = Bechwin_Eintrag("LV-Opts", "QZ", "")
            If Not (tmp Is Nothing) Then
                tmp = tmp.Trim
                If Not tmp = "" Then
                    Dim tmpa() As String = tmp.Split("|")
                    If Not tmpa.Length < 13 Then
                        Dim katalogName As String = tmpa(11)
                        Dim versionFlag As String = tmpa(12)
                        ' A numeric flag decides alone: "1" gives True and "0" gives False; "1.5"
                        ' passes IsNumeric but fails Int32.TryParse and gives False.
                        If IsNumeric(versionFlag) Then
                            Dim Var As Integer = 0
                            If Int32.TryParse(versionFlag, Var) Then
                                If Not Var = 0 Then
                                    rV = True
                                End If
                            End If
                        Else
                            ' With a non-numeric flag, a catalog name containing "ONLINE" or
                            ' "OFFLINE" in any case gives True.
                            If katalogName.ToUpper.Contains("ONLINE") OrElse katalogName.ToUpper.Contains("OFFLINE") Then
                                rV = True
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            If bIstEntwicklungNET() Then MsgBox("Es ist ein Fehler beim auslesen der AldeTra.ini [LV-Opts] ""QZ"" aufgetreten", MsgBoxStyle.SystemModal, "bpDBDElemente.DBDConnect.useSTLB_BauNewVersion()")
        End Try

        Return rV
    End Function

    ''' <summary>
    ''' Uses the same "QZ" fields as useSTLB_BauNewVersion, but answers whether offline access is
    ''' meant.
    ''' </summary>
    Private Function useSTLB_BauNewVersionOffline() As Boolean

        Dim rV As Boolean = False

        'Vorbelegung suchen
        Try
            Dim tmp As String

            tmp = Bechwin_Eintrag("LV-Opts", "QZ", "")
            If Not (tmp Is Nothing) Then
                tmp = tmp.Trim
                If Not tmp = "" Then
                    Dim tmpa() As String = tmp.Split("|")
                    If Not tmpa.Length < 13 Then
                        Dim katalogName As String = tmpa(11)
                        Dim versionFlag As String = tmpa(12)
                        If IsNumeric(versionFlag) Then
                            Dim Var As Integer = 0
                            If Int32.TryParse(versionFlag, Var) Then
                                ' A non-zero numeric flag means offline unless the catalog name
                                ' contains "ONLINE".
                                If Not Var = 0 Then
                                    If Not katalogName Is Nothing AndAlso katalogName.ToUpper.Contains("ONLINE") Then
                                        rV = False
                                    Else
                                        rV = True
                                    End If
                                End If
                            End If
                        Else
                            ' With a non-numeric flag, "OFFLINE" is checked last and wins: the
                            ' name "ONLINE/OFFLINE" gives True, "STLB ONLINE" gives False, and a
                            ' name with neither stays False.
                            If katalogName.ToUpper.Contains("ONLINE") OrElse katalogName.ToUpper.Contains("OFFLINE") Then
                                If katalogName.ToUpper.Contains("ONLINE") Then
                                    rV = False
                                End If
                                If katalogName.ToUpper.Contains("OFFLINE") Then
                                    rV = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            If bIstEntwicklungNET() Then MsgBox("Es ist ein Fehler beim auslesen der AldeTra.ini [LV-Opts] ""QZ"" aufgetreten", _
                                                MsgBoxStyle.SystemModal, "bpDBDElemente.DBDConnect.useSTLB_BauNewVersionOffline()")
        End Try

        Return rV
    End Function

    ''' <summary>
    ''' die übergebenen Positionen werden, jede einzeln, an DBD geschickt, um dort dann versorgt zu werden;
    ''' die übergebenen Positionen werden mit ihrem Langtext (als Langtext) versorgt; wenn vorhanden
    ''' </summary>
    ''' <param name="parCollectionOfPos">Menge der DBDPositionen, die versorgt werden sollen</param>
    ''' <param name="parParentWindowHandle">ParentWindowHandle aufrufendes ParentWindow</param>
    ''' <returns>Anzahl der versorgten Positionen</returns>
    ''' <remarks></remarks>
    Public Function GetLangtexteOfPosCollection(ByVal parCollectionOfPos As Collection, _
                                                ByVal parParentWindowHandle As IntPtr) As Integer
        ' The result counts result entries that leave the position with a non-empty long text, not
        ' distinct positions.
        Dim returnValue As Integer = 0
        Dim bNoContentOk As Boolean = True

        ' Returns 0 without creating the COM object when no position carries an STLB ident.
        For Each pos As DBDPosition In parCollectionOfPos
            If Not pos.getStlbIdent = "" Then
                bNoContentOk = False
                Exit For
            End If
        Next

        ' Same early exit also for an empty collection.
        If bNoContentOk Then Return returnValue
        '-----------------

        Dim CtlgPos As Object
        ' CtlgPos is typed as Object, so every member call on it below is late-bound and resolved
        ' only at run time.
        CtlgPos = CreateObject("bp_dXML.clsDBDxml")

        If CtlgPos Is Nothing Then
            MsgBox("Fehler beim Initialisieren des Objektes 'bp_dXML'", MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "Start STLB-Bau-XML V2")
            Return returnValue
        End If

        ' Both flags come from the same LV-Opts "QZ" entry and are set on the COM object for every
        ' position.
        Dim bNewSTLB_Bau As Boolean = useSTLB_BauNewVersion()
        Dim bOffLineSTLB_Bau As Boolean = useSTLB_BauNewVersionOffline()

        ' Online access without offline mode requires both stored login values; if either one is
        ' blank, the method returns 0 before contacting the catalog.
        If bNewSTLB_Bau AndAlso Not bOffLineSTLB_Bau Then
            'Login-Daten vorhanden?
            Dim LVBenutzer As String = Bechwin_Eintrag("DBDOnline_SBO", "Text1", "").Trim
            Dim LVKennwort As String = Bechwin_Eintrag("DBDOnline_SBO", "Text2", "").Trim

            If LVBenutzer.Length = 0 OrElse LVKennwort.Length = 0 Then Return returnValue
        End If
        '-----------------

        Try
            Dim tmp_pos_STLBBau As String
            Dim tmp_pos As DBDPosition = Nothing

            ' Positions without an STLB ident are passed over; each one with an ident gets its own
            ' catalog call.
            For Each tmp_pos In parCollectionOfPos
                tmp_pos_STLBBau = tmp_pos.getStlbIdent
                If tmp_pos_STLBBau <> "" Then

                    tmp_pos_STLBBau = tmp_pos_STLBBau
                    ' Settings are assigned again for every position before the call.
                    CtlgPos.Online = bNewSTLB_Bau
                    CtlgPos.bSTLBBauOffline = bOffLineSTLB_Bau
                    CtlgPos.HwndParent_dbd = parParentWindowHandle

                    'Position Langtext übergeben - und alles andere ausblenden
                    CtlgPos.LVExpresskatalog = ""
                    tmp_pos_STLBBau = tmp_pos_STLBBau.Replace(" ", " ")

                    ' Everything up to and including the first separator is dropped, so only the
                    ' part after it is passed as STLBBauIdent.
                    If tmp_pos_STLBBau.Contains(Chr(BP_SEP_ITEM)) Then
                        tmp_pos_STLBBau = tmp_pos_STLBBau.Substring(tmp_pos_STLBBau.IndexOf(Chr(BP_SEP_ITEM)) + 1)
                    End If

                    CtlgPos.STLBBauIdent = tmp_pos_STLBBau ' oder Langtext der Position
                    CtlgPos.bDoNotStartDBD = True

                    ' Positions whose ident contains this second separator also send their own
                    ' long text, short text, unit, quantity and price as presets.
                    Dim TrennzeichenVariable As Char = ChrW(157)

                    Dim weiterarbeiten As Boolean = True
                    If tmp_pos_STLBBau.Contains(TrennzeichenVariable) Then
                        CtlgPos.Langtext = tmp_pos.Langtext
                        CtlgPos.Kurztext = tmp_pos.DescriptionText   'Kurztext
                        CtlgPos.Dimension = tmp_pos.QU 'Mengeneinheit
                        CtlgPos.Menge = tmp_pos.Qty 'Menge
                        CtlgPos.Preis = tmp_pos.BasisPrice 'EP Standardwert
                        ' Both branches make the same call; they differ only in the values set
                        ' before it. False from the call skips result processing for this
                        ' position.
                        weiterarbeiten = CtlgPos.DBD_Wahl_mit_Vorauswahl_V2(False)
                    Else
                        weiterarbeiten = CtlgPos.DBD_Wahl_mit_Vorauswahl_V2(False)
                    End If

                    'Resultierende Werte übergeben an bpDBDElemente
                    If weiterarbeiten Then
                        ' A position can receive several result entries, and each one overwrites
                        ' the fields it carries.
                        For Each rValue As Object In CtlgPos.colDBDxmlDaten

                            ' Long text and ident are taken over together, so the ident always
                            ' matches the long text it came from.
                            If Not rValue.Langtext Is Nothing Then
                                tmp_pos.Langtext = rValue.Langtext
                                tmp_pos.setStlbIdent(rValue.STLBBauIdent, tmp_pos.StlbBauIdent)
                            End If

                            If Not rValue.Kurztext Is Nothing Then
                                tmp_pos.KurztextSTLBBau = rValue.Kurztext
                            End If

                            ' The catalog price is only applied when the position's own STLB price
                            ' is empty or numerically 0, for example "0,00" under a German
                            ' culture; any other existing price is kept.
                            If Not rValue.Preis Is Nothing Then
                                If tmp_pos.PreisSTLBBau Is Nothing OrElse _
                                   tmp_pos.PreisSTLBBau.Trim = "" Then
                                    tmp_pos.PreisSTLBBau = rValue.Preis
                                ElseIf IsNumeric(tmp_pos.PreisSTLBBau.Trim()) AndAlso CDbl(tmp_pos.PreisSTLBBau.Trim()) = 0 Then
                                    tmp_pos.PreisSTLBBau = rValue.Preis
                                End If
                            End If

                            Dim kName As String = ""
                            If rValue.KatalogName Is Nothing = False Then
                                kName = rValue.KatalogName
                            End If

                            If Not CtlgPos.ProductGUID Is Nothing Then
                                Dim trd As String = CtlgPos.ProductGUID.ToString.Trim
                            End If

                            ' Example: month "3" and year "2021" give Version "03/2021".
                            If rValue.VersionMonth Is Nothing = False AndAlso
                               rValue.VersionYear Is Nothing = False Then
                                tmp_pos.VersionYear = rValue.VersionYear.Trim
                                tmp_pos.VersionMonth = rValue.VersionMonth.Trim
                                tmp_pos.Version = tmp_pos.VersionMonth.PadLeft(2, "0") & "/" & tmp_pos.VersionYear
                            End If

                            ' Makes WCtg non-Nothing, so getLBNummerOfDBDPosition below can test
                            ' it safely.
                            If tmp_pos.WCtg Is Nothing Then tmp_pos.WCtg = ""

                            'if rValue.IsComplete is not true, then newPosition.IsComplete = "FALSE" 
                            ' -> default is "TRUE"
                            If Not rValue.GroupID Is Nothing Then tmp_pos.GrpID = rValue.GroupID
                            ' A result that is not complete sets the flag to the string "FALSE"; a
                            ' complete one leaves the position's value unchanged.
                            If Not rValue.IsComplete Then tmp_pos.IsComplete = "FALSE"

                            ' Counted for every result entry, so one position with two results can
                            ' add 2.
                            If tmp_pos.Langtext <> "" Then returnValue = returnValue + 1

                            'DIN_276
                            Try
                                ' DIN 276 codes and the LB number are only added when the position
                                ' does not already have them; existing values are never replaced.
                                If getDIN276_OfDBDPosition(tmp_pos, "2008") = "" AndAlso rValue.DinNeu06 IsNot Nothing AndAlso Not rValue.DinNeu06.Trim = "" Then
                                    Dim tmpCtlg As New DBDCatalog
                                    tmpCtlg.CtlgID = "idDIN276_2008"
                                    tmpCtlg.CtlgCode = CStr(rValue.DinNeu06)
                                    tmp_pos.Catalogs.Add(tmpCtlg)
                                End If
                                If getDIN276_OfDBDPosition(tmp_pos, "2018") = "" AndAlso rValue.Din18 IsNot Nothing AndAlso Not rValue.Din18.Trim = "" Then
                                    Dim tmpCtlg As New DBDCatalog
                                    tmpCtlg.CtlgID = "idDIN276_2018"
                                    tmpCtlg.CtlgCode = CStr(rValue.Din18)
                                    tmp_pos.Catalogs.Add(tmpCtlg)
                                End If
                                ' The LB number goes into WCtg, the same field
                                ' getLBNummerOfDBDPosition reads.
                                If getLBNummerOfDBDPosition(tmp_pos) = "" AndAlso rValue.LBNummer IsNot Nothing AndAlso
                                    rValue.LBNummer.ToString.Trim.Length > 0 Then
                                    tmp_pos.WCtg = rValue.LBNummer
                                End If
                            Catch ex As Exception
                                If System.Diagnostics.Debugger.IsAttached Then
                                    MsgBox("Exception->GetLangtextOfPosCollection beim füllen der zur Position gehörigen Cataloge:" & ex.Message.ToString)
                                End If
                            End Try

                        Next
                    End If
                End If
            Next

        Catch ex As Exception

        Finally
            ' The catalog is logged out and the COM object released whether the loop finished or
            ' threw, because the Finally block runs in both cases.
            If Not CtlgPos Is Nothing Then
                CtlgPos.DBD_Logout()    'Logout des Catalogs - sonst weitere Versorgung nicht möglich
                If Runtime.InteropServices.Marshal.IsComObject(CtlgPos) Then Runtime.InteropServices.Marshal.ReleaseComObject(CtlgPos)
                CtlgPos = Nothing
            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Returns WCtg when it holds non-blank text, otherwise an empty string.
    ''' </summary>
    Private Function getLBNummerOfDBDPosition(ByVal parPos As DBDPosition) As String
        Dim LBNummer As String = ""
        If Not parPos.WCtg Is Nothing AndAlso Not parPos.WCtg.Trim.Length = 0 Then
            LBNummer = parPos.WCtg
        End If
        Return LBNummer
    End Function

    ''' <summary>
    ''' Returns the code of the first catalog entry with the year's DIN 276 ID and a non-Nothing
    ''' code, or "" when there is none.
    ''' </summary>
    Private Function getDIN276_OfDBDPosition(ByVal parPos As DBDPosition, ByVal parYear As String) As String
        Dim DIN276NW As String = ""
        Dim DIN276NW_KatalogID As String = "idDIN276_2018"
        ' Only "2008" selects the 2008 ID; any other year text, "2018" included, selects the 2018
        ' ID.
        If parYear = "2008" Then DIN276NW_KatalogID = "idDIN276_2008"
        If Not parPos.Catalogs Is Nothing AndAlso parPos.Catalogs.Count > 0 Then
            ' Entries with a matching ID but a Nothing code are passed over, and the search
            ' continues with the next entry.
            For Each Catalog As DBDCatalog In parPos.Catalogs
                If Catalog.CtlgID = DIN276NW_KatalogID Then
                    If Not Catalog.CtlgCode Is Nothing Then
                        DIN276NW = Catalog.CtlgCode
                        Exit For
                    End If
                End If
            Next
        End If
        Return DIN276NW
    End Function

#End Region

End Class
