Namespace My.Resources

    ''' <summary>
    ''' The program's own resources (Resources.resx): the images of the quick access toolbar.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Druck.NET.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property RibbonButton_Exit_Qat_SmallImage() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RibbonButton_Exit_Qat_SmallImage"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RibbonButton_Print_Qat_SmallImage() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RibbonButton_Print_Qat_SmallImage"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RibbonButton_PDFSave_Qat_SmallImage() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RibbonButton_PDFSave_Qat_SmallImage"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
