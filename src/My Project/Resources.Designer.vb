Namespace My.Resources

    ' The program's images (My Project/Resources.resx); each is a blank placeholder for now.
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("JK_OPT_Dbinarne2folder.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property FLAGA_ZIELONA_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FLAGA_ZIELONA_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property STOPY_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("STOPY_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property KOSZ16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("KOSZ16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Zapisz_do_Optimy_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Zapisz_do_Optimy_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property META_ZIELONA_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("META_ZIELONA_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
