Imports System.IO.Ports

''' <summary>
''' 串口通讯类（Pwdpad 读密码键盘用），基于 System.IO.Ports.SerialPort。
''' Read 在超时内收不到数据时返回空数组。
''' </summary>
Public Class CommLib
    Private oPort As New SerialPort
    Public PortNum As Integer = 1
    Public BaudRate As Integer = 9600
    Public ByteSize As Byte = 8
    Public Parity As Byte = 0
    Public StopBits As Byte = 1
    Public ReadTimeout As Integer = 100

    Public ReadOnly Property Opened() As Boolean
        Get
            Return oPort.IsOpen
        End Get
    End Property

    Public Sub Open()
        With oPort
            .PortName = "COM" & PortNum
            .BaudRate = BaudRate
            .DataBits = ByteSize
            .Parity = CType(Parity, System.IO.Ports.Parity)
            .StopBits = CType(StopBits, System.IO.Ports.StopBits)
            .ReadTimeout = ReadTimeout
            .Open()
        End With
    End Sub

    Public Sub Close()
        oPort.Close()
    End Sub

    Public Sub Write(ByVal bData() As Byte)
        oPort.Write(bData, 0, bData.Length)
    End Sub

    Public Function Read(ByVal iCount As Integer) As Byte()
        Dim bData(iCount - 1) As Byte
        Dim iLen As Integer = 0
        Try
            Do While iLen < iCount
                iLen += oPort.Read(bData, iLen, iCount - iLen)
            Loop
        Catch ex As TimeoutException
        End Try
        ReDim Preserve bData(iLen - 1)
        Return bData
    End Function
End Class
