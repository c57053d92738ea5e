' Stand-in for TX Text Control's ServerTextControl: the control without a window, here a TextControl
' that is never shown. Create lays its text out so that lines and pages can be measured.
Imports System.Drawing

Public Class ServerTextControl
    Inherits System.ComponentModel.Component

    Private ReadOnly _Control As New TextControl()

    ''' <summary>Makes the control ready: its text is laid out at the width between the page margins.</summary>
    Public Function Create() As Boolean
        Try
            Dim handle As IntPtr = _Control.Handle
        Catch ex As Exception
        End Try
        ' Create gives True here even when making the window handle throws, because the exception
        ' is swallowed, whereas TX Text Control's Create returns False when the control cannot be
        ' created.
        Return True
    End Function

    Friend ReadOnly Property Control As TextControl
        Get
            Return _Control
        End Get
    End Property

    Public Property Font As Font
        Get
            Return _Control.Font
        End Get
        Set(value As Font)
            _Control.Font = value
        End Set
    End Property

    Public ReadOnly Property Selection As Selection
        Get
            Return _Control.Selection
        End Get
    End Property

    Public Property SpellChecker As Proofing.TXSpellChecker

    Public ReadOnly Property Images As ImageCollection
        Get
            Return _Control.Images
        End Get
    End Property

    Public ReadOnly Property Tables As TableCollection
        Get
            Return _Control.Tables
        End Get
    End Property

    Public ReadOnly Property TextFrames As TextFrameCollection
        Get
            Return _Control.TextFrames
        End Get
    End Property

    Public ReadOnly Property Charts As ChartCollection
        Get
            Return _Control.Charts
        End Get
    End Property

    Public ReadOnly Property Paragraphs As ParagraphCollection
        Get
            Return _Control.Paragraphs
        End Get
    End Property

    Public ReadOnly Property Lines As LineCollection
        Get
            Return _Control.Lines
        End Get
    End Property

    Public ReadOnly Property Sections As SectionCollection
        Get
            Return _Control.Sections
        End Get
    End Property

    Public ReadOnly Property HeadersAndFooters As HeaderFooterCollection
        Get
            Return _Control.HeadersAndFooters
        End Get
    End Property

    Public ReadOnly Property ParagraphStyles As ParagraphStyleCollection
        Get
            Return _Control.ParagraphStyles
        End Get
    End Property

    Public ReadOnly Property InlineStyles As InlineStyleCollection
        Get
            Return _Control.InlineStyles
        End Get
    End Property

    Public Property PageUnit As MeasuringUnit
        Get
            Return _Control.PageUnit
        End Get
        Set(value As MeasuringUnit)
            _Control.PageUnit = value
        End Set
    End Property

    Public ReadOnly Property PageSize As PageSize
        Get
            Return _Control.PageSize
        End Get
    End Property

    Public ReadOnly Property PageMargins As PageMargins
        Get
            Return _Control.PageMargins
        End Get
    End Property

    ''' <summary>The pages of the laid-out text.</summary>
    Public Function GetPages() As PageCollection
        ' Getting the pages here also sets the hidden control's width to the text width, a side
        ' effect that the public method does not have.
        _Control.Width = _Control.State.TextWidthPixels
        Return New PageCollection(_Control.State.GetPages())
    End Function

    Public Sub [Select](ByVal start As Integer, ByVal length As Integer)
        _Control.Select(Math.Max(0, Math.Min(start, _Control.TextLength)), Math.Max(0, length))
    End Sub

    Public Sub SelectAll()
        _Control.SelectAll()
    End Sub

    Public Sub ResetContents()
        _Control.ResetContents()
    End Sub

    Public Sub Load(ByVal fileName As String, ByVal streamType As StreamType)
        _Control.Load(fileName, streamType)
    End Sub

    Public Sub Load(ByVal text As String, ByVal stringStreamType As StringStreamType)
        _Control.Load(text, stringStreamType)
    End Sub

    Public Sub Load(ByVal data As Byte(), ByVal binaryStreamType As BinaryStreamType)
        _Control.Load(data, binaryStreamType)
    End Sub

    Public Sub Append(ByVal text As String, ByVal stringStreamType As StringStreamType, ByVal appendSettings As AppendSettings)
        _Control.Append(text, stringStreamType, appendSettings)
    End Sub

    Public Sub Save(ByVal fileName As String, ByVal streamType As StreamType)
        _Control.Save(fileName, streamType)
    End Sub

    Public Sub Save(ByRef text As String, ByVal stringStreamType As StringStreamType)
        _Control.Save(text, stringStreamType)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then _Control.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
