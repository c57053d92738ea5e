' Holds one cost element with its APR, variable and position collections and builds string keys
' from them. getSpecialId and getDBDIdent both walk APRs in collection order. getSpecialId returns
' a random code from getRandomInteger whenever BIMKey is non-blank. GetStringOfDBDVars flattens
' Vars into one delimited string.
Imports bpBase

<ComClass()> Public Class DBDElement

#Region "Constanten"
    ''' <summary>
    ''' Character code passed to Chr in getDBDIdent to separate the version text from ID.
    ''' </summary>
    Const BP_SEP_ITEM As Integer = 158
#End Region

    Private _positions As New Collection ' of DBDPosition

    Public ReadOnly Property APRs As New Collection ' of DBDAPR
    Public ReadOnly Property Vars As New Collection ' of DBDVar
    Public ReadOnly Property Taxonomies As New Collection

    Public Property Version As String
    Public Property OutlTxt As String
    Public Property ID As String
    Public Property CatalogName As String
    Public Property Caption As String
    Public Property IsComplete As Boolean
    Public Property BIMKey As String

#Region "separate AvDBD"
    Private _isValid As Boolean
    Public Property IsValid() As Boolean
        Get
            Return _isValid
        End Get
        Set(value As Boolean)
            _isValid = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Set after the first Randomize call, so each instance seeds the generator only once.
    ''' </summary>
    Private m_randomized As Boolean

    Public Function getSpecialId() As String
        ' Find a Random-Code, if the Element has a BIM-Key (indiaviduelle Lösung)
        Dim retVal As String = ""
        Dim iSpecialId As Integer = 0
        ' Each APR adds BSM_ID twice plus Lage_ID; two APRs with BSM_ID 3 and Lage_ID 5 give 11,
        ' then 22. With no APRs the result stays empty.
        For Each apr As DBDAPR In APRs
            iSpecialId += CInt(apr.BSM_ID) + CInt(apr.BSM_ID) + CInt(apr.Lage_ID)
            retVal = iSpecialId.ToString
        Next
        ' A non-blank BIMKey discards the sum and returns a zero-padded four-digit random code, so
        ' repeated calls can differ.
        If Not IsNothing(_BIMKey) Then
            If Not _BIMKey.Trim() = "" Then
                retVal = ""
                iSpecialId = 0
                iSpecialId = Me.getRandomInteger(0, 9999)
                retVal = iSpecialId.ToString.PadLeft(4, "0"c)
            End If
        End If
        Return retVal
    End Function

    Private Function getRandomInteger(parFromInt As Integer, parToInt As Integer) As Integer
        If Not m_randomized Then
            Randomize()
            m_randomized = True
        End If
        ' Rnd lies in [0,1), so the range 0 to 9999 yields 0 through 9999 inclusive.
        Return CInt(Math.Floor((parToInt - parFromInt + 1) * Rnd())) + parFromInt
    End Function

    Public Function getDBDIdent() As String
        Dim retVal As String = ""
        Dim sWarg As String = ""
        Dim oApr As DBDAPR
        ' One APR with BSM_ID 1, Lage_ID 2 and APR_ID 3 gives "||1|2|3||"; each further APR
        ' appends its three IDs and another empty field.
        For Each oApr In APRs
            If sWarg = "" Then
                sWarg = "||"
            End If
            sWarg = sWarg & oApr.BSM_ID & "|"
            sWarg = sWarg & oApr.Lage_ID & "|"
            sWarg = sWarg & oApr.APR_ID & "|"
            sWarg = sWarg & "|"
        Next
        If sWarg <> "" Then
            retVal = "DBD|Kostenelemente " & Me.Version & "" & Chr(BP_SEP_ITEM) & ID & sWarg
        End If
        Return retVal
    End Function

    Public ReadOnly Property Positions As Collection
        Get
            Return _positions
        End Get
    End Property

    Public Function GetStringOfDBDVars() As String
        Dim retVal As String = ""
        For Each tmpVar As DBDVar In Me.Vars
            Dim tmpString As String = ""
            tmpString = tmpVar.Caption
            tmpString = tmpString & "="
            tmpString = tmpString & tmpVar.Name
            tmpString = tmpString & "="
            tmpString = tmpString & tmpVar.Unit
            tmpString = tmpString & "="
            ' Commas in the value's text become dots, so a value formatted as 1,5 is written as
            ' 1.5.
            tmpString = tmpString & tmpVar.Wert.ToString.Replace(",", ".")
            retVal = retVal & tmpString & ";"
        Next
        ' Drops the final separator; with no Vars the result is empty.
        If retVal.EndsWith(";") Then
            retVal = retVal.Substring(0, retVal.Length - 1)
        End If
        Return retVal
    End Function
End Class
