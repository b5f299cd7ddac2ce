Imports System.IO

Public Class RalraRixShow
    ''' <summary>
    ''' Both declarations bind to native entry points in TSDLLDriver.dll, and the ByRef parameters
    ''' let the library write values back into the caller's variables.
    ''' </summary>
    Public Declare Function PJianchaMe Lib "TSDLLDriver.dll" (ByVal iUnitID As Integer, ByVal iRand As Integer, ByRef iUserCount As Integer, ByRef sPort As Integer) As Integer  ''现在使用的，没有硬盘信息
    Public Declare Function PJianchaMeS Lib "TSDLLDriver.dll" (ByRef iUnitID As Integer, ByVal iRand As Integer) As Integer  ''服务器端使用的
    ''' <summary>
    ''' Overload that supplies iRand itself: Rnd returns at least 0 and below 1, so Int(63 * Rnd() +
    ''' 1) always lies between 1 and 63 before forwarding to the native declaration.
    ''' </summary>
    Public Function PJianchaMe(ByVal iUnitID As Integer, ByRef iUserCount As Integer, ByRef sPort As Integer) As Integer
        Randomize()
        Dim iRand As Integer = CInt(Int((63 * Rnd()) + 1))
        PJianchaMe = PJianchaMe(iUnitID, iRand, iUserCount, sPort)
    End Function
    ''' <summary>
    ''' Same wrapping for the server entry point; because iUnitID is ByRef, whatever the native call
    ''' writes into it reaches the caller.
    ''' </summary>
    Public Function PJianchaMeS(ByRef iUnitID As Integer) As Integer
        Randomize()
        Dim iRand As Integer = CInt(Int((63 * Rnd()) + 1))
        PJianchaMeS = PJianchaMeS(iUnitID, iRand)
    End Function

    ''' '检查密码是否一致
    Public Function PCheckRegisteredMark(ByVal iUnitID As Integer, ByVal sCompanyName As String, ByVal iMachineID As Integer, ByRef sHttpPort As String, ByRef iUserCount As Integer, ByVal bCompare As Boolean)
        Dim lKeyInfo As Long
        Dim lHashInfo As Integer
        Dim sRegPath As String
        Dim sReadStr As String, sReadStr2 As String

        ' When registering, a missing file is created empty and hidden so the read below can
        ' succeed.
        If File.Exists(System.Environment.SystemDirectory + "\syslogtlib.dat") = False Then
            If bCompare = True Then
                Dim fs As FileStream
                fs = File.Create(System.Environment.SystemDirectory + "\syslogtlib.dat")  '' System.Environment.SystemDirectory 获得系统路径
                File.SetAttributes(System.Environment.SystemDirectory + "\syslogtlib.dat", FileAttributes.Hidden)
                fs.Close()
            Else
                PCheckRegisteredMark = -1
                Exit Function
            End If
        End If
        sRegPath = System.Environment.SystemDirectory + "\syslogtlib.dat"
        PCheckRegisteredMark = 1
        Try

            Dim objSR As StreamReader = New StreamReader(sRegPath)
            sReadStr = objSR.ReadLine()
            sReadStr2 = objSR.ReadLine()
            objSR.Close()

            ' A freshly created empty file makes ReadLine return Nothing, which VB treats as equal
            ' to an empty string, so that case also lands here.
            If sReadStr = "" Then
                If bCompare = True Then
                    '输入密码，并将密码存入文件
                    iUnitID = Left(iUnitID, 8)
                    lHashInfo = Math.Abs(sCompanyName.GetHashCode())
                    ' Key = (unit + machine) * hash + 710573 * userCount; for example,
                    ' unit+machine 10, hash 5 and userCount 3 give 50 + 2131719 = 2131769.
                    lKeyInfo = Convert.ToInt64(CDec(iUnitID + iMachineID) * lHashInfo + 710573 * iUserCount)

                    ' A StreamWriter opening a hidden file in create mode fails, so the attribute
                    ' is cleared first and set back afterwards.
                    File.SetAttributes(System.Environment.SystemDirectory + "\syslogtlib.dat", FileAttributes.Normal)  ''要请起只读属性，要不写不进去,用完以后改变其属性
                    sReadStr = sysFunction.PGetPassNumber(lKeyInfo)
                    sReadStr = sReadStr + vbCrLf + sHttpPort

                    Dim objSW As StreamWriter = New StreamWriter(sRegPath)
                    objSW.WriteLine(sReadStr)
                    objSW.Close()

                    File.SetAttributes(System.Environment.SystemDirectory + "\syslogtlib.dat", FileAttributes.Hidden)
                Else
                    If File.Exists(System.Environment.SystemDirectory + "\syslogtlib.dat") Then
                        File.Delete(System.Environment.SystemDirectory + "\syslogtlib.dat")
                    End If
                    '没有登记
                    PCheckRegisteredMark = -1
                    Exit Function
                End If

            Else
                If bCompare = True Then
                    iUnitID = Left(iUnitID, 8)
                    lHashInfo = Math.Abs(sCompanyName.GetHashCode())
                    lKeyInfo = Convert.ToInt64(CDec(iUnitID + iMachineID) * lHashInfo + 710573 * iUserCount)

                    File.SetAttributes(System.Environment.SystemDirectory + "\syslogtlib.dat", FileAttributes.Normal)  ''要请起只读属性，要不写不进去,用完以后改变其属性
                    sReadStr = sysFunction.PGetPassNumber(lKeyInfo)
                    sReadStr = sReadStr + vbCrLf + sHttpPort

                    Dim objSW As StreamWriter = New StreamWriter(sRegPath)
                    objSW.WriteLine(sReadStr)
                    objSW.Close()
                    File.SetAttributes(System.Environment.SystemDirectory + "\syslogtlib.dat", FileAttributes.Hidden) '' 改成隐藏属性，获取时不再注册表中提取
                Else
                    lKeyInfo = Convert.ToInt64(CType(sysFunction.PGetPassNumber(sReadStr), System.Decimal))
                    iUnitID = Left(iUnitID, 8)
                    lHashInfo = Math.Abs(sCompanyName.GetHashCode())
                    ' This reverses the key formula: with the example above, 2131769 - 50 =
                    ' 2131719, and 2131719 / 710573 = 3 exactly.
                    Dim i1 As Decimal = (lKeyInfo - CDec(iUnitID + iMachineID) * lHashInfo)
                    Dim db1 As Decimal = i1 / 710573
                    Dim strs() As String = db1.ToString.Split(CChar("."))

                    ' A nonzero fractional part means the stored key doesn't match this unit,
                    ' machine and company, so the file is deleted.
                    If strs.Length > 1 Then
                        If CDbl(strs(1)) > 0 Then    ''若所输次数除以710573不是整数，则认为不合法
                            If File.Exists(System.Environment.SystemDirectory + "\syslogtlib.dat") Then
                                File.Delete(System.Environment.SystemDirectory + "\syslogtlib.dat")
                            End If
                            PCheckRegisteredMark = -1
                            Exit Function
                        End If
                    End If
                    iUserCount = Convert.ToInt32(db1)
                    sHttpPort = sReadStr2
                End If
            End If
        Catch ex As Exception
            '未初始化,此错误不一定指的是文件未初始化,有可能是不同的文件格式或文件扩展名不匹配所致
            PCheckRegisteredMark = -1
            ' Any exception, including an overflow from Math.Abs on a hash of Integer.MinValue, is
            ' reported as -1.
            Exit Function
        Finally
        End Try
    End Function
End Class
