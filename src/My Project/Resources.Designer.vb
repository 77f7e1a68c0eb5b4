Namespace My.Resources

    ''' <summary>
    ''' The project's resources from My Project/Resources.resx.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property ResourceManager As New Global.System.Resources.ResourceManager("IntraSell_Finanzonline_Plugin.Resources", GetType(Resources).Assembly)

        ''' <summary>
        ''' The picture the form shows; a blank placeholder.
        ''' </summary>
        Friend ReadOnly Property BMF As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BMF"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
