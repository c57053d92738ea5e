Namespace My.Resources

    '''<summary>
    '''  The part's resources: the images of the profile buttons of the settings dialog.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Qualevia.AldeTra.Allgemein.SolteVik.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property delete_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete_16x"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property saveHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("saveHS"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
