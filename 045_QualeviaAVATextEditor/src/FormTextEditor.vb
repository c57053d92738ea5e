' Declares the state and the designer-generated controls of a text editor window built on a C1
' ribbon form. This includes a bp_Post object, the selected frame and symbol, the open document,
' and a user proofing dictionary with its loading flag. It also holds a styles window, a cached
' bitmap and the image being inserted from a file, plus the ribbon buttons, galleries, toolbars
' and theme controller. Every field is instance state, so each form instance keeps its own
' selection, document and dictionary.
#Region "Imports"
Imports BPCoreLib
Imports C1.Framework.About
Imports TXTextControl.DocumentServer.OCR.Zones
Imports TXTextControl.ApiTypes
Imports C1.Win.C1Ribbon
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FormTextEditor
	Inherits C1.Win.C1Ribbon.C1RibbonForm


    Private Const _TextEditorPostName As String = "BPTEXTEDITOR"

	''' <summary>
	''' WithEvents lets methods with a Handles bppost clause receive its events. Assigning a new
	''' object to the field detaches those handlers from the old object and attaches them to the new
	''' one.
	''' </summary>
	Private WithEvents bppost As bp_Runtime.bp_Post

#Region "Member"
    ''' <summary>
    ''' Typed as FrameBase, the common base of TX Text Control frames, so one field can hold an
    ''' image, a text frame or any other frame kind.
    ''' </summary>
    Private _ObjSel As TXTextControl.FrameBase
    Private _SelectedSymbol As ClassSymbol
    Private _Document As ClassDocument
    Private _CloseForm As Boolean

    Private _UserDictionary As TXTextControl.Proofing.UserDictionary
    Private _DictionaryLoading As Boolean

    Private _StylesWindow As FormStyles
#End Region

#Region "Allgemein"

    Private _CacheBitmap As Bitmap
    ''' <summary>
    ''' The image that InsertImage is adding from a file; ImageCreated takes no clipboard image for it.
    ''' </summary>
    Private _FileImage As TXTextControl.Image

#End Region

    Private Const OrientationId As Integer = 274

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Any Handles clause that names one of these WithEvents fields binds to whatever control the
    ''' field currently holds. Renaming a field therefore breaks those clauses until they are
    ''' renamed as well.
    ''' </summary>
    Friend WithEvents RibbonButtonOnlineBestellungHelp As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator11 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonButtonQualeviaHomepageHelp As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparatorHelp2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonButtonInfoTextEditor As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator12 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonZeilenendeDelete As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonClearFormattingTables As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonFormularKopf As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonFormularFuss As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonMenuSaveTexte As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGallerySymbols As C1.Win.C1Ribbon.RibbonGallery
    Friend WithEvents RibbonSetSymbolGallery As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGalleryItem1 As C1.Win.C1Ribbon.RibbonGalleryItem
    Friend WithEvents RibbonGalleryItem2 As C1.Win.C1Ribbon.RibbonGalleryItem
    Friend WithEvents RibbonGalleryItem3 As C1.Win.C1Ribbon.RibbonGalleryItem
    Friend WithEvents RibbonGalleryItem4 As C1.Win.C1Ribbon.RibbonGalleryItem
    Friend WithEvents RibbonGalleryItem5 As C1.Win.C1Ribbon.RibbonGalleryItem
    Friend WithEvents RibbonGalleryItem6 As C1.Win.C1Ribbon.RibbonGalleryItem
    Friend WithEvents RibbonGalleryItem7 As C1.Win.C1Ribbon.RibbonGalleryItem
    Friend WithEvents RibbonGalleryItem8 As C1.Win.C1Ribbon.RibbonGalleryItem
    Friend WithEvents RibbonLanguage As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonPrintMenuFilledForce As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGalleryStyles As C1.Win.C1Ribbon.RibbonGallery
    Friend WithEvents RibbonGalleryChangeStyles As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' A ServerTextControl is the windowless TX Text Control, so it can load and process a document
    ''' without being placed visibly on the form.
    ''' </summary>
    Friend WithEvents ServerTextControlTemplate As TXTextControl.ServerTextControl
    Friend WithEvents RibbonGroupOptionStyles As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonImportStyles As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonExportStyles As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController

    Private _UpdateGUI As Boolean

End Class
