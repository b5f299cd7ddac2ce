' Stand-in for Microsoft.VisualBasic.Strings.StrConv's Chinese conversions, which Mono's Visual Basic
' runtime does not support (PlatformNotSupportedException). A module in the global namespace wins over
' the imported Microsoft.VisualBasic.Strings, so the callers keep their calls. The two Chinese
' conversions hand on to OpenCC (Debian's libopencc1.1); every other conversion goes to the runtime.
Imports System.Runtime.InteropServices
Imports System.Text

Public Module StrConvStandIn

    <DllImport("libopencc.so.1.1")>
    Private Function opencc_open(ByVal sConfig As String) As IntPtr
    End Function

    <DllImport("libopencc.so.1.1")>
    Private Function opencc_convert_utf8(ByVal hOpenCC As IntPtr, ByVal bInput As Byte(), ByVal iLength As UIntPtr) As IntPtr
    End Function

    <DllImport("libopencc.so.1.1")>
    Private Sub opencc_convert_utf8_free(ByVal pText As IntPtr)
    End Sub

    <DllImport("libopencc.so.1.1")>
    Private Function opencc_close(ByVal hOpenCC As IntPtr) As Integer
    End Function

    Public Function StrConv(ByVal str As String, ByVal Conversion As VbStrConv, Optional ByVal LocaleID As Integer = 0) As String
        If str Is Nothing OrElse (Conversion And (VbStrConv.TraditionalChinese Or VbStrConv.SimplifiedChinese)) = 0 Then
            Return Microsoft.VisualBasic.Strings.StrConv(str, Conversion, LocaleID)
        End If
        Dim hOpenCC = opencc_open(If((Conversion And VbStrConv.TraditionalChinese) <> 0, "s2t.json", "t2s.json"))
        If hOpenCC = New IntPtr(-1) Then Throw New PlatformNotSupportedException("OpenCC")
        Try
            Dim bInput = Encoding.UTF8.GetBytes(str)
            Dim pText = opencc_convert_utf8(hOpenCC, bInput, New UIntPtr(CUInt(bInput.Length)))
            Dim bOutput As New List(Of Byte)
            Dim i As Integer = 0
            Do While Marshal.ReadByte(pText, i) <> 0
                bOutput.Add(Marshal.ReadByte(pText, i))
                i += 1
            Loop
            opencc_convert_utf8_free(pText)
            Return Encoding.UTF8.GetString(bOutput.ToArray())
        Finally
            opencc_close(hOpenCC)
        End Try
    End Function

End Module
