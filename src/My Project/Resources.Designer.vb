Namespace My.Resources

    'The project's resources (Resources.resx), looked up by name.
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("elrodex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property rentevexwares_LOGO_1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rentevexwares_LOGO_1"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
