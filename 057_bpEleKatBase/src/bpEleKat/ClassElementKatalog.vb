' Holds an element catalog as a tree in which ClassContainer nodes place ClassInnerItem elements
' under a parent element, so one element can sit under several parents through several containers.
' Two keyed VB Collections index the tree: the element cache, mostly keyed by element GUID, and
' the container cache, keyed by container GUID. Every load, insert and copy path registers new
' objects in both, and the save and removal paths read from them. Content comes in from the
' database (all at once, partially, or one level at a time on demand), from XML shaped like the
' serializers' output, or from the importers. It goes out as XML strings or through
' ClassElementeDBAccess. Removal has two stages: the tree operations only set IsDeleted flags, and
' RemoveDeletedItems or SaveElementToDB later writes those objects and drops them from the caches.
Imports System.Xml
Imports System.Xml.Linq
Imports Qualevia.Allgemein.DB
Imports bpEleKatDB
Namespace bpEleKat
<Serializable()>
Public Class ClassElementKatalog

	''' <summary>
	''' Root container of the tree; SaveElementeToDB walks the structure from here. _StartElement is
	''' its Item, and the constructors and the StartElement setter keep the two paired.
	''' </summary>
	Private _StartElementStruktur As ClassContainer
	''' <summary>
	''' Root element whose Children are the top-level containers; deserialization attaches to it and
	''' RemoveDeletedItems never deletes it.
	''' </summary>
	Private _StartElement As ClassInnerItem
	''' <summary>
	''' Elements keyed mostly by their GUID (see AddElementToCache for the fallback keys); the
	''' number lookups scan it linearly.
	''' </summary>
	Private _ElementCache As New Collection
	''' <summary>
	''' Containers keyed by container GUID; a container with an empty GUID is never added.
	''' </summary>
	Private _ContainerCache As New Collection
	Private Const DefaultWaehrung As String = "EUR"
	''' <summary>
	''' Currency code, "EUR" unless a caller sets another; nothing else in the class reads it.
	''' </summary>
	Private _Waehrung As String = DefaultWaehrung

	Public ReadOnly Property Elemente As List(Of ClassContainer)
		Get
			' The top-level entries are the children of the root element, not the root container
			' itself.
			Return _StartElement.Children
		End Get
	End Property

	Public Property Waehrung As String
		Get
			Return _Waehrung
		End Get
		Set(value As String)
			_Waehrung = value
		End Set
	End Property

	''' <summary>
	''' Only the direct child containers are flagged; deeper containers keep their IsDirty state.
	''' </summary>
	Public Sub MarkElementChildrenContainerDirty(ei As ClassInnerItem)
		For Each c As ClassContainer In ei.Children
			c.IsDirty = True
		Next
	End Sub

	''' <summary>
	''' Deserialisiert ein Element
	''' </summary>
	''' <param name="xml">XElement des Elements</param>
	''' <param name="parentElement">Element, dem das Element angehängt wird</param>
	Private Sub DeserializeSubElementFromXml(ByVal xml As XElement, ByRef parentElement As ClassInnerItem)
		Dim EitemStruk As ClassContainer
		Dim ei As ClassInnerItem

		' Containers are shared by GUID: if one with this GUID was already read, it is reused and
		' attached again under this parent instead of building a second object.
		If _ContainerCache.Contains(xml.Element("Data").Element("GUID")) Then
			EitemStruk = GetContainer(xml.Element("Data").Element("GUID"))
		Else
			EitemStruk = New ClassContainer()
			EitemStruk.GUID = xml.Element("Data").Element("GUID")
			EitemStruk.Faktor = xml.Element("Data").Element("Faktor")
			EitemStruk.PosStatus = xml.Element("Data").Element("PosStatus")

			Call AddElementToContainerCache(EitemStruk, EitemStruk.GUID)

		End If

		parentElement.Add(EitemStruk)


		' If the element behind the container was already read (same InnerGUID), the container
		' just points to it and its nested elements are not read again, because they were attached
		' when the element was first built.
		If _ElementCache.Contains(xml.Element("Data").Element("InnerGUID")) Then
			ei = GetElement(xml.Element("Data").Element("InnerGUID"))
			EitemStruk.Item = ei
			Exit Sub
		End If

		' The type text picks the subclass; any unrecognised value becomes a plain
		' ClassInnerElement, and Typ is still copied verbatim below.
		Dim xmlTyp = xml.Element("Data").Element("Typ")
		If xmlTyp = ClassElementTyp.Position Then
			ei = New ClassInnerPosition()

		ElseIf xmlTyp = ClassElementTyp.Element Then
			ei = New ClassInnerElement()

		ElseIf xmlTyp = ClassElementTyp.Ueberschrift Then
			ei = New ClassInnerUeberschrift()

		ElseIf xmlTyp = ClassElementTyp.Gruppe Then
			ei = New ClassInnerGruppe()

		Else
			ei = New ClassInnerElement()
		End If


		ei.Typ = xml.Element("Data").Element("Typ")
		ei.Nummer = xml.Element("Data").Element("Nummer")
		ei.Kurztext = xml.Element("Data").Element("Kurztext")
		ei.Preis = xml.Element("Data").Element("Preis")
		ei.Preisspalte = xml.Element("Data").Element("Preisspalte")

		ei.KG276 = xml.Element("Data").Element("KG276")
		ei.KG276_2018 = xml.Element("Data").Element("KG276_2018")

		ei.Einheit = xml.Element("Data").Element("Einheit")
		ei.GUID = xml.Element("Data").Element("InnerGUID")
		ei.Hinweistext = xml.Element("Data").Element("Hinweistext")
		ei.KomplexBeschreibung = xml.Element("Data").Element("KomplexBeschreibung")
		' Langtext is only assigned when its node exists in the XML.
		If Not xml.Element("Data").Element("Langtext") Is Nothing Then ei.Langtext = xml.Element("Data").Element("Langtext")
		ei.PreisHinweis = xml.Element("Data").Element("PreisHinweis")
		ei.StammId = xml.Element("Data").Element("StammID")
		ei.StammLB = xml.Element("Data").Element("StammLB")
		ei.StammKey = xml.Element("Data").Element("StammKey")
		ei.StammTextQuelle = xml.Element("Data").Element("StammTextquelle")
		ei.StammSelektionsNr = xml.Element("Data").Element("StammSelektionsNr")
		ei.ZeitWert = xml.Element("Data").Element("ZeitWert")

		' Cached before its children are read, so a later occurrence of the same InnerGUID, inside
		' this subtree or elsewhere in the document, reuses this item.
		Call AddElementToCache(ei, ei.GUID)

		EitemStruk.Item = ei

		' Child <Element> nodes sit beside <Data>, the layout SerializeSubElementXML writes, and
		' each one is read recursively with the new item as parent. They are only read when the
		' first <Element> child itself has child nodes.
		If Not xml.Element("Element") Is Nothing Then
			If xml.Element("Element").HasElements Then
				For Each xSubElement As XElement In xml.Elements("Element")
					Call DeserializeSubElementFromXml(xSubElement, ei)
				Next
			End If
		End If
	End Sub


	''' <summary>
	''' Deserialisiert einen Elementekatalog aus einem XElement
	''' </summary>
	''' <param name="xml">XElement das zu deserialisieren ist.</param>
	Public Sub DeserializeElementeFromXml(ByVal xml As XElement)
		' Any error ends the import and is passed on to the caller. Items read before the error
		' stay attached and cached.
		Try
			' Every direct child of the root is treated as one top-level element, whatever its
			' name, and is attached under the root element; the SerializeElement(s)ToXML output
			' has this shape.
			For Each xItem As XElement In xml.Elements
				Call DeserializeSubElementFromXml(xItem, _StartElement)
			Next
		Catch ex As Exception
			Throw
		End Try
	End Sub

	''' <summary>
	''' Deserialisiert einen ElementeKatalog aus einem Xml-Sting.
	''' </summary>
	''' <param name="xmlstring">Xml-String des Elementekatalogs</param>
	Public Sub DeserializeElementeFromXml(ByVal xmlstring As String)
		Try
			Dim xmlele As XElement
			' XElement.Parse throws on malformed text before anything in the catalog has changed.
			xmlele = XElement.Parse(xmlstring)
			Call DeserializeElementeFromXml(xmlele)
		Catch ex As Exception
			Throw
		End Try
	End Sub


	''' <summary>
	''' Returns a copy of the text without the characters XmlConvert.IsXmlChar rejects, so the
	''' XElement can be written; Nothing gives an empty string. Each Char is tested alone, so
	''' surrogate halves, and with them characters outside the Basic Multilingual Plane, are dropped
	''' too. Example: "A" &amp; Chr(1) &amp; "B" gives "AB".
	''' </summary>
	Private Function removeNotXMLChars(parXMLText As String) As String

		Dim locRueck As String = ""

		If parXMLText IsNot Nothing Then
			For Each c As Char In parXMLText
				If Not XmlConvert.IsXmlChar(c) Then
				Else
					locRueck = locRueck & c
				End If
			Next
		End If

		Return locRueck
	End Function

	''' <summary>
	''' Writes a container as &lt;Element&gt; holding a &lt;Data&gt; block of container and element
	''' fields, followed by one nested &lt;Element&gt; per child container of its item, depth-first.
	''' GUID is the container's and InnerGUID the element's, which the deserializer uses to share
	''' objects. GesamtPreis is written but DeserializeSubElementFromXml does not read it back.
	''' </summary>
	Private Function SerializeSubElementXML(ByVal ei As ClassContainer) As XElement

		Dim xEle As XElement


		xEle = New XElement("Element",
					New XElement("Data",
		  New XElement("Nummer", ei.Nummer),
								   New XElement("Kurztext", ei.Kurztext),
								   New XElement("Faktor", ei.Faktor),
					New XElement("Preis", ei.Preis),
					New XElement("GesamtPreis", ei.GesamtPreis),
					New XElement("Preisspalte", ei.Preisspalte),
					New XElement("PosStatus", ei.PosStatus),
								   New XElement("Typ", ei.Typ),
								   New XElement("KG276", ei.KG276),
								   New XElement("KG276_2018", ei.KG276_2018),
								   New XElement("Einheit", ei.Einheit),
								   New XElement("Hinweistext", removeNotXMLChars(ei.Hinweistext)),
								   New XElement("KomplexBeschreibung", removeNotXMLChars(ei.KomplexBeschreibung)),
								   New XElement("Langtext", removeNotXMLChars(ei.Langtext)),
								   New XElement("PreisHinweis", removeNotXMLChars(ei.PreisHinweis)),
								   New XElement("StammID", ei.StammId),
								   New XElement("StammLB", ei.StammLB),
								   New XElement("StammTextquelle", ei.StammTextQuelle),
								   New XElement("StammSelektionsNr", ei.StammSelektionsNr),
								   New XElement("StammKey", ei.StammKey),
								   New XElement("ZeitWert", ei.ZeitWert),
								   New XElement("GUID", ei.GUID),
								   New XElement("InnerGUID", ei.InnerGUID)
				   ))
		' Recurses over the children of the element, not of the container, so every container of a
		' shared element writes the same subtree.
		For Each Ietem As ClassContainer In ei.Item.Children
			xEle.Add(SerializeSubElementXML(Ietem))
		Next
		Return xEle

	End Function

	''' <summary>
	''' Gibt das xml-Element als String zurück
	''' </summary>
	''' <param name="aktElement">Element das serialisiert werden soll.</param>
	''' <returns>String mit dem XML</returns>
	Public Function SerializeElementToXML(ByVal aktElement As ClassInnerItem) As String

		Dim xEle As XElement
		xEle = New XElement("Elemente")

		Dim tmpElemente As ClassContainer
		' The element is wrapped in a fresh container so SerializeSubElementXML can read the
		' container-level fields; those values come from the new container, not from any container
		' the element already sits in.
		tmpElemente = New ClassContainer()
		tmpElemente.Item = aktElement

		xEle.Add(SerializeSubElementXML(tmpElemente))
		Return xEle.ToString()
	End Function

	''' <summary>
	''' Gibt die übergebene Liste von ClassInnerItems als XML-String zurück.
	''' </summary>
	''' <param name="elements">Zu Serialisierene Liste von ClassInnerItems</param>
	''' <returns>Liste der übergebenen ClassInnerItems als XML-String</returns>
	Public Function SerializeElementsToXML(ByVal elements As List(Of ClassInnerItem)) As String
		Dim xEle As XElement
		xEle = New XElement("Elemente")

		Dim tmpIContainer As ClassContainer

		' Each item gets its own fresh wrapper container, giving one top-level <Element> per list
		' entry under <Elemente>.
		For Each i As ClassInnerItem In elements
			tmpIContainer = New ClassContainer()
			tmpIContainer.Item = i
			xEle.Add(SerializeSubElementXML(tmpIContainer))
		Next
		Return xEle.ToString()
	End Function

	''' <summary>
	''' Detaches the container from its parent and from its element. The element is flagged deleted
	''' only when this was its last container. Neither object leaves the caches here;
	''' RemoveDeletedItems or SaveElementToDB does that.
	''' </summary>
	Public Sub RemoveElement(ByRef aktElement As ClassContainer) 'Remove the Container
		aktElement.ParentItem.Children.Remove(aktElement)

		aktElement.Item.Containers.Remove(aktElement)

		If aktElement.Item.Containers.Count = 0 Then
			aktElement.Item.IsDeleted = True
		End If

		aktElement.IsDeleted = True
	End Sub

	''' <summary>
	''' Insertion is allowed only when ClassElementSubTyp.GreaterThan ranks the parent's Typ above
	''' the new item's Typ; a missing argument gives False.
	''' </summary>
	Public Function IsInsertAllowed(ByVal newElement As ClassInnerItem, ByVal parentElement As ClassInnerItem) As Boolean
		If newElement Is Nothing Or parentElement Is Nothing Then Return False

		Dim rueck As Boolean
		Select Case ClassElementSubTyp.GreaterThan(parentElement.Typ, newElement.Typ)
			Case True
				rueck = True
			Case False
				rueck = False
		End Select

		Return rueck
	End Function

	''' <summary>
	''' Linear scan of every cached element; True when no element carries exactly this number.
	''' </summary>
	Public Function IsNumberFree(Nummer As String) As Boolean
		For Each Ele As ClassInnerItem In _ElementCache
			If Ele.Nummer = Nummer Then
				Return False
			End If
		Next
		Return True
	End Function
	''' <summary>
	''' Appends "C" and the lowest free counter, starting at 1. Example: for "330.1" with "330.1C1"
	''' and "330.1C2" taken, the loop tests C2 then C3 and returns "330.1C3". The loop only ends at
	''' a free number, so it has no upper bound.
	''' </summary>
	Public Function GetNewNumberForCopy(Nummer As String) As String

		If IsNumberFree(Nummer & "C1") = True Then
			Return Nummer & "C1"
		End If

		Dim i As Integer
		i = 2

		While IsNumberFree(Nummer & "C" & i.ToString) = False
			i += 1
		End While

		Return Nummer & "C" & i.ToString

	End Function


	Public Sub GetNewNumberDeep(Element As ClassInnerItem)
		' Renumbers every plain element in the subtree through GetNewNumberForCopy, parent before
		' children; positions keep their numbers.
		If TypeOf Element Is ClassInnerElement And Not TypeOf Element Is ClassInnerPosition Then
			Element.Nummer = GetNewNumberForCopy(Element.Nummer)
		End If
		For Each C As ClassContainer In Element.Children
			GetNewNumberDeep(C.Item)
		Next
	End Sub

	''' <summary>
	''' Creates an empty ClassInnerElement in a new container; unlike AddNewObjectToKatalog this
	''' skips IsInsertAllowed, as do the group and heading variants.
	''' </summary>
	Public Function AddNewElementToKatalog(ByVal parentElement As ClassInnerItem, afterElement As ClassContainer) As ClassContainer
		Dim innerEle As ClassInnerElement = New ClassInnerElement()
		Dim newELe As New ClassContainer()
		newELe.Item = innerEle
		Call AddElementToKatalog(newELe, parentElement, afterElement)
		Return newELe
	End Function

	Public Function AddNewObjectToKatalog(ByVal parentElement As ClassInnerItem, afterElement As ClassContainer, ByVal innerElement As ClassInnerItem) As ClassContainer

		' Returns Nothing without touching the tree when the type rule rejects the pair.
		If Not IsInsertAllowed(innerElement, parentElement) Then Return Nothing
		Dim newELe As New ClassContainer()
		newELe.Item = innerElement
		Call AddElementToKatalog(newELe, parentElement, afterElement)
		Return newELe
	End Function

	Public Function AddNewGruppeToKatalog(ByVal parentElement As ClassInnerItem, ByVal afterElement As ClassContainer) As ClassContainer
		Dim innerEle As ClassInnerGruppe = New ClassInnerGruppe()
		Dim newELe As New ClassContainer()
		newELe.Item = innerEle
		Call AddElementToKatalog(newELe, parentElement, afterElement)
		Return newELe
	End Function

	Public Function AddNewUeberschriftToKatalog(ByVal parentElement As ClassInnerItem, ByVal afterElement As ClassContainer) As ClassContainer
		Dim innerEle As ClassInnerUeberschrift = New ClassInnerUeberschrift()
		Dim newELe As New ClassContainer()
		newELe.Item = innerEle
		Call AddElementToKatalog(newELe, parentElement, afterElement)
		Return newELe
	End Function

	''' <summary>
	''' Places the container after afterElement among the parent's children, or at the end when
	''' afterElement is Nothing. It then registers the item and the container, without their
	''' children, in the caches. Example: with children [a, b, c] and afterElement b, IndexOf gives
	''' 1 and the container lands at 2, giving [a, b, new, c]. If afterElement is not a child of
	''' this parent, IndexOf gives -1 and it goes to position 0.
	''' </summary>
	Public Sub AddElementToKatalog(ByVal newElement As ClassContainer, ByRef parentElement As ClassInnerItem, ByVal afterElement As ClassContainer)
		If Not afterElement Is Nothing Then
			Dim idx As Integer
			idx = parentElement.Children.IndexOf(afterElement)
			idx = idx + 1
			parentElement.Insert(idx, newElement)
		Else
			parentElement.Add(newElement)
		End If
		Call AddElementToCache(newElement.Item, newElement.Item.GUID)
		Call AddElementToContainerCache(newElement, newElement.GUID)

	End Sub

	''' <summary>
	''' Makes the container point to its own clone of the element, so the clone can be edited apart
	''' from other containers that share the original. The original leaves the element cache only
	''' when no other container still holds it.
	''' </summary>
	Public Sub ReplaceElementByCopy(ByRef currentElement As ClassContainer, Optional NewNummer As String = "")
		Dim locEle As ClassInnerItem
		locEle = currentElement.Item.Clone
		currentElement.Item.Containers.Remove(currentElement)
		If currentElement.Item.Containers.Count = 0 Then ElementCache.Remove(currentElement.Item.GUID)
		currentElement.Item = locEle
		currentElement.IsDirty = True
		' The container is already keyed and is skipped; the deep walk registers the containers
		' under the clone's children.
		Call AddElementToContainerCache(currentElement, currentElement.GUID, True)
		Call AddElementToCache(locEle, locEle.GUID)
		' Without a given number the copy gets the next free "C" suffix, e.g. "330.1" becomes
		' "330.1C1".
		If NewNummer = "" Then
			NewNummer = GetNewNumberForCopy(currentElement.Nummer)
		End If
		currentElement.Item.Nummer = NewNummer

	End Sub


	''' <summary>
	''' Returns Nothing for a Nothing or unknown GUID; GetElement below has no Nothing check.
	''' </summary>
	Public Function GetContainer(guid As String) As ClassContainer
		If Not guid Is Nothing Then
			If _ContainerCache.Contains(guid) Then
				Return _ContainerCache(guid)
			End If
		End If

		Return Nothing
	End Function

	Public Function GetElement(guid As String) As ClassInnerItem
		If _ElementCache.Contains(guid) Then
			Return _ElementCache(guid)
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' First cached element with this number in cache order, or Nothing.
	''' </summary>
	Public Function GetElementByNumber(ByVal Nummer As String) As ClassInnerItem
		For Each Ele As ClassInnerItem In _ElementCache
			If Ele.Nummer = Nummer Then Return Ele
		Next
		Return Nothing
	End Function

	Public ReadOnly Property ContainerCache As Collection
		Get
			Return _ContainerCache
		End Get
	End Property

	''' <summary>
	''' Can be replaced from outside; the cache helpers go through this property, so a replaced
	''' collection is used from then on.
	''' </summary>
	Public Property ElementCache As Collection
		Get
			Return _ElementCache
		End Get
		Set(value As Collection)
			_ElementCache = value
		End Set
	End Property

	''' <summary>
	''' Setting the root container also replaces the root element, but only when the new container
	''' carries an item; otherwise the old root element stays.
	''' </summary>
	Public Property StartElement As ClassContainer
		Get
			Return _StartElementStruktur
		End Get
		Set(value As ClassContainer)
			_StartElementStruktur = value
			If value IsNot Nothing AndAlso value.Item IsNot Nothing Then _StartElement = value.Item
		End Set
	End Property

	''' <summary>
	''' Loads all elements and the Struktur of all elements from
	''' the Database into the ElementCache and the ContainerCache
	''' </summary>
	''' <param name="worker"> (optional) BackgroundWorkers for progress reporting </param>
	''' <param name="progressStartvalue"> (optional) start value of Progressbar </param>
	''' <param name="progressEndvalue"> (optional) end value of progessbar </param>
	''' <returns>Boolean sucess</returns>
	Public Function LoadElementeFromDB(Optional worker As System.ComponentModel.BackgroundWorker = Nothing, Optional progressStartvalue As Integer = 0, Optional progressEndvalue As Integer = 100) As Boolean

		' load all entries in the elements table
		Dim allElements = BPDBEngine.GetObjectResultList(New cBaseElementKatalog_Elemente().FullDatabaseName, GetType(cBaseElementKatalog_Elemente), "", "", Nothing, Nothing)
		' Progress is reported in quarters of the given range: with 20 and 60 the reports are 30,
		' 40, 50 and finally 60.
		If Not worker Is Nothing Then worker.ReportProgress(progressStartvalue + (progressEndvalue - progressStartvalue) / 4.0)

		' load all entries in the Struktur table
		If Not worker Is Nothing Then worker.ReportProgress(progressStartvalue + (progressEndvalue - progressStartvalue) / 4.0 * 2)
		' Sorted by Inh_Sortnumber, so containers are attached to their parents in that order.
		Dim allContainer = BPDBEngine.GetObjectResultList(New cBaseElementKatalog_Struktur().FullDatabaseName, GetType(cBaseElementKatalog_Struktur), "", "Inh_Sortnumber", Nothing, Nothing)

		'Fill the ElementCache
		For Each ele As cBaseElementKatalog_Elemente In allElements
			Dim eleInnerItem As ClassInnerItem
			' BechKZ picks the subclass: E element, P position, G group, anything else a heading
			' item.
			Select Case ele.BechKZ
				Case "E"
					eleInnerItem = New ClassInnerElement()
				Case "P"
					eleInnerItem = New ClassInnerPosition()
				Case "G"
					eleInnerItem = New ClassInnerGruppe()
				Case Else
					eleInnerItem = New ClassInnerUeberschrift()
			End Select

			eleInnerItem.GUID = ele.GUID
			eleInnerItem.Kurztext = ele.Kurztext
			eleInnerItem.Nummer = ele.Nummer
			eleInnerItem.Typ = ele.ElementTyp

			' Byte columns are turned into text with Encoding.Default; a Nothing column leaves the
			' property untouched.
			Dim enc As System.Text.Encoding = System.Text.Encoding.Default

			If Not ele.HinweisText Is Nothing Then eleInnerItem.Hinweistext = enc.GetString(ele.HinweisText)

			' Unit, price and master-data fields are only copied for ClassInnerElement instances
			' and any subclass of it.
			If TypeOf eleInnerItem Is ClassInnerElement Then
				CType(eleInnerItem, ClassInnerElement).Einheit = ele.Einheit
				CType(eleInnerItem, ClassInnerElement).Faktor = ele.Faktor
				CType(eleInnerItem, ClassInnerElement).GesamtPreis = ele.GesamtPreis
				If Not ele.Komplexbeschreibung Is Nothing Then CType(eleInnerItem, ClassInnerElement).KomplexBeschreibung = enc.GetString(ele.Komplexbeschreibung)
				CType(eleInnerItem, ClassInnerElement).Preis = ele.Preis
				CType(eleInnerItem, ClassInnerElement).VonPreis = ele.VonPreis
				CType(eleInnerItem, ClassInnerElement).MittelPreis = ele.MittelPreis
				CType(eleInnerItem, ClassInnerElement).BisPreis = ele.BisPreis
				CType(eleInnerItem, ClassInnerElement).PreisDatum = ele.PreisDatum
				If Not ele.PreisHinweis Is Nothing Then CType(eleInnerItem, ClassInnerElement).PreisHinweis = enc.GetString(ele.PreisHinweis)
				CType(eleInnerItem, ClassInnerElement).StammId = ele.StmPosID
				CType(eleInnerItem, ClassInnerElement).StammLB = ele.StmLBNr
				CType(eleInnerItem, ClassInnerElement).StammKey = ele.StmKey
				CType(eleInnerItem, ClassInnerElement).StammTextQuelle = ele.StmTextQuelle
				CType(eleInnerItem, ClassInnerElement).StammSelektionsNr = ele.StmSelektion
				CType(eleInnerItem, ClassInnerElement).ZeitWert = ele.Zeitwert
				CType(eleInnerItem, ClassInnerElement).Datei1 = ele.Datei1

				CType(eleInnerItem, ClassInnerElement).KG276 = ele.KG276_06
				CType(eleInnerItem, ClassInnerElement).KG276_2018 = ele.KG276_18

			End If

			AddElementToCache(eleInnerItem, eleInnerItem.GUID)
		Next

		' Create Container out of the Struktur entries and link them with the elements based on the guid
		If Not worker Is Nothing Then worker.ReportProgress(progressStartvalue + (progressEndvalue - progressStartvalue) / 4.0 * 3)
		Dim locInnerItem As ClassInnerItem
		For Each ele As cBaseElementKatalog_Struktur In allContainer
			locInnerItem = Nothing

			'Get open element 
			If ele.Inh_EleGUID > "" Then
				Try
					If ElementCache.Contains(ele.Inh_EleGUID) Then
						locInnerItem = ElementCache(ele.Inh_EleGUID)
					End If
				Catch
				End Try
			End If

			' Create the new Container
			Dim cont As ClassContainer
			cont = New ClassContainer()

			If Not locInnerItem Is Nothing Then
				cont.Item = locInnerItem

				cont.GUID = ele.Inh_GUID
				cont.Faktor = ele.Inh_M_Faktor
				If locInnerItem Is Nothing Then cont.Preis = ele.Inh_Preis
				cont.GesamtPreis = ele.Inh_GesPreis
				cont.PosStatus = ele.Inh_PosStatus
				cont.IsNew = False
				' Cached before linking, so the container is kept even when its parent is not
				' found.
				Call AddElementToContainerCache(cont, cont.GUID)

				' Link Children-Container to Parent
				If Not ele.Inh_ParentGUID = "0" Then
					Try
						If ElementCache.Contains(ele.Inh_ParentGUID) Then
							CType(ElementCache(ele.Inh_ParentGUID), ClassInnerItem).Add(cont)
						End If
					Catch
					End Try
				Else 'Set Startelement, if no parent is defined
					StartElement = cont
				End If
			End If
		Next

		' Everything just loaded counts as already stored.
		For Each ele As ClassInnerItem In ElementCache
			ele.IsNew = False
		Next
		If Not worker Is Nothing Then worker.ReportProgress(progressEndvalue)

		Return True

	End Function

	''' <summary>
	''' Builds one container from a Struktur row unless its GUID is already cached; columns are
	''' looked up by their upper-case names. Unlike LoadElementeFromDB, the container is created
	''' even when its element cannot be found, leaving Item Nothing, which CleanUp later flags as
	''' deleted.
	''' </summary>
	Private Sub CreateSubContainerFromRecord(locRec As Hashtable)
		If Not ContainerCache.Contains(locRec(UCase("Inh_GUID")).ToString) Then
			Dim EitemStruk As ClassContainer
			Dim ei As ClassInnerItem = Nothing

			If locRec(UCase("Inh_EleGUID")).ToString > "" Then
				Try
					ei = CType(ElementCache(locRec(UCase("Inh_EleGUID")).ToString), ClassInnerItem)
				Catch
				End Try
			End If

			EitemStruk = New ClassContainer()
			EitemStruk.Item = ei
			EitemStruk.GUID = locRec(UCase("Inh_GUID")).ToString
			EitemStruk.Faktor = CDbl(locRec(UCase("Inh_M_Faktor")).ToString)
			EitemStruk.Preis = CDbl(locRec(UCase("Inh_Preis")).ToString)
			EitemStruk.GesamtPreis = CDbl(locRec(UCase("Inh_GesPreis")).ToString)
			EitemStruk.PosStatus = CStr(locRec(UCase("Inh_PosStatus")).ToString)
			EitemStruk.IsNew = False

			' Marks the container as not yet expanded, so LoadSubElementeFromDB will query its
			' children.
			EitemStruk.isLoadedComplete = False
			Call AddElementToContainerCache(EitemStruk, EitemStruk.GUID)

			' Link Children-Container to Parent
			If Not locRec(UCase("Inh_ParentGUID")).ToString = "0" Then
				Try
					CType(ElementCache(locRec(UCase("Inh_ParentGUID")).ToString), ClassInnerItem).Add(EitemStruk)
				Catch
				End Try
			Else 'Set Startelement, if no parent is defined
				StartElement = EitemStruk
			End If
		End If
	End Sub

	''' <summary>
	''' Builds one element from an Elemente row unless its GUID is cached, with the same BechKZ
	''' mapping and decoding as LoadElementeFromDB; DBNull byte columns are skipped.
	''' </summary>
	Private Sub CreateSubElementFromRecord(locRec As Hashtable)
		If Not ElementCache.Contains(locRec(UCase("GUID")).ToString) Then

			'INNER-ITEM
			Dim ei As ClassInnerItem
			Select Case locRec(UCase("BechKZ")).ToString
				Case "E"
					ei = New ClassInnerElement()
				Case "P"
					ei = New ClassInnerPosition()
				Case "G"
					ei = New ClassInnerGruppe()
				Case Else
					ei = New ClassInnerUeberschrift()
			End Select

			ei.GUID = locRec(UCase("GUID")).ToString
			ei.Kurztext = locRec(UCase("Kurztext")).ToString
			ei.Nummer = locRec(UCase("Nummer")).ToString
			ei.Typ = locRec(UCase("ElementTyp")).ToString


			Dim enc As System.Text.Encoding = System.Text.Encoding.Default

			If Not locRec(UCase("HinweisText")) Is Nothing AndAlso Not locRec(UCase("HinweisText")) Is System.DBNull.Value Then ei.Hinweistext = enc.GetString(locRec(UCase("HinweisText")))

			If TypeOf ei Is ClassInnerElement Then
				CType(ei, ClassInnerElement).Einheit = locRec(UCase("Einheit")).ToString
				CType(ei, ClassInnerElement).Faktor = locRec(UCase("Faktor")).ToString
				CType(ei, ClassInnerElement).GesamtPreis = locRec(UCase("GesamtPreis")).ToString

				If Not locRec(UCase("Komplexbeschreibung")) Is Nothing AndAlso Not locRec(UCase("Komplexbeschreibung")) Is System.DBNull.Value Then CType(ei, ClassInnerElement).KomplexBeschreibung = enc.GetString(locRec(UCase("Komplexbeschreibung")))

				CType(ei, ClassInnerElement).Preis = locRec(UCase("Preis")).ToString
				CType(ei, ClassInnerElement).VonPreis = locRec(UCase("VonPreis")).ToString
				CType(ei, ClassInnerElement).MittelPreis = locRec(UCase("MittelPreis")).ToString
				CType(ei, ClassInnerElement).BisPreis = locRec(UCase("BisPreis")).ToString
				CType(ei, ClassInnerElement).PreisDatum = locRec(UCase("PreisDatum")).ToString

				If Not locRec(UCase("PreisHinweis")) Is Nothing AndAlso Not locRec(UCase("PreisHinweis")) Is System.DBNull.Value Then CType(ei, ClassInnerElement).PreisHinweis = enc.GetString(locRec(UCase("PreisHinweis")))

				CType(ei, ClassInnerElement).StammId = locRec(UCase("StmPosID")).ToString
				CType(ei, ClassInnerElement).StammLB = locRec(UCase("StmLBNr")).ToString
				CType(ei, ClassInnerElement).StammKey = locRec(UCase("StmKey")).ToString
				CType(ei, ClassInnerElement).StammTextQuelle = locRec(UCase("StmTextQuelle")).ToString
				CType(ei, ClassInnerElement).StammSelektionsNr = locRec(UCase("StmSelektion")).ToString
				CType(ei, ClassInnerElement).ZeitWert = locRec(UCase("Zeitwert")).ToString
				CType(ei, ClassInnerElement).Datei1 = locRec(UCase("Datei1")).ToString

				CType(ei, ClassInnerElement).KG276 = locRec(UCase("KG276_06")).ToString
				CType(ei, ClassInnerElement).KG276_2018 = locRec(UCase("KG276_18")).ToString


			End If

			' Not expanded yet; LoadSubElementeFromDB sets the flag once the children below it are
			' read.
			ei.isLoadedComplete = False

			ei.IsNew = False
			AddElementToCache(ei, ei.GUID)

		End If
	End Sub


	''' <summary>
	''' Loads one more level below each child container of the parent. It first reads the elements
	''' whose Struktur rows name the child's element as parent, then those Struktur rows, so each
	''' container finds its element and parent in the cache. Children already marked complete are
	''' skipped, so repeated calls do not query again.
	''' </summary>
	Public Sub LoadSubElementeFromDB(ByVal parentElement As ClassInnerItem)
		'Expected that the parent Element and parent container is loaded to avoid multiple Loading of the same data


		'Load subordinate Elements from ElementKatalog_Elemente and join

		For Each Ei As ClassContainer In parentElement.Children
			If Ei.isLoadedComplete = True Then Continue For
			Dim locSQL As String
			Dim locQueryResult As List(Of Hashtable)

			' Single quotes in the GUID are doubled before it goes into the SQL literal.
			locSQL = "SELECT ElementKatalog_Elemente.* FROM ElementKatalog_Elemente INNER JOIN ElementKatalog_Struktur ON ElementKatalog_Elemente.GUID = ElementKatalog_Struktur.Inh_EleGUID where Inh_ParentGUID='" & Replace(Ei.Item.GUID, "'", "''") & "'"
			locQueryResult = BPDBEngine.SetUpSELECT(New cBaseElementKatalog_Elemente().FullDatabaseName, locSQL)


			If locQueryResult.Count > 0 Then
				For Each locRec As Hashtable In locQueryResult
					Call CreateSubElementFromRecord(locRec)
				Next
			End If
			' Elements are read first, so CreateSubContainerFromRecord finds both the item and the
			' parent element cached.
			locSQL = "SELECT * FROM ElementKatalog_Struktur where Inh_ParentGUID='" & Replace(Ei.Item.GUID, "'", "''") & "'"
			locQueryResult = BPDBEngine.SetUpSELECT(New cBaseElementKatalog_Struktur().FullDatabaseName, locSQL)

			If locQueryResult.Count > 0 Then
				For Each locRec As Hashtable In locQueryResult
					Call CreateSubContainerFromRecord(locRec)
				Next
			End If
			Ei.isLoadedComplete = True
			Ei.Item.isLoadedComplete = True
		Next


	End Sub

	''' <summary>
	''' Loads Units with Faktor 1 and full Position an add them to Elementcache and Structure
	''' </summary>
	''' <param name="worker">(optional) BackgroundWorker for progress reporting</param>
	''' <param name="progressStartvalue">(optional) start value of Progressbar</param>
	''' <param name="progressEndvalue">(optional) end value of progessbar</param>
	''' <returns>Boolean sucess</returns>
	Public Function LoadElementeFromDBPartial(Optional worker As System.ComponentModel.BackgroundWorker = Nothing, Optional progressStartvalue As Integer = 0, Optional progressEndvalue As Integer = 100) As Boolean

		' load all entries in the elements table
		Dim locSQL As String
		Dim locQueryResult As List(Of Hashtable)

		' Loads only elements with BECHKZ 'U' that appear in a Struktur row with Faktor 1; 'U' is
		' not among E, P and G, so CreateSubElementFromRecord builds them in its Case Else branch.
		locSQL = "SELECT ElementKatalog_Elemente.* FROM ElementKatalog_Elemente INNER JOIN ElementKatalog_Struktur ON ElementKatalog_Elemente.GUID = ElementKatalog_Struktur.Inh_EleGUID where BECHKZ='U' and inh_m_faktor=1"
		locQueryResult = BPDBEngine.SetUpSELECT(New cBaseElementKatalog_Elemente().FullDatabaseName, locSQL)


		If locQueryResult.Count > 0 Then
			For Each locRec As Hashtable In locQueryResult
				Call CreateSubElementFromRecord(locRec)
			Next
		End If
		If Not worker Is Nothing Then worker.ReportProgress(progressStartvalue + (progressEndvalue - progressStartvalue) / 4.0)

		' Same join and filter, returning the Struktur rows, read after the elements so containers
		' can find them. Parents outside this set are not loaded, so their containers stay
		' unattached.
		locSQL = "SELECT ElementKatalog_Struktur.* FROM ElementKatalog_Elemente INNER JOIN ElementKatalog_Struktur ON ElementKatalog_Elemente.GUID = ElementKatalog_Struktur.Inh_EleGUID where BECHKZ='U' and inh_m_faktor=1"
		locQueryResult = BPDBEngine.SetUpSELECT(New cBaseElementKatalog_Struktur().FullDatabaseName, locSQL)

		If locQueryResult.Count > 0 Then
			For Each locRec As Hashtable In locQueryResult
				Call CreateSubContainerFromRecord(locRec)
			Next
		End If


		For Each ele As ClassInnerItem In ElementCache
			ele.IsNew = False
		Next
		If Not worker Is Nothing Then worker.ReportProgress(progressEndvalue)

		Return True

	End Function
