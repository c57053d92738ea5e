' Maps one row of the Ele_Hierarchie table in ELKAT.BP3DB onto an object. It derives from
' SingleDBObj and overrides FullDatabaseName and TabellenName to supply the file path and table
' name, and each attributed auto-property stands for a column. The path starts from a shared
' folder value but is held per instance, so changing it on one object leaves the others untouched.
Imports Qualevia.Allgemein.DB

<IsSingleDBObjAttribute()> _
Public Class cBaseEle_Hierarchie
    Inherits SingleDBObj
    Const databaseName as String = "ELKAT.BP3DB"
    Const tabName as String = "Ele_Hierarchie"
    ''' <summary>
    ''' Evaluated once, when the type is first initialised, so every later instance reuses this
    ''' folder string; the file name is appended with no separator inserted here.
    ''' </summary>
    Shared _WinPfad As String = WinPfad("ELEMENTE", False)
    ''' <summary>
    ''' An instance field, unlike the Shared path fields in the two ElementKatalog classes, so a Set
    ''' on FullDatabaseName redirects only this object.
    ''' </summary>
    Dim mvarFullDatabaseName as String = _WinPfad & databaseName
   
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
    
    <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> _
    Public Property H_ID As Integer
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property H_ChildZu As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property H_ChildKZ As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property H_Nummer As String
    
    <IsDBFieldAttribute(LenText:=100)> _
    Public Property H_Kurztext As String
    
    <IsDBFieldAttribute(LenText:=20)> _
    Public Property H_BechKZ As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property H_ElementTyp As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property H_Bereich As String
    
    <IsDBFieldAttribute()> _
    Public Property Aktualisierung As Date
    
    <IsDBFieldAttribute()> _
    Public Property LastUser As Integer
    
    <IsDBFieldAttribute()> _
    Public Property VID As Integer
    
End Class
