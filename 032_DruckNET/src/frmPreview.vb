' Declares the designer half of a ribbon-based print preview window: its ribbon buttons, toggles
' and check boxes as WithEvents fields, plus private fields that hold the form's working state
' between events. The constructor runs InitializeComponent, and Dispose releases the designer's
' component container before passing control to the base ribbon form.
Imports C1.C1Preview
Imports C1.C1Pdf
Imports BpCoreLib
Imports bp_Runtime
Imports System.Drawing.Printing


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPreview
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents fields, assigning a new control to one detaches any
    ''' Handles-clause handlers from the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents ribbonToolBar2 As C1.Win.C1Ribbon.RibbonToolBar
    Friend WithEvents rgTools As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbtnHandTool As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbtnTextSelectTool As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents ribbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbtnPages As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbtnOutline As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbtnSearch As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rgPrint As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbtnPrint As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonExit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonTabExport As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup2 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonPDF As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonRTF As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonHTML As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup3 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonRand As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonCheckBoxVDialog As C1.Win.C1Ribbon.RibbonCheckBox
    Friend WithEvents rbtnPDF2 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbtnRTF2 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbtnHTML2 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonCheckBoxAbstand As C1.Win.C1Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBoxRestartDruck As C1.Win.C1Ribbon.RibbonCheckBox
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar

    ''' <summary>
    ''' Created by the field initializer, which runs before the constructor body, so it exists
    ''' before InitializeComponent is called.
    ''' </summary>
    Private bp_RT As New cRosaTool_bas
    ''' <summary>
    ''' The messenger to the host, created in Load; the host's answers arrive in clsPost_PostReceive.
    ''' </summary>
    Dim WithEvents clsPost As bp_Runtime.bp_Post
    Private _PDFName As String = ""
    Private _roUnderMouse As RenderObject
    Private _isUpdating As Boolean = False
    Private sCurrentLfd As String = ""
    Private _Vorschau As Boolean
    Private _bMinimized As Boolean = False
    ''' <summary>
    ''' Has no As clause, so it is typed Object and holds a boxed Boolean.
    ''' </summary>
    Private _bSettingsRestored = False
    ''' <summary>
    ''' Stays Nothing until assigned, unlike _ChangedIdsList, which is created up front.
    ''' </summary>
    Private _RtfSizeInfo As List(Of ClassRtfSizeInfo)
    Private _PreviousObject As Integer
    Private _EstimatedPages As Integer
    Private _ChangedRtfId As Integer
    ''' <summary>
    ''' Declared Private, so only code inside this class can raise it or attach handlers to it.
    ''' </summary>
    Private Event DruckUpdate As DruckUpdateEventHandler
    Private _RestartRequired As Boolean = False
    Private _ForceRestart As Boolean = False
    Private _ChangedIdsList As New List(Of String)
    Private ComeFromCrash As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run here; the WithEvents control fields stay Nothing until it
    ''' assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the container
        ' throws.
        Try
            ' Managed components are disposed only on an explicit Dispose call, and only when the
            ' designer created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
