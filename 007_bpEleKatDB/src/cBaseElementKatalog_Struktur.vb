Imports Qualevia.Allgemein.DB

<IsSingleDBObjAttribute()> _
Public Class cBaseElementKatalog_Struktur
    Inherits SingleDBObj
    Const databaseName as String = "ELKAT_Net.BP3DB"
    Const tabName as String = "ElementKatalog_Struktur"
    ''' <summary>
    ''' Separate from the Shared field in cBaseElementKatalog_Elemente: redirecting one class leaves
    ''' the other on its own path.
    ''' </summary>
    Shared mvarFullDatabaseName as String = WinPfad("ELEMENTE", False) & databaseName
   
    Public Sub New()
        
    End Sub
    
    Public Overrides Property FullDatabaseName As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property
    
    Public Overrides ReadOnly Property TabellenName As String
        Get
            TabellenName = tabName
        End Get
    End Property
    
    ''' <summary>
    ''' The primary key is flagged as auto-increment and required; Inh_GUID below is the secondary
    ''' key.
    ''' </summary>
    <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> _
    Public Property Inh_ID As Integer
    
    <IsDBFieldAttribute(IsSecondaryKey:=True, LenText:=50)> _
    Public Property Inh_GUID As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property Inh_EleGUID As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property Inh_ParentGUID As String
    
    <IsDBFieldAttribute()> _
    Public Property Inh_Preis As Decimal
    
    <IsDBFieldAttribute(LenText:=3)> _
    Public Property Inh_PosStatus As String
    
    <IsDBFieldAttribute()> _
    Public Property Inh_M_Faktor As Double
    
    <IsDBFieldAttribute()> _
    Public Property Inh_P_Faktor As Double
    
    <IsDBFieldAttribute(LenText:=10)> _
    Public Property Inh_KG As String
    
    <IsDBFieldAttribute()> _
    Public Property Inh_GesPreis As Decimal
    
    ''' <summary>
    ''' Declared at 20 characters here, while BechKZ in cBaseElementKatalog_Elemente allows 50, so
    ''' keep the lengths in mind when moving values between the two.
    ''' </summary>
    <IsDBFieldAttribute(LenText:=20)> _
    Public Property Inh_BechKZ As String
    
    <IsDBFieldAttribute()> _
    Public Property Inh_DetailID As Integer
    
    <IsDBFieldAttribute()> _
    Public Property Inh_Sortnumber As Integer
    
    ''' <summary>
    ''' Inh_M_MassenKZ and Inh_P_MassenKZ each hold a single character, paired with the Inh_M_Faktor
    ''' and Inh_P_Faktor columns by their M_ and P_ prefixes.
    ''' </summary>
    <IsDBFieldAttribute(LenText:=1)> _
    Public Property Inh_M_MassenKZ As String
    
    <IsDBFieldAttribute(LenText:=1)> _
    Public Property Inh_P_MassenKZ As String
    
    <IsDBFieldAttribute()> _
    Public Property Inh_PreisSpalte As Integer
    
    <IsDBFieldAttribute()> _
    Public Property Aktualisierung As Date
    
    <IsDBFieldAttribute()> _
    Public Property LastUser As Integer
    
    <IsDBFieldAttribute()> _
    Public Property VID As Integer
    
    ''' <summary>
    ''' Inh_KG, Inh_KG06 and Inh_KG18 all share the 10-character length.
    ''' </summary>
    <IsDBFieldAttribute(LenText:=10)> _
    Public Property Inh_KG06 As String
    
    <IsDBFieldAttribute()> _
    Public Property Inh_Level As Integer
    
    <IsDBFieldAttribute(LenText:=10)> _
    Public Property Inh_KG18 As String
    
End Class