#Region "Sqlite"


	''' <summary>
	''' Writes the container, then its item's child containers recursively, parent before children;
	''' always returns True.
	''' </summary>
	Private Function SaveTreeElementToDB(ByRef dbaccess As ClassElementeDBAccess, ByRef eleStruk As ClassContainer) As Boolean
		dbaccess.WriteToDB(eleStruk, True)

		For Each innerEleStruk As ClassContainer In eleStruk.Item.Children
			SaveTreeElementToDB(dbaccess, innerEleStruk)
		Next


		Return True
	End Function

	''' <summary>
	''' Writes all modified ElementContainer and elements into the Db.
	''' </summary>
	''' <returns>Boolean success.</returns>
	''' <remarks>Call in Mandant or new Selected</remarks>
	Public Function SaveElementeToDB() As Boolean

		' Phase one writes every cached element and flushes the element changes. Phase two uses a
		' fresh access object to write the structure reachable from the root container. Cached
		' containers that cannot be reached from the root are not written here.
		Dim dbaccess As New ClassElementeDBAccess

		For Each inner As ClassInnerItem In ElementCache
			dbaccess.WriteToDB(inner, True)
		Next

		dbaccess.FlushChangesElemente()
		dbaccess = Nothing

		dbaccess = New ClassElementeDBAccess

		SaveTreeElementToDB(dbaccess, _StartElementStruktur)
		dbaccess.FlushChangesStruktur()

		Return True

	End Function

	''' <summary>
	''' Removed all deleted Elements from Db
	''' </summary>
	Public Function RemoveDeletedItems() As Boolean
		Dim dbaccess As New ClassElementeDBAccess
		Dim allValues As New Collection

		' First pass: containers flagged deleted are written and dropped from the container cache,
		' and the structure changes are flushed before the elements are handled.
		For Each Ele0 As ClassContainer In ContainerCache
			Dim Ele As ClassContainer = Ele0

			If Ele.IsDeleted Then
				dbaccess.WriteToDB(Ele, True)
				ContainerCache.Remove(Ele.GUID)
			End If

		Next
		dbaccess.FlushChangesStruktur()

		For Each InnerEle0 As ClassInnerItem In ElementCache
			Dim InnerEle As ClassInnerItem
			InnerEle = InnerEle0

			' Second pass: elements that are flagged deleted or have no container are flagged and
			' written. One leaves the element cache only when it has no container, so a flagged
			' element still held by a container stays cached. The root element is never touched.
			If InnerEle.Containers.Count = 0 Or InnerEle.IsDeleted Then
				If InnerEle IsNot _StartElement Then
					InnerEle.IsDeleted = True
					dbaccess.WriteToDB(InnerEle, True)
					If InnerEle.Containers.Count = 0 Then
						ElementCache.Remove(InnerEle.GUID)
					End If
				End If
			End If

		Next

		dbaccess.FlushChangesElemente()
		Return True
	End Function

	''' <summary>
	''' Writes the modified elementStruktur entry in the Db
	''' </summary>
	''' <param name="eleStruk">Container that is to be written into db</param>
	Public Function SaveElementToDB(ByRef eleStruk As ClassContainer) As Boolean
		' Writes the single container and its element, then drops either one from its cache if it
		' is flagged deleted; unlike RemoveDeletedItems, nothing is flagged here.
		Dim dbaccess As New ClassElementeDBAccess
		dbaccess.WriteToDB(eleStruk, False)

		dbaccess.WriteToDB(eleStruk.Item, False)


		If eleStruk.IsDeleted Then
			ContainerCache.Remove(eleStruk.GUID)
		End If

		If eleStruk.Item.IsDeleted Then
			ElementCache.Remove(eleStruk.Item.GUID)
		End If

		Return True
	End Function

	''' <summary>
	''' Deletes all entries in the Struktur and Elemente tables that depends on the 
	''' time the Elementkatalog has been opened
	''' </summary>
	Public Function DeleteAllElementeFromDb() As Boolean
		Dim dbaccess As New ClassElementeDBAccess

		' Delegates to ClassElementeDBAccess; the caches are left as they are.
		dbaccess.DeleteAllFromDb()

		Return True
	End Function

	''' <summary>
	''' Makes the given element to a deleted element
	''' </summary>
	Public Function DeleteElementFromDb(ByRef eleStruk As ClassContainer) As Boolean
		Dim dbaccess As New ClassElementeDBAccess

		dbaccess.DeleteFromDB(eleStruk)

		Return True
	End Function
	''' <summary>
	''' Marks the given element and innerelement as deleted
	''' </summary>
	Public Function DeleteElementFromDb(ByRef eleStruk As ClassContainer, deleteInner As Boolean) As Boolean
		Dim dbaccess As New ClassElementeDBAccess

		dbaccess.DeleteFromDB(eleStruk)

		' With deleteInner the element is deleted as well as the container; the caches are not
		' changed.
		If deleteInner = True Then
			dbaccess.DeleteFromDB(eleStruk.Item)
		End If
		Return True
	End Function

	''' <summary>
	''' Only sets flags: containers without an item and elements without any container become
	''' IsDeleted. Writing and removing them is left to RemoveDeletedItems.
	''' </summary>
	Public Sub CleanUp()
		'Clean up the caches

		'Clean up the containers
		For Each cont As ClassContainer In ContainerCache
			If cont.Item Is Nothing Then
				cont.IsDeleted = True
			End If
		Next

		'Clean up the items
		For Each innerItem As ClassInnerItem In ElementCache
			If innerItem.Containers.Count = 0 Then
				innerItem.IsDeleted = True
			End If
		Next

	End Sub

