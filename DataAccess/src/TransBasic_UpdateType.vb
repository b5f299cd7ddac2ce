Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Data.SqlClient
Imports SystemShare.DataSetObject
Imports SystemShare.CommonClass

Partial Public Class TransBasic
    Inherits MarshalByRefObject
    Implements SystemShare.ITransBasic

#Region "  根据要更新的DataSet 判断该执行 TransBasic的什么更新方法"

    Protected Sub PGetUpdateType(ByRef UpDataSet As DataSet)
        Dim iTableID As Integer
        Dim oDSTmp As DataSet
        sVTableName = UpDataSet.Tables(0).TableName
        If Left$(sVTableName, 1) = "V" Then
            sVTableName = "T" & Mid(sVTableName, 2)
            UpDataSet.Tables(0).TableName = sVTableName
            If sVTableName = "TShiftRecordGrid" Then
                If iUpdateType = 1 Then
                    iUpdateType = 17
                    sCondition = " Where JShiftClrBillID = -66"
                Else
                    iUpdateType = 18
                    sCondition = " Where JShiftClrBillID =" & iVID
                End If
                Exit Sub
            ElseIf sVTableName = "TDepreciation" Then
                iUpdateType = 3
                sCondition = ""
            ElseIf sVTableName = "TFixAsset" Then
                iUpdateType = 3
                sCondition = ""
            ElseIf sVTableName = "TFixAssetChangeBill" Then
                iUpdateType = 3
                sCondition = ""
            ElseIf sVTableName = "TCasherSettleResult" Then
                iUpdateType = 5
                sCondition = ""
            ElseIf sVTableName = "TNetGoodsPara" Then
                iUpdateType = 5
                sCondition = ""
            ElseIf sVTableName = "TUnitBankDaily" Then
                iUpdateType = 5
                sCondition = ""
            ElseIf sVTableName = "TBankStatement" Then
                iUpdateType = 5
                sCondition = ""
            ElseIf sVTableName = "TShiftRecordGrid2" Then
                sVTableName = "TShiftRecordGrid"
                UpDataSet.Tables(0).TableName = sVTableName
            ElseIf sVTableName = "TSaveCollectGrid2" Then
                sVTableName = "TSaveCollectGrid"
                UpDataSet.Tables(0).TableName = sVTableName
            End If
            If Right$(sVTableName, 4) = "Grid" Then '包括TDepreciationGrid,TFixAssetGrid,TFixAssetChangeBillGrid,TSaveCollectGrid,TUnitBankDailyGrid
                If iUpdateType = 1 Then
                    iUpdateType = 12
                    sCondition = " Where JBillID = -66"
                Else
                    iUpdateType = 13
                    sCondition = " Where JBillID =" & iVID
                End If
                Exit Sub
            ElseIf sVTableName = "TAccBill" Or sVTableName = "TAccGroupBill" Then
                If iUpdateType = 5 Then
                Else
                    objRow = UpDataSet.Tables(0).Rows(0)
                    If objRow.Item("JID") Is System.DBNull.Value Then
                        sCondition = " Where JID = -66"
                        iUpdateType = 15
                    Else
                        iVID = objRow.Item("JID")
                        sCondition = " Where JID = " & iVID
                        iUpdateType = 8
                    End If
                End If
            ElseIf Right$(sVTableName, 7) = "GridAux" Then
                iUpdateType = 13
                sCondition = " Where JBillID =" & iVID
            Else
                iTableID = PFindTableID(sVTableName)
                Select Case iTableID
                    Case 106029, 106045
                        If UpDataSet.Tables(0).Rows(0).Item("JID") Is System.DBNull.Value Then
                            iUpdateType = 28
                        Else
                            iUpdateType = 29
                            iVID = UpDataSet.Tables(0).Rows(0).Item("JID")
                        End If
                        sCondition = ""
                    Case 104001, 104002, 106023, 104004, 104019
                        If UpDataSet.Tables.Count > 1 Then '带有序号的
                            sCondition = UpDataSet.Tables(1).Rows(0).Item("sCondition")
                            UpDataSet.Tables.RemoveAt(1)
                        End If
                        iUpdateType = 5
                    Case 106024, 106025, 106026, 106027, 106028, 108007, 106033, 106040, 106044, 106046, 108006, 110003, 110004, 106063, 106065, 108010, 106030, 106090
                        sCondition = ""
                        iUpdateType = 5
                    Case 110001, 110002
                        sCondition = " where JGoodsID = " & iVID
                        iUpdateType = 31
                    Case 106034
                        sCondition = ""
                        iUpdateType = 3
                    Case 103006
                        sCondition = " Where JSaveCardClassID =" & iVID
                        iUpdateType = 36
                    Case 106053
                        sCondition = ""
                        iUpdateType = 3
                    Case 106056, 106060, 106061, 108006
                        sCondition = ""
                        iUpdateType = 3
                    Case 106057
                        sCondition = " WHERE JYear = " & UpDataSet.Tables(0).Rows(0).Item("JYear") & " AND JMonth = " & UpDataSet.Tables(0).Rows(0).Item("JMonth")
                        iUpdateType = 28
                    Case Else
                End Select
            End If
        ElseIf Right$(sVTableName, 4) = "Bill" Then
            '取消新增状态修改部门数据
            If UpDataSet.Tables(0).Columns.Contains("JDeptID") And UpDataSet.Tables(0).Columns.Contains("JUseID") And UpDataSet.Tables(0).Columns.Contains("JChkrID") And UpDataSet.Tables(0).Columns.Contains("JBillType") Then
                objRow = UpDataSet.Tables(0).Rows(0)
                Select Case Convert.ToInt32(objRow("JBillType"))
                    Case 1101, 1299, 1102, 1201, 1199, 1202, 1205, 1103, 1203, 1104, 1204, 1108, 1109, 1208, 1209, 1106, 1206, 1110, 1210, 1401, 1402, 1404, 1405, 1406, 1501, 1502, 1503, 1504, 1505, 1506, 1507, 1508, 1601, 1216
                        If objRow("JChkrID") = 0 Then
                            oDSTmp = PSelectDS("TDeptPara", " where JDeptID =" & CStr(objRow("JDeptID")) & " and JParaID =7028 ")
                            If oDSTmp.Tables(0).Rows.Count > 0 Then '不用审核
                                If oDSTmp.Tables(0).Rows(0).Item("JPara") = 1 Then
                                    If objRow("JUseID") >= 0 Then objRow("JUseID") = -(objRow("JUseID") * 10 + 5) '制单时增加5,以示已审核
                                End If
                            End If
                        End If
                End Select
            End If
            '====================
            If UpDataSet.Tables(0).TableName = "TUserReportBill" Then
                objRow = UpDataSet.Tables(0).Rows(0)
                If objRow.Item("JID") Is System.DBNull.Value Then
                    Dim sPrex As String = "B", sMax As String = "1"
                    Dim iReportType As Object = objRow.Item("JReportType")
                    If iReportType = 1 Then
                        sPrex = "B"
                    ElseIf iReportType = 2 Then
                        sPrex = "C"
                    ElseIf iReportType = 3 Then
                        sPrex = "D"
                    End If
                    If objRow.Item("JExcel") Is System.DBNull.Value Then
                        sPrex = "A"
                    End If
                    Dim objDSTmp As DataSet = PSelectDS("(select  isnull( substring(JCode,2,len(JCode)),0)as a , ISNUMERIC(isnull( substring(JCode,2,len(JCode)),0)) as b from TUserReportBill where JCode like '" & sPrex & "%') as TUserReportBill", "")
                    If Not objDSTmp Is Nothing Then
                        If objDSTmp.Tables(0).Rows.Count > 0 Then
                            Dim objtmp As DataRow() = objDSTmp.Tables(0).Select("b=1", "a")
                            If objtmp.Length > 0 Then
                                Dim dMax As Double = 0
                                For Each rowTmp As DataRow In objtmp
                                    Dim dVal As Double
                                    If Double.TryParse(CStr(rowTmp.Item(0)), dVal) AndAlso dVal > dMax Then dMax = dVal
                                Next
                                sMax = CStr(dMax + 1)
                            End If
                        End If
                    End If
                    objRow.Item("JCode") = sPrex & sMax
                End If
            End If
            '=========================
            If UpDataSet.Tables(0).TableName = "TSaveBill" Then
                If iUpdateType = 1 AndAlso iVID > 0 Then '处理批量同步修改银行名称
                    Dim sids As String = ""
                    For Each drr As DataRow In UpDataSet.Tables(0).Rows
                        drr.Item("JBankID") = iVID
                        sids &= drr.Item("JID") & ","
                    Next
                    sids = sids.Substring(0, sids.Length - 1)
                    iUpdateType = 3
                    sCondition = " Where JID in (" & sids & ")"
                    Exit Sub
                End If
            End If
            If iUpdateType = 5 Then
            Else
                objRow = UpDataSet.Tables(0).Rows(0)
                If objRow.Item("JID") Is System.DBNull.Value Then
                    iUpdateType = 1
                    sCondition = " Where JID = -66"
                Else
                    iUpdateType = 2
                    iVID = objRow.Item("JID")
                    sCondition = " Where JID = " & iVID
                End If
            End If
        Else '//////////单据以外
            iTableID = PFindTableID(sVTableName)
            While True
                Select Case iTableID
                    Case 106058
                        If UpDataSet.Tables(0).Rows(0).Item("JFunctionID") <> 30600 Then
                            iTableID = 0
                        ElseIf UpDataSet.Tables(0).Rows(0).Item("JID") Is System.DBNull.Value Then
                            iTableID = 0
                        ElseIf UpDataSet.Tables(0).Rows.Count = 1 Then
                            iTableID = 0
                        Else
                            iUpdateType = 3
                            sCondition = ""
                            Exit Sub
                        End If
                        Continue While
                    Case 100001
                        iUpdateType = 14
                        sCondition = " Where JDeptID = " & CStr(UpDataSet.Tables(0).Rows(0).Item("JDeptID")) & " and JBillInfoID = " & CStr(UpDataSet.Tables(0).Rows(0).Item("JBillInfoID")) & " and JMonthNO = " & CStr(UpDataSet.Tables(0).Rows(0).Item("JMonthNO")) & " and JYear = " & CStr(UpDataSet.Tables(0).Rows(0).Item("JYear"))
                    Case 100002
                        If iUpdateType = 9 Then
                            sCondition = " Where JDeptID = 0"
                        Else
                            iUpdateType = 14
                            sCondition = " Where JDeptID = " & CStr(UpDataSet.Tables(0).Rows(0).Item("JDeptID")) & " and JBillInfoID = " & CStr(UpDataSet.Tables(0).Rows(0).Item("JBillInfoID")) & " and JMonthNO = " & CStr(UpDataSet.Tables(0).Rows(0).Item("JMonthNO")) & " and JYear=" & CStr(UpDataSet.Tables(0).Rows(0).Item("JYear"))
                        End If
                    Case 101001
                        iUpdateType = 3
                        If UpDataSet.Tables.Count > 1 Then '带有序号的
                            sCondition = UpDataSet.Tables(1).Rows(0).Item("sCondition")
                            UpDataSet.Tables.RemoveAt(1)
                        End If
                    Case 101002
                        iUpdateType = 3
                        sCondition = " Where JDeptID =" & UpDataSet.Tables(0).Rows(0).Item("JDeptID") & " and year(JDate) = year('" & UpDataSet.Tables(0).Rows(0).Item("JDate") & "') and " & " month(JDate) = month('" & UpDataSet.Tables(0).Rows(0).Item("JDate") & "') "
                    Case 102001
                        If iUpdateType = 5 Then
                        Else
                            sCondition = " Where JID = -66"
                            iUpdateType = 12
                        End If
                    Case 103001, 103007
                        sCondition = " where JGoodsID = " & iVID
                        iUpdateType = 31
                    Case 103002
                        sCondition = " where JSupplyID = " & iVID
                        iUpdateType = 32
                    Case 103003
                        sCondition = " where JAccountID = " & iVID
                        iUpdateType = 33
                    Case 103004
                        sCondition = " where JPromoSaleID = " & iVID
                        iUpdateType = 34
                    Case 103005
                        sCondition = " Where JBillID =" & iVID
                        iUpdateType = 35
                    Case 103006
                        sCondition = " Where JSaveCardClassID =" & iVID
                        iUpdateType = 36
                    Case 104001 To 104020, 104022, 104023
                        sCondition = ""
                        iUpdateType = 5
                    Case 105001
                        iUpdateType = 6
                        sCondition = " Where JDeptID = -66"
                        sVTableName = "TBillNumber"
                        UpDataSet.Tables(0).TableName = sVTableName
                    Case 106001 To 106022, 106035, 106036, 106037, 106038, 106039, 106041, 106042, 106047, 106048, 106049, 106050, 106051, 106052, 106054, 103008, 106059, 106057, 106060, 106061, 106062, 106064, 108009, 108010, 108011, 108012, 108013, 108014, 108016, 106066, 106031, 106032, 106072
                        iUpdateType = 3
                        sCondition = ""
                    Case 106043
                        iUpdateType = 16
                        If UpDataSet.Tables(0).Rows.Count > 0 Then
                            sCondition = " where JBillID in " & oSystemLogic.PConDataColValToArray(UpDataSet.Tables(0), "JBillID")
                        End If
                    Case 107001, 107002
                        iUpdateType = 7
                        sCondition = ""
                    Case 106055
                        sCondition = ""
                        iUpdateType = 9
                    Case Else
                        If sVTableName Like "tmp*" Then
                            iUpdateType = 3
                            sCondition = ""
                            Exit Sub
                        End If
                        If iUpdateType = 5 Then
                            Select Case iTableID
                                Case 108001 To 108010, 104021
                                    Exit Sub
                            End Select
                        End If
                        If Right$(sVTableName, 4) = "Grid" Or Right$(sVTableName, 7) = "GridAux" Then
                            iUpdateType = 13
                            sCondition = " Where JBillID =" & iVID
                            Exit Sub
                        End If
                        '//////////////////////////////////////////
                        objRow = UpDataSet.Tables(0).Rows(0)
                        If objRow.RowState <> System.Data.DataRowState.Deleted Then
                            If objRow.Item("JID") Is System.DBNull.Value Then
                                iUpdateType = 1
                                sCondition = " Where JID = -66"
                                Select Case iTableID
                                    Case 109001
                                        iUpdateType = 11
                                    Case 108004
                                        iUpdateType = 111
                                    Case 108005
                                        iUpdateType = 112
                                End Select
                            Else
                                iUpdateType = 2
                                iVID = objRow.Item("JID")
                                sCondition = " Where JID = " & iVID
                            End If
                        End If
                End Select
                Exit While
            End While
        End If
    End Sub

#End Region

End Class
