''' <summary>
'''  formeldefinintionen
''' </summary>
'''
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.IO
Imports C1.Win.C1FlexGrid


''' <summary>
''' Holds one rule for a grid column: Column, LineType, LineTypeEx and Param are what the lookups in
''' clsColumnDataInfo compare against a row, and Template and TemplateParams are the payload they
''' hand back. The XmlType name is the name the type has in the stored XML. The public read-write
''' properties and the parameterless constructor are what XmlSerializer needs to write and rebuild
''' an item.
''' </summary>
<Serializable()> <XmlType("CellCalcDefItem")> Public Class clsCellCalcDefItem

    Public Property Column() As Integer
    Public Property LineType() As String
    Public Property LineTypeEx() As String
    Public Property Param() As String
    Public Property Template() As String
    Public Property TemplateParams() As String

    ''' <summary>
    ''' XmlSerializer calls this constructor. Properties missing from the XML stay Nothing, and VB
    ''' string "=" and "&lt;&gt;" treat Nothing as "", so the lookups below read a missing
    ''' LineTypeEx or Param as empty.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal AColumn As Integer, ByVal ALineType As String, ByVal ALineTypeEx As String, ByVal AParam As String, ByVal ATemplate As String, ByVal ATemplateParams As String)
        Column = AColumn
        LineType = ALineType
        LineTypeEx = ALineTypeEx
        Param = AParam
        Template = ATemplate
        TemplateParams = ATemplateParams
    End Sub

End Class

''' <summary>
''' Adds no members: only the runtime type marks an item as a group definition, and
''' GetGroupDefinitionItemsForRowData picks it out with TypeOf.
''' </summary>
<Serializable()> <XmlType("GroupDefinitionItem")> Public Class clsGroupDefinitionItem
    Inherits clsCellCalcDefItem

    Public Sub New()

    End Sub

End Class

''' <summary>
''' Like the group subclass, only the runtime type counts; GetFormelTemplateItemForRowData uses only
''' items of this type and returns them.
''' </summary>
<Serializable()> <XmlType("FormulaTemplateItem")> Public Class clsFormulaTemplateItem
    Inherits clsCellCalcDefItem

    Public Sub New()

    End Sub

End Class

''' <summary>
''' The XmlInclude attributes let CellCalcDefs, declared as a list of the base type, hold both
''' subclasses. XmlSerializer writes each item with an xsi:type of GroupDefinitionItem or
''' FormulaTemplateItem and rebuilds the right subclass on reading.
''' </summary>
<Serializable()> <XmlType("ColumnDataInfo")> <XmlInclude(GetType(clsGroupDefinitionItem))> <XmlInclude(GetType(clsFormulaTemplateItem))> Public Class clsColumnDataInfo

    Public Col As Integer
    Public ColCaption As String
    Public ColDataTyp As String
    Public ColFormat As String
    Public ColAlignment As TextAlignEnum
    Public ColIsLocked As Boolean
    Public ColIsVisible As Boolean
    Public Fieldname As String
    Public Fieldsize As String
    Public NotVisible4User As Boolean
    Public ColumnKind As TColumnKind
    ''' <summary>
    ''' Holds both kinds of rule in one list. Its order matters, because the template lookup returns
    ''' the first item that matches. Both lookups iterate it directly, so they need it to be set.
    ''' </summary>
    Public CellCalcDefs As List(Of clsCellCalcDefItem)
    Public BidderKind As TBidderKind

    ''' <summary>
    ''' These are private and read-only, so XmlSerializer neither writes nor reads them; they are
    ''' always derived from ColumnKind.
    ''' </summary>
    Private ReadOnly Property EPColumn() As Boolean
        Get
            Return ColumnKind = TColumnKind.ColumnEP
        End Get
    End Property

    Private ReadOnly Property GBColumn() As Boolean
        Get
            Return ColumnKind = TColumnKind.ColumnGB
        End Get
    End Property

    Private ReadOnly Property ZUColumn() As Boolean
        Get
            Return ColumnKind = TColumnKind.ColumnZu
        End Get
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Rebuilds a column from the XML that ToString produces. Malformed XML throws out of
    ''' DeSerialize, so no half-filled instance is returned.
    ''' </summary>
    Public Sub New(ByVal AData As String)
        LoadFromString(AData)
    End Sub

    ''' <summary>
    ''' Copies only the number format into the grid style; alignment, lock state and visibility are
    ''' not applied here.
    ''' </summary>
    Public Sub AssignTo(ByVal ACellStyle As C1.Win.C1FlexGrid.CellStyle)
        ACellStyle.Format = ColFormat
    End Sub

    ''' <summary>
    ''' Splits the row text on "|" and compares field 0 with each template's LineType. It walks
    ''' CellCalcDefs in order and returns the first clsFormulaTemplateItem that matches, or Nothing
    ''' if none does. For example, with row "P|1|2" (three fields) and bMitNotAb set, a column 7
    ''' template with LineType "P" and Param "MitNotAb" is returned, unless an earlier item in the
    ''' list already matched.
    ''' </summary>
    Public Function GetFormelTemplateItemForRowData(ByVal ARowData As String, ByVal ACol As Integer, ByVal aParams As clsEPSCalcParam) As clsFormulaTemplateItem
        Dim sBuffer() As String

        'Template item
        sBuffer = Split(ARowData, "|")
        For Each formelTemplate As clsCellCalcDefItem In CellCalcDefs
            If TypeOf formelTemplate Is clsFormulaTemplateItem Then
                Select Case formelTemplate.LineType
                    Case "P"
                        ' For short "P" rows (fewer than six fields), the template is chosen by
                        ' its own Column number. Rows with six or more fields are instead matched
                        ' against their sixth field, sBuffer(5).
                        If sBuffer.Count < 6 Then
                            ' Columns 6, 1, 2, 3 and 5 match only templates with an empty
                            ' LineTypeEx, so an extended template for the same column cannot be
                            ' picked for a short row.
                            If formelTemplate.Column = 6 AndAlso formelTemplate.LineType = sBuffer(0) _
                                                          AndAlso formelTemplate.LineTypeEx = "" Then
                                Return CType(formelTemplate, clsFormulaTemplateItem)
                            End If

                            ' Column 7 has two variants chosen by bMitNotAb. With the flag set,
                            ' only Param "MitNotAb" matches; without it, any other Param matches,
                            ' including an empty one.
                            If formelTemplate.Column = 7 AndAlso formelTemplate.LineType = sBuffer(0) Then
                                If aParams.bMitNotAb Then
                                    If formelTemplate.Param = "MitNotAb" Then
                                        Return CType(formelTemplate, clsFormulaTemplateItem)
                                    End If
                                Else
                                    If formelTemplate.Param <> "MitNotAb" Then
                                        Return CType(formelTemplate, clsFormulaTemplateItem)
                                    End If

                                End If
                            End If


                            ' With a 100 % bidder set (lBieter100Proz not -1) only Param
                            ' "Bieter100Proz" matches, otherwise only an empty Param; any other
                            ' Param never matches column 8. VB string "=" treats Nothing as "", so
                            ' a Param missing from the XML counts as empty.
                            If formelTemplate.Column = 8 AndAlso formelTemplate.LineType = sBuffer(0) Then
                                If aParams.lBieter100Proz <> -1 Then
                                    If formelTemplate.Param = "Bieter100Proz" Then
                                        Return CType(formelTemplate, clsFormulaTemplateItem)
                                    End If
                                Else
                                    If formelTemplate.Param = "" Then
                                        Return CType(formelTemplate, clsFormulaTemplateItem)
                                    End If
                                End If
                            End If

                            If formelTemplate.Column = 1 AndAlso formelTemplate.LineType = sBuffer(0) _
                                                         AndAlso formelTemplate.LineTypeEx = "" Then
                                Return CType(formelTemplate, clsFormulaTemplateItem)
                            End If

                            If formelTemplate.Column = 2 AndAlso formelTemplate.LineType = sBuffer(0) _
                                                              AndAlso formelTemplate.LineTypeEx = "" Then
                                Return CType(formelTemplate, clsFormulaTemplateItem)
                            End If

                            If formelTemplate.Column = 3 AndAlso formelTemplate.LineType = sBuffer(0) _
                                                              AndAlso formelTemplate.LineTypeEx = "" Then
                                Return CType(formelTemplate, clsFormulaTemplateItem)
                            End If

                            If formelTemplate.Column = 5 AndAlso formelTemplate.LineType = sBuffer(0) _
                                                              AndAlso formelTemplate.LineTypeEx = "" Then
                                Return CType(formelTemplate, clsFormulaTemplateItem)
                            End If
                        Else
                            ' For long "P" rows the template's Column is not checked. Instead,
                            ' this column must be of the EP, GB or Zu kind, and the template's
                            ' non-empty LineTypeEx must occur as a substring of the sixth field.
                            ' For example, sBuffer(5) = "ZU:7" matches LineTypeEx "ZU".
                            If (EPColumn Or GBColumn Or ZUColumn) AndAlso formelTemplate.LineType = sBuffer(0) _
                                    AndAlso formelTemplate.LineTypeEx <> "" _
                                    AndAlso sBuffer(5).Contains(formelTemplate.LineTypeEx) Then
                                Return CType(formelTemplate, clsFormulaTemplateItem)
                            End If
                        End If
                    ' "H" rows need at least four fields, since field 3 is read. The test is a
                    ' substring test, so a template with an empty LineTypeEx matches every "H"
                    ' row.
                    Case "H"
                        If formelTemplate.LineType = sBuffer(0) AndAlso sBuffer(3).Contains(formelTemplate.LineTypeEx) Then
                            ' Columns 4, 6, 7 and 8 have variants chosen by bMitNotAb, as for "P"
                            ' column 7. Any other column returns as soon as the line type and
                            ' LineTypeEx match.
                            If Array.IndexOf({4, 6, 7, 8}, formelTemplate.Column) > -1 Then
                                If aParams.bMitNotAb Then
                                    If formelTemplate.Param = "MitNotAb" Then
                                        Return CType(formelTemplate, clsFormulaTemplateItem)
                                    End If
                                Else
                                    If formelTemplate.Param <> "MitNotAb" Then
                                        Return CType(formelTemplate, clsFormulaTemplateItem)
                                    End If
                                End If
                            Else
                                Return CType(formelTemplate, clsFormulaTemplateItem)
                            End If
                        End If

                    Case "E"

                        ' "E" rows need field 3 to equal LineTypeEx exactly, not merely contain
                        ' it. Only columns 4, 7 and 8 are split by bMitNotAb here; column 6 is
                        ' not.
                        If formelTemplate.LineType = sBuffer(0) AndAlso sBuffer(3) = formelTemplate.LineTypeEx Then
                            If Array.IndexOf({4, 7, 8}, formelTemplate.Column) > -1 Then
                                If aParams.bMitNotAb Then
                                    If formelTemplate.Param = "MitNotAb" Then
                                        Return CType(formelTemplate, clsFormulaTemplateItem)
                                    End If
                                Else
                                    If formelTemplate.Param <> "MitNotAb" Then
                                        Return CType(formelTemplate, clsFormulaTemplateItem)
                                    End If
                                End If
                            Else
                                Return CType(formelTemplate, clsFormulaTemplateItem)
                            End If

                        End If
                End Select
            End If

        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' gruppen definitionen 
    ''' </summary>
    ''' <param name="ARowData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGroupDefinitionItemsForRowData(ByVal ARowData As String) As List(Of clsGroupDefinitionItem)
        ' Unlike the template lookup, this collects every matching group definition in list order,
        ' and returns an empty list when none match. "P" matches on line type alone, "H" by
        ' substring in field 3, and "E" by exact ordinal equality with field 3.
        Dim GroupDefinitionItems As New List(Of clsGroupDefinitionItem)
        Dim sBuffer() As String
        sBuffer = Split(ARowData, "|")
        For Each formelGroupDefinition As clsCellCalcDefItem In CellCalcDefs
            If TypeOf formelGroupDefinition Is clsGroupDefinitionItem Then
                Select Case formelGroupDefinition.LineType
                    Case "P"
                        If formelGroupDefinition.LineType = sBuffer(0) Then
                            GroupDefinitionItems.Add(CType(formelGroupDefinition, clsGroupDefinitionItem))
                        End If
                    Case "H"
                        If formelGroupDefinition.LineType = sBuffer(0) AndAlso sBuffer(3).Contains(formelGroupDefinition.LineTypeEx) Then
                            GroupDefinitionItems.Add(CType(formelGroupDefinition, clsGroupDefinitionItem))
                        End If
                    Case "E"
                        If formelGroupDefinition.LineType = sBuffer(0) AndAlso sBuffer(3).CompareTo(formelGroupDefinition.LineTypeEx) = 0 Then
                            GroupDefinitionItems.Add(CType(formelGroupDefinition, clsGroupDefinitionItem))
                        End If
                End Select



            End If
        Next
        Return GroupDefinitionItems
    End Function

    ''' <summary>
    ''' Spalteninfo aus dem userdata feld als string wieder zurückgewinnen
    ''' AData: aus usredata gezogen, ist hier serialisiert, muss zurück gewandelt werden
    ''' </summary>
    ''' <param name="AData"></param>
    ''' <remarks></remarks>
    Public Sub LoadFromString(ByVal AData As String)
        Dim colDataInfo As clsColumnDataInfo

        ' Rebuilds into a temporary instance and then copies its fields, so this instance is left
        ' unchanged if deserialization throws.
        colDataInfo = DeSerialize(AData)
        Assign(colDataInfo)

    End Sub

    ''' <summary>
    ''' Copies the fields one by one. The CellCalcDefs list is taken by reference, not copied, which
    ''' is harmless because AValue is a temporary.
    ''' </summary>
    Private Sub Assign(ByVal AValue As clsColumnDataInfo)
        Col = AValue.Col
        ColCaption = AValue.ColCaption
        ColDataTyp = AValue.ColDataTyp
        ColFormat = AValue.ColFormat
        ColAlignment = AValue.ColAlignment
        ColIsLocked = AValue.ColIsLocked
        ColIsVisible = AValue.ColIsVisible
        Fieldname = AValue.Fieldname
        Fieldsize = AValue.Fieldsize
        NotVisible4User = AValue.NotVisible4User
        ColumnKind = AValue.ColumnKind
        BidderKind = AValue.BidderKind
        CellCalcDefs = AValue.CellCalcDefs
    End Sub

    ''' <summary>
    ''' Returns the XML form, so a column can be kept as text and rebuilt later with New(String).
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Serialize(Me)
    End Function

    ''' <summary>
    ''' The writer and the reader share one MemoryStream. Position is reset to 0 so the reader reads
    ''' the XML from the start. Any exception gives "" instead of being thrown, and the Finally
    ''' closes both wrappers and with them the stream.
    ''' </summary>
    Public Shared Function Serialize(ByVal AData As clsColumnDataInfo) As String
        Dim tw As New System.IO.MemoryStream
        Dim writer As New StreamWriter(tw)
        Dim Reader As New StreamReader(tw)
        Try
            Dim serexLocQty As New XmlSerializer(AData.GetType)
            serexLocQty.Serialize(writer, AData)
            tw.Position = 0
            Serialize = Reader.ReadToEnd
        Catch ex As System.Exception
            Serialize = ""
        Finally
            writer.Close()
            Reader.Close()
        End Try
    End Function

    Public Shared Function DeSerialize(ByVal AData As String) As clsColumnDataInfo
        ' This first instance only supplies the type for the XmlSerializer and is then replaced.
        ' There is no Catch, so parse errors reach the caller; the StringReader is closed in any
        ' case.
        DeSerialize = New clsColumnDataInfo
        Dim tr As New System.IO.StringReader(AData)
        Try
            Dim serexLoc As New XmlSerializer(DeSerialize.GetType)
            DeSerialize = CType(serexLoc.Deserialize(tr), clsColumnDataInfo)
        Finally
            tr.Close()
        End Try
    End Function

    Private Function IsEPColumn(ByVal ACol As Integer, ByVal aParams As clsEPSCalcParam) As Integer

        If (ACol - 9) Mod GetBidderColumns(aParams) = 0 Then
            Return 3
        Else
            Return -1
        End If


    End Function

    Private Function IsGBColumn(ByVal ACol As Integer, ByVal aParams As clsEPSCalcParam) As Integer

        If (ACol - 12) Mod GetBidderColumns(aParams) = 0 Then
            Return 6
        Else
            Return -1
        End If
    End Function

    Private Function IsEPorGBColumn(ByVal p1 As Integer, ByVal ACol As Integer, ByVal aParams As clsEPSCalcParam) As Boolean
        Return p1 = IsEPColumn(ACol, aParams) Or p1 = IsGBColumn(ACol, aParams)
    End Function

    ''' <summary>
    ''' Counts one for each enabled option, except that bNotizhinweis and bNotizNr together count
    ''' once. For example, with bMakeQty, bFuelleFeld2, bNotizhinweis and bNotizNr set, the result
    ''' is 3.
    ''' </summary>
    Private Function GetBidderColumns(ByVal aParams As clsEPSCalcParam) As Integer
        Dim lResult As Integer
        lResult = 0

        If aParams.bMakeQty Then
            lResult += 1
        End If

        If aParams.bMakeRealQty Then
            lResult += 1
        End If

        If aParams.bMakeEpInklZu Then
            lResult += 1
        End If

        If aParams.bFuelleFeld1 Then
            lResult += 1
        End If

        If aParams.bFuelleFeld2 Then
            lResult += 1

        End If

        If aParams.bFuelleFeld3 Then
            lResult += 1
        End If

        If aParams.bFuelleFeld4 Then
            lResult += 1
        End If

        If aParams.bMitProzInDM Then
            lResult += 1
        End If
        If aParams.bNotizhinweis Or aParams.bNotizNr Then
            lResult += 1
        End If
        Return lResult

    End Function

End Class
