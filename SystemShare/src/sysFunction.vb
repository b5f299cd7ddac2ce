Imports System.runtime.InteropServices
Imports System.Net.NetworkInformation
Imports System.Net.WebRequestMethods
Imports System.Net

Public Class sysFunction
    ''' <summary>
    ''' Win32 locale field identifiers for SetLocaleInfo: 31 is the short date format and 32 is the
    ''' long date format.
    ''' </summary>
    Private Const LOCALE_SSHORTDATE = 31
    Private Const LOCALE_SLONGDATE = 32
    ''' <summary>
    ''' HWND_BROADCAST (65535) posts WM_SETTINGCHANGE to every top-level window, so running programs
    ''' reload the changed locale settings.
    ''' </summary>
    Private Const WM_SETTINGCHANGE = 26
    Private Const HWND_BROADCAST = 65535

    Declare Auto Function GetVolumeInformation Lib "Kernel32.dll" (ByVal lpRootPathName As String, _
                                                                   ByVal lpVolumeNameBuffer As String, _
                                                                   ByVal nVolumeNameSize As Int32, _
                                                                   ByRef lpVolumeSerialNumber As Int32, _
                                                                    ByVal lpMaximumComponentLength As Int32, _
                                                                    ByVal lpFileSystemFlags As Int32, _
                                                                    ByVal lpFileSystemNameBuffer As String, _
                                                                    ByVal nFileSystemNameSize As Int32) As Int32

    Public Declare Auto Function SetLocalTime Lib "Kernel32.dll" (ByRef lpSystemTime As SYSTEMTIME) As Boolean

    Declare Function SetLocaleInfo Lib "kernel32.dll" Alias "SetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String) As Boolean

    Declare Auto Function GetSystemDefaultLCID Lib "kernel32.dll" () As Integer
    Declare Auto Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Public Declare Function PGetIntFromInt Lib "TSDLLDriver.dll" (ByVal iRand As Integer, ByVal iCase As Integer) As Integer
    Public Declare Function PGetMachineCode Lib "TSDLLDriver.dll" (ByVal iCode As Integer, ByVal iCase As Integer) As Integer

    <DllImport("TSDLLDriver.dll", EntryPoint:="PMobileClient")> _
    Private Shared Function PMobileClient(ByVal iUnitID As Integer, ByVal iRegCode As Integer) As Integer
    End Function

    ''' <summary>
    ''' The field order and Short widths match the Win32 SYSTEMTIME layout that SetLocalTime reads
    ''' in sequence, so reordering or widening fields breaks the marshalled struct.
    ''' </summary>
    Public Structure SYSTEMTIME
        Public wYear As Short
        Public wMonth As Short
        Public wDayOfWeek As Short
        Public wDay As Short
        Public wHour As Short
        Public wMinute As Short
        Public wSecond As Short
        Public wMilliseconds As Short
    End Structure

    ''' <summary>
    ''' Sets both the short and long date formats of the system default locale to yyyy-MM-dd. It
    ''' broadcasts a change notice after each write that succeeds; a failed write sends nothing and
    ''' is not reported.
    ''' </summary>
    Public Shared Sub PSetlocaleInfo()
        Dim lcid As Integer, res As Boolean
        lcid = GetSystemDefaultLCID()
        res = SetLocaleInfo(lcid, LOCALE_SSHORTDATE, "yyyy-MM-dd")
        If res Then PostMessage(HWND_BROADCAST, WM_SETTINGCHANGE, 0, 0)
        res = SetLocaleInfo(lcid, LOCALE_SLONGDATE, "yyyy-MM-dd")
        If res Then PostMessage(HWND_BROADCAST, WM_SETTINGCHANGE, 0, 0)
    End Sub


    ''' <summary>
    ''' Each argument is narrowed to Short, so values outside -32768..32767 throw OverflowException.
    ''' Milliseconds stay 0 from New. The result is the API's Boolean, which is False when the
    ''' system rejects the time.
    ''' </summary>
    Public Shared Function PSetSysTime(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iDay As Integer, ByVal iHour As Integer, ByVal iMinute As Integer, ByVal iSec As Integer) As Boolean
        Dim st As SYSTEMTIME
        st = New SYSTEMTIME()
        st.wYear = CType(iYear, Short)
        st.wMonth = CType(iMonth, Short)
        st.wDayOfWeek = 0
        st.wDay = CType(iDay, Short)
        st.wHour = CType(iHour, Short)
        st.wMinute = CType(iMinute, Short)
        st.wSecond = CType(iSec, Short)

        Return sysFunction.SetLocalTime(st)

    End Function

    ''' <summary>
    ''' Resolves this host's own name and returns the last address in the resolved list, whatever
    ''' its address family. An empty list makes arrIP(i - 1) throw.
    ''' </summary>
    Public Shared Function PGetIPAddress() As String
        Dim s_HostName As String = Dns.GetHostName()
        Dim ipEntry As IPHostEntry = Dns.GetHostEntry(s_HostName)
        Dim arrIP() As IPAddress = ipEntry.AddressList

        Dim i As Integer = arrIP.Length
        Return arrIP(i - 1).ToString()
    End Function

    ''' <summary>
    ''' Picks the first Ethernet interface with a non-empty MAC and a link speed of exactly 10 Mbit,
    ''' 100 Mbit or 1 Gbit. Its MAC becomes a numeric key, which PGetMachineCode then turns into the
    ''' returned code.
    ''' </summary>
    Public Shared Function PGetMacCode(ByVal iFuncID As Integer) As Integer
        '获得唯一硬件标识
        Dim iKey As Integer
        Dim iCase As Integer
        Dim iMax As Integer = 100000000
        iCase = 1
        Dim AllNetworkInterfaces() As NetworkInterface
        Dim strMac As String
        Dim NetInterface As NetworkInterface
        Try
            strMac = Nothing
            AllNetworkInterfaces = NetworkInterface.GetAllNetworkInterfaces()

            For Each NetInterface In AllNetworkInterfaces
                If (NetInterface.GetPhysicalAddress().ToString() <> "") Then
                    If ((NetInterface.NetworkInterfaceType = NetworkInterfaceType.Ethernet) And _
                    (NetInterface.Speed = 10000000 Or NetInterface.Speed = 100000000 Or NetInterface.Speed = 1000000000)) Then
                        strMac = NetInterface.GetPhysicalAddress().ToString()
                        Exit For
                    End If
                End If
            Next

            ' Example: for MAC 001A2B3C4D5E, Right gives 2B3C4D5E, which Val reads as 725372254;
            ' Mod 100000000 then leaves 25372254.
            iKey = Math.Abs(Val("&H" & Microsoft.VisualBasic.Right(strMac, 8)))
            iKey = iKey Mod iMax
        Catch ex As Exception
            ' Any exception while finding or converting the MAC falls back to this fixed key, so a
            ' code is still produced.
            iKey = 15218613
        End Try

        ' Function id 80013 selects case 2 for PGetMachineCode; every other id uses case 1.
        If iFuncID = 80013 Then
            iCase = 2
        End If

        iKey = PGetMachineCode(iKey, iCase)

        Return iKey
    End Function

    ''' <summary>
    ''' Downloads the URL to SavePath. It returns True on success; a WebClient failure propagates as
    ''' an exception instead, so the function never returns False.
    ''' </summary>
    Public Shared Function PDownload(ByVal SavePath As String, ByVal sDownloadAdd As String) As Boolean
        Dim VURL As String = sDownloadAdd
        Dim VFileName As String = SavePath
        Using client As WebClient = New WebClient()
            client.DownloadFile(VURL, VFileName)
        End Using
        Return True
    End Function

    '密码编码
    Public Shared Function PSetPassNumber(ByVal strCode As String) As String
        ' Passes each character's code through PGetIntFromInt with case 3 and joins the results.
        ' Because i, Size and m are Byte, input longer than 255 characters, or a character code
        ' above 255, throws OverflowException.
        Dim i, Size As Byte
        Dim s As String = ""
        Size = Len(strCode)
        For i = 1 To Size
            Dim m As Byte = Asc(Mid(strCode, i, 1))
            m = PGetIntFromInt(m, 3)
            s = s & Chr(m)
        Next
        Return s
    End Function

    Public Shared Function PGetPassNumber(ByVal strCode As String) As String
        ' Decoding reuses the encoding transform, so it restores the original only if
        ' PGetIntFromInt case 3 is its own inverse.
        Dim s As String = PSetPassNumber(strCode)
        Return s
    End Function

    ''' <summary>
    ''' Because of the lower bound and the Integer range, only 10-digit ids get past the first test.
    ''' The id splits into 6 leading digits j, 2 check digits i and 2 trailing digits k. Example:
    ''' for 1234561990, j=123456, i=19 and k=90; (90 + 123523*23) Mod 100 = 19, so it passes.
    ''' </summary>
    Public Shared Function PCheckkUnitID(ByVal iUnitID As Integer) As Boolean
        Dim j, i, k, Size As Integer
        Dim sUnitID, strYYYY, strXXXX, strCC As String

        If iUnitID < 1000000000 Then Return False
        sUnitID = iUnitID
        Size = Len(sUnitID)

        strYYYY = Left(sUnitID, Size - 4)
        strCC = Right(sUnitID, 2)
        strXXXX = Mid(sUnitID, Size - 3, 2)

        j = CType(strYYYY, Integer)
        i = CType(strXXXX, Integer)
        k = CType(strCC, Integer)

        If i = (k + (j + 67) * 23) Mod 100 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds sPath\sAppName to the Windows Firewall authorized-applications list, using a value of
    ''' the form path:*:Enabled:name. Names outside the listed executables get the TallaZo label.
    ''' </summary>
    Public Shared Sub PAddFilewall(ByVal sPath As String, ByVal sAppName As String)
        Dim sValue As Object
        Dim sPathValue As String = sPath + "\" + sAppName
        Select Case sAppName
            Case "RalraRix.exe"
                sValue = sPathValue + ":*:Enabled:RalraRix"
            Case "MELVARIX.exe"
                sValue = sPathValue + ":*:Enabled:MELVARIX"
            Case "TSPOS.exe"
                sValue = sPathValue + ":*:Enabled:TSPOS"
            Case "TortaNo.exe"
                sValue = sPathValue + ":*:Enabled:TortaNo"
            Case "CALDETRO.exe"
                sValue = sPathValue + ":*:Enabled:CALDETRO"
            Case "TSSrv.exe"
                sValue = sPathValue + ":*:Enabled:TSSrv"
            Case Else
                sValue = sPathValue + ":*:Enabled:TallaZo"
        End Select

        ' The same entry goes under both ControlSet001 and CurrentControlSet. Each value is
        ' written only where none exists, so existing entries stay untouched.
        Dim key As String = "HKEY_LOCAL_MACHINE\SYSTEM\ControlSet001\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile\AuthorizedApplications\List"
        If My.Computer.Registry.GetValue(key, sPathValue, Nothing) Is Nothing Then
            My.Computer.Registry.SetValue(key, sPathValue, sValue)
        End If

        key = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile\AuthorizedApplications\List"
        If My.Computer.Registry.GetValue(key, sPathValue, Nothing) Is Nothing Then
            My.Computer.Registry.SetValue(key, sPathValue, sValue)
        End If
    End Sub

    '检查本地授权
    Public Function PChkMobileReg(ByVal iUnitID As Integer, ByVal iRegCode As Integer) As Integer
        ' Instance wrapper around the shared native call; the native result is returned unchanged.
        Return PMobileClient(iUnitID, iRegCode)
    End Function


End Class
