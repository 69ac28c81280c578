' The plug-in's own resources (My.Resources), read from My Project\Resources.resx.

Namespace My.Resources

    Friend Module Resources

        Private mResourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If mResourceManager Is Nothing Then
                    mResourceManager = New Global.System.Resources.ResourceManager("Brividor.IntegrazioneAUA.Resources", GetType(Resources).Assembly)
                End If
                Return mResourceManager
            End Get
        End Property

        ''' <summary>Icon of the Configura command.</summary>
        Friend ReadOnly Property ico_config As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("ico_config"), Global.System.Drawing.Icon)
            End Get
        End Property

        ''' <summary>Icon of the practice commands and of both menu roots.</summary>
        Friend ReadOnly Property ico_IntegrazioneAUA As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("ico_IntegrazioneAUA"), Global.System.Drawing.Icon)
            End Get
        End Property

    End Module

End Namespace
