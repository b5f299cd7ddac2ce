Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports System.Data.SqlClient

Public Class Pwdpad

    ''' <summary>
    ''' Serial settings are copied onto objCOM before every read. The defaults are 9600 baud, 8 data
    ''' bits, parity 0, one stop bit and a read timeout of 100. Only the port can be set from
    ''' outside, through Port.
    ''' </summary>
    Private iPort As Integer
    Private iRate As Integer = 9600
    Private bSize As Byte = 8
    Private bParity As Byte = 0
    Private bStopBits As Byte = 1
    Private iTimeout As Integer = 100

    Public Property Port() As Integer
        Get
            Return iPort
        End Get
        Set(ByVal value As Integer)
            iPort = value
        End Set
    End Property

    ''' <summary>
    ''' Commands are kept as hex-digit text and turned into bytes by PMysendb just before writing.
    ''' </summary>
    Private Const TYPE_PWD As String = "1b49" 'TYPE PASSWORD
    Private Const RETYPE_PWD As String = "1b45" 'RE-TYPE PASSWORD

    Private objCOM As New CommLib
    Private myThread As Thread = Nothing

    ''' <summary>
    ''' Holds the reply text that the worker thread hands to the setter, which BeginInvoke later
    ''' runs on the UI thread.
    ''' </summary>
    Private sTmp As String

    Private txtPsw As TextBox
    Private txtSecondPwd As TextBox

    Public Property TxtPwd() As TextBox
        Get
            Return txtPsw
        End Get
        Set(ByVal value As TextBox)
            txtPsw = value
        End Set
    End Property

    Public Property TxtSecPwd() As TextBox
        Get
            Return txtSecondPwd
        End Get
        Set(ByVal value As TextBox)
            txtSecondPwd = value
        End Set
    End Property

    ''' <summary>
    ''' An already open port gets a command and is then closed and reopened, so each read starts on
    ''' a fresh connection. Any failure shows a message box and returns False.
    ''' </summary>
    Private Function POpenCom() As Boolean
        Try
            If objCOM.Opened Then
                With objCOM
                    .Write(PMysendb("1b5b2f33"))
                    .Close()
                End With
                objCOM.Open()
            Else
                objCOM.Open()
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show("错误：" & ex.Message)
            Return False
        End Try
    End Function

    Private Delegate Sub myDelegate()

    ''' <summary>
    ''' Parses the text two hex digits at a time into a 50-byte buffer and returns a copy trimmed to
    ''' the bytes filled, so "0a0b" gives the bytes 10 and 11. An odd digit count, or more than 100
    ''' digits, throws.
    ''' </summary>
    Private Function PMysendb(ByVal tHoldText As String) As Byte()
        Dim _m_b_tmp As Byte
        Dim _m_b() As Byte
        Dim _m_b1() As Byte
        Dim ii, kk As Integer
        Dim mySend As String = tHoldText
        Array.Resize(_m_b, 50)
        kk = 0
        ii = 0
        While (ii < mySend.Length)
            _m_b_tmp = Convert.ToByte(mySend.Substring(ii, 2), 16)
            _m_b(kk) = _m_b_tmp
            ii += 2
            kk += 1
        End While
        Array.Resize(_m_b1, kk - 1 + 1)
        Array.Copy(_m_b, _m_b1, kk)
        Return _m_b1
    End Function

    ''' <summary>
    ''' Drops the first reply character. The reply is never empty here because the read loop waits
    ''' for data.
    ''' </summary>
    Private Sub PSetTextFortxtPwd()
        txtPsw.Text = sTmp.Substring(1)
    End Sub

    Private Sub PSetTextFortxtSecPwd()
        txtSecondPwd.Text = sTmp.Substring(1)
    End Sub

    Private Sub PReadPwdFortxtPwd()
        Dim ascii As ASCIIEncoding = New ASCIIEncoding()
        Dim rdata() As Byte
        With objCOM
            .PortNum = iPort
            .BaudRate = iRate
            .ByteSize = bSize
            .Parity = bParity
            .StopBits = bStopBits
            .ReadTimeout = iTimeout
        End With
        Call POpenCom()
        objCOM.Write(PMysendb("1b4e3230")) '共20位
        objCOM.Write(PMysendb(TYPE_PWD))
        rdata = objCOM.Read(20)
        ' Polls until the device answers. The thread ends only when data arrives or when
        ' PReadFortxtPwd or CloseCOM aborts it.
        Do While rdata.Length = 0
            rdata = objCOM.Read(20)
        Loop
        sTmp = ascii.GetString(rdata)
        Dim dele As New myDelegate(AddressOf PSetTextFortxtPwd)
        ' The setter is posted only when this runs off the UI thread, which is the normal case for
        ' this worker.
        If txtPsw.InvokeRequired Then
            txtPsw.BeginInvoke(dele)
        End If
    End Sub

    Private Sub PReadPwdFortxtSecPwd()
        Dim ascii As ASCIIEncoding = New ASCIIEncoding()
        Dim rdata() As Byte
        With objCOM
            .PortNum = iPort
            .BaudRate = iRate
            .ByteSize = bSize
            .Parity = bParity
            .StopBits = bStopBits
            .ReadTimeout = iTimeout
        End With
        Call POpenCom()
        objCOM.Write(PMysendb("1b4e3230")) '共20位
        objCOM.Write(PMysendb(RETYPE_PWD))
        rdata = objCOM.Read(20)
        Do While rdata.Length = 0
            rdata = objCOM.Read(20)
        Loop
        sTmp = ascii.GetString(rdata)
        Dim dele As New myDelegate(AddressOf PSetTextFortxtSecPwd)
        If txtSecondPwd.InvokeRequired Then
            txtSecondPwd.BeginInvoke(dele)
        End If
    End Sub

    ''' <summary>
    ''' Picks the routine by comparing the sender's Name with the second box's Name, and any other
    ''' sender gets the first-box routine. The previous reader is aborted before the new one starts,
    ''' so only one thread uses objCOM at a time.
    ''' </summary>
    Public Sub PReadFortxtPwd(ByVal sender As TextBox)
        Dim td As Thread = New Thread(New ThreadStart(AddressOf PReadPwdFortxtPwd))
        If sender.Name = TxtSecPwd.Name Then
            td = New Thread(New ThreadStart(AddressOf PReadPwdFortxtSecPwd))
        End If
        sender.Clear()
        If Not myThread Is Nothing AndAlso myThread.IsAlive Then
            Try
                myThread.Abort()
            Catch ex As Exception
                MessageBox.Show("Error: " & ex.ToString)
                myThread = Nothing
            End Try
        End If
        td.Start()
        myThread = td
    End Sub

    ''' <summary>
    ''' Acts only when the port is open. If the port is already closed, a waiting reader keeps
    ''' running.
    ''' </summary>
    Public Sub CloseCOM()
        If objCOM.Opened Then
            With objCOM
                .Write(PMysendb("1b5b2f33"))
                .Close()
            End With
            If Not myThread Is Nothing AndAlso myThread.IsAlive Then
                myThread.Abort()
            End If
        End If
    End Sub
End Class
