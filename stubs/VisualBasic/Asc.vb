' Stand-in for Microsoft.VisualBasic.Strings.Asc, which on Mono codes a character in the locale's
' encoding (UTF-8 here, so a Chinese character gives 63, "?"), where the program was written for the
' Chinese ANSI code page 936 (GBK), in which Asc gives a Chinese character a negative double-byte code
' (012 MnemonicCode finds Chinese characters by it). A module in the global namespace wins over the
' imported Microsoft.VisualBasic.Strings, so the callers keep their calls.
Imports System.Text

Public Module AscStandIn

    Private ReadOnly oGBK As Encoding = Encoding.GetEncoding(936)

    Public Function Asc(ByVal [String] As Char) As Integer
        If AscW([String]) < 128 Then Return AscW([String])
        Dim b() As Byte = oGBK.GetBytes(New Char() {[String]})
        If b.Length = 1 Then Return b(0)
        Return CShort((CInt(b(0)) << 8 Or b(1)) - If(b(0) >= 128, 65536, 0))
    End Function

    Public Function Asc(ByVal [String] As String) As Integer
        Return Asc([String].Chars(0))
    End Function

End Module
