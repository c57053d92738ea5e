' Declares the designer-managed part of a Windows Forms form: a tool strip with buttons,
' separators, a drop-down button and two menu items, a tab page holding a C1FlexGrid, and two
' private object references. Disposal releases the designer's component container before the base
' form cleans up.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmAnsichtLB_DIN
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is disposed only on an explicit Dispose call, not from the finalizer,
            ' and only if the designer created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Running in Finally means the base form is still disposed even if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TSBCloseApp As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TSDDBCollapseGridDetail As ToolStripDropDownButton
    Friend WithEvents TSMIAufklappen As ToolStripMenuItem
    Friend WithEvents TSMIZuklappen As ToolStripMenuItem
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents TSBSchnelldruck As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TSBCopyToClipboard As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TabPageDIN18 As TabPage
    Friend WithEvents C1FlexGridDIN18 As C1.Win.C1FlexGrid.C1FlexGrid

    Private _KoBKBNet As cKoBKBNet
    Private _KoProjekt As cKoProjekt

End Class
