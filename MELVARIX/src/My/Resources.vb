Namespace My.Resources
    ''' <summary>
    ''' 窗体用到的图片资源：原图不在仓库中，这里给空白占位图（透明位图）。
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources
        Private Function PBlank() As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(16, 16)
        End Function
        Friend ReadOnly Property Alert_03_005() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property close() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property close1() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property tips() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property tallazo() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property title() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property 内部采购单() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property 内部销售单() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property 分销订单() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property 汇总() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property 补货单() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property 调拨收货() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property 调拨送货() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
        Friend ReadOnly Property 采购() As System.Drawing.Bitmap
            Get
                Return PBlank()
            End Get
        End Property
    End Module
End Namespace
