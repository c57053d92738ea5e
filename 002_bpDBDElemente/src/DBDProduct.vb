''' <summary>
''' Holds a product's identifier, type, caption and version year and month as plain string
''' properties, with a public catalog field. Objects of this type carry values only and run no logic
''' of their own. ComClass exposes them to COM clients.
''' </summary>
<ComClass()>
Public Class DBDProduct

  Private _GUID As String
  Public Property GUID() As String
    Get
      Return Me._GUID
    End Get
    Set(ByVal Value As String)
      Me._GUID = Value
    End Set
  End Property


  Private _type As String
  Public Property Type() As String
    Get
      Return _type
    End Get
    Set(ByVal value As String)
      _type = value
    End Set
  End Property

  Private _caption As String
  Public Property Caption() As String
    Get
      Return _caption
    End Get
    Set(ByVal value As String)
      _caption = value
    End Set
  End Property

  Private _versionYear As String
  Public Property VersionYear() As String
    Get
      Return _versionYear
    End Get
    Set(ByVal value As String)
      _versionYear = value
    End Set
  End Property

  Private _versionMonth As String
  Public Property VersionMonth() As String
    Get
      Return _versionMonth
    End Get
    Set(ByVal value As String)
      _versionMonth = value
    End Set
  End Property

  ''' <summary>
  ''' A public field rather than a property, read and written directly with no accessor.
  ''' </summary>
  Public Catalog As String

End Class
