Namespace My.Resources
    ''' <summary>本部分的图片资源（原图片不在仓库中）：同名的空白占位图，窗体照常显示。</summary>
    Friend Module Resources
        Friend ReadOnly Property Search As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property _1298015203_stock_task As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property _1298015518_kwallet As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property add1 As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property adjust As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property billl As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property com As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property deprec As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property down As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property line As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property right As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property splite1 As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property sub1 As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property trans1 As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property up As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property 付款 As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property 纸笔 As Bitmap = New Bitmap(32, 32)
    End Module
End Namespace
