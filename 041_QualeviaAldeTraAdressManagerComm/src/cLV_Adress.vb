''' <summary>
''' Klasse für die LVs im Adressframe
''' </summary>
Public Class cLV_Adress
	Inherits BindingObjectBase


   Private strfProNr As String
   Private strfLVNr As String
   Private strfLVBezeichnung As String
   Private strfAnschreibedatum As String
   Private strfAngebotdatum As String
   Private strfVergabedatum As String
   Private dblfAufsumme As Double
   Private dblfAufsummeReal As Double
   Private strfWaehrung As String
   Private lngfBieterID As Long
   Private lngfAuftragnehmerID As Long
   Private lngfAdrID As Long
   Private strfSuchname As String
   Private strfKommentar As String
   Private intfRang As Integer

   ''' <summary>
   ''' A failing statement is skipped and its field keeps its default. A null table therefore
   ''' produces an object with every field at its default. A DBNull value passes the Is Nothing
   ''' checks: ToString gives "", while CLng or CDbl throw, so that field stays 0.
   ''' </summary>
   Public Sub New(ByVal ht As Hashtable)
      On Error Resume Next
      ' Hashtable keys are case-sensitive by default, so the table must use upper-case keys such
      ' as "LVBEZEICHNUNG".
      If ht.Contains("PRONR") Then
         If Not ht.Item("PRONR".ToUpper) Is Nothing Then
            Me.strfProNr = ht.Item("PRONR").ToString
         End If
      End If

      If ht.Contains("LVNR") Then
         If Not ht.Item("LVNR".ToUpper) Is Nothing Then
            Me.strfLVNr = ht.Item("LVNR").ToString
         End If
      End If

      If ht.Contains("LVBezeichnung".ToUpper) Then
         If Not ht.Item("LVBezeichnung".ToUpper) Is Nothing Then
            Me.strfLVBezeichnung = ht.Item("LVBezeichnung".ToUpper).ToString
         End If
      End If

      If ht.Contains("AnschreibeDatum".ToUpper) Then
         If Not ht.Item("AnschreibeDatum".ToUpper) Is Nothing Then
            Me.strfAnschreibedatum = ht.Item("AnschreibeDatum".ToUpper).ToString
         End If
      End If

      If ht.Contains("AngebotDatum".ToUpper) Then
         If Not ht.Item("AngebotDatum".ToUpper) Is Nothing Then
            Me.strfAngebotdatum = ht.Item("AngebotDatum".ToUpper).ToString
         End If
      End If

      If ht.Contains("VergabeDatum".ToUpper) Then
         If Not ht.Item("VergabeDatum".ToUpper) Is Nothing Then
            Me.strfVergabedatum = ht.Item("VergabeDatum".ToUpper).ToString
         End If
      End If

      If ht.Contains("AdrID".ToUpper) Then
         If Not ht.Item("AdrID".ToUpper) Is Nothing Then
            ' CLng rounds to the nearest whole number, with halves going to the even neighbour:
            ' 2.5 becomes 2 and 3.5 becomes 4.
            Me.lngfAdrID = CLng(ht.Item("AdrID".ToUpper))
         End If
      End If

      If ht.Contains("BieterID".ToUpper) Then
         If Not ht.Item("BieterID".ToUpper) Is Nothing Then
            Me.lngfBieterID = CLng(ht.Item("BieterID".ToUpper))
         End If
      End If

      If ht.Contains("AuftragnehmerID".ToUpper) Then
         If Not ht.Item("AuftragnehmerID".ToUpper) Is Nothing Then
            Me.lngfAuftragnehmerID = CLng(ht.Item("AuftragnehmerID".ToUpper))
         End If
      End If

      If ht.Contains("Aufsumme".ToUpper) Then
         If Not ht.Item("Aufsumme".ToUpper) Is Nothing Then
            ' A string value is parsed with the current culture. Under German settings "1.234,56"
            ' becomes 1234.56.
            Me.dblfAufsumme = CDbl(ht.Item("Aufsumme".ToUpper))
         End If
      End If

      If ht.Contains("AufsummeReal".ToUpper) Then
         If Not ht.Item("AufsummeReal".ToUpper) Is Nothing Then
            Me.dblfAufsummeReal = CDbl(ht.Item("AufsummeReal".ToUpper))
         End If
      End If

      If ht.Contains("Waehrung".ToUpper) Then
         If Not ht.Item("Waehrung".ToUpper) Is Nothing Then
            Me.strfWaehrung = ht.Item("Waehrung".ToUpper).ToString
         End If
      End If

      If ht.Contains("sKommentar".ToUpper) Then
         If Not ht.Item("sKommentar".ToUpper) Is Nothing Then
            Me.strfKommentar = ht.Item("sKommentar".ToUpper).ToString
         End If
      End If

      ' Suchname starts as "" and not Nothing. Rang is never read from the table and starts at 0.
      Me.strfSuchname = ""

   End Sub

   Public Property ProNr() As String
      Get
         Return strfProNr
      End Get
      Set(ByVal Value As String)
         strfProNr = Value
      End Set
   End Property

   Public Property LVNr() As String
      Get
         Return strfLVNr
      End Get
      Set(ByVal Value As String)
         strfLVNr = Value
      End Set
   End Property

   Public Property LVBezeichnung() As String
      Get
         Return strfLVBezeichnung
      End Get
      Set(ByVal Value As String)
         strfLVBezeichnung = Value
      End Set
   End Property

   Public Property Anschreibedatum() As String
      Get
         ' In VB, Nothing = "" is True, so Nothing skips the conversion and is returned as is.
         ' Otherwise CDate parses with the current culture and the stored field itself is
         ' rewritten as dd.MM.yyyy. A value that is not a date throws from this getter, because no
         ' error handling is active here.
         If Not strfAnschreibedatum = "" Then
            strfAnschreibedatum = Format(CDate(strfAnschreibedatum), "dd.MM.yyyy")
         End If
         Return strfAnschreibedatum
      End Get
      Set(ByVal Value As String)
         strfAnschreibedatum = Value
      End Set
   End Property

   Public Property Angebotdatum() As String
      Get
         If Not strfAngebotdatum = "" Then
            ' Works like Anschreibedatum: the getter rewrites the field, and a value that is not a
            ' date throws.
            strfAngebotdatum = Format(CDate(strfAngebotdatum), "dd.MM.yyyy")
         End If
         Return strfAngebotdatum
      End Get
      Set(ByVal Value As String)
         Me.strfAngebotdatum = Value
      End Set
   End Property

   Public Property Vergabedatum() As String
      Get
         If Not strfVergabedatum = "" Then
            ' Works like Anschreibedatum: the getter rewrites the field, and a value that is not a
            ' date throws.
            strfVergabedatum = Format(CDate(strfVergabedatum), "dd.MM.yyyy")
         End If
         Return strfVergabedatum
      End Get
      Set(ByVal Value As String)
         strfVergabedatum = Value
      End Set
   End Property

   Public Property Aufsumme() As Double
      Get
         Return dblfAufsumme
      End Get
      Set(ByVal Value As Double)
         dblfAufsumme = Value
      End Set
   End Property

   Public Property AufsummeReal() As Double
      Get
         Return dblfAufsummeReal
      End Get
      Set(ByVal Value As Double)
         dblfAufsummeReal = Value
      End Set
   End Property

   Public Property Waehrung() As String
      Get
         Return Me.strfWaehrung
      End Get
      Set(ByVal Value As String)
         strfWaehrung = Value
      End Set
   End Property

   Public Property Kommentar() As String
      Get
         Return Me.strfKommentar
      End Get
      Set(ByVal Value As String)
         strfKommentar = Value
      End Set
   End Property

   Public Property BieterID() As Long
      Get
         Return lngfBieterID
      End Get
      Set(ByVal Value As Long)
         lngfBieterID = Value
      End Set
   End Property

   Public Property AuftragnehmerID() As Long
      Get
         Return lngfAuftragnehmerID
      End Get
      Set(ByVal Value As Long)
         lngfAuftragnehmerID = Value
      End Set
   End Property

   Public Property Suchname() As String
      Get
         Return strfSuchname
      End Get
      Set(ByVal Value As String)
         strfSuchname = Value
      End Set
   End Property

   Public Property AdrID() As Long
      Get
         Return lngfAdrID
      End Get
      Set(ByVal Value As Long)
         lngfAdrID = Value
      End Set
   End Property

   Public Property Rang() As Integer
      Get
         Return Me.intfRang
      End Get
      Set(ByVal Value As Integer)
         intfRang = Value
      End Set
   End Property
End Class
