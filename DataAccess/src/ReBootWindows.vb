Imports System
Imports System.Security
Imports System.Runtime.InteropServices
Public Class ReBootWindows
    ''' <summary>
    ''' Holds the value returned by the most recent ExitWindowsEx call, where nonzero means Windows
    ''' accepted the request.
    ''' </summary>
    Private retval As Integer
#Region "close computer API 2010"
    ''' <summary>
    ''' Mirrors the Win32 64-bit LUID as two 32-bit integers, low part first, so
    ''' LookupPrivilegeValue can fill it by reference.
    ''' </summary>
    Public Structure LUID
        Dim UsedPart As Integer
        Dim IgnoredForNowHigh32BitPart As Integer
    End Structure

    ''' <summary>
    ''' Laid out for exactly one LUID-and-attributes entry, so PrivilegeCount must stay 1.
    ''' </summary>
    Public Structure TOKEN_PRIVILEGES
        Dim PrivilegeCount As Integer
        Dim TheLuid As LUID
        Dim Attributes As Integer
    End Structure

    ''' <summary>
    ''' TOKEN_ADJUST_PRIVILEGES is what lets AdjustTokenPrivileges change the token, and TOKEN_QUERY
    ''' lets it report the previous state.
    ''' </summary>
    Public Const TOKEN_ADJUST_PRIVILEGES = &H20
    Public Const TOKEN_QUERY = &H8
    Public Const SE_PRIVILEGE_ENABLED = &H2

    Public Const SPI_SCREENSAVERRUNNING = 97

    ''' <summary>
    ''' These flags are combined with Or, and EWX_FORCE closes applications without letting them
    ''' prompt.
    ''' </summary>
    Public Const EWX_FORCE = 4
    Public Const EWX_LOGOFF = 0
    Public Const EWX_REBOOT = 2
    Public Const EWX_SHUTDOWN = 1

    Private Declare Function ExitWindowsEx Lib "user32" (ByVal uFlags As Integer, ByVal dwReserved As Integer) As Integer

    Declare Function GetCurrentProcess Lib "kernel32" () As IntPtr

    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Integer

    Declare Function ShShutDownDialog Lib "shell32" Alias "#60" _
       (ByVal YourGuess As Integer) As Integer

    Declare Function OpenProcessToken Lib "advapi32.dll" (ByVal _
   ProcessHandle As IntPtr, ByVal DesiredAccess As Integer, _
      ByRef TokenHandle As IntPtr) As Integer

    Declare Function LookupPrivilegeValue Lib "advapi32.dll" Alias _
   "LookupPrivilegeValueA" (ByVal lpSystemName As String, ByVal _
      lpName As String, ByRef lpLuid As LUID) As Integer

    Declare Function AdjustTokenPrivileges Lib "advapi32.dll" (ByVal _
   TokenHandle As IntPtr, ByVal DisableAllPrivileges As _
           Integer, ByRef NewState As TOKEN_PRIVILEGES, ByVal _
        BufferLength As Integer, ByRef PreviousState As _
         TOKEN_PRIVILEGES, ByRef ReturnLength As Integer) As Integer
    ''' <summary>
    ''' Enables SeShutdownPrivilege on this process's token before any ExitWindowsEx call, because
    ''' Windows refuses a reboot or shutdown request unless the caller holds that privilege.
    ''' </summary>
    Sub AdjustToken()

        Dim hdlProcessHandle As IntPtr
        Dim hdlTokenHandle As IntPtr
        Dim tmpLuid As LUID
        Dim tkp As TOKEN_PRIVILEGES
        Dim tkpNewButIgnored As TOKEN_PRIVILEGES
        Dim lBufferNeeded As Integer

        ' This is a pseudo-handle, so only the token handle is closed later.
        hdlProcessHandle = GetCurrentProcess()
        OpenProcessToken(hdlProcessHandle, (TOKEN_ADJUST_PRIVILEGES Or _
                                    TOKEN_QUERY), hdlTokenHandle)

        ' Get the LUID for shutdown privilege.
        LookupPrivilegeValue("", "SeShutdownPrivilege", tmpLuid)

        tkp.PrivilegeCount = 1  ' One privilege to set
        tkp.TheLuid = tmpLuid
        tkp.Attributes = SE_PRIVILEGE_ENABLED

        ' Enable the shutdown privilege in the access token of this process.
        AdjustTokenPrivileges(hdlTokenHandle, 0, tkp, Len(tkpNewButIgnored), tkpNewButIgnored, lBufferNeeded)

        ' The token handle stays zero if OpenProcessToken gave none, and then nothing is closed.
        If hdlTokenHandle <> IntPtr.Zero Then CloseHandle(hdlTokenHandle)

    End Sub
    Sub PLogOutWindows()
        Call AdjustToken()
        ' EWX_FORCE Or EWX_LOGOFF is 4 Or 0, which equals 4, so the session logs off and open
        ' applications are closed forcibly.
        retval = ExitWindowsEx(EWX_FORCE Or EWX_LOGOFF, 0)
    End Sub
    Sub PReBootWindows()
        Call AdjustToken()
        ' No EWX_FORCE here, so running applications can still hold up the restart.
        retval = ExitWindowsEx(EWX_REBOOT, 0)
    End Sub
    Sub PShutDownWindows()
        Call AdjustToken()
        retval = ExitWindowsEx(EWX_SHUTDOWN, 0)
    End Sub
#End Region
End Class
