Namespace My.Resources

    '''<summary>
    '''  Clase de recurso fuertemente tipado para buscar imágenes del formulario.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Actualizador.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property formfondo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("formfondo"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icocerrar32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icocerrar32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icocierra32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icocierra32"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
