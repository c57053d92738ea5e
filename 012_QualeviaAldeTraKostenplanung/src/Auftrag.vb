' Defines the cost-planning types: a keyed tree node, a loader that pulls comparison projects with
' their BKB nets, and a list header that loads its names, plus several classes that only inherit
' base types. cKoBKBVgl filters a comma-separated ID string down to numeric IDs and queries the
' project database. It then loads each project and each of its BKB nets, and recomputes DIN sums
' from the first node of each net's detail tree. cKoListHeader runs its base loading first and
' then refills its name collection from the same database.
Imports Qualevia.Allgemein.DB

'***************************************************************************************************************
'  cKoTreeNode
'
'  Zweck:  Buch-Knoten zum aufbau des Baumes darin
'***************************************************************************************************************
Public Class cKoTreeNode

  '-------------------private Daten------------------
  Private mvarChildren As New Hashtable 'lokale Kopie

  '------------------- public Proberties: ------------------
  Property Name As String 'lokale Kopie
  ''' <summary>
  ''' Payload of the node; Add stores whatever it receives, including Nothing.
  ''' </summary>
  Property Content As cKoBKBNetDetail
  ReadOnly Property Count As Integer
    Get
      ' used when iterating over the collection:
      ' (read-only)
      Count = mvarChildren.Count
    End Get
  End Property
  ''' <summary>
  ''' Looks up a direct child by the key given to Add; Hashtable returns Nothing for an unknown key
  ''' rather than throwing.
  ''' </summary>
  Default ReadOnly Property Item(ByVal parIdx As Object) As cKoTreeNode
    Get
      Item = mvarChildren.Item(parIdx)
    End Get
  End Property

  '-----------------Public Functions------------------
  Function Add(parKey As String, parContent As cKoBKBNetDetail) As cKoTreeNode
    ' Hashtable.Add throws on a duplicate or Nothing key; the Catch turns that into a Nothing
    ' result and keeps the existing child, so callers must test the return value.
    Try 'um beim Umbau Fehler zu vermeiden
      ' create a new object
      Dim objNewMember As cKoTreeNode
      objNewMember = New cKoTreeNode
      ' set the properties passed into the method
      objNewMember.Name = parKey
      objNewMember.Content = parContent
      ' add the object to the collection
      mvarChildren.Add(objNewMember.Name, objNewMember)
      ' return the object created
      Add = objNewMember
      ' Clearing the local variable does not affect the reference already assigned as the return
      ' value.
      objNewMember = Nothing
    Catch
      Add = Nothing
    End Try

  End Function

  ''' <summary>
  ''' Drops only this level's references; grandchildren still live in their own parents' tables.
  ''' </summary>
  Sub RemoveAll()
    mvarChildren.Clear()
  End Sub

  ''' <summary>
  ''' Removing a key that is not present does nothing in a Hashtable.
  ''' </summary>
  Sub Remove(ByVal parIdx As Object)
    ' remove the object
    mvarChildren.Remove(parIdx)
  End Sub

End Class

'***************************************************************************************************************
'  cKoBKBVgl
'
'  Zweck: BKB als Vergleich laden
'***************************************************************************************************************
Public Class cKoBKBVgl

  '-------------------public Daten------------------
  Public KoProjektVglCol As List(Of SingleDBObj)

  '---- get first BKB of project
  Public Sub New(ByVal sProIds As String, ByVal parNachLBoderDIN As String, ByVal parKoIds As String)
    Dim mydb As String
    Dim winsys As Boolean

    winsys = False

    ' The database path is built from WinPfad with winsys fixed to False, followed by the project
    ' file name.
    mydb = WinPfad("Projekt", winsys) & "PROJEKT.BP3DB"

    '-- nur numerische IDs in die Abfrage übernehmen
    Dim idList As New List(Of String)
    ' Each part is trimmed and parsed, and the parsed Long is re-formatted, so only plain numbers
    ' reach the IN clause. For example, " 007,12,abc" yields "7" and "12", and "abc" is dropped.
    For Each sId As String In Split(sProIds, ",")
      Dim lngId As Long
      If Long.TryParse(Trim(sId), lngId) Then idList.Add(CStr(lngId))
    Next

    ' Skipping the query when no ID survives avoids an empty "IN ()" clause; the empty list makes
    ' the loops below do nothing.
    If idList.Count = 0 Then
      KoProjektVglCol = New List(Of SingleDBObj)
    Else
      ' Results are ordered by project number and requested as cKoProjekt, which the typed loop
      ' below relies on.
      KoProjektVglCol = BPDBEngine.GetObjectResultList(mydb, GetType(cKoProjekt), "[ID] IN (" & String.Join(",", idList) & ")", "[ProNr]", Nothing, Nothing)
    End If

    Dim p As cKoProjekt
    Dim b As cKoBKBNet
    For Each p In KoProjektVglCol
      ' Projects with an ID of zero or less are not loaded.
      If p.ID > 0 Then
        ' An empty parKoIds selects the one-argument Laden overload; otherwise the IDs are passed
        ' through unchanged.
        If parKoIds = "" Then
          p.Laden(parNachLBoderDIN)
        Else
          p.Laden(parNachLBoderDIN, parKoIds)
        End If

        For Each b In p.KoBKBNetCol
          b.Laden()       'muss separat geschehen, weil via Db gearbeitet wird

          ' This runs after b.Laden, which must have filled the detail tree; the Tag of its first
          ' node is the starting point for the DIN summation.
          b.Aktualisiere_SummenNachDIN(b.TvDetailTree.Nodes(0).Tag)

        Next
      End If
    Next

  End Sub
  ''' <summary>
  ''' Delegates with an empty parKoIds, which leads to the one-argument Laden call above.
  ''' </summary>
  Public Sub New(ByVal sProIds As String, ByVal parNachLBoderDIN As String)
    'With optional parameter
    Me.New(sProIds, parNachLBoderDIN, "")

  End Sub

  ''' <summary>
  ''' Converts the single ID to a string so it goes through the same numeric filtering as a list.
  ''' </summary>
  Public Sub New(ByVal parProId As Long, ByVal parNachLBoderDIN As String, ByVal parKoIds As String)
    'with long as parameter
    Me.New(CStr(parProId), parNachLBoderDIN, parKoIds)
  End Sub
  Public Sub New(ByVal parProId As Long, ByVal parNachLBoderDIN As String)
    'with long as parameter + optional parameter 
    Me.New(CStr(parProId), parNachLBoderDIN, "")
  End Sub

End Class

'***************************************************************************************************************
'  cKoBKBNetKenngroessen
'
'  Zweck: Vergleich verschiedener Kostenplanungen
'***************************************************************************************************************
Public Class cKoBKBNetKenngroessen
  Inherits cBaseBKBNetKenngroessen

  '------------------Public Proberties------------------------------
  Property DeleteFromStamm As Boolean = False

  '-----------------Private Functions------------------
  Public Sub New()

  End Sub

End Class

'***************************************************************************************************************
' cKoDimensionen

'***************************************************************************************************************
Public Class cKoDimensionen
  Inherits cBaseDimensionen


End Class

'***************************************************************************************************************
'  cKoDruckbeschreibung
'
'***************************************************************************************************************
Public Class cKoDruckbeschreibung
  Inherits cBaseDruckbeschreibung

End Class

'***************************************************************************************************************
'  cKoBKBNetDruck
'
'***************************************************************************************************************
Public Class cKoBKBNetDruck
  Inherits cBaseBKBNetDruck

End Class

'***************************************************************************************************************
'  cKoListHeader
'
'  Zweck: Listenkopf mit den zugehörigen Namen
'***************************************************************************************************************
Public Class cKoListHeader
  Inherits cBaseListHeader

  '-------------------public Daten------------------
  Public KoListNamenCol As New Collection

  '-----------------Public Functions------------------
  Public Overrides Sub Laden()
    ' Base loading comes first because the name query uses ID and FullDatabaseName, which must
    ' hold this header's values by then.
    Dim myCol As Collection

    MyBase.Laden()

    ' Clearing before reloading matters because Collection.Add throws when a key already exists,
    ' so a second Laden call would otherwise fail.
    KoListNamenCol.Clear()

    ' Fetches the names belonging to this list, sorted by ListName.
    myCol = BPDBEngine.GetObjectResultColl(FullDatabaseName, GetType(Qualevia.AldeTra.Kostenplanung.cKoListNamen), "ListID = " & ID, "ListName", Nothing, Nothing)
    For Each e As Qualevia.AldeTra.Kostenplanung.cKoListNamen In myCol
      If e.Id > 0 Then
        ' The key is prefixed with "I", so Id 42 becomes "I42". A string key keeps lookups by key
        ' apart from lookups by position in a VB Collection.
        KoListNamenCol.Add(e, "I" & e.Id)
      End If
    Next
  End Sub

End Class

'***************************************************************************************************************
'  cKoListNamen
'
'  Zweck: Kostenplanung Namensliste
'***************************************************************************************************************
Public Class cKoListNamen
  Inherits cBaseListNamen

End Class


'***************************************************************************************************************
' cKoWaehrung
'
'  Hier wird die Währung aufgelöst beim Bewerter
'***************************************************************************************************************
Public Class cKoWaehrung
  Inherits cBaseWaehrung

End Class
'***************************************************************************************************************

'***************************************************************************************************************
' cKoPLZ_ORT cBasePLZ_ORT
'
'***************************************************************************************************************
Public Class cKoPLZ_ORT
  Inherits cBasePLZ_ORT

End Class
'***************************************************************************************************************

'***************************************************************************************************************
' cKoKoKenngroessen cBaseKoKenngroessen
'
'  Zweck: Kosten aus dem Posblatt
'***************************************************************************************************************
Public Class cKoKoKenngroessen
  Inherits cBaseKoKenngroessen

End Class
'***************************************************************************************************************
