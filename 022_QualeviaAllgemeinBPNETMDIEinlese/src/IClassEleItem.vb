Option Explicit On
Option Strict On

''' <summary>
'''  Grundelement der Besteller-Platform
''' <para>Element für Strukturelemente (überschrift-artig)</para> 
''' </summary>
''' <remarks>
''' <example>
''' <code>
'''  Dim EleItem as new ClassEleItem
'''  EleItem.Nummer="12.34.123"
'''  EleItem.Text="Text der Überschrift"
''' </code>
''' </example>
''' </remarks>
Public Interface IClassEleItem

#Region " Properties "

    ''' <summary>
    ''' Hinweistext
    ''' </summary>
    ''' <value>Text der den Bearbeitenden zugänglich gemacht wird</value>
    ''' <remarks>wird nicht nach ausen weitergegeben</remarks>
    Property Hinweistext() As String

    ''' <summary>
    ''' ClassEleItem.Add sets only the child's Level and leaves this property unset.
    ''' </summary>
    Property ParentElement As IClassEleItem

    ''' <summary>
    '''GAEB-Element-Nummer
    ''' </summary>
    ''' <value>GAEB-Element-Nummer</value>
    ''' <returns>GAEB-Element-Nummer</returns>
    ''' <remarks>
    ''' Die GAEB-Element-Nummer ist nicht eindeutig
    ''' Nur in einem Container ist sie eindeutig
    ''' </remarks>
    Property Nummer() As String

    ''' <summary>
    ''' Strukturelement-Level
    ''' </summary>
    ''' <value>Ganze Zahl, die die Informationstiefe angibt</value>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' künftig legt der ChildContainer den Level fest
    ''' </remarks>
    Property Level() As Integer

    ''' <summary>
    ''' Kurztext
    ''' </summary>
    ''' <value>Der der Kurztext, der den Benutzern zur Ansicht in den unstrukturierten Listen gegeben wird.</value>
    ''' <returns>String</returns>

    Property KurzText() As String

    ''' <summary>
    ''' EleItemsTyp
    ''' </summary>
    ''' <value>Kann eine beliebige Information aufnehmen</value>
    ''' <returns>String</returns>
    ''' <remarks>Typ wird nicht nach außen weitergegeben</remarks>
    Property Typ() As String

    ''' <summary>
    ''' Ungeordnete Liste der Kinder
    ''' </summary>
    Property EleItems() As List(Of IClassEleItem)
#End Region

#Region " Methoden "

    ''' <summary>
    ''' Fügt ein Element hinzu
    ''' </summary>
    ''' <param name="newEle">Das neue/hinzugefügte Objekt</param>
    Sub Add(ByVal newEle As IClassEleItem)

    ''' <summary>
    ''' Kopiert das Element und Unterelemente
    ''' Unterelemente werden nicht Element-referenziert
    ''' </summary>
    ''' <returns>Geklontes Objekt, das als ClassEleItem entgegenzunehmen ist</returns>
    ''' <remarks> Dim A as ClassEleItem
    ''' A.Add(EleItem)
    ''' A.Nummer = "01.02.0012"
    ''' A.Text ="Überschrift"
    ''' A.Add(EleItem)
    ''' Dim B as classEleItem = CType(A.clone,ClassEleItem)
    ''' </remarks>
    Function Clone() As Object

#End Region


    ''' <summary>
    ''' In ClassEleItem, IsSelfDirty and IsDirty both equal IsNew OrElse IsDeleted, and the
    ''' IsSelfDirty setter has no effect. Editing texts, prices or children does not mark an item
    ''' dirty.
    ''' </summary>
    Property IsSelfDirty() As Boolean
    Property IsDeleted() As Boolean
    Property IsNew() As Boolean
    ReadOnly Property IsDirty() As Boolean

    ''' <summary>
    ''' The MDI import sets neither ID nor GUID, and its heading counter ends up in Nummer as UES_n.
    ''' Nummer is the import's cache key, which is why repeated position numbers get a suffix.
    ''' </summary>
    Property ID As Integer
    Property GUID As String
End Interface
