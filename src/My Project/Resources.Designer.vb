Namespace My.Resources

    ''' <summary>The page's resources: the Update Contacts button's image.</summary>
    Friend Module Resources

        Private m_resourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If m_resourceManager Is Nothing Then
                    m_resourceManager = New Global.System.Resources.ResourceManager("ContactsSortOrderProp.Resources", GetType(Resources).Assembly)
                End If
                Return m_resourceManager
            End Get
        End Property

        Friend ReadOnly Property ContactsSortOrder() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ContactsSortOrder"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
