' Stand-in for the C1 theme library (C1.Win.C1Themes): the theme controller registers .c1theme
' files and remembers which theme the application and each control should have. It renders nothing.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms

Namespace C1.Win.C1Themes

    Public Class C1ThemeController
        Inherits Component
        Implements ISupportInitialize

        Private Shared ReadOnly _registered As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private Shared _applicationTheme As String = ""
        Private ReadOnly _themes As New Dictionary(Of Control, String)

        ''' <summary>Reads the theme file and registers it under the file's name, which it returns.
        ''' A file that cannot be found or read throws.</summary>
        Public Shared Function RegisterTheme(fileName As String) As String
            Dim content = File.ReadAllText(fileName)
            Dim themeName = Path.GetFileNameWithoutExtension(fileName)
            SyncLock _registered
                _registered(themeName) = content
            End SyncLock
            Return themeName
        End Function

        ''' <summary>The theme that every form of the application should have.</summary>
        Public Shared Property ApplicationTheme As String
            Get
                Return _applicationTheme
            End Get
            Set(value As String)
                _applicationTheme = If(value, "")
            End Set
        End Property

        ''' <summary>Remembers the theme for the control ("(default)": the application theme).</summary>
        Public Sub SetTheme(control As Control, themeName As String)
            _themes(control) = If(themeName, "")
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
