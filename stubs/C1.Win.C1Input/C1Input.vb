' Stand-in for the C1 input controls (C1.Win.C1Input): text box, combo box, button, label and
' check box over their WinForms counterparts, with the few settings the suite's designers set.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace C1.Win.C1Input

    Public Enum VisualStyle
        Custom = 0
    End Enum

    Public Enum FormatTypeEnum
        DefaultFormat = 0
    End Enum

    <Flags>
    Public Enum FormatInfoInheritFlags
        None = 0
    End Enum

    ''' <summary>Display and edit format settings; kept as set.</summary>
    Public Class FormatInfo
        Public Property FormatType As FormatTypeEnum
        Public Property Inherit As FormatInfoInheritFlags
    End Class

    ''' <summary>Asks the handler for the text that shows a value.</summary>
    Public Class FormatEventArgs
        Inherits EventArgs

        Public Sub New(value As Object, text As String)
            Me.Value = value
            Me.Text = text
        End Sub

        Public ReadOnly Property Value As Object
        Public Property Text As String
    End Class

    Public Delegate Sub FormatEventHandler(sender As Object, e As FormatEventArgs)

    Public Class C1TextBox
        Inherits TextBox
        Implements ISupportInitialize

        ''' <summary>
        ''' VisualStyle is only stored in this stub and does not change how the box looks, unlike
        ''' C1Input, where it sets the control's appearance.
        ''' </summary>
        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBaseStyle As VisualStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A combo box whose entries the Formatting event names.</summary>
    Public Class C1ComboBox
        Inherits ComboBox
        Implements ISupportInitialize

        Private ReadOnly _displayFormat As New FormatInfo()
        Private ReadOnly _editFormat As New FormatInfo()

        Public Sub New()
            FormattingEnabled = True
        End Sub

        Public Event Formatting As FormatEventHandler

        ''' <summary>
        ''' These settings are only stored in this stub and do not change input or drawing, unlike
        ''' the C1Input combo box, where they take effect.
        ''' </summary>
        Public Property AllowSpinLoop As Boolean
        Public Property BorderStyle As BorderStyle
        Public Property FormatType As FormatTypeEnum
        Public Property GapHeight As Integer
        Public Property ImagePadding As Padding
        Public Property NumericInput As Boolean
        Public Property TextDetached As Boolean
        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBaseStyle As VisualStyle

        Public ReadOnly Property DisplayFormat As FormatInfo
            Get
                Return _displayFormat
            End Get
        End Property

        Public ReadOnly Property EditFormat As FormatInfo
            Get
                Return _editFormat
            End Get
        End Property

        Public Property ItemsDisplayMember As String
            Get
                Return DisplayMember
            End Get
            Set(value As String)
                DisplayMember = value
            End Set
        End Property

        Public Property ItemsValueMember As String
            Get
                Return ValueMember
            End Get
            Set(value As String)
                ValueMember = value
            End Set
        End Property

        Protected Overrides Sub OnFormat(e As ListControlConvertEventArgs)
            MyBase.OnFormat(e)
            Dim args As New FormatEventArgs(e.ListItem, Convert.ToString(e.Value))
            RaiseEvent Formatting(Me, args)
            e.Value = args.Text
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1Label
        Inherits Label
        Implements ISupportInitialize

        ''' <summary>The value the label shows as its text.</summary>
        Public Property Value As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = Convert.ToString(value)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1Button
        Inherits Button
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1CheckBox
        Inherits CheckBox
        Implements ISupportInitialize

        Public Property BorderStyle As BorderStyle

        ''' <summary>The checked state as a value: True, False or Nothing (unchecked).</summary>
        Public Property Value As Object
            Get
                Return Checked
            End Get
            Set(value As Object)
                Checked = value IsNot Nothing AndAlso Not Convert.IsDBNull(value) AndAlso Convert.ToBoolean(value)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
