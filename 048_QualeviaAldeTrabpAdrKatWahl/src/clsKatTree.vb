''' <summary>
''' Verwaltet Änderungen für Adressen (z. B. Kategorie)
''' (Wird entweder über BpGab selbst oder bei Terminfenster-Öffnen-aufruf(durch XMNG-push-Einsprung) instanziert.)
''' </summary>
''' <remarks></remarks>
Public Class clsKatTree
    Private mvarHauptkategorie As String = "" 'lokale Kopie
    Private mvarUnterkategorie As String = "" 'lokale Kopie
    Private mvarIN_FulldatabaseName As String = "" 'lokale Kopie
    ''' <summary>
    ''' Filled only from the form after OK; there is no setter, so it keeps its last value when the
    ''' dialog is cancelled.
    ''' </summary>
    Private mvarKatTreeChanged As Boolean = False
    Private mvarMitLBs As Boolean = False 'lokale Kopie
    Public Property Hauptkategorie() As String
        Get
            Hauptkategorie = mvarHauptkategorie
        End Get
        Set(ByVal Value As String)
            mvarHauptkategorie = Value
        End Set
    End Property

    Public Property Unterkategorie() As String
        Get
            Unterkategorie = mvarUnterkategorie
        End Get
        Set(ByVal Value As String)
            mvarUnterkategorie = Value
        End Set
    End Property
    Public Property IN_FulldatabaseName() As String
        Get
            IN_FulldatabaseName = mvarIN_FulldatabaseName
        End Get
        Set(ByVal Value As String)
            mvarIN_FulldatabaseName = Value
        End Set
    End Property


    Public ReadOnly Property KatTreeChanged() As Boolean
        Get
            KatTreeChanged = mvarKatTreeChanged
        End Get
    End Property

    Public Property MitLBs() As Boolean
        Get
            MitLBs = mvarMitLBs
        End Get
        Set(ByVal Value As Boolean)
            mvarMitLBs = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes the four stored values into a fresh frmKatTree, shows it modally and returns its
    ''' OkPressed. Only when that is True are both category names and the changed flag copied back,
    ''' so a cancelled dialog leaves the earlier values intact; for example, Hauptkategorie stays as
    ''' the caller set it.
    ''' </summary>
    Public Function Show() As Boolean
        Dim myfrm As New frmKatTree
        myfrm.Hauptkategorie = mvarHauptkategorie
        myfrm.Unterkategorie = mvarUnterkategorie
        myfrm.IN_FulldatabaseName = mvarIN_FulldatabaseName
        myfrm.MitLBs = mvarMitLBs
        myfrm.ShowDialog()
        Show = myfrm.OkPressed
        If Show Then
            mvarHauptkategorie = myfrm.Hauptkategorie
            mvarUnterkategorie = myfrm.Unterkategorie
            mvarKatTreeChanged = myfrm.KatTreeChanged
        End If
        ' Disposed only after all results are read, since they are taken from the form's
        ' properties.
        myfrm.Dispose()
    End Function


End Class
