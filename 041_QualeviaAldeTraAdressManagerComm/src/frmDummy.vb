Imports System.Windows.Forms

''' <summary>
''' Empty form with no controls of its own.
''' </summary>
Public Class frmDummy
    Public Sub New()
        MyBase.new()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
End Class
