''' <summary>
''' Decides which element source the program starts with and launches it. The starting value comes
''' from one of three constructors: the numeric "HauptElementeQuelle" setting read through
''' Calletra_Eintrag, a source name, or an ElementeQuelle value. TryStartInitalElementQuelle then
''' branches on that value. The ELEKAT source starts without a form, while SIRADOS, DBD and BIM
''' start only through a frmStart that the caller passes in. The nested eq* classes each pair an
''' integer code with a name, and the two private converters translate between the two forms using
''' them.
''' </summary>
Public Class clsElementeSource

    ''' <summary>
    ''' Starts at eqNOELESOURCE, which is the value that stays in place when a constructor matches
    ''' nothing.
    ''' </summary>
    Private _InitialEQ As ElementeQuelle = ElementeQuelle.eqNOELESOURCE
    ''' <summary>
    ''' The property name is spelled IntialEQ, while the field is spelled _InitialEQ; callers must
    ''' use the property spelling.
    ''' </summary>
    Public Property IntialEQ As ElementeQuelle
        Get
            Return _InitialEQ
        End Get
        Set(value As ElementeQuelle)
            _InitialEQ = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        Dim wrk_Ini_Str As String = Calletra_Eintrag(GlobalAppName, "HauptElementeQuelle", 1)

        ' A setting that is not numeric skips the range check altogether and leaves the source at
        ' eqNOELESOURCE.
        If IsNumeric(wrk_Ini_Str) Then
            Dim wrk_IntVal As Integer = wrk_Ini_Str
            ' Acts as a fallback: a number outside 0..4 becomes ELEKAT. For example, "7" yields
            ' eqELEKAT, while "3" is cast directly and yields eqDBD.
            Dim wrk_IniElementequellenBlock As ElementeQuelle = ElementeQuelle.eqELEKAT
            ' The upper bound must be raised by hand if ElementeQuelle gains members; otherwise
            ' the new values fall back to ELEKAT.
            If wrk_IntVal >= 0 AndAlso wrk_IntVal <= 4 Then      'Ausschlusskriterium anbau bei Erweiterung! Kann nicht größer werden als der Kleinste Wert des EnumS!
                wrk_IniElementequellenBlock = wrk_IntVal
            End If
            ' Copies the chosen value into _InitialEQ; the empty Case Else leaves the default
            ' eqNOELESOURCE in place.
            Select Case wrk_IniElementequellenBlock
                Case ElementeQuelle.eqNOELESOURCE
                    _InitialEQ = ElementeQuelle.eqNOELESOURCE
                Case ElementeQuelle.eqSIRADOS
                    _InitialEQ = ElementeQuelle.eqSIRADOS
                Case ElementeQuelle.eqDBD
                    _InitialEQ = ElementeQuelle.eqDBD
                Case ElementeQuelle.eqDBDBIM
                    _InitialEQ = ElementeQuelle.eqDBDBIM
                Case ElementeQuelle.eqELEKAT
                    _InitialEQ = ElementeQuelle.eqELEKAT
                Case Else
            End Select
        Else
            _InitialEQ = ElementeQuelle.eqNOELESOURCE
        End If

    End Sub

    Public Sub New(ByVal parInitialEQ As String)
        MyBase.New()

        ' Matches only the exact names of the nested classes. For example, "BIM" gives code 4,
        ' while "DBDBIM" matches nothing and gives code 0.
        _InitialEQ = GetElementQuelleByElementQuelleStr(parInitialEQ)

    End Sub

    Public Sub New(ByVal parInitialEQ As ElementeQuelle)
        MyBase.New()

        _InitialEQ = parInitialEQ

    End Sub

    ''' <summary>
    ''' Only ELEKAT starts without a form. When parStartForm is Nothing, SIRADOS, DBD and BIM do
    ''' nothing, and NOELESOURCE does nothing in every case. No return value is ever assigned.
    ''' </summary>
    Public Function TryStartInitalElementQuelle(Optional ByVal parStartForm As frmStart = Nothing)

        Try

            Select Case _InitialEQ
                Case ElementeQuelle.eqELEKAT
                    Call Start_BPEleKatStarter(True, False, False, "", Nothing)

                Case ElementeQuelle.eqSIRADOS
                    If parStartForm IsNot Nothing Then
                        parStartForm.sirADosLIVEStart("SIRADOS LIVE DESKTOP")
                    End If

                Case ElementeQuelle.eqDBD

                    If parStartForm IsNot Nothing Then
                        ' DBD and BIM open the same form method and differ only in the source
                        ' string passed to it.
                        parStartForm.elementDBDKostenelementeEinfBearb(Nothing, "DBD")
                    End If

                Case ElementeQuelle.eqDBDBIM
                    If parStartForm IsNot Nothing Then
                        parStartForm.elementDBDKostenelementeEinfBearb(Nothing, "BIM")
                    End If

                Case Else

            End Select

        Catch ex As Exception
            ' Any exception is swallowed; a message appears only when IsDesignNET() returns True,
            ' so otherwise a failed start stays silent.
            If IsDesignNET() Then
                MsgBox("TryStartInitialElementQuelle -> Da ist was schief gelaufen beim Startversuch der eingestellten ElementeQuelle: " & GetElementQuelleStrByElementQuelle(_InitialEQ))
            End If
        End Try

    End Function

    Private Function GetElementQuelleByElementQuelleStr(ByVal parElementQuelleStr As String) As ElementeQuelle
        ' Presets the result to code 0, which Case Else repeats for unknown or Nothing input.
        GetElementQuelleByElementQuelleStr = eqNOELESOURCE.IntValue
        Select Case parElementQuelleStr
            Case eqELEKAT.StrValue
                GetElementQuelleByElementQuelleStr = eqELEKAT.IntValue
            Case eqSIRADOS.StrValue
                GetElementQuelleByElementQuelleStr = eqSIRADOS.IntValue
            Case eqDBD.StrValue
                GetElementQuelleByElementQuelleStr = eqDBD.IntValue
            Case eqDBDBIM.StrValue
                GetElementQuelleByElementQuelleStr = eqDBDBIM.IntValue
            Case Else
                GetElementQuelleByElementQuelleStr = eqNOELESOURCE.IntValue
        End Select
    End Function

    Private Function GetElementQuelleStrByElementQuelle(ByVal parElementQuelle As ElementeQuelle) As String
        ' Used only to put a readable name into the error message; unknown values show as
        ' "NOELESOURCE".
        GetElementQuelleStrByElementQuelle = eqNOELESOURCE.StrValue
        Select Case parElementQuelle
            Case eqELEKAT.IntValue
                GetElementQuelleStrByElementQuelle = eqELEKAT.StrValue
            Case eqSIRADOS.IntValue
                GetElementQuelleStrByElementQuelle = eqSIRADOS.StrValue
            Case eqDBD.IntValue
                GetElementQuelleStrByElementQuelle = eqDBD.StrValue
            Case eqDBDBIM.IntValue
                GetElementQuelleStrByElementQuelle = eqDBDBIM.StrValue
            Case Else
                GetElementQuelleStrByElementQuelle = eqNOELESOURCE.StrValue
        End Select
    End Function


    ''' <summary>
    ''' Each nested class exposes a fixed code and name through shared read-only properties and is
    ''' never instantiated; a code must be unique for the Select Case in each converter to find one
    ''' match.
    ''' </summary>
    Public NotInheritable Class eqNOELESOURCE
        Private Const _GroundIntValue As Integer = 0
        Private Const _GroundStrValue As String = "NOELESOURCE"
        Public Shared ReadOnly Property IntValue() As Integer
            Get
                Return _GroundIntValue
            End Get
        End Property
        Public Shared ReadOnly Property StrValue() As String
            Get
                Return _GroundStrValue
            End Get
        End Property
    End Class
    Public NotInheritable Class eqELEKAT
        Private Const _GroundIntValue As Integer = 1
        Private Const _GroundStrValue As String = "ELEKAT"
        Public Shared ReadOnly Property IntValue() As Integer
            Get
                Return _GroundIntValue
            End Get
        End Property
        Public Shared ReadOnly Property StrValue() As String
            Get
                Return _GroundStrValue
            End Get
        End Property
    End Class
    Public NotInheritable Class eqSIRADOS
        Private Const _GroundIntValue As Integer = 2
        Private Const _GroundStrValue As String = "SIRADOS"
        Public Shared ReadOnly Property IntValue() As Integer
            Get
                Return _GroundIntValue
            End Get
        End Property
        Public Shared ReadOnly Property StrValue() As String
            Get
                Return _GroundStrValue
            End Get
        End Property
    End Class
    Public NotInheritable Class eqDBD
        Private Const _GroundIntValue As Integer = 3
        Private Const _GroundStrValue As String = "DBD"
        Public Shared ReadOnly Property IntValue() As Integer
            Get
                Return _GroundIntValue
            End Get
        End Property
        Public Shared ReadOnly Property StrValue() As String
            Get
                Return _GroundStrValue
            End Get
        End Property
    End Class
    Public NotInheritable Class eqDBDBIM
        Private Const _GroundIntValue As Integer = 4
        ''' <summary>
        ''' The name "BIM" differs from the class name and matches the string that
        ''' TryStartInitalElementQuelle passes for DBDBIM.
        ''' </summary>
        Private Const _GroundStrValue As String = "BIM"
        Public Shared ReadOnly Property IntValue() As Integer
            Get
                Return _GroundIntValue
            End Get
        End Property
        Public Shared ReadOnly Property StrValue() As String
            Get
                Return _GroundStrValue
            End Get
        End Property
    End Class

End Class
