Option Strict Off
Option Explicit On

Imports Qualevia.Allgemein.DB
Namespace Global.Qualevia.AldeTra.Allgemein.BPKoGrpCrea

''' <summary>
''' One line of a cost-group catalogue as the wizard and the cost planning handle it: the row of
''' cBaseKostenGrpDetail, plus the wizard's edit mark ("I" new, "U" changed, "D" marked for
''' deletion, empty when unchanged) and the budget and estimate sums that the cost planning adds up
''' per cost group, as cKoKostenGrpHead does for the whole catalogue. None of the three is a column.
''' </summary>
<IsSingleDBObj()> _
Public Class cKoKostenGrpDetail
    Inherits cBaseKostenGrpDetail

    Public Property GeloeschtEingefuegtGeaendertKZ As String = ""
    Public Property GPBudgetSum As Decimal
    Public Property GPSchaetzSum As Decimal
End Class
End Namespace
