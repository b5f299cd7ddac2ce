Imports SystemShare.sysFunction

Public Class RegLogic
    Public Shared iUnitID As Integer
    Public Shared iMachinID As Integer
    Public Shared iFunctionID As Integer
    Dim sysFunction As sysFunction


    Public sIP As String
    Public sPort As String
    Public Shared bLocalReg As Boolean = False
    Public Shared bLocal As Boolean = False
    Private sUnitID As String
    Private sMachID As String
    Public sReg As String

    ''' <summary>
    ''' Reads the second line of AStationPara.dat beside the executable. A missing or empty line
    ''' clears both flags. Otherwise bLocal is set, and the line, after PGetPassNumber, is split as
    ''' text(port)host. Any exception, such as a missing file, clears only bLocalReg.
    ''' </summary>
    Public Sub PChkLocalReg()
        Try
            Dim sPassNumber As String
            Dim iPasstable As Integer
            Dim iPassport As Integer
            Dim iPassEnd As Integer
            Dim iPassNum As Integer

            Dim srFile As New System.IO.StreamReader(Application.StartupPath & "\AStationPara.dat")
            sPassNumber = srFile.ReadLine()
            sPassNumber = srFile.ReadLine()
            srFile.Close()

            If sPassNumber Is Nothing Then
                bLocal = False
                bLocalReg = False
            ElseIf sPassNumber = "" Then
                bLocal = False
                bLocalReg = False
            Else
                bLocal = True
                sPassNumber = PGetPassNumber(sPassNumber)
                ' The shared unit ID is converted to text implicitly here.
                sUnitID = iUnitID
                iPassNum = sPassNumber.Length

                ' Records the positions of the last "(" and the last ")". For "ABC(8080)host"
                ' (length 13) they are 4 and 9, which gives sReg "ABC", sPort Mid(5, 4) = "8080"
                ' and sIP Mid(10, 4) = "host".
                Dim i As Integer = 1
                While (i <= iPassNum)
                    If Mid(sPassNumber, i, 1) = "(" Then
                        iPasstable = i
                    End If
                    If Mid(sPassNumber, i, 1) = ")" Then
                        iPassport = i
                    End If
                    i = i + 1
                End While
                ' A missing bracket makes the product 0, and a ")" that comes before the "(" is
                ' also rejected.
                If iPasstable * iPassport = 0 Or iPassport < iPasstable Then
                    bLocalReg = False
                Else
                    sReg = Mid(sPassNumber, 1, iPasstable - 1)
                    sPort = Mid(sPassNumber, iPasstable + 1, iPassport - iPasstable - 1)
                    sIP = Mid(sPassNumber, iPassport + 1, iPassNum - iPassport)
                    bLocalReg = True
                End If
            End If
        Catch ex As Exception
            bLocalReg = False
        End Try
    End Sub

End Class
