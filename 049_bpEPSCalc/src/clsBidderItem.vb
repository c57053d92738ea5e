' Holds one bidder's price figures, address details and original-currency amounts as a property
' bag that XML serialization writes under the type name "BidderItem". The parameterless
' constructor, which XML serialization needs, fills every property through InstanceData, so every
' string property starts non-null and every number has a set default.
Imports System.Xml.Serialization
<Serializable(), XmlType("BidderItem")>
Public Class clsBidderItem
	Public Property lBieterId As Long
	Public Property sBieterNr As String
	Public Property sBieterbez As String
	Public Property cNetto As Decimal
	Public Property nNachlass As Integer
	Public Property cNachlassDM As Decimal
	Public Property dNachlass As Double
	Public Property cMwstDm As Decimal
	Public Property dMwst As Double
	Public Property nSkonto As Integer
	Public Property cSkontoDM As Decimal
	Public Property dSkonto As Double
	Public Property cBrutto As Decimal
	Public Property iLVPreis As Integer
	Public Property nKomplett As Integer
	Public Property cNettoInkl As Decimal
	Public Property cRPSumme As Decimal

	Public Property sAdr_Name1 As String
	Public Property sAdr_Name2 As String
	Public Property sAdr_Bez As String
	Public Property sAdr_Ort As String
	Public Property sAdr_PLZ As String
	Public Property sAdr_Tel As String
	Public Property sAdr_Fax As String
	Public Property sAdr_Suchname As String
	Public Property lAdressId As Long

	Public Property sOrigBieterWae As String
	Public Property cOrigNetto As Decimal
	Public Property cOrigNachlassDM As Decimal
	Public Property cOrigSkontoDM As Decimal
	Public Property cOrigMwstDM As Decimal

	Public Property sAdr_Strasse As String
	Public Property cNachtragSumme As Decimal
	Public Property daAngebotDatum As String
	Public Property dCWFaktor As Double

	Public Property sAdr_Tel2 As String
	Public Property sAdr_Tel3 As String
	Public Property dRpMwst As Double

	Public Property sAdr_Email As String
	Public Property BieterMenge As Double

	Public Sub New()
		'---- Instanzdaten sind immer vorbelegt!
		InstanceData()
	End Sub

	Private Sub InstanceData()
		' Both ids start at -1 rather than 0, and sBieterNr holds the same value as text.
		lBieterId = -1
		sBieterNr = "-1"
		' Must follow the sBieterNr assignment because the label is built from it, giving "Bidder
		' -1" by default.
		sBieterbez = String.Format("Bidder {0}", sBieterNr)
		cNetto = 0.0@
		nNachlass = 0
		cNachlassDM = 0
		dNachlass = 0.0
		cMwstDm = 0.0@
		' dMwst starts at 19.0 while dRpMwst further down starts at 0.0, so the two rates do not
		' share a default.
		dMwst = 19.0
		nSkonto = 0
		cSkontoDM = 0
		dSkonto = 0.0
		cBrutto = 0.0@
		iLVPreis = 0
		' nKomplett is the only count that defaults to 1; the other counts and amounts start at
		' zero.
		nKomplett = 1
		cNettoInkl = 0
		cRPSumme = 0

		sAdr_Name1 = "Bidder1"
		sAdr_Name2 = ""
		sAdr_Bez = ""
		sAdr_Ort = ""
		sAdr_PLZ = ""
		sAdr_Tel = ""
		sAdr_Fax = ""
		sAdr_Suchname = "Bidder1"
		lAdressId = -1
		' The currency text starts as "EUR" while all the cOrig amounts start at zero.
		sOrigBieterWae = "EUR"
		cOrigNetto = 0
		cOrigNachlassDM = 0
		cOrigSkontoDM = 0
		cOrigMwstDM = 0
		sAdr_Strasse = ""
		cNachtragSumme = 0
		daAngebotDatum = ""
		dCWFaktor = 0.0
		sAdr_Tel2 = ""
		sAdr_Tel3 = ""
		dRpMwst = 0.0
		sAdr_Email = ""
		BieterMenge = 0.0
	End Sub

End Class
