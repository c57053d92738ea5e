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
Public Class ClassEleItem : Implements IClassEleItem
#Region " Fields "

    Private mvarelementnummer As String 'lokale Kopie
    Private mvarKurzText As String 'lokale Kopie
    Private mvarEleItemsTyp As String 'lokale Kopie

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The child list is created here so that Add works on a new item. Setting EleItems to Nothing
    ''' makes Add throw.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mvarEleItems = New List(Of IClassEleItem)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' CLASSEleItemS
    ''' </summary>
    ''' <returns>Die Kopfdaten des gelisteten Objekts</returns>
    Private mvarEleItems As List(Of IClassEleItem) 'lokale Kopie



    ''' <summary>
    ''' The getter returns the live list, so items added to it directly skip the Level update that
    ''' Add performs.
    ''' </summary>
    Public Property EleItems() As List(Of IClassEleItem) Implements IClassEleItem.EleItems
        Get
            EleItems = mvarEleItems
        End Get
        Set(ByVal Value As List(Of IClassEleItem))
            mvarEleItems = Value
        End Set
    End Property

    ''' <summary>
    ''' The import uses this value as the Collection key, so it must be set before the item is
    ''' cached.
    ''' </summary>
    Public Property Nummer() As String Implements IClassEleItem.Nummer
        Get
            Return mvarelementnummer
        End Get
        Set(ByVal Value As String)
            mvarelementnummer = Value
        End Set
    End Property

    Public Property KurzText() As String Implements IClassEleItem.KurzText
        Get
            Return mvarKurzText
        End Get
        Set(ByVal Value As String)
            mvarKurzText = Value
        End Set
    End Property

    Public Property Typ() As String Implements IClassEleItem.Typ
        Get
            Return mvarEleItemsTyp
        End Get
        Set(ByVal Value As String)
            mvarEleItemsTyp = Value
        End Set
    End Property

    ''' <summary>
    ''' Strukturelement-Level
    ''' </summary>
    ''' <value>Ganze Zahl, die die Informationstiefe angibt</value>
    ''' <returns>Integer</returns>
    ''' <remarks>
    ''' künftig legt der ChildContainer den Level fest
    ''' </remarks>
    Private mvarLevel As Integer 'lokale Kopie

    Public Property Level() As Integer Implements BPNET_MDIEinlesen.IClassEleItem.Level
        Get
            Return mvarLevel
        End Get
        Set(ByVal Value As Integer)
            mvarLevel = Value
        End Set
    End Property

    Private mvarIELEITYP As String 'lokale Kopie
    ''' <summary>
    ''' Hinweistext
    ''' </summary>
    ''' <value>Text der den Bearbeitenden zugänglich gemacht wird</value>
    ''' <remarks>wird nicht nach ausen weitergegeben</remarks>
    Private mvarHinweistext As String 'lokale Kopie

    Public Property Hinweistext() As String Implements IClassEleItem.Hinweistext
        Get
            Return mvarHinweistext
        End Get
        Set(ByVal Value As String)
            mvarHinweistext = Value
        End Set
    End Property

    ''' <summary>
    ''' This is an auto property that stays Nothing unless set by a caller; Add does not set it.
    ''' </summary>
    Public Property ParentElement As IClassEleItem Implements IClassEleItem.ParentElement


#End Region

#Region " Methoden "
    ''' <summary>
    ''' Fügt ein Element hinzu. Ab hier übernimmt das Gesamtobjekt
    ''' </summary>
    ''' <param name="newEle">Das neue/hinzugefügte Objekt</param>
    ''' <remarks>
    ''' Dim a as ClassEleItem
    ''' Dim EleItem As new ClassItem
    ''' a.Add(EleItem)
    ''' EleItem.Text= "Langtext"
    ''' </remarks>
    Public Sub Add(ByVal newEle As IClassEleItem) Implements IClassEleItem.Add
        ' Neues Element von der Liste erzeugen.
        Dim objNewMember As IClassEleItem

        objNewMember = newEle

        ' Element der Liste hinzufügen.
        mvarEleItems.Add(objNewMember)

        ' This overwrites any Level set before. The import sets ParentIndex + 1 and then calls
        ' Add, so under a parent of this class at Level 2 a child ends up at Level 3. Deeper
        ' descendants are not renumbered.
        newEle.Level = Me.Level + 1

    End Sub

#End Region

    Public Overridable Function Clone() As Object Implements IClassEleItem.Clone

        ' MemberwiseClone is shallow: the clone shares the same EleItems list, so a child added to
        ' one also appears in the other.
        Clone = Me.MemberwiseClone

    End Function

    ''' <summary>
    ''' In this class the assigned value is discarded, and the result comes only from IsNew and
    ''' IsDeleted.
    ''' </summary>
    Public Overridable Property IsSelfDirty() As Boolean Implements IClassEleItem.IsSelfDirty
        Get
            Return IsNew OrElse IsDeleted
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private mvarIsDeleted As Boolean 'lokale Kopie

    Public Property IsDeleted() As Boolean Implements IClassEleItem.IsDeleted
        Get

            IsDeleted = mvarIsDeleted
        End Get
        Set(ByVal Value As Boolean)
            mvarIsDeleted = Value
        End Set
    End Property

    ''' <summary>
    ''' Auto property that starts as False, so an item reports dirty only after IsNew or IsDeleted
    ''' is set.
    ''' </summary>
    Public Property IsNew() As Boolean Implements IClassEleItem.IsNew

    ''' <summary>
    ''' This is the same test as IsSelfDirty here, and changes to other properties are not tracked.
    ''' </summary>
    Public Overridable ReadOnly Property IsDirty() As Boolean Implements IClassEleItem.IsDirty
        Get
            Return IsNew OrElse IsDeleted
        End Get
    End Property

    Public Property ID As Integer Implements IClassEleItem.ID
    Public Property GUID As String Implements IClassEleItem.GUID

End Class
