Namespace My.Resources

    '厳密に型指定されたリソース クラス (Resources.resx)
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("WinPrint.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Icon01() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Icon01"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Icon02() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Icon02"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Icon03() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Icon03"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Icon04() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Icon04"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