#End Region

#Region "internal Element-Helpers"

	''' <summary>
	''' Builds a separate number-keyed collection of the tree, depth-first from the root. Collection
	''' keys compare without regard to case, and when a number appears more than once only the first
	''' element reached is kept. Elements below the root with a Nothing number are left out.
	''' ImportFromMDIFiles uses it to match imported entries by number.
	''' </summary>
	Public Function CreateElementCacheByNumber() As Collection
		Dim returnValue As New Collection
		returnValue.Add(_StartElement, _StartElement.Nummer)

		For Each item As ClassContainer In _StartElement.Children
			AddElementToElementCacheByNumber(item.Item, returnValue)
		Next

		Return returnValue
	End Function

	Private Sub AddElementToElementCacheByNumber(ByVal ele As ClassInnerItem, ByRef ElementCacheByNumber As Collection)
		If Not ele.Nummer Is Nothing Then
			If Not ElementCacheByNumber.Contains(ele.Nummer) Then ElementCacheByNumber.Add(ele, ele.Nummer)
		End If
		For Each item As ClassContainer In ele.Children
			AddElementToElementCacheByNumber(item.Item, ElementCacheByNumber)
		Next
	End Sub


	''' <summary>
	''' Replaces the element cache: the top item goes under its container's InnerGUID, then its
	''' subtree through AddElementToCache, which keys each child by its container's InnerGUID.
	''' </summary>
	Public Sub CreateElementCache(ByRef topele As ClassContainer)
		ElementCache = New Collection
		ElementCache.Add(topele.Item, topele.InnerGUID)
		For Each item As ClassContainer In topele.Item.Children
			AddElementToCache(item.Item, item.InnerGUID)
		Next
	End Sub


	''' <summary>
	''' Replaces the container cache with the root container and every container reachable below it,
	''' each under its own GUID.
	''' </summary>
	Public Sub CreateContainerCache()
		_ContainerCache = New Collection
		_ContainerCache.Add(_StartElementStruktur, _StartElementStruktur.GUID)
		For Each item As ClassContainer In _StartElementStruktur.Item.Children
			AddElementToContainerCache(item, item.GUID, True)
		Next
	End Sub

	''' <summary>
	''' Adds the ele to the Cache
	''' </summary>
	''' <param name="ele">Container to add together with its inner element</param>
	Public Sub AddElementToCacheDeep(ByVal ele As ClassContainer)

		' Registers the container's element with its subtree, and the container with every
		' container below it.
		AddElementToCache(ele.Item, ele.Item.GUID)
		AddElementToContainerCache(ele, ele.GUID, True)

	End Sub

	''' <summary>
	''' Adds an inner ele to the cache
	''' </summary>
	''' <param name="ele">Inner element to add</param>
	''' <param name="key">Key of the element in the cache</param>
	Private Sub AddElementToCache(ByVal ele As ClassInnerItem, Optional key As String = "")
		' Key choice: the given key; without one, the Nummer, or the Kurztext when Nummer is
		' empty. Existing keys are left alone, so the first object registered under a key wins,
		' and other failures are swallowed.
		Try
			If key <> "" Then
				If Not ElementCache.Contains(key) Then ElementCache.Add(ele, key)
			ElseIf ele.Nummer = "" Then
				If Not ElementCache.Contains(ele.Kurztext) Then ElementCache.Add(ele, ele.Kurztext)
			Else
				If Not ElementCache.Contains(ele.Nummer) Then ElementCache.Add(ele, ele.Nummer)
			End If
		Catch ex As Exception
			'vielleicht Element mehrfach enthalten
		End Try

		' Recurses into the subtree. When the caller supplied a key, each child is keyed by its
		' container's InnerGUID; without one, the children also fall back to Nummer or Kurztext.
		For Each iContainer As ClassContainer In ele.Children
			If key <> "" Then
				key = iContainer.InnerGUID
			End If
			AddElementToCache(iContainer.Item, key)
		Next
	End Sub

	''' <summary>
	''' Containers with an empty key are not cached, but deep still walks their children. Duplicates
	''' are skipped without replacing the cached object.
	''' </summary>
	Private Sub AddElementToContainerCache(ByVal ele As ClassContainer, key As String, Optional deep As Boolean = False)

		Try
			If key <> "" Then
				If Not _ContainerCache.Contains(key) Then _ContainerCache.Add(ele, key)
			End If
		Catch ex As Exception
			'vielleicht Element mehrfach enthalten
		End Try
		If deep Then
			For Each iContainer As ClassContainer In ele.Item.Children
				AddElementToContainerCache(iContainer, iContainer.GUID, True)
			Next
		End If
	End Sub


#End Region
	''' <summary>Imports Unit-Prices from Siradosfiles</summary>
	Public Sub ImportFromMDIFiles(dirname As String, ByVal _SiradosStartElement As ClassInnerItem, preisSpalte As Integer, stammQuelle As String)
		Dim sImp As New ClassSiradosMDIImport

		' A fresh number cache of the current tree is built for every call.
		Call sImp.CreateElementsFromMDIDirectory(CreateElementCacheByNumber, _SiradosStartElement, dirname,
												 preisSpalte, stammQuelle)

	End Sub

	''' <summary>
	''' An element without children and not of Typ TEXTELEMENT gets a placeholder position, e.g.
	''' "330.1" gets "330.1_POS" with the element's price and Menge 1. The placeholder is removed again
	''' once the element has other children.
	''' </summary>
	Public Sub FixEmptyElements(ByVal _Element As ClassInnerItem)
		Dim posEle As ClassInnerPosition
		Dim eleStruk As ClassContainer

		' Only leaves get a placeholder; elements with children are searched for a stale
		' placeholder and recursed into instead.
		If _Element.Children.Count = 0 Then
			If TypeOf _Element Is ClassInnerElement And Not TypeOf _Element Is ClassInnerPosition Then
				If _Element.Typ <> "TEXTELEMENT" Then
					posEle = New ClassInnerPosition


					posEle.Preisspalte = _Element.Preisspalte
					posEle.Preis = _Element.Preis
					posEle.PreisDatum = Now()
					posEle.Einheit = _Element.Einheit
					posEle.Kurztext = "Leerposition für Element" & _Element.Nummer.ToString
					posEle.Einheit = _Element.Einheit
					posEle.Nummer = _Element.Nummer.ToString & "_POS"
					posEle.Typ = ClassElementTyp.Position
					posEle.Bereich = _Element.Bereich

					' Stored under its GUID by AddElementToCache below.
					eleStruk = New ClassContainer()
					eleStruk.Item = posEle
					eleStruk.Menge = 1
					Call AddElementToCache(posEle, posEle.GUID)
					Call AddElementToContainerCache(eleStruk, eleStruk.GUID)
					_Element.Add(eleStruk)

				End If
			End If
		Else
			' Iterates over a copy because RemoveElement takes containers out of the live Children
			' list.
			For Each ele As ClassContainer In New List(Of ClassContainer)(_Element.Children)
				If TypeOf ele.Item Is ClassInnerPosition Then
					' A placeholder is recognised by the parent number plus "_POS" and is removed
					' only when it has a sibling. Example: "330.1" with children "330.1_POS" and
					' "330.1.10" drops the placeholder.
					If ele.Nummer = _Element.Nummer.ToString & "_POS" AndAlso _Element.Children.Count > 1 Then
						RemoveElement(ele)
					End If
				Else
					' Non-position children are fixed recursively, so across the whole subtree
					' placeholders end up only on leaves.
					FixEmptyElements(ele.Item)
				End If
			Next
		End If


	End Sub

	''' <summary>Imports Unit-Prices from SiradosFile</summary>
	Public Sub ImportFromMDIFile(ElementCacheByNumber As Collection, filename As String, ByVal _SiradosStartElement As ClassInnerItem, preisSpalte As Integer, stammQuelle As String)
		' Unlike ImportFromMDIFiles, the caller passes the number cache, so one cache can serve
		' several files.
		Dim sImp As New ClassSiradosMDIImport
		sImp.CreateElementsFromMDIFile(ElementCacheByNumber, _SiradosStartElement, filename,
												 preisSpalte, stammQuelle)
	End Sub

	Public Sub ImportFromOldVersion(KonverterHE As InterfaceKonverterHE)
		' Hands the whole catalog to the importer.
		Dim ImpAlter As New bpEleKatBase.bpEleKat.ClassImportAlterElementkatalog(KonverterHE)
		ImpAlter.ImportAlterElementkatalog(Me)
	End Sub

	''' <summary>
	''' Adds NewElement to Oldlelement replaces existing children of oldelement by 
	''' Children of newelement if available
	''' </summary>
	''' <param name="OldElement">Element that receives the children</param>
	''' <param name="NewElement">Element whose children are merged</param>
	Public Sub MergeElements(ByRef OldElement As ClassInnerItem, ByRef NewElement As ClassInnerItem)

		' Children are matched by Nummer. A match is merged recursively into the first old child
		' with that number, and an unmatched container is attached to OldElement, which is then
		' re-sorted by number. Example: old 300, 330 and new 330, 340: 330 is merged one level
		' deeper, and 340 is added and sorted in.
		For Each ele As ClassContainer In NewElement.Children
			Dim Add As Boolean = False
			Dim nummer = ele.Nummer

			Dim resultCollection = OldElement.Children.Where(Function(c) c.Nummer = nummer)

			If Not resultCollection Is Nothing Then

				If resultCollection.Count > 0 Then
					Dim existingCon As ClassContainer = resultCollection.First
					MergeElements(existingCon.Item, ele.Item)
				Else
					OldElement.Add(ele)
					Add = True
				End If
			End If

			If Add Then OldElement.SortChildrenByNummer()

		Next
	End Sub

	''' <summary>
	''' Starts with an empty group as root inside a new root container, both counted as already
	''' stored. The root item is cached without a key, so GetElement cannot find it by GUID.
	''' </summary>
	Public Sub New()
		_StartElementStruktur = New ClassContainer()
		_StartElement = New ClassInnerGruppe()
		_StartElement.IsNew = False
		_StartElementStruktur.IsNew = False
		_StartElementStruktur.Item = _StartElement
		_ElementCache.Add(_StartElement)
	End Sub

	''' <summary>
	''' Same as the parameterless constructor, except that with cleanstart True the IsNew flags of
	''' the root element and container are not cleared.
	''' </summary>
	Public Sub New(cleanstart As Boolean)
		_StartElementStruktur = New ClassContainer()
		_StartElement = New ClassInnerGruppe()
		If Not cleanstart Then
			_StartElement.IsNew = False
			_StartElementStruktur.IsNew = False
		End If
		_StartElementStruktur.Item = _StartElement
		_ElementCache.Add(_StartElement)
	End Sub

End Class
End Namespace
