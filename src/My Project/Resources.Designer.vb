Namespace My.Resources

    'The project's own resources: the button images in Resources.resx, read through a
    'ResourceManager over the embedded Sync_Folders.Resources.
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Sync_Folders.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Cancel() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cancel"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Data_Synchronize() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Data_Synchronize"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Folder_Open1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Folder_Open1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Folder_Sharing1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Folder_Sharing1"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
