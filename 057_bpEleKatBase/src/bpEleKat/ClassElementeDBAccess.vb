' Persists the element catalog to the database and keeps a serialized copy of the whole catalog in
' one cache row. Containers map to structure-table rows and inner items to elements-table rows.
' WriteToDB either saves each row at once or, with cache set, queues it for FlushChangesStruktur
' and FlushChangesElemente to send in bulk. Each written row is stamped with the current time, and
' the cache methods compare the cache row's stamp with the newest such stamp to decide whether the
' serialized catalog is still current.
Imports Qualevia.Allgemein.DB
Imports BPCoreLib
Imports bpEleKatDB
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Namespace bpEleKat
Public Class ClassElementeDBAccess
    Private _DBStruktur As ClassElementKatalog_DB_Struktur
    Private _DBElemente As ClassElementKatalog_DB_Elemente

    ''' <summary>
    ''' Queues filled by WriteToDB when cache is True, split by whether the item was new. They hold
    ''' rows until the matching Flush method sends them and replaces the collection.
    ''' </summary>
    Private _DBStrukturInsertCollection As New Collection
    Private _DBElementeInsertCollection As New Collection
    Private _DBStrukturUpdateCollection As New Collection
    Private _DBElementeUpdateCollection As New Collection

    ''' <summary>
    ''' Returns the later of the newest Aktualisierung stamps in the structure and elements tables.
    ''' If reading either value throws, for example when CDate cannot convert it, the error is
    ''' swallowed and that table adds nothing. If both fail, the result is the default Date value.
    ''' </summary>
    Private Shared Function MaxAktualisierungsDate() As Date
        Dim _ELeDb As New cBaseElementKatalog_Elemente
        Dim SqlString As String

        Dim MaxAktualDate As Date
        Dim MaxElementeDate As Date
        Dim MaxStrukturDate As Date

        SqlString = "SELECT max(Aktualisierung) as MaxAkt FROM ElementKatalog_Struktur"
        Dim DT As List(Of Hashtable) = BPDBEngine.SetUpSELECT(_ELeDb.FullDatabaseName, SqlString)
        Try
            If DT.Count > 0 Then
                For Each row As Hashtable In DT
                    MaxStrukturDate = CDate(row("MAXAKT"))
                Next
            End If
        Catch

        End Try

        SqlString = "SELECT max(Aktualisierung) as MaxAkt FROM ElementKatalog_Elemente"
        DT = BPDBEngine.SetUpSELECT(_ELeDb.FullDatabaseName, SqlString)
        Try
            If DT.Count > 0 Then
                For Each row As Hashtable In DT
                    MaxElementeDate = CDate(row("MAXAKT"))
                    If MaxElementeDate > MaxStrukturDate Then
                        MaxStrukturDate = MaxElementeDate
                    End If
                Next
            End If
        Catch

        End Try

        MaxAktualDate = MaxStrukturDate

        Return MaxAktualDate

    End Function

    ''' <summary>
    ''' Rebuilds cache row 1 only when its stamp is older than the newest data change or still holds
    ''' the fixed sentinel stamp; otherwise the stored bytes stay. Every error is swallowed, so
    ''' callers get no signal that saving failed.
    ''' </summary>
    Public Shared Sub SaveElementeCache(EleKat As ClassElementKatalog)
        Try
            Dim MS As New System.IO.MemoryStream
            Dim f As New BinaryFormatter
            Dim aCache As New cBaseElkat_Cache
            aCache.ID = 1
            aCache.Laden()
            ' Laden gives the key 0 when the row is missing; the cache is always row 1.
            aCache.ID = 1
            If aCache.Aktualisierung < MaxAktualisierungsDate() Or aCache.Aktualisierung = #1/1/2011# Then
                ' The row is first saved with the sentinel stamp and no bytes. If serialization or
                ' the second save then fails, the row stays in the state this condition treats as
                ' stale, and the next call rebuilds it.
                aCache.Aktualisierung = #1/1/2011#
                aCache.Cache = Nothing
                aCache.Speichern()
                f.Serialize(MS, EleKat)

                aCache.Cache = MS.ToArray
                ' Stamping with Now after serializing puts the cache at or after the data stamps
                ' read above, so LoadElementeCache accepts it until another row is written with a
                ' later stamp.
                aCache.Aktualisierung = Now
                aCache.Speichern()
            End If
            MS.Close()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Returns a stream over the cached serialized catalog. It returns Nothing when the cache row
    ''' is missing, when its stamp is older than the newest data stamp, or when an error occurs. A
    ''' stamp equal to the newest one still counts as current.
    ''' </summary>
    Public Shared Function LoadElementeCache() As MemoryStream
        Dim newms As MemoryStream = Nothing
        Dim SqlString As String

        Dim MaxAktualDate As Date

        MaxAktualDate = MaxAktualisierungsDate()


        Try
            SqlString = "SELECT * from ElementKatalog_Cache Where ID=1"
            Dim DT As List(Of Hashtable) = BPDBEngine.SetUpSELECT(New cBaseElkat_Cache().FullDatabaseName, SqlString)
            If DT.Count > 0 Then
                For Each row As Hashtable In DT
                    Dim encoding = System.Text.Encoding.Default
                    If row("AKTUALISIERUNG") >= MaxAktualDate Then
                        newms = New MemoryStream(CType(row("CACHE"), Byte()))
                    End If
                Next
            End If
        Catch

        End Try

        Return newms
    End Function

    Public Sub DeleteAllFromDb()
        _DBStruktur = New ClassElementKatalog_DB_Struktur
        _DBStruktur.DeleteAll()

        _DBElemente = New ClassElementKatalog_DB_Elemente
        _DBElemente.DeleteAll()

    End Sub

    ''' <summary>
    ''' Removes only the structure row keyed by the container's GUID; the element row it refers to
    ''' stays, and the result is True whenever no exception occurs.
    ''' </summary>
    Public Function DeleteFromDB(EleItem As ClassContainer)
        _DBStruktur = New ClassElementKatalog_DB_Struktur
        _DBStruktur.Inh_GUID = EleItem.GUID
        _DBStruktur.Loeschen()
        Return True
    End Function

    Public Function DeleteFromDB(EleItem As ClassInnerItem) As Boolean
        _DBElemente = New ClassElementKatalog_DB_Elemente
        _DBElemente.GUID = EleItem.GUID
        _DBElemente.Loeschen()
        Return True
    End Function

    ''' <summary>
    ''' Writes a container as a structure row when it is new or dirty, or deletes its row when it is
    ''' only marked deleted. A new or dirty item takes the write path even if it is also deleted.
    ''' Returns False if anything in the body throws.
    ''' </summary>
    Public Function WriteToDB(EleItem As ClassContainer, Optional cache As Boolean = False) As Boolean
        Try
            If EleItem.IsNew Or EleItem.IsDirty Then
                Dim encoding = System.Text.Encoding.Default
                _DBStruktur = New ClassElementKatalog_DB_Struktur
                _DBStruktur.Inh_GUID = EleItem.GUID
                _DBStruktur.Inh_EleGUID = EleItem.Item.GUID
                ' Root containers have no parent and are stored with the parent GUID "0".
                If EleItem.ParentItem IsNot Nothing Then
                    _DBStruktur.Inh_ParentGUID = EleItem.ParentItem.GUID
                Else
                    _DBStruktur.Inh_ParentGUID = "0"
                End If
                _DBStruktur.Inh_GesPreis = EleItem.GesamtPreis
                _DBStruktur.Inh_Preis = EleItem.Preis
                _DBStruktur.Inh_M_Faktor = EleItem.Faktor
                _DBStruktur.Inh_PosStatus = EleItem.PosStatus

                _DBStruktur.Inh_Sortnumber = EleItem.SortNumber
                _DBStruktur.Aktualisierung = Now

                ' In cache mode the row is only queued, yet the flags below are still cleared, so
                ' FlushChangesStruktur must run before the change reaches the database.
                If cache Then
                    If EleItem.IsNew Then
                        _DBStrukturInsertCollection.Add(_DBStruktur)
                    Else
                        _DBStrukturUpdateCollection.Add(_DBStruktur)
                    End If
                Else
                    _DBStruktur.Speichern()
                End If
                EleItem.IsNew = False
                EleItem.IsDirty = False

            ElseIf EleItem.IsDeleted Then
                ' Deletion happens at once even in cache mode; nothing is queued for it.
                _DBStruktur = New ClassElementKatalog_DB_Struktur
                _DBStruktur.Inh_GUID = EleItem.GUID
                _DBStruktur.Loeschen()
            End If
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Maps an inner item to an elements row under the same new, dirty and deleted rules and cache
    ''' queueing as the container overload, and adds text, type-specific and master-data fields.
    ''' </summary>
    Public Function WriteToDB(EleItem As ClassInnerItem, Optional cache As Boolean = False) As Boolean
        Try
            If EleItem.IsNew Or EleItem.IsDirty Then
                _DBElemente = New ClassElementKatalog_DB_Elemente
                Dim encoding = System.Text.Encoding.Default
                _DBElemente.Nummer = EleItem.Nummer
                _DBElemente.Kurztext = EleItem.Kurztext
                _DBElemente.GUID = EleItem.GUID
                If EleItem.Hinweistext IsNot Nothing Then
                    ' Hinwies- und Komplexbeschreibunge sind immer in der default enkodierung gespeichert. 
                    _DBElemente.HinweisText = encoding.GetBytes(EleItem.Hinweistext)
                End If
                _DBElemente.Einheit = EleItem.Einheit
                _DBElemente.Faktor = EleItem.Faktor
                _DBElemente.GesamtPreis = EleItem.GesamtPreis
                If EleItem.KomplexBeschreibung IsNot Nothing Then
                    ' Hinwies- und Komplexbeschreibunge sind immer in der default enkodierung gespeichert. 
                    _DBElemente.Komplexbeschreibung = encoding.GetBytes(EleItem.KomplexBeschreibung)
                End If
                _DBElemente.Preis = EleItem.Preis
                If EleItem.PreisHinweis IsNot Nothing Then
                    ' Hinwies- und Komplexbeschreibunge sind immer in der default enkodierung gespeichert. 
                    _DBElemente.PreisHinweis = encoding.GetBytes(EleItem.PreisHinweis)
                End If
                _DBElemente.BechKZ = EleItem.GarlevikKz
                _DBElemente.ElementTyp = EleItem.Typ
                _DBElemente.VonPreis = EleItem.VonPreis
                _DBElemente.MittelPreis = EleItem.MittelPreis
                _DBElemente.BisPreis = EleItem.BisPreis
                _DBElemente.PosStatus = EleItem.PosStatus
                _DBElemente.KG276_06 = EleItem.KG276
                _DBElemente.KG276_18 = EleItem.KG276_2018
                _DBElemente.Bereich = EleItem.Bereich
                _DBElemente.PreisSpalte = CShort(EleItem.Preisspalte)
                _DBElemente.Datei1 = EleItem.Datei1
                _DBElemente.Bereich = EleItem.Bereich
                _DBElemente.Aktualisierung = Now

                ' Any ClassInnerPosition takes the else branch and stores PositionsID and
                ' PreisDatum. Other ClassInnerElement items store ElementIDSirados, and any other
                ' item stores neither.
                If TypeOf EleItem Is ClassInnerElement AndAlso TypeOf EleItem Is ClassInnerPosition = False Then
                    _DBElemente.ElementIDSirados = CType(EleItem, ClassInnerElement).SiradosId
                Else
                    If TypeOf EleItem Is ClassInnerPosition Then
                        _DBElemente.PositionsID = CType(EleItem, ClassInnerPosition).SiradosId
                        _DBElemente.PreisDatum = CType(EleItem, ClassInnerPosition).PreisDatum
                    End If
                End If

                ' When StammLB is Nothing or empty, the Stm fields and Zeitwert stay unset. If
                ' CDbl cannot convert StammSelektionsNr it throws, so the method returns False and
                ' the item keeps its flags.
                If EleItem.StammLB > "" Then
                    _DBElemente.StmLBNr = EleItem.StammLB
                    _DBElemente.StmTextQuelle = EleItem.StammTextQuelle
                    _DBElemente.StmSelektion = CDbl(EleItem.StammSelektionsNr)
                    _DBElemente.StmPosID = EleItem.StammId
                    _DBElemente.StmKey = EleItem.StammKey
                    _DBElemente.Zeitwert = EleItem.ZeitWert

                End If


                If cache Then
                    If EleItem.IsNew Then
                        _DBElementeInsertCollection.Add(_DBElemente)
                    Else
                        _DBElementeUpdateCollection.Add(_DBElemente)
                    End If
                Else
                    _DBElemente.Speichern()
                End If

                ' Cleared only after the row is saved or queued, so an exception above leaves the
                ' item marked for the next attempt.
                EleItem.IsNew = False
                EleItem.IsDirty = False

            ElseIf EleItem.IsDeleted Then
                _DBElemente = New ClassElementKatalog_DB_Elemente
                _DBElemente.GUID = EleItem.GUID
                ' A failed delete is swallowed, so this branch still ends with True.
                Try
                    _DBElemente.Loeschen()
                Catch ex As Exception
                End Try
            End If
        Catch
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Sends queued inserts before updates, then swaps in an empty collection so no row is sent
    ''' twice. If a call throws, the exception propagates and the queue it was sending is kept for
    ''' the next flush.
    ''' </summary>
    Public Sub FlushChangesStruktur()
        BPDBEngine.InsertSingleDBObjColl(_DBStrukturInsertCollection, True)
        _DBStrukturInsertCollection = New Collection
        BPDBEngine.UpdateSingleDBObjColl(_DBStrukturUpdateCollection)
        _DBStrukturUpdateCollection = New Collection
    End Sub

    Public Sub FlushChangesElemente()
        BPDBEngine.InsertSingleDBObjColl(_DBElementeInsertCollection, True)
        _DBElementeInsertCollection = New Collection
        BPDBEngine.UpdateSingleDBObjColl(_DBElementeUpdateCollection)
        _DBElementeUpdateCollection = New Collection
    End Sub


End Class
End Namespace
