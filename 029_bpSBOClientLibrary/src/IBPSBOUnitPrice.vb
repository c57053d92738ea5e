' Declares the COM dual interface for a unit price: a Double value plus a list of price parts with
' clear, add and count members.
Imports System.Runtime.InteropServices

<Guid("92F42E33-19A9-45C2-A599-9A96D22A4A56")>
<InterfaceType(ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOUnitPrice
    Property Value As Double
    Property PriceParts As IBPSBOPricePart()
    Sub ClearPriceParts()
    Function AddPricePartItem(ByVal AItem As IBPSBOPricePart) As Integer
    ReadOnly Property PricePartsCount As Integer
End Interface
