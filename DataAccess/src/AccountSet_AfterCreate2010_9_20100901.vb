' Adds parameter rows 53 and 54, with value 0 and empty text, to tpospara for each machine already
' listed there.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic

Partial Public Class AccountSet

#Region " 数据结构 "

#End Region

#Region " 数据维护 "

    Private Sub PAfterCreate2010_9_20100901()
        Dim sSql As String = ""

        ' The check spans the whole table, so if any machine already has order 53, no machine gets
        ' one; an empty table yields no rows.
        sSql = "if not exists(select * from tpospara where  JParaOrderID=53) " & _
               " insert tpospara(JMachineID,JPara,JParaText,JParaOrderID) select JMachineID,JPara=0, " & _
               " JParaText='', JParaOrderID=53 from tpospara group by JMachineID"
        Me.PRunTransCmd(sSql)
        ' Order 54 is checked on its own, so it is added even when 53 already exists.
        sSql = "if not exists(select * from tpospara where  JParaOrderID=54) " & _
               " insert tpospara(JMachineID,JPara,JParaText,JParaOrderID) select JMachineID,JPara=0, " & _
               " JParaText='', JParaOrderID=54 from tpospara group by JMachineID"
        Me.PRunTransCmd(sSql)
    End Sub
#End Region
End Class
