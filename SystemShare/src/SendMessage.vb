Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Public Class SendMessage
    ' 字符串按值传入（LPStr）：Declare 默认的 VBByRefStr 在 Mono 上把中文短信按原字符数读回时出错
    Public Declare Function JL_HTTPLogin Lib "JL_ISP.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal strHost As String, ByVal nPort As Integer, _
                                        <MarshalAs(UnmanagedType.LPStr)> ByVal strUserId As String, <MarshalAs(UnmanagedType.LPStr)> ByVal strPassword As String, _
                                        <MarshalAs(UnmanagedType.LPStr)> ByVal strRegCode As String, ByRef pHandle As IntPtr) As Int32

    Public Declare Function JL_ModifyPassword Lib "JL_ISP.dll" (ByVal pHandle As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByVal strNewPassword As String) As Int32

    Public Declare Function JL_SendMsg Lib "JL_ISP.dll" (ByVal pHandle As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByVal strFromPhone As String, _
                                      <MarshalAs(UnmanagedType.LPStr)> ByVal strToPhone As String, <MarshalAs(UnmanagedType.LPStr)> ByVal strContent As String, _
                                      <MarshalAs(UnmanagedType.LPStr)> ByVal strSendTime As String) As Int32


    ''' <summary>
    ''' Holds the last native return code. Every wrapper overwrites it, so all calls on one instance
    ''' share it.
    ''' </summary>
    Private iRet As Integer
    ''' <summary>
    ''' The wrappers pass their arguments straight to the native calls and return the raw code,
    ''' which PMessage can turn into a message number.
    ''' </summary>
    Public Function PHttpLogin(ByVal strHost As String, ByVal nPort As Integer, _
                                      ByVal strUserId As String, ByVal strPassword As String, _
                                      ByVal strRegCode As String, ByRef pHandle As IntPtr) As Integer
        iRet = JL_HTTPLogin(strHost, nPort, strUserId, strPassword, strRegCode, pHandle)
        Return iRet
    End Function
    Public Function PModifyPassword(ByVal pHandle As IntPtr, ByVal strNewPassword As String) As Integer
        iRet = JL_ModifyPassword(pHandle, strNewPassword)
        Return iRet
    End Function
    ''' <summary>
    ''' strSendTime reaches the native call unchanged, and the wrapper does no formatting or
    ''' checking of it.
    ''' </summary>
    Public Function PSendMsg(ByVal pHandle As IntPtr, ByVal strFromPhone As String, _
                                     ByVal strToPhone As String, ByVal strContent As String, _
                                     ByVal strSendTime As String) As Integer
        iRet = JL_SendMsg(pHandle, strFromPhone, strToPhone, strContent, strSendTime)
        Return iRet
    End Function

    ''' <summary>
    ''' Maps the codes -1 to -18 onto the consecutive numbers 60345 to 60362, so -5 gives 60345 + 4
    ''' = 60349. -19 has no case, and -20 maps to 60363. Any value without a case, including 0 and
    ''' every positive value, returns the function's default of 0, since there is no Case Else.
    ''' </summary>
    Public Function PMessage(ByVal MyRet As Integer) As Integer
        Select Case MyRet
            Case -1
                PMessage = 60345
            Case -2
                PMessage = 60346
            Case -3
                PMessage = 60347
            Case -4
                PMessage = 60348
            Case -5
                PMessage = 60349
            Case -6
                PMessage = 60350
            Case -7
                PMessage = 60351
            Case -8
                PMessage = 60352
            Case -9
                PMessage = 60353
            Case -10
                PMessage = 60354
            Case -11
                PMessage = 60355
            Case -12
                PMessage = 60356
            Case -13
                PMessage = 60357
            Case -14
                PMessage = 60358
            Case -15
                PMessage = 60359
            Case -16
                PMessage = 60360
            Case -17
                PMessage = 60361
            Case -18
                PMessage = 60362
            Case -20
                PMessage = 60363
        End Select


    End Function
End Class
