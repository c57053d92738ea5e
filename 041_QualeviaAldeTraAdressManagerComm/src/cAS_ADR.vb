   ''' <summary>
   ''' klasse für die Gewerke in Adressframe
''' </summary>
Public Class cAS_ADR
       ''' <summary>
       ''' Gewerkname
       ''' </summary>
       Private _AS_GewerkName As String
       ''' <summary>
       ''' Gewerkname
       ''' </summary>
       Public Property AS_GewerkName() As String
           Get
               Return _AS_GewerkName
           End Get
           Set(ByVal value As String)
               _AS_GewerkName = value
           End Set
       End Property

       ''' <summary>
       ''' This constructor leaves AS_GewerkName as Nothing.
       ''' </summary>
       Public Sub New()
       End Sub

       Public Sub New(ByVal AS_GewerkName As String)
           ' The value is assigned through the property, so any logic later added to the setter
           ' also runs here.
           Me.AS_GewerkName = AS_GewerkName
       End Sub
   End Class
