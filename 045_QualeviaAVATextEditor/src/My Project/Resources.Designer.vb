Namespace My.Resources

    '''<summary>
    '''  The part's resources: the images of the buttons of the quick access toolbar.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Qualevia.AVA.TextEditor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property RibbonButton_Exit_Qat_SmallImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RibbonButton_Exit_Qat_SmallImage"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RibbonButton_Save_Qat_SmallImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RibbonButton_Save_Qat_SmallImage"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RibbonButton_Redo_Qat_SmallImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RibbonButton_Redo_Qat_SmallImage"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RibbonButton_Undo_Qat_SmallImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RibbonButton_Undo_Qat_SmallImage"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RibbonMenu_Print_Qat_SmallImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RibbonMenu_Print_Qat_SmallImage"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
