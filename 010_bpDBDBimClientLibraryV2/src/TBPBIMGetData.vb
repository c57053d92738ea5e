' Holds the data for one BIM key as a COM-visible object whose parts are fetched lazily through
' Friend delegate callbacks set by code in this assembly. Each read-only data property checks its
' backing field and, when it is empty, calls a private loader. A loader returns early if BIMKey is
' empty or its callback is unset, and it stores a result only when the callback returns True.
' Loaded values stay cached, and changing BIMKey does not clear them, so BIMKey and the On*
' delegates must be set before the first read.
Imports System.Runtime.InteropServices

<ComClass(TBPBIMGetData.ClassId, TBPBIMGetData.InterfaceId, TBPBIMGetData.EventsId)>
Public Class TBPBIMGetData

    Public Const ClassId As String = "A4E02AF7-963F-4512-89A7-11EBDDFF5C7E"
    Public Const InterfaceId As String = "F5D53CC5-ED40-4E87-8909-F3B33E939DF9"
    Public Const EventsId As String = "DE7F030D-B158-4BF2-AF93-B2836BDCF5F9"

    Private _BIMKey As String = String.Empty
    Private _Taxonomies() As IBPBIMTaxonomy
    Private _ElementDescription As IBPBIMElementDescription
    Private _ElementDetailPricing As IBPBIMElementDetailPricing
    Private _DinSpecFeatureSet As IBPDINSPECFeatureSet
    Private _IsLicenced As Boolean
    Private _ValidVersion As Boolean
    Private _CurrentRegionID As String = String.Empty

    ''' <summary>
    ''' Each callback reports success as its Boolean result and delivers the data through its ByRef
    ''' parameter.
    ''' </summary>
    Friend Delegate Function GetTaxonomiesDelegate(ABimKey As String, ByRef ATaxonomies As List(Of IBPBIMTaxonomy)) As Boolean
    Friend Delegate Function GetElementDescriptionDelegate(ABimKey As String, ByRef AElementDescription As IBPBIMElementDescription) As Boolean
    Friend Delegate Function GetElementDetailPricingDelegate(ABimKey As String, ByRef AIsLicenced As Boolean, ByRef AValidVersion As Boolean, ByRef AElementDetailPricing As IBPBIMElementDetailPricing) As Boolean
    Friend Delegate Function GetDINSpecFeatureSetDelegate(ABimKey As String, ByRef AFeatureSet As IBPDINSPECFeatureSet) As Boolean
    Friend Delegate Function GetRegionIDDelegate(ByRef ARegionID As String) As Boolean
    Friend Property OnGetTaxonomies As GetTaxonomiesDelegate
    Friend Property OnGetElementDescription As GetElementDescriptionDelegate
    Friend Property OnGetElementDetailPricing As GetElementDetailPricingDelegate
    Friend Property OnGetDINSpecFeatureSet As GetDINSpecFeatureSetDelegate
    Friend Property OnGetRegionID As GetRegionIDDelegate

    Public Property BIMKey As String
        Get
            Return _BIMKey
        End Get
        Set(value As String)
            _BIMKey = value
        End Set
    End Property

    Public ReadOnly Property Taxonomies As IBPBIMTaxonomy()
        Get
            ' A failed or skipped load leaves the field Nothing, so every later read calls the
            ' callback again until one succeeds.
            If IsNothing(_Taxonomies) Then GetTaxonomies()
            Return _Taxonomies
        End Get
    End Property


    Public ReadOnly Property ElementDescription As IBPBIMElementDescription
        Get
            If IsNothing(_ElementDescription) Then GetElementDescription()
            Return _ElementDescription
        End Get
    End Property

    ''' <summary>
    ''' Besides this setter, the flag is also written by the pricing loader, which passes the
    ''' backing field ByRef to its callback.
    ''' </summary>
    Public Property IsLicenced As Boolean
        Get
            Return _IsLicenced
        End Get
        Set(value As Boolean)
            _IsLicenced = value
        End Set
    End Property

    Public Property ValidVersion As Boolean
        Get
            Return _ValidVersion
        End Get
        Set(value As Boolean)
            _ValidVersion = value
        End Set
    End Property

    Public ReadOnly Property CurrentRegionID As String
        Get
            ' Empty counts as not loaded. A region ID left empty by the callback is therefore
            ' fetched again on the next read.
            If String.IsNullOrEmpty(_CurrentRegionID) Then _CurrentRegionID = GetCurrentRegionID()
            Return _CurrentRegionID
        End Get
    End Property

    Public ReadOnly Property ElementDetailPricing As IBPBIMElementDetailPricing
        Get
            If IsNothing(_ElementDetailPricing) Then GetElementDetailPricing()
            Return _ElementDetailPricing
        End Get
    End Property

    Public ReadOnly Property DinSpecFeatureSet As IBPDINSPECFeatureSet
        Get
            If IsNothing(_DinSpecFeatureSet) Then GetDinSpecFeatureSet()
            Return _DinSpecFeatureSet
        End Get
    End Property

    ''' <summary>
    ''' Each read builds a new formatter over ElementDescription, which triggers the description
    ''' load if it has not happened yet.
    ''' </summary>
    Public ReadOnly Property FormatDescription As TFormatBPBIMDescription
        Get
            Return New TFormatBPBIMDescription(ElementDescription)
        End Get

    End Property

    Public ReadOnly Property ShortDescription As String
        Get
            Return (New TFormatBPBIMDescription(ElementDescription)).AsShortDescription
        End Get

    End Property

    ''' <summary>
    ''' Reads Taxonomies, so it relies on a successful taxonomy load that leaves a non-Nothing array
    ''' to count.
    ''' </summary>
    Public ReadOnly Property TaxonomyCount As Integer
        Get
            Return Taxonomies.Count
        End Get
    End Property

    ''' <summary>
    ''' Index is zero-based into the cached array.
    ''' </summary>
    Public ReadOnly Property Taxonomy(Index As Integer) As IBPBIMTaxonomy
        Get
            Return Taxonomies(Index)
        End Get
    End Property

    Private Sub GetTaxonomies()

        If String.IsNullOrEmpty(BIMKey) Then Return
        If IsNothing(_OnGetTaxonomies) Then Return
        Dim LData As List(Of IBPBIMTaxonomy) = Nothing
        If OnGetTaxonomies.Invoke(BIMKey, LData) Then
            ' On success the callback must have set LData, because ToArray is called on it to
            ' build the cached array.
            _Taxonomies = LData.ToArray
        End If
    End Sub

    Private Sub GetElementDescription()

        Dim LData As IBPBIMElementDescription = Nothing

        If String.IsNullOrEmpty(BIMKey) Then Return
        If IsNothing(_OnGetElementDescription) Then Return
        If OnGetElementDescription.Invoke(BIMKey, LData) Then
            _ElementDescription = LData
        End If

    End Sub
    Private Sub GetElementDetailPricing()

        Dim LData As IBPBIMElementDetailPricing = Nothing

        If String.IsNullOrEmpty(BIMKey) Then Return
        If IsNothing(_OnGetElementDetailPricing) Then Return
        ' _IsLicenced and _ValidVersion are passed ByRef, so whatever the callback writes to them
        ' sticks even when it returns False and no pricing is cached.
        If OnGetElementDetailPricing.Invoke(BIMKey, _IsLicenced, _ValidVersion, LData) Then
            _ElementDetailPricing = LData
        End If

    End Sub

    Private Sub GetDinSpecFeatureSet()

        If String.IsNullOrEmpty(BIMKey) Then Return
        If IsNothing(_OnGetDINSpecFeatureSet) Then Return
        Dim LData As IBPDINSPECFeatureSet = Nothing
        If OnGetDINSpecFeatureSet.Invoke(BIMKey, LData) Then
            _DinSpecFeatureSet = LData
        End If

    End Sub

    Private Function GetCurrentRegionID() As String
        ' "DE" is the result when there is no key or no callback. Otherwise the function's own
        ' return variable goes ByRef to the callback, which may overwrite it; the callback's
        ' Boolean is ignored and whatever value it leaves is returned.
        GetCurrentRegionID = "DE"
        If String.IsNullOrEmpty(BIMKey) Then Exit Function
        If IsNothing(_OnGetRegionID) Then Exit Function
        _OnGetRegionID.Invoke(GetCurrentRegionID)
    End Function


End Class
