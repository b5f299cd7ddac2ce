' Turns Chinese text into mnemonic codes using a lookup DataTable keyed by a JChnChar column.
' PGetChnCharCon builds a WHERE clause to load just the rows needed, PGetMnemonicCode converts one
' string, and PSetMnemonicCodeByBatch fills a column for every row of a table.
Option Explicit On

Public Class MnemonicCode
    Public Function PGetChnCharCon(ByVal sText As String) As String
        Dim iAscii As Integer
        Dim sChar As String
        Dim sReturn As String = Nothing
        For Each cText As Char In sText
            sChar = CStr(cText)
            iAscii = Asc(sChar)
            ' A negative Asc value is what marks a character as Chinese here; e.g. "a中b文" returns
            ' " where JChnChar in ('中','文')", and text without such characters returns Nothing.
            If iAscii < 0 Then '汉字编码没有
                sReturn &= ",'" & sChar & "'"
            End If
        Next
        If Len(sReturn) > 0 Then
            sReturn = " where JChnChar in (" & Microsoft.VisualBasic.Right(sReturn, Len(sReturn) - 1) & ")"
        End If
        Return sReturn
    End Function
    Public Function PGetMnemonicCode(ByVal sText As String, ByRef oMnemoniCodeDataTable As DataTable, ByVal sMnemoniCodeColName As String) As String
        Dim iAscii As Integer
        Dim sChar As String
        Dim sReturn As String = Nothing
        Dim oRows() As DataRow

        For Each cText As Char In sText
            sChar = CStr(cText)
            iAscii = Asc(LCase(sChar))
            If iAscii < 0 Then '汉字编码没有
                ' Each Chinese character takes the mnemonic of the first matching row, or stays
                ' itself when unmatched; other characters are copied in their original case, as
                ' LCase only feeds the test.
                oRows = oMnemoniCodeDataTable.Select("JChnChar = '" & sChar & "'")
                If oRows.Length > 0 Then
                    sReturn &= oRows(0)(sMnemoniCodeColName)
                Else
                    sReturn &= sChar
                End If
            Else
                sReturn &= sChar
            End If
        Next
        Return sReturn

    End Function
    Public Sub PSetMnemonicCodeByBatch(ByRef oBasicInfoDataTable As DataTable, ByVal sChnColName As String, ByVal oMnemoniCodeDataTable As DataTable, ByVal sMnemoniCodeColName As String)
        Dim oRow As DataRow
        For Each oRow In oBasicInfoDataTable.Rows
            ' The result is written to the column with the same name as the lookup table's
            ' mnemonic column; rows whose source is DBNull keep their existing value.
            If Not IsDBNull(oRow(sChnColName)) Then
                oRow(sMnemoniCodeColName) = PGetMnemonicCode(CStr(oRow(sChnColName)), oMnemoniCodeDataTable, sMnemoniCodeColName)
            End If
        Next

    End Sub

End Class
