Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The namespace URIs and request templates of the DBD catalogue browser's ProcessXML
    ''' interface (Resources.resx).
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("bpDBDElemente.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property ResponseNamespaceValue() As String
            Get
                Return ResourceManager.GetString("ResponseNamespaceValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GAEBNamespaceValue() As String
            Get
                Return ResourceManager.GetString("GAEBNamespaceValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STLBBauNamespaceValue() As String
            Get
                Return ResourceManager.GetString("STLBBauNamespaceValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DBDBTNamespaceValue() As String
            Get
                Return ResourceManager.GetString("DBDBTNamespaceValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property xmlBTInRequestValue() As String
            Get
                Return ResourceManager.GetString("xmlBTInRequestValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property xmlEditRequestValue() As String
            Get
                Return ResourceManager.GetString("xmlEditRequestValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property xmlBTOutRequestValue() As String
            Get
                Return ResourceManager.GetString("xmlBTOutRequestValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property xmlGAEBOutRequestValue() As String
            Get
                Return ResourceManager.GetString("xmlGAEBOutRequestValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property xmlSetVariablesRequestValue() As String
            Get
                Return ResourceManager.GetString("xmlSetVariablesRequestValue", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
