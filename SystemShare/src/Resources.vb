Namespace My.Resources
    ''' <summary>
    ''' 本部分的图片资源（原图片不在仓库中）：同名的空白占位图，窗体照常显示。
    ''' </summary>
    Friend Module Resources
        Friend ReadOnly Property icon15() As Icon
            Get
                Return Icon.FromHandle(New Bitmap(16, 16).GetHicon())
            End Get
        End Property
        Friend ReadOnly Property loading1() As Bitmap
            Get
                Return New Bitmap(26, 26)
            End Get
        End Property
        Friend ReadOnly Property _48() As Bitmap
            Get
                Return New Bitmap(48, 48)
            End Get
        End Property
        Friend ReadOnly Property titlebg() As Bitmap
            Get
                Return New Bitmap(400, 60)
            End Get
        End Property
    End Module
End Namespace
