' Defines string constants for element subtypes, element types and position states, and ranks the
' subtypes in one ordering. GreaterThan places GEBÄUDEELEMENT above MAKROELEMENT above GROBELEMENT
' above FEINELEMENT, with the POSITION and UEBERSCHRIFT values of ClassElementTyp at the bottom,
' so subtype and type strings share a single hierarchy. Every value comes from a shared read-only
' property, so callers compare against these properties rather than retyping the literals.
Imports bpEleKatbase.bpEleKat
Namespace bpEleKat
Public Class ClassElementSubTyp
    Public Shared ReadOnly Property GebauedeElement As String
        Get
            Return "GEBÄUDEELEMENT"
        End Get
    End Property

    Public Shared ReadOnly Property MakroElement As String
        Get
            Return "MAKROELEMENT"
        End Get
    End Property

    Public Shared ReadOnly Property GrobElement As String
        Get
            Return "GROBELEMENT"
        End Get
    End Property

    Public Shared ReadOnly Property FeinElement As String
        Get
            Return "FEINELEMENT"
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when ElementTyp1 ranks strictly above ElementTyp2, and equal values give
    ''' False. Example: (MAKROELEMENT, FEINELEMENT) gives True, (FEINELEMENT, GROBELEMENT) gives
    ''' False, and (FEINELEMENT, FEINELEMENT) gives False.
    ''' </summary>
    Public Shared Function GreaterThan(ElementTyp1 As String, ElementTyp2 As String) As Boolean
        Dim tmp As Boolean
        Select Case ElementTyp1
            Case GebauedeElement
                If ElementTyp2 = MakroElement Or ElementTyp2 = GrobElement Or ElementTyp2 = FeinElement Or
                    ElementTyp2 = ClassElementTyp.Position Or ElementTyp2 = ClassElementTyp.Ueberschrift Then
                    tmp = True
                Else
                    tmp = False
                End If
            Case MakroElement
                If ElementTyp2 = GrobElement Or ElementTyp2 = FeinElement Or ElementTyp2 = ClassElementTyp.Position Or ElementTyp2 = ClassElementTyp.Ueberschrift Then
                    tmp = True
                Else
                    tmp = False
                End If

            Case GrobElement
                If ElementTyp2 = FeinElement Or ElementTyp2 = ClassElementTyp.Position Or ElementTyp2 = ClassElementTyp.Ueberschrift Then
                    tmp = True
                Else
                    tmp = False
                End If
            Case FeinElement
                If ElementTyp2 = ClassElementTyp.Position Or ElementTyp2 = ClassElementTyp.Ueberschrift Then
                    tmp = True
                Else
                    tmp = False
                End If
            ' POSITION and UEBERSCHRIFT share the lowest rank, so nothing is below them and the
            ' result is False whatever the second value is.
            Case ClassElementTyp.Position, ClassElementTyp.Ueberschrift

                tmp = False
            ' Any unlisted first value, including ELEMENT, KATALOG, GRUPPE or Nothing, counts as
            ' above everything and yields True.
            Case Else
                tmp = True
        End Select


        Return tmp
    End Function
End Class


Public Class ClassElementTyp
    Public Shared ReadOnly Property Element As String
        Get
            Return "ELEMENT"
        End Get

    End Property

    Public Shared ReadOnly Property Position As String
        Get
            Return "POSITION"
        End Get

    End Property

    Public Shared ReadOnly Property Ueberschrift As String
        Get
            Return "UEBERSCHRIFT"
        End Get

    End Property

    Public Shared ReadOnly Property Katalog As String
        Get
            Return "KATALOG"
        End Get

    End Property

    Public Shared ReadOnly Property Gruppe As String
        Get
            Return "GRUPPE"
        End Get

    End Property
End Class

''' <summary>
''' Position status codes. E and G reuse letters that ClassGarlevikKz gives other meanings, so a
''' code must be compared against the class it came from.
''' </summary>
Public Class ClassPosstatus
    Public Shared ReadOnly Property Eventualposition As String
        Get
            Return "E"
        End Get

    End Property

    Public Shared ReadOnly Property Grundposition As String
        Get
            Return "G"
        End Get

    End Property

    Public Shared ReadOnly Property Alternativposition As String
        Get
            Return "A"
        End Get

    End Property

    Public Shared ReadOnly Property Normalposition As String
        Get
            Return ""
        End Get

    End Property

End Class
End Namespace
