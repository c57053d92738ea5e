' DINSPEC feature data: a feature set ties an element Guid to its feature value identifications
' and to nested child sets. A domain identification names its value by Guid, and a numeric
' identification carries a Decimal.
Imports System.Runtime.InteropServices
<Guid("725B4FB3-45AB-4323-BF64-0A81622471A6")>
Public Interface IBPDINSPECDomainFeatureValueIdentification
    Inherits IBPDINSPECFeatureValueIdentification
    Property ValueId As Guid
End Interface

<Guid("370AB96D-D6C6-452C-A031-C941E409FC61")>
Public Interface IBPDINSPECFeatureSet
    Property ElementId As Guid
    ReadOnly Property FeatureValues As IBPDINSPECFeatureValueIdentification()
    ReadOnly Property FeatureSets As IBPDINSPECFeatureSet()
End Interface

<Guid("34B14070-5158-4905-842D-F100BCC35958")>
Public Interface IBPDINSPECNumericFeatureValueIdentification
    Inherits IBPDINSPECFeatureValueIdentification
    Property Value As Decimal
End Interface
