''' <summary>
''' 前台的刷卡器（ClientPara.iCardType）：IC_HK90 读卡器、明华 Mifare 读卡器、M2 卡与身份证读卡器。
''' 读卡器的驱动程序不随本程序提供，本机没有接读卡器：每次读卡都是"没有读到卡"，卡号由收款员输入。
''' </summary>
Public Class OperateICCard
    ''' <summary>读 sector1、sector2 两个扇区：0 卡号，2 余额；没有读到卡时各项为 Nothing。</summary>
    Public Function PReadCardBySecnr(ByVal iSector1 As Integer, ByVal iSector2 As Integer) As String()
        Dim arrCard(4) As String
        Return arrCard
    End Function
End Class

Public Class MWICCard
    ''' <summary>读卡号与余额：0 读到，否则返回要提示的消息号（60329 没有找到卡）。</summary>
    Public Function PReaderICCard(ByRef sCardNO As String, ByRef dBalance As Decimal) As Integer
        Return 60329
    End Function
End Class

Public Class OperateM2
    ''' <summary>读到的卡号；没有读到卡时为 0。</summary>
    Public Function PReadCard() As Long
        Return 0
    End Function
End Class
