Namespace My.Resources

    ''' <summary>
    ''' The images of My Project\Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("BazaBackup.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property backup() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("backup"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property backup1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("backup1"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
