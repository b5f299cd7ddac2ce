Imports SystemShare
Imports System.Data.SqlClient
Imports System.data

Partial Public Class TransData
    Inherits TransBasic
    Implements SystemShare.ITransData

#Region "Transactin"

    '清除卡值或卡积分
    Public Function PClearCardIntegral(ByVal sCondition() As String, _
        ByVal iDeptID As Integer, _
        ByVal iDALPara() As Integer, _
        ByVal iUserID As Integer) As Boolean Implements ITransData.PClearCardIntegral
        Dim sCondition1 As String
        Dim sCode As String
        Dim iVal As Integer

        iVal = PBuildString(iDALPara)
        If iVal < 0 Then
            Return False
        End If
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            If iDeptID = 0 Then
                Dim ds0 As DataSet = PSelectWithTrans("select JDeptID from VUserDeptFunc group by JDeptID")
                Dim dr0 As DataRow
                For Each dr0 In ds0.Tables(0).Rows
                    sCode &= "," & dr0("JDeptID")
                Next
                If sCode.Length > 0 Then sCode = sCode.Remove(0, 1)
                sCode = "( " & sCode & " )"
            Else
                sCode = "( " & iDeptID & " )"
            End If

            Dim ds0Temp As DataSet
            Dim dr0Temp As DataRow
            ds0Temp = PSelectDS("TMemberCardClearIntegral", " where JID=-66")

            If sCondition(1).Trim = "" Then
                sCondition1 = "exec CMembercardIntegralBalance " & _
                              "@BalanceType = 1, " & _
                              "@sFields = '*'," & _
                              "@CardID ='(select JID from TMemberCard where JDeptID in " & sCode & _
                                sCondition(2) & ")'"
            Else
                If sCondition(1).Trim <> "" Then
                    sCondition1 = "exec CMembercardIntegralBalance " & _
                                         "@BalanceType = 1, " & _
                                         "@sFields = '*', " & _
                                         "@CardID ='" & _
                                                "(select JID from TMemberCard WHERE " & _
                                                "JID NOT IN " & _
                                                "(SELECT JMemberCardID FROM VMemberCardValueIOList  " & sCondition(1) & "GROUP BY JMemberCardID " & _
                                                "  union " & _
                                                "SELECT JMemberCardID FROM  VMemberCardIntegralIOList " & sCondition(1) & "GROUP BY JMemberCardID) " & _
                                                      "AND JDeptID in " & sCode & " " & sCondition(2) & _
                                                ")'"
                End If
            End If
            Dim ds As DataSet = PSelectWithTrans(sCondition1)
            If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Return True
            For Each dr0 As DataRow In ds.Tables(0).Rows
                dr0Temp = ds0Temp.Tables(0).NewRow
                oSystemLogic.PClearRows(dr0Temp, 0)
                dr0Temp("JBillDate") = sCondition(5)
                dr0Temp("JMemberCardID") = dr0("JMemberCardID")
                dr0Temp("JEndQty") = dr0("JEndQty")
                dr0Temp("JYearQty") = 0
                dr0Temp("JYearFillAmt") = 0
                dr0Temp("JEndFillAmt") = 0
                dr0Temp("JEndTimes") = 0
                dr0Temp("JBillType") = 1906
                dr0Temp("JInputrID") = iUserID
                ds0Temp.Tables(0).Rows.Add(dr0Temp)
            Next
            PUpdateByBuildCommand(ds0Temp)
            objTrans.Commit()
            Return True
        Catch ex As Exception
            PRollbackTrans()
            Return False
        Finally
            objConnection.Close()
        End Try
    End Function
    '刷卡自动升级
    Private Sub PAutoUpLevelCard(ByVal iCardID As Integer, ByVal iDALPara() As Integer)
        Dim sSQL As String
        Try
            Dim ds As DataSet = PSelectDS("VMemberLevel", " ORDER BY JStandardAmt DESC ")
            If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub

            sSQL = ""
            Dim ds0 As DataSet = PSelectWithTrans("EXEC CMembercardIntegralBalance 0,'JMemberCardID,JYearCustomAmt,JYearInQty','(" & iCardID & ")'")
            If ds0 Is Nothing OrElse ds0.Tables.Count = 0 OrElse ds0.Tables(0).Rows.Count = 0 Then Exit Sub

            Dim dr0 As DataRow = ds0.Tables(0).Rows(0)
            Dim iClassID As Integer
            Dim i As Object
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                i = dr("JFunctionID")
                If i = 1 Then
                    If dr0("JYearCustomAmt") >= dr("JStandardAmt") Then
                        iClassID = dr("JCardClassID")
                        Exit For
                    End If
                ElseIf i = 2 Then
                    If dr0("JYearInQty") >= dr("JStandardAmt") Then
                        iClassID = dr("JCardClassID")
                        Exit For
                    End If
                End If
            Next
            If iClassID > 0 Then
                sSQL = "UPDATE TMemberCard SET JCardClassID=" & iClassID & " WHERE JID=" & iCardID
                PSelectWithTrans(sSQL)
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
