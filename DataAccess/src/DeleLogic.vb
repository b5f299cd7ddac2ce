' Checks whether a record can be deleted and, if nothing blocks it, deletes it inside one database
' transaction, reporting the outcome through the shared iDBID code. PDeleWithChk is the entry
' point: it passes iDALPara to PBuildString, asks PDelePreChk whether other tables still refer to
' the ID, then builds a Where clause and hands it to PDelete. PDelePreChk picks its queries by
' function ID and counts matching rows with PFindRecord. The PFindInAll helpers run one condition
' across a fixed group of tables. A refused check or a failed delete leaves a negative iDBID,
' which PDeleWithChk returns; success returns 1.
Option Strict Off
Option Explicit On
Imports SystemShare.ExceptionForBusiness
''' <summary>
''' Works on shared state it does not declare itself, chiefly objConnection, objTrans, MyDataSet and
''' the iDBID status code. The public methods read and overwrite that state, so after any call iDBID
''' holds the outcome of that call until the next one replaces it.
''' </summary>
Public Class DeleLogic : Inherits TransBasic : Implements SystemShare.IDeleLogic
    ''' <summary>
    ''' Returns iDBID after the whole check-then-delete sequence. A negative PBuildString result
    ''' comes back unchanged, a refused pre-check returns the code PDelePreChk stored, a failed
    ''' PDelete gives -25004, and success gives 1. Example: iFunctionID 30900, sField "JID",
    ''' Tablename "TGoods", iDeleID 42 runs the TGoods-related checks, builds " Where JID = 42",
    ''' and, because the table is TGoods, PDelete also removes the TMultiunit and TAuxRelationManual
    ''' rows with JGoodsID = 42.
    ''' </summary>
    Public Function PDeleWithChk(ByVal iFunctionID As Integer, ByVal sField As String, ByVal Tablename As String, ByVal iDeleID As Integer, ByVal iDALPara As Integer()) As Integer Implements SystemShare.IDeleLogic.PDeleWithChk
        Dim iReturn As Integer
        Dim sDeleCondition As String
        Dim bReturn As Boolean
        ' PBuildString gets iDALPara first. A negative result stops the sequence before any query
        ' or delete runs, and that negative value becomes the return code.
        iReturn = PBuildString(iDALPara)
        If iReturn < 0 Then
            iDBID = iReturn
        Else
            ' When PDelePreChk returns False it has already stored its refusal code in iDBID.
            ' Nothing here overwrites that code, so it is what PDeleWithChk returns.
            bReturn = PDelePreChk(iFunctionID, iDeleID)
            If bReturn = True Then
                ' iDeleID is an Integer joined in without quotes, so sField must name a numeric
                ' column of Tablename. The clause keeps the same leading " Where " form as the
                ' conditions PDelePreChk builds.
                sDeleCondition = " Where " & sField & " = " & iDeleID
                bReturn = PDelete(Tablename, sDeleCondition, iDALPara)
                If bReturn = True Then
                    iDBID = 1
                Else
                    ' PDelete also stores -25004 itself when an exception forces a rollback.
                    ' Setting it here covers the other False path, an early PBuildString failure
                    ' inside PDelete, which returns without touching iDBID.
                    iDBID = -25004
                End If
            End If
        End If
        PDeleWithChk = iDBID
    End Function
    ''' <summary>
    ''' Deletes the rows of sVTableName that match sVDeleteCondition, plus dependent rows when the
    ''' table is TGoods or TFixAsset, all inside one transaction. Returns True on success. It
    ''' returns False without opening the connection when PBuildString fails, and returns False
    ''' after a rollback when any delete throws. The dependent tables are reached by rewriting the
    ''' text JID in the condition, so the cascade lands on the intended foreign-key column only when
    ''' the caller's condition filters on JID.
    ''' </summary>
    Public Function PDelete(ByVal sVTableName As String, ByVal sVDeleteCondition As String, ByVal iDALPara As Integer()) As Boolean Implements SystemShare.IDeleLogic.PDelete
        Dim iReturn As Integer
        Dim ex As Exception
        Dim sCon As String
        Dim sCon1 As String
        ' The default is True, so every path except the two failure paths below reports success.
        PDelete = True

        ' PDelete can be called directly through IDeleLogic, so it runs PBuildString itself. A
        ' negative result returns False before the connection is opened, and iDBID is left as it
        ' was.
        iReturn = PBuildString(iDALPara)
        If iReturn < 0 Then
            PDelete = False
            Exit Function
        End If

        ' Open sits outside the Try. If opening fails, the exception goes to the caller and skips
        ' the rollback, the status code and the Finally close below.
        objConnection.Open()
        Try
            ' The transaction is kept in the shared objTrans field. The main delete runs first and
            ' the dependent deletes after it, and Commit is reached only if none of them throws.
            objTrans = objConnection.BeginTransaction()
            PDeleteByCommand(sVTableName, sVDeleteCondition)
            If sVTableName = "TGoods" Then
                ' Replace changes every occurrence of the text JID. For example " Where JID = 42"
                ' becomes " Where JGoodsID = 42", and that clause is then used for the TMultiunit
                ' and TAuxRelationManual deletes.
                sCon = sVDeleteCondition.Replace("JID", "JGoodsID")
                PDeleteByCommand("TMultiunit", sCon)
                PDeleteByCommand("TAuxRelationManual", sCon)

            End If
            If sVTableName = "TFixAsset" Then
                ' The same rewrite for fixed assets: " Where JID = 7" becomes " Where JFixAssetID
                ' = 7" for the TFixAssetAcc and TFixAssetAccHist deletes. A table name matches at
                ' most one of the two If blocks, so at most one cascade runs.
                sCon1 = sVDeleteCondition.Replace("JID", "JFixAssetID")
                PDeleteByCommand("TFixAssetAcc", sCon1)
                PDeleteByCommand("TFixAssetAccHist", sCon1)
            End If
            objTrans.Commit()
        Catch ex
            ' The rollback comes first, then the status code and the False result.
            ' PSqlExceptionHandle receives the full ex.ToString text, which includes the stack
            ' trace.
            PRollbackTrans()
            iDBID = -25004
            PDelete = False
            PSqlExceptionHandle(ex.ToString)
        Finally
            ' The connection is closed on the success path and on the exception path. The early
            ' PBuildString exit returns before Open, so it needs no close.
            objConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Uses iFunctionID to choose which tables must have no rows referring to iDeleID. Each check
    ''' builds a Where clause on the column of the referring table and calls PFindRecord, treating
    ''' any count above zero as a reference. On the first blocking hit it normally returns False
    ''' with a negative iDBID. Function IDs that no Case lists fall through and return True without
    ''' any query. The codes are chosen per hit: -25101 mostly for child rows found by JParentID,
    ''' -25102 mostly for master-data links, -25103 for bill and grid links, -25104 for
    ''' TStockAcc/TStockAccHist, -25105 for TPayCollectAcc/TPayCollectAccHist/TLoanConsAcc, and
    ''' -25106 for the 30165–30168, 30210, 30222 and 30773 cases.
    ''' </summary>
    Public Function PDelePreChk(ByVal iFunctionID As Integer, ByVal iDeleID As Integer) As Boolean Implements SystemShare.IDeleLogic.PDelePreChk
        Dim iResult As Integer
        Dim sDeleCondition As String
        Dim bResult As Boolean
        ' True is the default. An unlisted iFunctionID, or a case whose queries all count zero,
        ' therefore allows the delete.
        PDelePreChk = True
        Select Case iFunctionID
            Case 30210 ' 科目
                '科目与自定义账本
                sDeleCondition = " Where JAux1 = " & iDeleID
                ' PFindRecord is given a derived table instead of a table name. The JAux1 columns
                ' of three tables are stacked with union all and aliased a, so one " Where JAux1 =
                ' n" query covers all three. Example: with iDeleID 15 the check hits if TAccGrid,
                ' taccountacc or taccountacchist has any row with JAux1 = 15.
                iResult = PFindRecord("(select JAux1 from TAccGrid " & _
                                                " union all select JAux1 from taccountacc " & _
                                                " union all select JAux1 from taccountacchist" & _
                                                ") as a ", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25106
                    PDelePreChk = False
                    Exit Function
                End If
            Case 30222 ' 银行科目归类
                sDeleCondition = " Where JClassID= " & iDeleID
                ' The same derived-table form with a single source. Only JClassID is selected,
                ' which is the only column the condition needs.
                iResult = PFindRecord("(select  JClassID from TAccount ) as a ", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25106
                    PDelePreChk = False
                    Exit Function
                End If
            Case 30773 ' 判断相关单据
                ' One JFixAssetID clause is reused for four tables, checked in the order
                ' TFixAssetChangeBill, TFixAssetDecrease, TFixAssetWorkload and TDepreciation. The
                ' first table with a match ends the check with -25106, and later tables are not
                ' queried.
                sDeleCondition = " where JFixAssetID = " & iDeleID
                bResult = PFindRecord("TFixAssetChangeBill", sDeleCondition) > 0
                If bResult = True Then
                    iDBID = -25106
                    PDelePreChk = False
                    Exit Function
                Else
                    bResult = PFindRecord("TFixAssetDecrease", sDeleCondition) > 0
                    If bResult = True Then
                        iDBID = -25106
                        PDelePreChk = False
                        Exit Function
                    Else
                        bResult = PFindRecord("TFixAssetWorkload", sDeleCondition) > 0
                        If bResult = True Then
                            iDBID = -25106
                            PDelePreChk = False
                            Exit Function
                        Else
                            bResult = PFindRecord("TDepreciation", sDeleCondition) > 0
                            If bResult = True Then
                                iDBID = -25106
                                PDelePreChk = False
                                Exit Function
                            End If
                        End If
                    End If
                End If
            ' The cases from here to 30168 each make one query with -25106 on a hit. 30165, 30166
            ' and 30168 check TFixAsset on JFixClassID, JAddID and JUseStateID, while 30167 checks
            ' TFixAssetDecrease on JDecreaseID.
            Case 30165 ' 固定资产类别
                sDeleCondition = " where JFixClassID = " & iDeleID
                bResult = PFindRecord("TFixAsset", sDeleCondition) > 0
                If bResult = True Then
                    iDBID = -25106
                    PDelePreChk = False
                    Exit Function

                End If
            Case 30166 ' 增加方式
                sDeleCondition = " where JAddID = " & iDeleID
                bResult = PFindRecord("TFixAsset", sDeleCondition) > 0
                If bResult = True Then
                    iDBID = -25106
                    PDelePreChk = False
                    Exit Function

                End If
            Case 30167 ' 减少方式 
                sDeleCondition = " where JDecreaseID = " & iDeleID
                bResult = PFindRecord("TFixAssetDecrease", sDeleCondition) > 0
                If bResult = True Then
                    iDBID = -25106
                    PDelePreChk = False
                    Exit Function

                End If
            Case 30168 ' 使用状况 
                sDeleCondition = " where JUseStateID = " & iDeleID
                bResult = PFindRecord("TFixAsset", sDeleCondition) > 0
                If bResult = True Then
                    iDBID = -25106
                    PDelePreChk = False
                    Exit Function

                End If
            ' One case serves two function IDs, so both get the same two checks: TClassRelation by
            ' JClassID first, then TGoods. Either hit gives -25102.
            Case 30010, 30030 ' 商品分类 辅助属性分类
                ' 商品分类与辅助属性分类
                sDeleCondition = " Where JClassID = " & iDeleID
                iResult = PFindRecord("TClassRelation", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25102
                    PDelePreChk = False
                    Exit Function
                Else
                    ' 商品分类与商品
                    sDeleCondition = " Where JAuxClass1 = " & iDeleID & " or JAuxClassID2 =" & iDeleID
                    iResult = PFindRecord("TGoods", sDeleCondition)
                    If iResult > 0 Then
                        iDBID = -25102
                        PDelePreChk = False
                        Exit Function
                    End If
                End If

            ' A four-step chain on the first attribute column. TClassRelation by JBasicID, then
            ' TGoodsAux and TAuxRelationManual by JAuxAttID1, each return -25102 on a hit. The
            ' final scan over the auxiliary grid and account tables returns -25103.
            Case 30020 ' 辅助属性基本项
                ' 辅助属性分类与辅助属性分类
                sDeleCondition = " Where JBasicID = " & iDeleID
                iResult = PFindRecord("TClassRelation", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25102
                    PDelePreChk = False
                    Exit Function
                Else
                    ' 辅助属性基本项与辅助属性
                    sDeleCondition = " Where JAuxAttID1 = " & iDeleID
                    iResult = PFindRecord("TGoodsAux", sDeleCondition)
                    If iResult > 0 Then
                        iDBID = -25102
                        PDelePreChk = False
                        Exit Function
                    Else
                        '辅助关联手工定义
                        sDeleCondition = " Where JAuxAttID1 = " & iDeleID
                        iResult = PFindRecord("TAuxRelationManual", sDeleCondition)
                        If iResult > 0 Then
                            iDBID = -25102
                            PDelePreChk = False
                            Exit Function
                        Else
                            sDeleCondition = " Where JAuxAttID1 = " & iDeleID
                            ' PFindInAllGridAux applies this JAuxAttID1 clause to eight tables, so
                            ' every one of them must have that column.
                            bResult = PFindInAllGridAux(sDeleCondition)
                            If bResult = True Then
                                iDBID = -25103
                                PDelePreChk = False
                                Exit Function
                            End If
                        End If
                    End If
                End If

            ' This case repeats the 30020 chain step for step. The TClassRelation check is the
            ' same, but the remaining three steps use JAuxAttID2 instead of JAuxAttID1.
            Case 30040 ' 辅助属性基本项
                ' 辅助属性分类与辅助属性分类
                sDeleCondition = " Where JBasicID = " & iDeleID
                iResult = PFindRecord("TClassRelation", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25102
                    PDelePreChk = False
                    Exit Function
                Else
                    ' 辅助属性基本项与辅助属性
                    sDeleCondition = " Where JAuxAttID2 = " & iDeleID
                    iResult = PFindRecord("TGoodsAux", sDeleCondition)
                    If iResult > 0 Then
                        iDBID = -25102
                        PDelePreChk = False
                        Exit Function
                    Else
                        '辅助关联手工定义
                        sDeleCondition = " Where JAuxAttID2 = " & iDeleID
                        iResult = PFindRecord("TAuxRelationManual", sDeleCondition)
                        If iResult > 0 Then
                            iDBID = -25102
                            PDelePreChk = False
                            Exit Function
                        Else
                            sDeleCondition = " Where JAuxAttID2 = " & iDeleID
                            bResult = PFindInAllGridAux(sDeleCondition)
                            If bResult = True Then
                                iDBID = -25103
                                PDelePreChk = False
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Case 30600 ' 银行分类
                ' 银行基本项,银行
                sDeleCondition = " Where JParentID = " & iDeleID
                ' Rows in TBasicSort whose JParentID is this ID end the check at once with -25101,
                ' before any link query runs.
                bResult = PFindRecord("TBasicSort", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25101
                    Exit Function
                End If

                sDeleCondition = " Where JClassID = " & iDeleID
                ' A TGoods hit sets False and -25102 but does not exit, so the TGoodsClassDisc
                ' query still runs. Nothing sets the result back to True, so the method still
                ' returns False with -25102 whichever of the two tables matched.
                iResult = PFindRecord("TGoods", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25102
                    PDelePreChk = False
                End If

                sDeleCondition = " Where JClassID = " & iDeleID
                iResult = PFindRecord("TGoodsClassDisc", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25102
                    PDelePreChk = False
                    Exit Function
                End If
            Case 30400 ' 客户分类
                ' 客户基本项,
                sDeleCondition = " Where JParentID = " & iDeleID
                ' 30400 and 30500 run identical checks. TBasicSort child rows are checked first
                ' and give -25101; TSupClient rows with this JClassID are checked second and give
                ' -25102.
                iResult = PFindRecord("TBasicSort", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25101
                    PDelePreChk = False
                    Exit Function
                Else
                    ' 客户分类与客户
                    sDeleCondition = " Where JClassID = " & iDeleID
                    iResult = PFindRecord("TSupClient", sDeleCondition)
                    If iResult > 0 Then
                        iDBID = -25102
                        PDelePreChk = False
                        Exit Function
                    End If
                End If
            Case 30500 ' 供应商分类
                ' 供应商基本项,
                sDeleCondition = " Where JParentID = " & iDeleID
                iResult = PFindRecord("TBasicSort", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25101
                    PDelePreChk = False
                    Exit Function
                Else
                    ' 客户分类与客户
                    sDeleCondition = " Where JClassID = " & iDeleID
                    iResult = PFindRecord("TSupClient", sDeleCondition)
                    If iResult > 0 Then
                        iDBID = -25102
                        PDelePreChk = False
                        Exit Function
                    End If
                End If
            Case 30300 ' 地区
                ' 地区与商品,客户,供应商
                sDeleCondition = " Where JParentID = " & iDeleID
                iResult = PFindRecord("TBasicSort", sDeleCondition)
                If iResult > 0 Then
                    PDelePreChk = False
                    iDBID = -25101
                    Exit Function
                Else
                    ' For this case the second check uses TSupClient.JAreaID rather than a class
                    ' column. TBasicSort children are still checked first.
                    sDeleCondition = " Where JAreaID = " & iDeleID
                    iResult = PFindRecord("TSupClient", sDeleCondition)
                    If iResult > 0 Then
                        iDBID = -25102
                        PDelePreChk = False
                        Exit Function
                    End If
                End If
            Case 30650 ' 开户银行分类
                ' Same shape as the other TBasicSort cases: child rows give -25101, and TBank rows
                ' with this JClassID give -25102.
                sDeleCondition = " Where JParentID = " & iDeleID
                iResult = PFindRecord("TBasicSort", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25101
                    PDelePreChk = False
                    Exit Function
                Else
                    sDeleCondition = " Where JClassID = " & iDeleID
                    iResult = PFindRecord("TBank", sDeleCondition)
                    If iResult > 0 Then
                        iDBID = -25102
                        PDelePreChk = False
                        Exit Function
                    End If
                End If

            Case 31200 ' 操作人
                ' 操作人与单据
                sDeleCondition = " Where JHandleID = " & iDeleID
                bResult = PFindInAllBill(sDeleCondition)
                If bResult = True Then
                    iDBID = -25103
                    PDelePreChk = False
                End If
                '操作人与pos机单据
                sDeleCondition = " Where JHandleID = " & iDeleID
                iResult = PFindRecord("TPosBill", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25103
                    PDelePreChk = False
                End If
                sDeleCondition = " Where JHandleID = " & iDeleID
                iResult = PFindRecord("TPosBillHist", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25103
                    PDelePreChk = False
                End If
                sDeleCondition = " Where JHandleID = " & iDeleID
                iResult = PFindRecord("TPosGrid", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25103
                    PDelePreChk = False
                End If
                sDeleCondition = " Where JHandleID = " & iDeleID
                iResult = PFindRecord("TPosGridHist", sDeleCondition)
                If iResult > 0 Then
                    iDBID = -25103
                    PDelePreChk = False
                End If
            ' Three function IDs share these checks. ID 1 is refused with -25112 before any query
            ' runs. Otherwise TDepartment children come first (-25101), then TStock, TSupClient
            ' and TEmployee rows by JDeptID (-25102), then bill tables (-25103).
            Case 30100, 30130, 30135 ' 部门
                ' 部门与员工,部门树,单据
                If iDeleID = 1 Then
                    iDBID = -25112
                    PDelePreChk = False
                Else
                    sDeleCondition = " Where JParentID = " & iDeleID
                    bResult = PFindRecord("TDepartment", sDeleCondition) > 0
                    If bResult = True Then
                        iDBID = -25101
                        PDelePreChk = False
                    Else
                        ' This one JDeptID clause is reused for TStock, TSupClient, TEmployee and
                        ' the PFindInAllBill scan, so every table involved needs a JDeptID column.
                        sDeleCondition = " Where JDeptID = " & iDeleID
                        bResult = PFindRecord("TStock", sDeleCondition) > 0
                        If bResult = True Then
                            iDBID = -25102
                            PDelePreChk = False
                        Else
                            bResult = PFindRecord("TSupClient", sDeleCondition) > 0
                            If bResult = True Then
                                iDBID = -25102
                                PDelePreChk = False
                            Else
                                bResult = PFindRecord("TEmployee", sDeleCondition) > 0
                                If bResult = True Then
                                    iDBID = -25102
                                    PDelePreChk = False
                                Else
                                    bResult = PFindInAllBill(sDeleCondition)
                                    If bResult = True Then
                                        PDelePreChk = False
                                        iDBID = -25103
                                        Exit Function
                                    Else
                                        sDeleCondition = " Where JDeptID = " & iDeleID
                                        bResult = PFindRecord("TStockIOBill", sDeleCondition) > 0
                                        If bResult = True Then
                                            PDelePreChk = False
                                            iDBID = -25103
                                            Exit Function
                                        Else
                                            sDeleCondition = " Where JDeptID = " & iDeleID
                                            bResult = PFindRecord("TIncomeExpensesBill", sDeleCondition) > 0
                                            If bResult = True Then
                                                PDelePreChk = False
                                                iDBID = -25103
                                                Exit Function
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Case 30710 ' 银行档案
                ' 银行帐户,银行流水
                sDeleCondition = " Where JBankID = " & iDeleID
                ' PFindInAllBank runs the JBankID clause against nine tables and stops at the
                ' first match. No Exit Function is needed because this is the last statement of
                ' the case.
                bResult = PFindInAllBank(sDeleCondition)
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                End If
            ' Refuses ID 1 with -25112, like the department case, and then runs a similar chain
            ' without the TStock and TSupClient steps. It queries TDepartment by JParentID and the
            ' other tables by JDeptID, in each case using the ID being deleted.
            Case 30101 ' 员工
                ' 员工与单据
                If iDeleID = 1 Then
                    iDBID = -25112
                    PDelePreChk = False
                Else
                    sDeleCondition = " Where JParentID = " & iDeleID
                    bResult = PFindRecord("TDepartment", sDeleCondition) > 0
                    If bResult = True Then
                        iDBID = -25101
                        PDelePreChk = False
                    Else
                        sDeleCondition = " Where JDeptID = " & iDeleID
                        bResult = PFindRecord("TEmployee", sDeleCondition) > 0
                        If bResult = True Then
                            iDBID = -25102
                            PDelePreChk = False
                        Else
                            bResult = PFindInAllBill(sDeleCondition)
                            If bResult = True Then
                                PDelePreChk = False
                                iDBID = -25103
                                Exit Function
                            Else
                                sDeleCondition = " Where JDeptID = " & iDeleID
                                bResult = PFindRecord("TStockIOBill", sDeleCondition) > 0
                                If bResult = True Then
                                    PDelePreChk = False
                                    iDBID = -25103
                                    Exit Function
                                Else
                                    sDeleCondition = " Where JDeptID = " & iDeleID
                                    bResult = PFindRecord("TIncomeExpensesBill", sDeleCondition) > 0
                                    If bResult = True Then
                                        PDelePreChk = False
                                        iDBID = -25103
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Case 30200 ' 仓库档案
                ' 仓库与帐簿,出入库单
                sDeleCondition = " Where JStockID = " & iDeleID
                ' The order decides the reported code. A TStockAcc hit returns -25104 before the
                ' bill scan can return -25103.
                bResult = PFindRecord("TStockAcc", sDeleCondition) > 0
                If bResult = True Then
                    iDBID = -25104
                    PDelePreChk = False
                    Exit Function

                End If

                bResult = PFindInAllBill(sDeleCondition)
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function

                End If

                ' A TPosPara row with JParaOrderID 1 and a JPara equal to this ID also blocks the
                ' delete. This is the last check in the case, so leaving out Exit Function changes
                ' nothing.
                sDeleCondition = " Where JParaOrderID =1 and JPara = " & iDeleID
                bResult = PFindRecord("TPosPara", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                End If
            Case 30900 ' 商品档案
                ' 商品与帐簿,出入库单
                sDeleCondition = " Where JGoodsID = " & iDeleID
                bResult = PFindRecord("TStockAcc", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25104
                    Exit Function

                End If
                bResult = PFindRecord("TStockAccHist", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25104
                    Exit Function

                End If

                bResult = PFindInAllGrid(sDeleCondition)
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function

                End If
                sDeleCondition = " Where JGoodsID = " & iDeleID
                iResult = PFindRecord("TPosGrid", sDeleCondition)
                If iResult > 0 Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If
                iResult = PFindRecord("TPosGridHist", sDeleCondition)
                If iResult > 0 Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If
            Case 30700 ' 客户档案
                ' 客户与商品,单据
                sDeleCondition = " Where JSupClientID = " & iDeleID
                bResult = PFindRecord("TGoods", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25102
                    Exit Function
                Else
                    bResult = PFindRecord("TPayCollectAcc", sDeleCondition) > 0
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25105
                        Exit Function
                    Else
                        bResult = PFindRecord("TPayCollectAccHist", sDeleCondition) > 0
                        If bResult = True Then
                            PDelePreChk = False
                            iDBID = -25105
                            Exit Function
                        Else
                            bResult = PFindRecord("TPayCollectBill", sDeleCondition) > 0
                            If bResult = True Then
                                PDelePreChk = False
                                iDBID = -25103
                                Exit Function
                            Else
                                bResult = PFindRecord("TLoanConsAcc", sDeleCondition) > 0
                                If bResult = True Then
                                    PDelePreChk = False
                                    iDBID = -25105
                                    Exit Function
                                Else
                                    bResult = PFindInAllBill(sDeleCondition)
                                    If bResult = True Then
                                        PDelePreChk = False
                                        iDBID = -25103
                                        Exit Function
                                    Else
                                        bResult = PFindRecord("TPosBill", sDeleCondition) > 0
                                        If bResult = True Then
                                            PDelePreChk = False
                                            iDBID = -25103
                                            Exit Function
                                        Else
                                            bResult = PFindRecord("TPosBillHist", sDeleCondition) > 0
                                            If bResult = True Then
                                                PDelePreChk = False
                                                iDBID = -25103
                                                Exit Function
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            Case 30800 ' 供应商档案
                ' 供应商与商品,单据
                sDeleCondition = " Where JSupClientID = " & iDeleID
                bResult = PFindRecord("TGoods", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25102
                    Exit Function
                Else
                    bResult = PFindRecord("TPayCollectAcc", sDeleCondition) > 0
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25105
                        Exit Function
                    Else
                        bResult = PFindRecord("TLoanConsAcc", sDeleCondition) > 0
                        If bResult = True Then
                            PDelePreChk = False
                            iDBID = -25105
                            Exit Function
                        Else
                            bResult = PFindInAllBill(sDeleCondition)
                            If bResult = True Then
                                PDelePreChk = False
                                iDBID = -25103
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Case 31100 ' 结算方式
                ' Eight tables are checked by JSettlementID in nested Else branches, and the first
                ' hit gives -25103. The first three branches have no Exit Function, but nothing
                ' after them runs in any case.
                sDeleCondition = " Where JSettlementID = " & iDeleID
                bResult = PFindRecord("TPayCollectBill", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                Else
                    bResult = PFindRecord("TInComeExpensesBill", sDeleCondition) > 0
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25103
                    Else
                        bResult = PFindRecord("TBankIOBill", sDeleCondition) > 0
                        If bResult = True Then
                            PDelePreChk = False
                            iDBID = -25103
                        Else
                            bResult = PFindRecord("TPosCollectGrid", sDeleCondition) > 0
                            If bResult = True Then
                                PDelePreChk = False
                                iDBID = -25103
                                Exit Function
                            Else
                                bResult = PFindRecord("TPosCollectGridHist", sDeleCondition) > 0
                                If bResult = True Then
                                    PDelePreChk = False
                                    iDBID = -25103
                                    Exit Function
                                Else
                                    bResult = PFindRecord("TPreCollect", sDeleCondition) > 0
                                    If bResult = True Then
                                        PDelePreChk = False
                                        iDBID = -25103
                                        Exit Function
                                    Else
                                        bResult = PFindRecord("TSaveCollectGrid", sDeleCondition) > 0
                                        If bResult = True Then
                                            PDelePreChk = False
                                            iDBID = -25103
                                            Exit Function
                                        Else
                                            bResult = PFindRecord("TSaveCardSaleCollGrid", sDeleCondition) > 0
                                            If bResult = True Then
                                                PDelePreChk = False
                                                iDBID = -25103
                                                Exit Function
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Case 31201 ' 顾客
                ' These checks are sequential rather than nested. Each hit exits at once with
                ' -25103, so the first table that matches decides the result.
                sDeleCondition = " Where JCustomID = " & iDeleID
                bResult = PFindRecord("TPosBill", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If

                bResult = PFindRecord("TPosBillHist", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If

                ' Only collection-grid rows whose JSettlementID equals the JID of the
                ' TPosSettlement row with JMarkID=5 count. The = comparison needs that subquery to
                ' return a single value.
                sDeleCondition = " Where JSaveCardID = " & iDeleID & _
                    " and JSettlementID = (select JID from TPosSettlement where JMarkID=5)"
                bResult = PFindRecord("TPosCollectGrid", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                Else
                    sDeleCondition = " Where JSaveCardID = " & iDeleID & _
                        " and JSettlementID = (select JID from TPosSettlement where JMarkID=5)"
                    bResult = PFindRecord("TPosCollectGridHist", sDeleCondition) > 0
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25103
                        Exit Function
                    End If
                End If

                ' Three checks follow, each on a different column name for the same ID:
                ' JMemberCardID in TStockIOBill, JSaveCardID in TSaveBill and JMemCardID in
                ' TIntegralRealizeBill.
                sDeleCondition = " Where JMemberCardID = " & iDeleID
                bResult = PFindRecord("TStockIOBill", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If

                ' TSaveBill rows count here only with JCardType=2. Case 30760 below checks the
                ' same column with JCardType=1.
                sDeleCondition = " Where JCardType=2 and JSaveCardID = " & iDeleID
                bResult = PFindRecord("TSaveBill", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If

                sDeleCondition = " Where JMemCardID = " & iDeleID
                bResult = PFindRecord("TIntegralRealizeBill", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If

                ' TSaveCardSaleBill is matched on JCardID, and only rows with JCardType 1 count.
                sDeleCondition = " Where JCardType= 1 and JCardID = " & iDeleID
                bResult = PFindRecord("TSaveCardSaleBill", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If
            Case 30610 ' 收支项目分类
                ' 收支项目分类与收支,单据
                sDeleCondition = " Where JParentID = " & iDeleID
                bResult = PFindRecord("TIncomeExpenses", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25101
                    Exit Function
                Else
                    ' 收支项目分类与收支,单据
                    sDeleCondition = " Where JClassID = " & iDeleID
                    bResult = PFindRecord("TIncomeExpensesGrid", sDeleCondition) > 0
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25103
                        Exit Function
                    Else
                        ' 收支项目分类与收支,单据
                        sDeleCondition = " Where JExpensesID = " & iDeleID
                        bResult = PFindRecord("TInOneAccGrid", sDeleCondition) > 0
                        If bResult = True Then
                            PDelePreChk = False
                            iDBID = -25103
                            Exit Function
                        End If
                    End If
                End If

            Case 30720 ' 收支项目
                ' 收支项目分类与收支,单据
                sDeleCondition = " Where JInOneAccID = " & iDeleID
                bResult = PFindRecord("TInOneAccGrid", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If
            Case 30730 ' 收支项目
                ' 收支项目分类与收支,单据
                sDeleCondition = " Where JInOneAccID = " & iDeleID
                bResult = PFindRecord("TInOneAccGrid", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                Else
                    sDeleCondition = " Where JInOneAccID = " & iDeleID
                    bResult = PFindRecord("TInOneAccBill", sDeleCondition) > 0
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25103
                        Exit Function
                    End If
                End If
            Case 80103 ' 审核人
                ' 审核人与单据
                If iDeleID = 1 Then
                    PDelePreChk = False
                    iDBID = -25111
                Else
                    sDeleCondition = " Where JInputrID = " & iDeleID & _
                " or JChkrID = " & iDeleID
                    bResult = PFindInAllBill(sDeleCondition)
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25103
                        Exit Function
                    Else
                        sDeleCondition = " Where JInputrID = " & iDeleID
                        bResult = PFindInAllBillUse(sDeleCondition)
                        If bResult = True Then
                            PDelePreChk = False
                            iDBID = -25103
                            Exit Function
                        End If
                    End If
                End If

            Case 80101 ' 用户组
                ' 用户组与用户
                sCmdText = "Select * From TUserGroup Where JID = " & iDeleID
                sVTableName = "TUserGroup"
                PSelect()
                ' Rows(0) is read without checking the row count, so the group row must exist.
                ' Option Strict Off lets the Object from Item be compared with 10 through late
                ' binding.
                If MyDataSet.Tables(0).Rows(0).Item("JID") <= 10 Then
                    PDelePreChk = False
                    iDBID = -25111
                Else
                    sDeleCondition = " Where JUserGroupID = " & iDeleID
                    bResult = PFindRecord("TUser", sDeleCondition) > 0
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25101
                    End If
                End If

            Case 20001 ' 机器
                ' 机器与pos机单据
                sDeleCondition = " Where JMachineID = " & iDeleID
                bResult = PFindRecord("TPosBill", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25102
                    Exit Function
                Else
                    bResult = PFindRecord("TPosBillHist", sDeleCondition) > 0
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25102
                        Exit Function
                    End If
                End If
            Case 30620 ' 会员卡类别
                ' 会员卡类别与会员卡
                sDeleCondition = " Where JCardClassID = " & iDeleID
                bResult = PFindRecord("TMemberCard", sDeleCondition) > 0
                If bResult = True Then
                    iDBID = -25102
                    PDelePreChk = False
                End If
            Case 30760 ' 充值卡类别
                ' 充值卡类别与Pos单据历史
                sDeleCondition = " Where JSaveCardID = " & iDeleID & _
                    " and JSettlementID = (select JID from TPosSettlement where JMarkID=1)"
                bResult = PFindRecord("TPosCollectGrid", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                Else
                    bResult = PFindRecord("TPosCollectGridHist", sDeleCondition) > 0
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25103
                        Exit Function
                    Else
                        sDeleCondition = " Where JCardType=1 and JSaveCardID = " & iDeleID
                        bResult = PFindRecord("TSaveBill", sDeleCondition) > 0
                        If bResult = True Then
                            PDelePreChk = False
                            iDBID = -25103
                            Exit Function
                        End If
                    End If
                End If
            Case 30770 ' 账户
                ' 账户与帐簿，科目单据
                sDeleCondition = " Where JAccID = " & iDeleID
                bResult = PFindRecord("TAccGrid", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                Else
                    sDeleCondition = " Where JAccID = " & iDeleID
                    bResult = PFindRecord("TAccountAcc", sDeleCondition) > 0
                    If bResult = True Then
                        PDelePreChk = False
                        iDBID = -25103
                        Exit Function
                    Else
                        ' Only TFinancePara rows whose JID is 41006 or 41007 are examined. Either
                        ' row blocks the delete when its JPara equals this ID.
                        sDeleCondition = " Where (JID=41006 or JID=41007) and JPara = " & iDeleID
                        bResult = PFindRecord("TFinancePara", sDeleCondition) > 0
                        If bResult = True Then
                            PDelePreChk = False
                            iDBID = -25103
                            Exit Function
                        End If
                    End If
                End If
            Case 30160 ' 出入库
                ' 出入库方式与出入库单
                sDeleCondition = " Where JOpertype = " & iDeleID
                bResult = PFindRecord("TStockIOBill", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function

                End If
            Case 30180 ' 发票
                ' 发票与核销分录
                sDeleCondition = " Where JItemID = " & iDeleID
                bResult = PFindRecord("TVerifyGrid", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function

                End If
            Case 30184 ' 币种
                ' 币种与出入库单
                sDeleCondition = " Where JCurrencyID = " & iDeleID
                bResult = PFindRecord("TStockIOBill", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If
            Case 30188 ' 物料
                ' 物料与商品
                sDeleCondition = " Where JMaterialID = " & iDeleID
                bResult = PFindRecord("TGoods", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If
            Case 30120 ' 滑尖
                ' 滑尖与商品
                sDeleCondition = " Where JHuaJianID = " & iDeleID
                bResult = PFindRecord("TGoods", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If
            Case 30195 ' 交易方式
                ' 交易方式与出入库单
                sDeleCondition = " Where JUseID <>-1 and JPurchSaleMethod = " & iDeleID
                bResult = PFindRecord("TStockIOBill", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If
            Case 30622 ' 会员卡种类
                ' 会员卡种类与业务单据
                sDeleCondition = " Where JCardClassID= " & iDeleID
                bResult = PFindRecord("TSaveCard", sDeleCondition) > 0
                If bResult = True Then
                    PDelePreChk = False
                    iDBID = -25103
                    Exit Function
                End If
        End Select
    End Function
    ''' <summary>
    ''' Returns True at the first of nine tables with a row matching the clause, and False only
    ''' after all nine count zero. The order of the tables affects how many queries run, not the
    ''' result.
    ''' </summary>
    Private Function PFindInAllBank(ByVal sDeleCondition As String) As Boolean
        PFindInAllBank = True
        If PFindRecord("TBankAcc", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TBankAccHist", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TBankIOBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TIncomeExpensesBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TInOneAccBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TPayCollectAccGrid", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TPayCollectBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TPreCollect", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TShiftClrBill", sDeleCondition) > 0 Then Exit Function
        PFindInAllBank = False
    End Function

    ''' <summary>
    ''' Uses the same short-circuit pattern over twelve tables. Case 80103 calls it with a JInputrID
    ''' clause, so every listed table, TMemberCard included, is queried on that column.
    ''' </summary>
    Private Function PFindInAllBillUse(ByVal sDeleCondition As String) As Boolean
        PFindInAllBillUse = True
        If PFindRecord("TAccBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TBankIOBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TPayCollectBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TSaveBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TBankTransBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TConstructionBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TIncomeExpensesBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TInOneAccBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TInvoiceBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TMemberCard", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TPosBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TPosBillHist", sDeleCondition) > 0 Then Exit Function
        PFindInAllBillUse = False
    End Function

    ''' <summary>
    ''' A short-circuit scan over five bill tables. Callers pass clauses on JHandleID, JDeptID,
    ''' JStockID, JSupClientID, or JInputrID combined with JChkrID, so each of the five tables must
    ''' have whichever column is used.
    ''' </summary>
    Private Function PFindInAllBill(ByVal sDeleCondition As String) As Boolean
        PFindInAllBill = True
        If PFindRecord("TPayCollectBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TStockIOBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TOrderBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TAdjBill", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TInventTableBill", sDeleCondition) > 0 Then Exit Function
        PFindInAllBill = False
    End Function
    ''' <summary>
    ''' Scans six grid tables, including TPosGrid and TPosGridHist, and returns True at the first
    ''' match. Case 30900 calls it with a JGoodsID clause.
    ''' </summary>
    Public Function PFindInAllGrid(ByVal sDeleCondition As String) As Boolean
        PFindInAllGrid = True
        If PFindRecord("TStockIOGrid", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TOrderGrid", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TAdjGrid", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TInventTableGrid", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TPosGrid", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TPosGridHist", sDeleCondition) > 0 Then Exit Function
        PFindInAllGrid = False
    End Function
    ''' <summary>
    ''' Scans eight tables with the same short-circuit pattern. Cases 30020 and 30040 call it with a
    ''' JAuxAttID1 or JAuxAttID2 clause, so each table must have the column used.
    ''' </summary>
    Private Function PFindInAllGridAux(ByVal sDeleCondition As String) As Boolean
        PFindInAllGridAux = True
        If PFindRecord("TStockIOGridAux", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TStockAuxAcc", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TInventTableGrid", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TStockAuxAccHist", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TPosGrid", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TPosGridHist", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TContractGridAux", sDeleCondition) > 0 Then Exit Function
        If PFindRecord("TOrderGridAux", sDeleCondition) > 0 Then Exit Function
        PFindInAllGridAux = False
    End Function
End Class
