Imports SystemShare
''' <summary>
''' Month and year close and reopen for the inventory and finance ledgers. Each public entry builds
''' its own connection and transaction, and registers the account set in TransBasic.iTransAccID for
''' the length of the call.
''' </summary>
Public Class TransAccount
    Inherits DataAccess.TransBill
    Implements ITransAccount
    Private oClientLog As ClientLog
    '-----------------------------ITransAccount成员-----------------------------
    Public Function PUnChkAccSet(ByVal iDALPara() As Integer) As Boolean Implements ITransAccount.PUnChkAccSet
        ' Reopens an account set in the settings file. It loads SAccUnitSet.xml, finds the row
        ' whose JAccountSetID equals iDALPara(0), sets its JStateID to 0 and writes the whole
        ' DataSet back. It returns False when the file yields Nothing or no row matches. Only the
        ' first matching row is changed, and no database connection is involved.
        Dim bResult As Boolean = False

        Dim myDs As DataSet = oTransXml.PReadXml("SAccUnitSet.xml")
        If myDs IsNot Nothing Then
            ' The filter is built by joining the integer ID into the text, so iDALPara must hold
            ' at least one element; an empty array throws here instead of returning False.
            Dim myRows As DataRow() = myDs.Tables(0).Select("JAccountSetID = " & iDALPara(0))
            If myRows.Length > 0 Then
                myRows(0)("JStateID") = 0
                ' AcceptChanges clears the pending edit state in memory, so the DataSet handed to
                ' PWriteXml carries no modified-row marks.
                myDs.AcceptChanges()
                oTransXml.PWriteXml("SAccUnitSet.xml", myDs)
                bResult = True
            End If
        End If


        Return bResult
    End Function

    ''' <summary>
    ''' Paired with PDelTableTransAccID, which every caller runs in its Finally.
    ''' </summary>
    Protected Function PGetTransAccID(ByVal iAccID As Integer) As Boolean
        ' Returns whatever PAddIntToArray reports. Every call site in this class ignores the
        ' result, so a failed registration does not stop a close or reopen.
        Return SystemLogic.PAddIntToArray(iAccID, TransBasic.iTransAccID)
    End Function
    Protected Sub PDelTableTransAccID(ByVal iAccID As Integer)
        Dim bResult As Boolean

        ' The removal result stays in bResult only; the Sub gives nothing back, so callers in
        ' their Finally blocks never learn whether the ID was present.
        bResult = SystemLogic.PDelIntFromArray(iAccID, TransBasic.iTransAccID)

    End Sub

    ''' <summary>
    ''' Returns the result code as text: "1" on success, the negative code otherwise. sRetError
    ''' carries bill codes or the exception text. Returns from failed checks inside the Try skip
    ''' Commit; the Finally still removes the account-set ID and closes the connection.
    ''' </summary>
    Public Function PCarryOverAcc(ByVal iDALPara() As Integer, ByRef sRetError As String) As String Implements ITransAccount.PCarryOverAcc
        ' iResult starts at 1 and is returned unchanged only when every check passes and Commit is
        ' reached.
        Dim iResult As Integer = 1
        Dim iRetSysID As Integer
        Dim myDs As DataSet
        ' Refused with -25226 before any connection is built.
        If SystemPara.bServerTry Then
            iResult = -25226
            ' The function is declared As String, so the Integer code is returned as its text:
            ' -25226 comes back as "-25226".
            Return iResult
        End If
        '得到数据库连接字符串及建立数据库连接字符串
        iRetSysID = PBuildString(iDALPara)
        ' A negative value from PBuildString is passed back as the result. The Try is never
        ' entered, so no connection is opened and the Finally does not run.
        If iRetSysID < 0 Then
            iResult = iRetSysID
            Return iResult
        End If

        Try
            objConnection.Open()
            ' Every read and write below runs between this BeginTransaction and the Commit near
            ' the end. An exception at any step reaches the Catch, which calls PRollbackTrans.
            objTrans = objConnection.BeginTransaction

            ' The ID stays in TransBasic.iTransAccID for the whole call. The Finally removes it on
            ' every path, early returns included.
            PGetTransAccID(iDALPara(0))

            '结账检测条件
            If PChkPosDayClear() = False Then
                ' The checks run in a fixed order: open-month POS bills, unchecked bills, zero
                ' sale cost prices, then the carry-over conditions. The first failure decides the
                ' code, and the later checks are not run.
                iResult = -25222
                Return iResult
            End If
            If PChkBillChecked() = False Then
                iResult = -25216
                Return iResult
            End If
            Dim sSaleBillCostPrice As String
            ''检测销售单成本价是否为0
            sSaleBillCostPrice = PChkSaleBillCostPrice()
            ' A non-empty string is the list of bill codes that have a zero-cost line, each
            ' followed by a comma. It goes to the caller through sRetError.
            If sSaleBillCostPrice <> "" Then
                iResult = -25215
                sRetError = sSaleBillCostPrice
                Return iResult
            End If
            Dim sRetchk As String
            ' PCheckCarryOverCondition writes iResult through its ByRef parameter only when a
            ' check fails. On failure iResult already holds one of -25248 to -25251 when returned
            ' below; when all checks pass it stays 1 and the text is empty.
            sRetchk = PCheckCarryOverCondition(iResult)
            If sRetchk <> "" Then
                sRetError = sRetchk
                Return iResult
            End If

            ' sCmdText is shared state read by PUpdateByCmd, so each assignment must come directly
            ' before its call. These procedures run in a fixed sequence inside the transaction.
            sCmdText = "exec CCostPriceToTable"
            PUpdateByCmd()

            sCmdText = "exec CUpdatePriceCarryMonth"
            PUpdateByCmd()


            ' Int(iVerID / 10) drops the last digit: iVerID 63 gives 6.3, truncated to 6. Only
            ' group 6 runs PCurStockaccAux, and only group 5 carries batch accounts.
            If Int(iVerID / 10) = 6 Then
                sCmdText = "exec PCurStockaccAux"
                PUpdateByCmd()
            End If
            '批次存货的期末账结转到下一期 20161107
            If Int(iVerID / 10) = 5 Then
                PCarryStockBatchAcc()
            End If
            ' On this path the stock account is carried by the CCurStockacc procedure after the
            ' optional auxiliary and batch steps. The other ledgers are carried in this class
            ' through PCarryAcc and PCarryAccNotQty.
            sCmdText = "exec CCurStockacc"
            PUpdateByCmd()
            ' TLoanConsAcc is carried with quantities and amounts. The three ledgers that follow
            ' are carried with amounts only.
            PCarryAcc("TLoanConsAcc", "VCurLoanConsAcc")
            ' TPayCollectAcc is passed as both table and source name. PCarryAccNotQty treats that
            ' source name as the signal to gather balances through CPayCollectAccGather instead of
            ' reading a view.
            PCarryAccNotQty("TPayCollectAcc", "TPayCollectAcc")
            PCarryAccNotQty("TBankAcc", "VCurBankAcc")
            PCarryAccNotQty("TInOneAcc", "VCurInOneAcc")
            '软件变4S经销存，产品档案条码有用到序列号，所以需处理当前序列号
            If Int(iVerID / 10) = 3 Or Int(iVerID / 10) = 9 Then
                ' Current product codes are processed only when the version group is 3 or 9 and
                ' bOutPCodeWithoutChk is also 0.
                If bOutPCodeWithoutChk = 0 Then
                    sCmdText = "exec PCurProductCode"
                    PUpdateByCmd()
                End If
            End If



            sCmdText = "exec CCurMemberacc"
            PUpdateByCmd()
            '更新日期
            myDs = PSelectDS("TSystemPara", " Where JID = 41007 or JID =41006 order by JID")
            ' The query orders by JID, so Rows(0) is 41006 and receives the year, and Rows(1) is
            ' 41007 and receives the month. Both rows must exist or Rows(1) throws. Closing month
            ' 12 of year Y writes Y + 1 and 1; closing month 7 writes Y and 8.
            If iCurrMonth = 12 Then
                myDs.Tables(0).Rows(1)("JPara") = 1
                myDs.Tables(0).Rows(0)("JPara") = iCurrYear + 1
            Else
                myDs.Tables(0).Rows(1)("JPara") = iCurrMonth + 1
                myDs.Tables(0).Rows(0)("JPara") = iCurrYear
            End If
            ' The period parameters are saved before the in-memory fields move, so the year-end
            ' bill-number step below still sees the closing year in iCurrYear.
            PUpdateByBuildCommand(myDs)
            '年结，单据编号处理
            If iCurrMonth = 12 Then
                ' PBillNumberByCarryYearData must run before iCurrYear is incremented, because it
                ' selects and deletes rows by the closing year and writes rows for that year plus
                ' two.
                PBillNumberByCarryYearData()
                ' Updating iCurrMonth and iCurrYear keeps this instance in step with the
                ' parameters just saved for any code that runs after it.
                iCurrMonth = 1
                iCurrYear = iCurrYear + 1
            Else
                iCurrMonth = iCurrMonth + 1
                iCurrYear = iCurrYear
            End If

            '删除3个月之前的日志
            sCmdText = " Delete from TInformtext where DATEDIFF(month, JSenderDate, getdate()) >3"
            ' The notice purge runs inside the same transaction, so an exception before Commit
            ' undoes it together with the carry-over.
            PUpdateByCmd()

            ' Only the path without an early return reaches Commit. The returns above leave the
            ' transaction uncommitted and go straight to the Finally.
            objTrans.Commit()
        Catch ex As Exception
            ' Any exception rolls back the work and replaces iResult with -25014, which is also
            ' stored in iDBID. The full exception text is returned in sRetError and passed to
            ' PSqlExceptionHandle.
            PRollbackTrans()
            iDBID = -25014
            iResult = iDBID
            sRetError = ex.ToString
            PSqlExceptionHandle(ex.ToString)

        Finally
            '释放内存，操作完毕后，尽快关闭连接
            PDelTableTransAccID(iDALPara(0))

            objConnection.Close()
        End Try
        Return iResult
    End Function
    '结账时进销存的先进先出处理 20160504
    Public Function PCarryOverAccByFirstIn(ByVal iDALPara() As Integer, ByRef sRetError As String) As String Implements ITransAccount.PCarryOverAccByFirstIn
        ' Same close as PCarryOverAcc, but bills are costed first-in first-out. The inbound and
        ' outbound queue, the initial queue table and the current stock-account queue are prepared
        ' before this object's connection opens. Inside the transaction, bill costs are written
        ' from those queues and the stock and queue accounts are carried from the temporary tables
        ' whose names end with iDALPara(2).
        Dim iResult As Integer = 1
        Dim iRetSysID As Integer
        ' QueryData is a separate object created here. Its three calls below take iDALPara and all
        ' run before objConnection is opened in this function.
        Dim oQueryData As New DataAccess.QueryData
        Dim myDs As DataSet
        Dim myDsStockQueueAcc As DataSet
        If SystemPara.bServerTry Then
            iResult = -25226
            Return iResult
        End If
        '得到数据库连接字符串及建立数据库连接字符串
        iRetSysID = PBuildString(iDALPara)
        If iRetSysID < 0 Then
            iResult = iRetSysID
            Return iResult
        End If
        '获取当月的出入库队列，没有的创建
        myDs = oQueryData.PRunProc("CGoodsIOQueue", " * ", " where year(JBillDate)*100 + month(JBillDate) = " & iCurrYear * 100 + iCurrMonth, iDALPara, False)
        ' The queue filter keeps bills whose year * 100 + month equals the closing period; for
        ' year Y month 3 both sides are Y * 100 + 3. A Nothing result stops the close with -25027,
        ' and the Try is never entered.
        If myDs Is Nothing Then
            iResult = -25027 '生成出入库队列失败！
            Return iResult
        End If
        '获取当月的初始化数据表
        myDsStockQueueAcc = oQueryData.PSelectIntoDataset1("TStockQueueAcc", "", iDALPara, False)
        ' TStockQueueAcc is read as the initial queue. Its Tables(0) is later passed to
        ' PWriteCostPriceToBillByFirstIn as the price table, and myDs as the queue table.
        If myDsStockQueueAcc Is Nothing Then
            iResult = -25028 '获取初始存队列失败！
            Return iResult
        End If

        '生成出入库队列失败！-25027
        '获取初始存货队列失败！'-25028
        '生成期初结存队列失败！'-25029


        '创建当月存货结存账中队列
        If oQueryData.PCreateCurStockAccQueue(iCurrYear, iCurrMonth, "", True, iDALPara) < 0 Then
            ' PCreateCurStockAccQueue receives the closing year and month. Any negative result
            ' aborts with -25029 before a connection is opened here.
            iResult = -25029 '生成期初结存队列失败！
            Return iResult
        End If


        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction

            ' From here the checks, codes and early returns are the same as in PCarryOverAcc.
            PGetTransAccID(iDALPara(0))

            '结账检测条件
            If PChkPosDayClear() = False Then
                iResult = -25222
                Return iResult
            End If
            If PChkBillChecked() = False Then
                iResult = -25216
                Return iResult
            End If
            Dim sSaleBillCostPrice As String
            ''检测销售单成本价是否为0
            sSaleBillCostPrice = PChkSaleBillCostPrice()
            If sSaleBillCostPrice <> "" Then
                iResult = -25215
                sRetError = sSaleBillCostPrice
                Return iResult
            End If
            Dim sRetchk As String
            sRetchk = PCheckCarryOverCondition(iResult)
            If sRetchk <> "" Then
                sRetError = sRetchk
                Return iResult
            End If

            '把单据的成本价处理好(先进先出处理)
            PWriteCostPriceToBillByFirstIn(myDs.Tables(0), myDsStockQueueAcc.Tables(0), iDALPara)
            ' myDs still holds the CGoodsIOQueue result for the cost step above. It is replaced by
            ' the TSystemPara rows further down, so the cost step must stay before that reuse. In
            ' group 6 the auxiliary stock account is carried through PCarryAcc here, where
            ' PCarryOverAcc runs PCurStockaccAux instead.
            If Int(iVerID / 10) = 6 Then
                PCarryAcc("TStockAuxAcc", "VAuxCurStockAcc")
            End If
            '批次存货的期末账结转到下一期 20161107
            If Int(iVerID / 10) = 5 Then
                PCarryStockBatchAcc()
            End If

            ' The stock account is carried from the table suffixed with iDALPara(2); the queue
            ' merge below uses the same suffix.
            PCarryAcc("TStockAcc", "tmpTStockAcc_" & iDALPara(2))

            ' The loan ledger is carried between the stock account and the queue merge. The merge
            ' reads the temporary queue table with the same iDALPara(2) suffix as the stock
            ' account.
            PCarryAcc("TLoanConsAcc", "VCurLoanConsAcc")
            '把队列账处理到下个月账中
            PMergeTmpStockQueueAccToCurMonth("tmpTStockQueueAcc_" & iDALPara(2))


            ' The amount-only ledgers follow in the same order as in PCarryOverAcc.
            PCarryAccNotQty("TPayCollectAcc", "TPayCollectAcc")
            PCarryAccNotQty("TBankAcc", "VCurBankAcc")
            PCarryAccNotQty("TInOneAcc", "VCurInOneAcc")
            '软件变4S经销存，产品档案条码有用到序列号，所以需处理当前序列号
            If Int(iVerID / 10) = 3 Or Int(iVerID / 10) = 9 Then
                If bOutPCodeWithoutChk = 0 Then
                    sCmdText = "exec PCurProductCode"
                    PUpdateByCmd()
                End If
            End If

            sCmdText = "exec CCurMemberacc"
            PUpdateByCmd()
            '更新日期
            myDs = PSelectDS("TSystemPara", " Where JID = 41007 or JID =41006 order by JID")
            ' Reassigning myDs drops the queue data, which is not read again after the bill costs
            ' are written.
            If iCurrMonth = 12 Then
                myDs.Tables(0).Rows(1)("JPara") = 1
                myDs.Tables(0).Rows(0)("JPara") = iCurrYear + 1
            Else
                myDs.Tables(0).Rows(1)("JPara") = iCurrMonth + 1
                myDs.Tables(0).Rows(0)("JPara") = iCurrYear
            End If
            PUpdateByBuildCommand(myDs)
            '年结，单据编号处理
            If iCurrMonth = 12 Then
                ' The bill-number step must see the closing year in iCurrYear, so it comes before
                ' the fields advance, as in PCarryOverAcc.
                PBillNumberByCarryYearData()
                iCurrMonth = 1
                iCurrYear = iCurrYear + 1
            Else
                iCurrMonth = iCurrMonth + 1
                iCurrYear = iCurrYear
            End If

            '删除3个月之前的日志
            sCmdText = " Delete from TInformtext where DATEDIFF(month, JSenderDate, getdate()) >3"
            PUpdateByCmd()

            objTrans.Commit()
        Catch ex As Exception
            ' Failures use the same -25014 code and sRetError text as PCarryOverAcc.
            PRollbackTrans()
            iDBID = -25014
            iResult = iDBID
            sRetError = ex.ToString
            PSqlExceptionHandle(ex.ToString)

        Finally
            '释放内存，操作完毕后，尽快关闭连接
            PDelTableTransAccID(iDALPara(0))

            objConnection.Close()
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Finance month close, in this order: fixed-asset checks, voucher checks, opening-balance
    ''' check, then carry account balances, fixed-asset account, fixed-asset updates, and finally
    ''' the period date. Any negative iResult from a check returns without Commit.
    ''' </summary>
    Public Function PCarryOverFinanceAcc(ByRef sRetError As String, ByVal iDALPara() As Integer) As Integer Implements ITransAccount.PCarryOverFinanceAcc

        Dim iResult As Integer = 1
        Dim iRetSysID As Integer
        Dim myDs As DataSet
        If SystemPara.bServerTry Then
            iResult = -25226
            Return iResult
        End If
        '得到数据库连接字符串及建立数据库连接字符串
        iRetSysID = PBuildStringForFinace(iDALPara)
        ' Finance closes build their connection through PBuildStringForFinace instead of
        ' PBuildString. A negative result is returned before any connection is opened.
        If iRetSysID < 0 Then
            iResult = iRetSysID
            Return iResult
        End If

        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction

            PGetTransAccID(iDALPara(0))

            '固定资产按结账更新
            iResult = PChkFixAssetByCarryMonth()
            ' A negative code from the fixed-asset checks, such as -60955 or -60813, is returned
            ' unchanged and skips every later step.
            If iResult < 0 Then
                Return iResult
            End If

            '检查凭证是否作废标记或所属部门没有结转损益凭证
            Dim strBillMark As String
            ' Any non-empty text stops the close with -25240, including the text "-25240" returned
            ' for unreviewed vouchers.
            strBillMark = PChkFinaceBillMarked()
            If strBillMark <> "" Then
                sRetError = strBillMark '需要处理的
                iResult = -25240
                Return iResult
            End If
            '余额对比是否有误
            If PChkFinaceBalanceByBeginTerm() = False Then
                ' PChkFinaceBalanceByBeginTerm checks anything only while TAccountAccHist is
                ' empty. After the first finance close it returns True, so -25243 can only come
                ' from the first close.
                iResult = -25243
                Return iResult
            End If

            ' Balances are carried while iCurrMonth and iCurrYear still name the closing period.
            ' The view filter and the next-period stamps in PCarryAccByFinace both depend on them.
            PCarryAccByFinace("TAccountAcc", "VCurAccountAcc")

            '固定资产按结账更新
            PCarryAccByFixAsset()
            '固定资产按结账更新
            PFixAssetByCarryMonth()

            '更新日期
            myDs = PSelectDS("TFinancePara", " Where JID = 41009 or JID =41010 order by JID")
            ' Finance keeps its period in TFinancePara under 41009 and 41010. Ordered by JID,
            ' Rows(0) receives the year and Rows(1) the month, the same layout as TSystemPara.
            If iCurrMonth = 12 Then
                myDs.Tables(0).Rows(1)("JPara") = 1
                myDs.Tables(0).Rows(0)("JPara") = iCurrYear + 1
            Else
                myDs.Tables(0).Rows(1)("JPara") = iCurrMonth + 1
                myDs.Tables(0).Rows(0)("JPara") = iCurrYear
            End If
            PUpdateByBuildCommand(myDs)
            '年结，单据编号处理
            If iCurrMonth = 12 Then
                ' PAccBillNumberByCarryYearData reads and deletes voucher numbers by the closing
                ' year, so it must run before iCurrYear advances.
                PAccBillNumberByCarryYearData()
                iCurrMonth = 1
                iCurrYear = iCurrYear + 1
            Else
                iCurrMonth = iCurrMonth + 1
                iCurrYear = iCurrYear
            End If
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25014
            iResult = iDBID
            sRetError = ex.ToString
            PSqlExceptionHandle(ex.ToString)

        Finally
            '释放内存，操作完毕后，尽快关闭连接
            PDelTableTransAccID(iDALPara(0))

            objConnection.Close()
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Returns 1 or the first failing code. If any asset was entered before the current month,
    ''' depreciation for this month must exist (-60955), and that failure skips the voucher checks.
    ''' Otherwise no row may have JAccJID = 0 among this month's depreciation (-60813), additions
    ''' with JAddType = 1 (-60814), decreases (-60815) and class changes (-60816), checked in that
    ''' order.
    ''' </summary>
    Private Function PChkFixAssetByCarryMonth() As Integer
        Dim iResult As Integer = 1
        Dim i As Integer
        Dim myDs As DataSet

        '1.新增期初的值为1，新增不是期初的为2，
        myDs = PSelectWithTrans("Select top 1 JID from TFixAsset Where year(JInAccDate)*100+month(JInAccDate)<" & iCurrYear * 100 + iCurrMonth)
        '1.1有E期初的值,当前年月没有进行折旧
        If myDs.Tables(0).Rows.Count > 0 Then
            myDs = PSelectWithTrans(" Select Top 1 * from TDepreciation Where JYear =" & iCurrYear & " and JMonth =" & iCurrMonth)
            If myDs.Tables(0).Rows.Count = 0 Then
                iResult = -60955 '您还有固定资产未折旧
                GoTo L0
            End If
        End If

        '直接按文档检测
        myDs = PSelectWithTrans("Select Top 1 * from TDepreciation Where JAccJID =0 and JYear =" & iCurrYear & " and JMonth =" & iCurrMonth)
        ' Each query uses Top 1 because only existence matters. JAccJID = 0 marks a row that has
        ' no voucher yet, and the nested Else chain stops at the first table that still has one.
        If myDs.Tables(0).Rows.Count > 0 Then
            iResult = -60813 '资产折旧还没生成凭证
        Else

            '1).当前月新增
            myDs = PSelectWithTrans("Select Top 1 * from TFixAsset Where JAddType=1 and JAccJID =0 and year(JInAccDate)*100+month(JInAccDate)= " & iCurrYear * 100 + iCurrMonth)
            If myDs.Tables(0).Rows.Count > 0 Then
                iResult = -60814 '当前月份新增固定资产科目没生成凭证
            Else
                '2).当前月减少
                myDs = PSelectWithTrans("Select Top 1 * from TFixAssetDecrease Where JAccJID =0 and year(JBillDate)*100+month(JBillDate)= " & iCurrYear * 100 + iCurrMonth)
                If myDs.Tables(0).Rows.Count > 0 Then
                    iResult = -60815 '当前月份减少固定资产科目没生成凭证
                Else
                    '3).当前月分类变更生成后的科目
                    myDs = PSelectWithTrans("Select Top 1 * from TFixAssetChangeBill Where JAccJID =0 and year(JBillDate)*100+month(JBillDate)= " & iCurrYear * 100 + iCurrMonth)
                    If myDs.Tables(0).Rows.Count > 0 Then
                        iResult = -60816 '当前月份分类变更科目没生成凭证
                    Else

                    End If
                End If
            End If

        End If
L0:
        Return iResult
    End Function
    ''' <summary>
    ''' Reopening is refused with -60812 while any depreciation row exists for the open month.
    ''' </summary>
    Private Function PChkFixAssetByBackMonth() As Integer
        Dim iResult As Integer = 1
        Dim i As Integer
        Dim myDs As DataSet
        ' iCurrMonth here is still the open month, because the caller runs this check before any
        ' period value changes.
        myDs = PSelectWithTrans("Select Top 1 * from TDepreciation Where JYear =" & iCurrYear & " and JMonth =" & iCurrMonth)
        If myDs.Tables(0).Rows.Count > 0 Then
            iResult = -60812 '该月已被折旧，反结账失败！请对该月终止折旧，并删除折旧记录。
        End If

        Return iResult
    End Function
    ''' <summary>
    ''' Month-close effects on fixed assets; PFixAssetByBackMonth reverses them for the reopened
    ''' month.
    ''' </summary>
    Private Sub PFixAssetByCarryMonth()
        '当前月新增的单据，更新JAddType

        sCmdText = "Update TFixAsset set JAddType=2 where JAddType=1 and year(JInAccDate)*100+month(JInAccDate)= " & iCurrYear * 100 + iCurrMonth
        ' Assets entered in the closing month go from JAddType 1 to 2, so they no longer count as
        ' current-month additions. PFixAssetByBackMonth sets them back to 1 for the reopened
        ' month.
        PUpdateByCmd()
        '2)固定资产折旧更新，
        sCmdText = "Update TFixAsset set JDepreciationAmt=JDepreciationAmt +isnull(a.JAmt,0.0)," _
                & "JNetAmt=JNetAmt-isnull(a.JAmt,0.0) from TFixAsset  left outer join " _
                & "(select JFixAssetID,sum(JDepreciationAmt) as JAmt from TDepreciation " _
                & "where JYear =" & iCurrYear & " and JMonth =" & iCurrMonth & " group by JFixAssetID) as a " _
                & "on TFixAsset.JID =a.JFixAssetID"
        ' The left outer join keeps assets with no depreciation in the month, and isnull turns
        ' their missing sum into 0.0, so their values stay the same. Example: two rows of 30 and
        ' 20 for one asset add 50 to JDepreciationAmt and take 50 from JNetAmt.
        PUpdateByCmd()
        '3)减少的更新JIsCleanup=1
        sCmdText = "Update TFixAsset set JIsCleanup=1 where JID in (select JFixAssetID from TFixAssetDecrease Where year(JBillDate)*100+month(JBillDate)= " & iCurrYear * 100 + iCurrMonth & ")"
        ' Every asset with a decrease bill dated in the closing month is flagged JIsCleanup = 1.
        PUpdateByCmd()
    End Sub
    ''' <summary>
    ''' iCurrMonth is the open month, so the reopened month is the one before it. Month 1 of year Y
    ''' goes back to month 12 of Y - 1.
    ''' </summary>
    Private Sub PFixAssetByBackMonth()
        Dim iFrom As Integer
        Dim iYearFrom As Integer
        If iCurrMonth = 1 Then
            iYearFrom = iCurrYear - 1
            iFrom = 12
        Else
            iYearFrom = iCurrYear
            iFrom = iCurrMonth - 1
        End If
        '当前月新增的单据，更新JAddType
        sCmdText = "Update TFixAsset set JAddType=1 where (year(JInAccDate)*100+month(JInAccDate))= " & iYearFrom * 100 + iFrom
        ' Every asset entered in the reopened month gets JAddType 1 again, reversing the 1-to-2
        ' step of the close.
        PUpdateByCmd()
        '2)固定资产折旧更新，
        sCmdText = "Update TFixAsset set JDepreciationAmt=JDepreciationAmt -isnull(a.JAmt,0.0)," _
                & "JNetAmt=JNetAmt+isnull(a.JAmt,0.0) from TFixAsset  left outer join " _
                & "(select JFixAssetID,sum(JDepreciationAmt) as JAmt from TDepreciation " _
                & "where JYear =" & iYearFrom & " and JMonth =" & iFrom & " group by JFixAssetID) as a " _
                & "on TFixAsset.JID =a.JFixAssetID"
        ' Subtracting the same summed TDepreciation amounts reverses the close: an asset that
        ' gained 50 loses 50 of JDepreciationAmt and gains 50 of JNetAmt. This depends on the
        ' reopened month's TDepreciation rows still being present.
        PUpdateByCmd()
        sCmdText = "Update TFixAsset set JIsCleanup=0 where JID in (select JFixAssetID from TFixAssetDecrease Where year(JBillDate)*100+month(JBillDate)= " & iYearFrom * 100 + iFrom & ")"
        ' Assets with a decrease bill in the reopened month return to JIsCleanup 0.
        PUpdateByCmd()

        '反结转恢复月份折旧率
        sCmdText = "Update TFixAsset set TFixAsset.JMonthDeprecRate=a.JMonthDeprecRate,JMonthDeprecAmt=a.JMonthDeprecAmt from TFixAsset  left outer join " _
                & "(select JFixAssetID,JMonthDeprecRate,JMonthDeprecAmt from TFixAssetAccHist " _
                & "where JYear =" & iYearFrom & " and JMonth =" & iFrom & ") as a " _
                & "on TFixAsset.JID =a.JFixAssetID Where TFixAsset.JID in (select JFixAssetID from TFixAssetAccHist " _
                & "where JYear =" & iYearFrom & " and JMonth =" & iFrom & ")"
        ' The outer Where limits the update to assets that have a TFixAssetAccHist row for the
        ' reopened month, so the left join never writes missing rates onto assets without history.
        PUpdateByCmd()

    End Sub

    ''按月结停用的固定资产更新相关的月折旧率，月折旧额
    Private Sub PUpdateFixAssetDeprecAmtAndRate()
        Dim myDs As DataSet
        ' Only assets with JIsCleanUp = 0 are read and recalculated.
        myDs = PSelectWithTrans("select * from TFixAsset Where JIsCleanUp =0")
        Dim bState As Object
        For Each rowFixAsset As DataRow In myDs.Tables(0).Rows
            '更新当前值
            '计算方法 0 平均使用年限 2公作量法

            bState = rowFixAsset("JDepreciationMethod")
            ' bState is an Object, so these comparisons are late-bound. Method 0 or 2 leaves the
            ' row untouched. For other methods only JDepreciationType 0 is recalculated, and type
            ' 1 changes nothing.
            If bState = 0 OrElse bState = 2 Then

            Else
                bState = rowFixAsset("JDepreciationType")
                '按月折旧额
                If bState = 0 Then

                    Dim imyDeprecaMethod As Integer = CType(rowFixAsset("JDepreciationMethod"), Integer)

                    Dim decMyOpenAmt As Decimal = CType(rowFixAsset("JOpenAmt"), Decimal)
                    Dim decMyDepAmt As Decimal = CType(rowFixAsset("JDepreciationAmt"), Decimal)
                    Dim decMyNetAmt As Decimal = CType(rowFixAsset("JNetAmt"), Decimal)
                    Dim decMySalvage As Decimal = CType(rowFixAsset("JSalvageValue"), Decimal)
                    Dim decMyRate As Decimal = CType(rowFixAsset("JSalvageRate"), Decimal)

                    Dim decMyUsMon As Decimal = CType(rowFixAsset("JUseableMonth"), Decimal)
                    Dim decMyUsedMon As Decimal = CType(rowFixAsset("JUsedMonth"), Decimal)
                    Dim decMyUsMon1 As Decimal = CType(rowFixAsset("JUseableMonth"), Decimal)
                    Dim decMyUsedMon1 As Decimal = CType(rowFixAsset("JUsedMonth"), Decimal)

                    '月折旧率
                    Dim decOldMthRate As Decimal = rowFixAsset("JMonthDeprecRate")
                    '月折旧额
                    Dim decOldMthAmt As Decimal = rowFixAsset("JMonthDeprecAmt")
                    ' The values left in decOldMthRate and decOldMthAmt after this call are what
                    ' get written back to the row. The other variables are only inputs as far as
                    ' this method is concerned.
                    SystemLogic.PDeprecMethod(CType(imyDeprecaMethod, SystemLogic.DeprectionMethod), decMyOpenAmt, decMyDepAmt, decMyNetAmt, decMySalvage, decMyRate, decMyUsMon, decMyUsedMon, decMyUsMon1, decMyUsedMon1, decOldMthRate, decOldMthAmt, SystemLogic.CalcMethod.NetAmt)

                    rowFixAsset("JMonthDeprecAmt") = decOldMthAmt
                    rowFixAsset("JMonthDeprecRate") = decOldMthRate
                ElseIf bState = 1 Then
                End If

            End If

        Next
        ' All recalculated rows are saved in one call after the loop.
        PUpdateByBuildCommand(myDs)
    End Sub
    ''' <summary>
    ''' Carry-over for amount-only accounts. Current-month rows are copied to sTName &amp; "Hist"
    ''' with JID cleared, every row of sTName is deleted, and the same rows are added back as the
    ''' next period. JEndAmt 500 becomes JOpenAmt 500 with in and out amounts 0.
    ''' </summary>
    Private Sub PCarryAccNotQty(ByVal sTName As String, ByVal sVName As String)
        '先处理得到当前月数据Hist数据表的结构索引
        Dim myDsRow As DataRow
        ' myDs holds every current row of sTName. It supplies the schema for the clone and is also
        ' the set of rows marked deleted further down.
        Dim myDs As DataSet = PSelectDSByTime(sTName, "")
        ' Clone copies structure only, so myDsNewHist starts empty with sTName's columns and table
        ' name.
        Dim myDsNewHist As DataSet = myDs.Clone
        Dim myDsCurHist As DataSet
        Dim mydsOldHist As DataSet
        '2009.2.26.带出客商二部门和收到别客商二部门的余额
        'TPayCollectAcc 收付款轧差明细账
        If sVName = "TPayCollectAcc" Then

            ' Month bounds as text. For month 2 the end is the first of month 3 minus one day,
            ' i.e. the 28th or 29th. strEndDate is a Date turned into a string, so its format
            ' follows the current culture.
            Dim strDate As String = CStr(iCurrYear) & "-" & CStr(iCurrMonth) & "-01"
            Dim dateC As Date = CDate(strDate)
            Dim dateD As Date = dateC.AddMonths(1)
            Dim strEndDate As String = dateD.AddDays(-1)
            Dim strGroupCom As String = "CPayCollectAccGather @sBeginDate ='" & strDate & "',@sEndDate='" & strEndDate & "',@sFields='JID=0,JDeptID,JSupClientID,JYear=" & CStr(iCurrYear) & ",JMonth=" & CStr(iCurrMonth) & ",JOpenAmt,JCurrentInAmt,JCurrentOutAmt,JEndAmt,JSecondDeptID as JDeptAsSupClientID'"
            ' The gather procedure's field list sets JID to 0, fixes JYear and JMonth to the
            ' closing period, and returns JSecondDeptID under the name JDeptAsSupClientID.
            myDsCurHist = PSelectWithTrans(strGroupCom)
        Else
            ' For other ledgers the source is the view, filtered to the closing year and month.
            myDsCurHist = PSelectDSByTime(sVName, " where JYear = " & iCurrYear & " and JMonth = " & iCurrMonth)
        End If

        ' Merge matches tables by name, so the source is renamed to sTName to land in the clone.
        ' MissingSchemaAction.Ignore drops columns the target lacks.
        myDsCurHist.Tables(0).TableName = sTName
        ' With preserveChanges False the source rows are merged into the empty clone. The result
        ' has sTName's columns only, whatever extra columns the source returned.
        myDsNewHist.Merge(myDsCurHist, False, MissingSchemaAction.Ignore)
        ' PMergeDS yields newly added rows with JID DBNull, so saving them inserts history rows
        ' without the source ids.
        mydsOldHist = PMergeDS(myDsNewHist)
        mydsOldHist.Tables(0).TableName = sTName & "Hist"



        ' The history copy is saved before any current row changes, so it records the closing
        ' month exactly as read from the source.
        PUpdateByBuildCommand(mydsOldHist)
        For Each myDsRow In myDs.Tables(0).Rows
            ' Delete only marks each row. The deletions reach the database with the final save,
            ' together with the inserted next-period rows.
            myDsRow.Delete()
        Next
        '利用DataSet的合并功能，先将记录入原档账
        mydsOldHist.Tables(0).TableName = sTName
        ' The carried rows come from mydsOldHist with JID DBNull and are added next to the rows
        ' marked Deleted, so one save both removes the old period and inserts the new one.
        myDs.Merge(mydsOldHist)

        For Each myDsRow In myDs.Tables(0).Rows
            ' Deleted rows are skipped because reading their current values throws.
            If myDsRow.RowState <> DataRowState.Deleted Then
                myDsRow("JOpenAmt") = myDsRow("JEndAmt")
                myDsRow("JCurrentInAmt") = 0
                myDsRow("JCurrentOutAmt") = 0
                ' A December row moves to month 1 of the next year; any other month moves to the
                ' next month of the same year.
                If iCurrMonth = 12 Then
                    myDsRow("JMonth") = 1
                    myDsRow("JYear") = iCurrYear + 1
                Else
                    myDsRow("JMonth") = iCurrMonth + 1
                    myDsRow("JYear") = iCurrYear
                End If
            End If
        Next
        ' Only these two tables are saved with iUpdateType 5 and an empty sCondition; the others
        ' are saved with whatever those fields hold.
        If sTName = "TBankAcc" Or sTName = "TInOneAcc" Then
            iUpdateType = 5
            sCondition = ""
        End If
        PUpdateByBuildCommand(myDs)
    End Sub

    ''' <summary>
    ''' Like PCarryAccNotQty but with quantities. Opening quantity and amount take the stock
    ''' quantity and amount, and current in/out quantities and amounts are zeroed.
    ''' </summary>
    Private Sub PCarryAcc(ByVal sTName As String, ByVal sVName As String)
        '先处理得到当前月数据Hist数据表的结构索引
        Dim myDsNewHist As DataSet
        Dim myDsColl As System.Data.DataRow()
        Dim myColl As Object
        ' Same steps as PCarryAccNotQty: copy the closing month from sVName into sTName & "Hist",
        ' mark all sTName rows deleted, merge the copies back and reset them as the next period.
        Dim myDs As DataSet = PSelectDSByTime(sTName, "")
        myDsNewHist = myDs.Clone
        Dim myDsCurHist As DataSet = PSelectDSByTime(sVName, " where JYear = " & iCurrYear & " and JMonth = " & iCurrMonth)
        myDsCurHist.Tables(0).TableName = sTName
        '利用DataSet的合并功能，先将记录入HIst表
        myDsNewHist.Merge(myDsCurHist, False, MissingSchemaAction.Ignore)

        Dim mydsOldHist = PMergeDS(myDsNewHist)
        mydsOldHist.Tables(0).TableName = sTName & "Hist"
        PUpdateByBuildCommand(mydsOldHist)

        For Each myDsRow As DataRow In myDs.Tables(0).Rows
            myDsRow.Delete()
        Next
        '利用DataSet的合并功能，先将记录入原档账
        mydsOldHist.Tables(0).TableName = sTName
        myDs.Merge(mydsOldHist)

        For Each myDsRow As DataRow In myDs.Tables(0).Rows
            If myDsRow.RowState <> DataRowState.Deleted Then
                ' Example: JStockQty 10 and JStockAmt 250 become JOpenQty 10 and JOpenAmt 250,
                ' with all current in and out quantities and amounts set to 0.
                myDsRow("JOpenQty") = myDsRow("JStockQty")
                myDsRow("JOpenAmt") = myDsRow("JStockAmt")
                myDsRow("JCurrentInAmt") = 0
                myDsRow("JCurrentInQty") = 0
                myDsRow("JCurrentOutAmt") = 0
                myDsRow("JCurrentOutQty") = 0
                '导入的贷款账－－－可抵消替期末成本价
                If myDsRow.Table.TableName = "TLoanConsAcc" Then
                    ' For the loan ledger, the opening cost price comes from the source row with
                    ' the same JGoodsID, JSupClientID and JOperType. A zero opening quantity or no
                    ' matching row gives 0.
                    If myDsRow("JOpenQty") = 0 Then
                        myDsRow("JOpenCostPrice") = 0
                    Else
                        Dim myDRowsLoanDebt As DataRow()
                        ' The filter is built from the carried row's values, so these three
                        ' columns must hold numbers; an empty value leaves the expression
                        ' incomplete and Select throws.
                        myDRowsLoanDebt = myDsCurHist.Tables(0).Select("JGoodsID =" & myDsRow("JGoodsID") & " and JSupClientID =" & myDsRow("JSupClientID") & " and JOperType =" & myDsRow("JOperType"))
                        If myDRowsLoanDebt Is Nothing Then
                            myDsRow("JOpenCostPrice") = 0
                        Else
                            If myDRowsLoanDebt.Length > 0 Then
                                ' When several source rows share the key, only the first match's
                                ' JStockCostPrice is used.
                                myDsRow("JOpenCostPrice") = myDRowsLoanDebt(0)("JStockCostPrice")
                            Else
                                myDsRow("JOpenCostPrice") = 0
                            End If
                        End If
                    End If

                End If
                If iCurrMonth = 12 Then
                    myDsRow("JMonth") = 1
                    myDsRow("JYear") = iCurrYear + 1
                Else
                    myDsRow("JMonth") = iCurrMonth + 1
                    myDsRow("JYear") = iCurrYear
                End If
            End If
        Next

        PUpdateByBuildCommand(myDs)
    End Sub
    ''' <summary>
    ''' Finance carry-over. In December the year totals restart as well: JYearOpenAmt takes JEndAmt
    ''' and the year debit/credit totals become 0, along with the move to month 1 of the next year.
    ''' </summary>
    Private Sub PCarryAccByFinace(ByVal sTName As String, ByVal sVName As String)
        '先处理得到当前月数据Hist数据表的结构索引
        Dim myDsNewHist As DataSet
        Dim myDsColl As System.Data.DataRow()
        Dim myColl As Object
        ' Same copy, delete and re-add pattern as PCarryAcc, but the next opening comes from the
        ' end quantity and amount.
        Dim myDs As DataSet = PSelectDSByTime(sTName, "")
        myDsNewHist = myDs.Clone
        Dim myDsCurHist As DataSet = PSelectDSByTime(sVName, " where JYear = " & iCurrYear & " and JMonth = " & iCurrMonth)
        myDsCurHist.Tables(0).TableName = sTName
        '利用DataSet的合并功能，先将记录入HIst表
        myDsNewHist.Merge(myDsCurHist, False, MissingSchemaAction.Ignore)

        Dim mydsOldHist = PMergeDS(myDsNewHist)
        mydsOldHist.Tables(0).TableName = sTName & "Hist"
        PUpdateByBuildCommand(mydsOldHist)

        For Each myDsRow As DataRow In myDs.Tables(0).Rows
            myDsRow.Delete()
        Next
        '利用DataSet的合并功能，先将记录入原档账
        mydsOldHist.Tables(0).TableName = sTName
        myDs.Merge(mydsOldHist)

        For Each myDsRow As DataRow In myDs.Tables(0).Rows
            If myDsRow.RowState <> DataRowState.Deleted Then
                ' Example: JEndQty 4 and JEndAmt 800 become JOpenQty 4 and JOpenAmt 800, and the
                ' month's debit and credit values reset to 0.
                myDsRow("JOpenQty") = myDsRow("JEndQty")
                myDsRow("JOpenAmt") = myDsRow("JEndAmt")
                myDsRow("JDebitAmt") = 0
                myDsRow("JDebitQty") = 0
                myDsRow("JCreditAmt") = 0
                myDsRow("JCreditQty") = 0
                If iCurrMonth = 12 Then
                    myDsRow("JYearOpenQty") = myDsRow("JEndQty")
                    myDsRow("JYearOpenAmt") = myDsRow("JEndAmt")
                    myDsRow("JYearDebitQty") = 0
                    myDsRow("JYearDebitAmt") = 0
                    myDsRow("JYearCreditQty") = 0
                    myDsRow("JYearCreditAmt") = 0
                    myDsRow("JMonth") = 1
                    myDsRow("JYear") = iCurrYear + 1
                Else
                    myDsRow("JMonth") = iCurrMonth + 1
                    myDsRow("JYear") = iCurrYear
                End If
            End If
        Next

        PUpdateByBuildCommand(myDs)
    End Sub
    Private Sub PCarryAccByFixAsset()

        Dim sTName As String = "TFixAssetAcc"
        Dim myDsNewHist As DataSet
        Dim myDsColl As System.Data.DataRow()
        Dim myColl As Object
        ' The table is read with plain SQL, so its name is set by hand before cloning; the
        ' carry-over pattern depends on that name.
        Dim myDs As DataSet = PSelectWithTrans("Select * from " & sTName)
        myDs.Tables(0).TableName = sTName
        myDsNewHist = myDs.Clone

        ' Begin and end are the same year-month integer, so only the closing month is summarised.
        Dim myDsCurHist As DataSet = PSelectWithTrans("exec CFixAssetAccountAcc @BeginYM =" & iCurrYear * 100 + iCurrMonth & ",@EndYM=" & iCurrYear * 100 + iCurrMonth)
        myDsCurHist.Tables(0).TableName = sTName
        '利用DataSet的合并功能，先将记录入HIst表
        myDsNewHist.Merge(myDsCurHist, False, MissingSchemaAction.Ignore)

        ' The summary rows get DBNull JID and are saved as TFixAssetAccHist before the current
        ' rows are replaced.
        Dim mydsOldHist = PMergeDS(myDsNewHist)
        mydsOldHist.Tables(0).TableName = sTName & "Hist"
        PUpdateByBuildCommand(mydsOldHist)

        For Each myDsRow As DataRow In myDs.Tables(0).Rows
            myDsRow.Delete()
        Next
        '利用DataSet的合并功能，先将记录入原档账
        mydsOldHist.Tables(0).TableName = sTName
        myDs.Merge(mydsOldHist)

        For Each myDsRow As DataRow In myDs.Tables(0).Rows
            If myDsRow.RowState <> DataRowState.Deleted Then
                ' Both the asset-cost and the depreciation columns move their end values into the
                ' next opening and clear the current-month movements.
                myDsRow("JFixAssetOpenAmt") = myDsRow("JFixAssetEndAmt")
                myDsRow("JDeprecOpenAmt") = myDsRow("JDeprecEndAmt")
                myDsRow("JFixAssetCurrentInAmt") = 0
                myDsRow("JFixAssetCurrentOutAmt") = 0
                myDsRow("JDeprecCurrentInAmt") = 0
                myDsRow("JDeprecCurrentOutAmt") = 0
                If iCurrMonth = 12 Then
                    myDsRow("JMonth") = 1
                    myDsRow("JYear") = iCurrYear + 1
                Else
                    myDsRow("JMonth") = iCurrMonth + 1
                    myDsRow("JYear") = iCurrYear
                End If
            End If
        Next

        PUpdateByBuildCommand(myDs)
    End Sub
    ''' <summary>
    ''' Runs only before any month has been closed, i.e. while TAccountAccHist is empty. For each
    ''' department the opening amounts must satisfy (class 1 JDCID 1 - class 1 JDCID -1) + class 4 =
    ''' class 2 + class 3 + class 5 JDCID -1 - class 5 JDCID 1. Example: 1000 - 400 + 100 = 300 +
    ''' 200 + 250 - 50 = 700 passes. One failing department is enough for False.
    ''' </summary>
    Private Function PChkFinaceBalanceByBeginTerm() As Boolean
        Dim bResult As Boolean = True

        Dim fAsset, fDeprec, fProfit As Object
        Dim myDs As DataSet
        Dim myRealDs As DataSet
        Dim fDebit, fCredit, fNetAmt, fCost, fIncome, fSexAmt, fSexCost As Object
        ' Top 1 on the history table is only an emptiness test. Any row at all skips the whole
        ' balance check.
        myDs = PSelectWithTrans("Select Top 1 * from TAccountAccHist")
        If myDs.Tables(0).Rows.Count = 0 Then
            myRealDs = PSelectWithTrans("Select JDeptID from TAccountAcc group by JDeptID")
            For Each myRowDept As DataRow In myRealDs.Tables(0).Rows
                ' Departments are taken from TAccountAcc, grouped so each appears once. Their
                ' amounts are then read from VAccountAcc one department at a time.
                myDs = PSelectWithTrans("Select * from VAccountAcc Where JDeptID =" & myRowDept("JDeptID"))
                fDebit = myDs.Tables(0).Compute("Sum(JOpenAmt)", "JClassID=1 and JDCID=1")
                fCredit = myDs.Tables(0).Compute("Sum(JOpenAmt)", "JClassID=1 and JDCID=-1")
                fCost = myDs.Tables(0).Compute("Sum(JOpenAmt)", "JClassID=4")
                fIncome = myDs.Tables(0).Compute("Sum(JOpenAmt)", "JClassID=2")
                fSexCost = myDs.Tables(0).Compute("Sum(JOpenAmt)", "JClassID=3 ")
                fNetAmt = myDs.Tables(0).Compute("Sum(JOpenAmt)", "JClassID=5 and JDCID=-1")
                fSexAmt = myDs.Tables(0).Compute("Sum(JOpenAmt)", "JClassID=5 and JDCID=1")
                ' Compute returns DBNull when no row matches the filter, so each missing sum
                ' becomes 0.
                If fDebit Is DBNull.Value Then fDebit = 0
                If fCredit Is DBNull.Value Then fCredit = 0
                If fCost Is DBNull.Value Then fCost = 0
                If fIncome Is DBNull.Value Then fIncome = 0
                If fSexCost Is DBNull.Value Then fSexCost = 0
                If fNetAmt Is DBNull.Value Then fNetAmt = 0
                If fSexAmt Is DBNull.Value Then fSexAmt = 0

                ' After the DBNull replacement the operands are still Objects, so the arithmetic
                ' is late-bound. The loop does not stop at the first failing department; it only
                ' keeps bResult False.
                If (fDebit - fCredit) + fCost <> fIncome + fSexCost + fNetAmt - fSexAmt Then
                    bResult = False
                End If
            Next
        End If

        Return bResult
    End Function
    ''' <summary>
    ''' Year-end voucher numbering. Both inserts have no column list, so the select order must
    ''' follow the column order of the target table. Closing year Y copies Y's rows to history, adds
    ''' rows for year Y + 2 starting at last number 0, then deletes Y's rows.
    ''' PAccBillNumberByBackCarryYearData, run in January of Y + 1, deletes exactly those Y + 2 rows
    ''' and restores Y from history.
    ''' </summary>
    Private Sub PAccBillNumberByCarryYearData()
        '当前月的单据编号存入Hist表，并将当前表改为新年份的，单据编号为零
        '先处理Hist表

        '处理Hist表
        sCmdText = " Insert into TAccBillNumberHist" & _
                    " Select JDeptID,JBillInfoID,JBillLastNO,JYear,JMonthNo" & _
                    " from TAccBillNumber Where JYear=" & iCurrYear
        PUpdateByCmd()

        sCmdText = " Insert into TAccBillNumber" & _
                " Select JDeptID,JBillInfoID,0,JMonthNo," & iCurrYear + 2 & _
                " from TAccBillNumber Where JYear=" & iCurrYear
        PUpdateByCmd()

        '同时删除当前年的记录
        sCmdText = " delete TAccBillNumber Where JYear=" & iCurrYear
        ' The delete runs last so that both inserts can still read the year-Y rows.
        PUpdateByCmd()


    End Sub
    Private Sub PAccBillNumberByBackCarryYearData()
        '删除年度多余的，增加新一年的单据编号
        sCmdText = " delete TAccBillNumber Where JYear=" & iCurrYear + 1
        PUpdateByCmd()

        sCmdText = " Insert into TAccBillNumber" & _
                " Select JDeptID,JBillInfoID,JBillLastNO,JMonthNo,JYear" & _
                " from TAccBillNumberHist Where JYear=" & iCurrYear - 1
        ' Restored rows keep their old JBillLastNO, so voucher numbering for the reopened year
        ' continues from the value saved at the close.
        PUpdateByCmd()

        '处理Hist表
        sCmdText = " delete TAccBillNumberHist Where JYear=" & iCurrYear - 1
        ' The history rows for that year are removed after the reload, so a later year-end close
        ' can copy them again without leaving duplicates.
        PUpdateByCmd()

    End Sub
    ''' <summary>
    ''' Same year-end scheme for bill numbers. The insert has no column list, so the select order
    ''' must follow the table's column order. The rows for year Y + 2 written here are the ones
    ''' PBillNumberByBackCarryYearData deletes when reopening January of Y + 1.
    ''' </summary>
    Private Sub PBillNumberByCarryYearData()
        '先处理Hist表
        sCmdText = " Insert into TBillNumberHist" & _
                    " Select JDeptID,JBillInfoID,JBillLastNO,JMonthNo,JYear" & _
                    " from TBillNumber Where JYear=" & iCurrYear
        PUpdateByCmd()

        sCmdText = " Insert into TBillNumber" & _
                " Select JDeptID,JBillInfoID,0,JMonthNo," & iCurrYear + 2 & _
                " from TBillNumber Where JYear=" & iCurrYear
        PUpdateByCmd()

        '同时删除当前年的记录
        sCmdText = " delete TBillNumber Where JYear=" & iCurrYear
        ' Deleting comes after both inserts because each of them selects the year-Y rows.
        PUpdateByCmd()


    End Sub
    ''' <summary>
    ''' Called while iCurrMonth is still 1 and iCurrYear is the year being reopened from. iCurrYear
    ''' + 1 and iCurrYear - 1 therefore point at the rows the year-end close wrote and moved.
    ''' </summary>
    Private Sub PBillNumberByBackCarryYearData()
        '删除年度多余的，增加新一年的单据编号
        sCmdText = " delete TBillNumber Where JYear=" & iCurrYear + 1
        PUpdateByCmd()

        sCmdText = " Insert into TBillNumber" & _
                " Select JDeptID,JBillInfoID,JBillLastNO,JMonthNo,JYear" & _
                " from TBillNumberHist Where JYear=" & iCurrYear - 1
        ' Old last numbers come back with the rows, so bill codes for the reopened year continue
        ' from where they stood at the close.
        PUpdateByCmd()

        '处理Hist表
        sCmdText = " delete TBillNumberHist Where JYear=" & iCurrYear - 1
        ' Clearing these history rows means the next year-end close of that year writes them
        ' afresh.
        PUpdateByCmd()

    End Sub
    '当前的先进先出队列账结转到历史账
    Private Sub PMergeStockQueueAccToHist()
        sCmdText = " Insert into TStockQueueAccHist" & _
                   " Select JYear,JMonth,JStockID,JGoodsID,JOpenPrice,JOpenQty,JOpenAmt,JQueueID" & _
                   " From TStockQueueAcc"
        ' Copies every TStockQueueAcc row to history through an explicit column list and leaves
        ' the current table unchanged.
        PUpdateByCmd()
    End Sub
    '把临时的出入库队列账数据合并到下一个月账中
    Private Sub PMergeTmpStockQueueAccToCurMonth(ByVal sTmpName As String)
        Dim myDsHist As DataSet
        Dim myDsCur As DataSet
        Dim myDstmp As DataSet
        myDsCur = PSelectDSByTime("TStockQueueAcc", "")
        ' The current queue is copied to TStockQueueAccHist as new rows with DBNull JID and saved
        ' before those same rows are marked deleted.
        myDsHist = PMergeDS(myDsCur)
        myDsHist.Tables(0).TableName = "TStockQueueAccHist"
        PUpdateByBuildCommand(myDsHist)
        For Each myDsRow As DataRow In myDsCur.Tables(0).Rows
            myDsRow.Delete()
        Next
        ' sTmpName is the temporary queue table. Each of its rows becomes a new TStockQueueAcc row
        ' stamped with the next period.
        myDstmp = PSelectDSByTime(sTmpName, "")
        Dim myrow As DataRow
        For Each myDsRow As DataRow In myDstmp.Tables(0).Rows
            If myDsRow.RowState <> DataRowState.Deleted Then
                ' The row from PInsertRows is filled here and saved with myDsCur below, in the
                ' same call that removes the old period's rows.
                myrow = oSystemLogic.PInsertRows(myDsCur)
                If iCurrMonth = 12 Then
                    myrow("JMonth") = 1
                    myrow("JYear") = iCurrYear + 1
                Else
                    myrow("JMonth") = iCurrMonth + 1
                    myrow("JYear") = iCurrYear
                End If

                myrow("JStockID") = myDsRow("JStockID")
                myrow("JGoodsID") = myDsRow("JGoodsID")
                myrow("JOpenPrice") = myDsRow("JOpenPrice")
                myrow("JOpenQty") = myDsRow("JOpenQty")
                myrow("JOpenAmt") = myDsRow("JOpenAmt")
                myrow("JQueueID") = myDsRow("JQueueID")

            End If
        Next
        PUpdateByBuildCommand(myDsCur)
    End Sub
    ''' <summary>
    ''' Any POS bill dated in the open month blocks the close; a Nothing result counts as clear.
    ''' </summary>
    Private Function PChkPosDayClear() As Boolean
        Dim bResult As Boolean = True
        ' Top 1 JID is only an existence test over the open month's POS bills.
        Dim myDs As DataSet = PSelectWithTrans("Select top 1 JID from TPosBill Where year(JBillDate) = " & iCurrYear & " and month(JBillDate) = " & iCurrMonth)
        If myDs Is Nothing Then
            bResult = True
        ElseIf myDs.Tables(0).Rows.Count = 0 Then
            bResult = True
        Else
            bResult = False
        End If
        Return bResult
    End Function

    '合并数据集
    Protected Function PMergeDS(ByVal oSourceDS As DataSet) As DataSet
        Dim myRow As DataRow
        Dim iInd As Integer
        Dim myDS As New DataSet
        '新建结构一样的数据表

        myDS = oSourceDS.Clone
        ' Select with an empty filter returns the current rows only, so rows already marked
        ' Deleted are not copied.
        Dim myDsRow As DataRow() = oSourceDS.Tables(0).Select("")

        For iInd = 0 To myDsRow.Length - 1
            '增加NEW ROW 
            myRow = myDS.Tables(0).NewRow
            '给NEW ROW 赋值
            myRow.ItemArray = myDsRow(iInd).ItemArray
            ' Clearing JID means the copies do not carry the source keys. The source table must
            ' have a JID column or this assignment throws.
            myRow("JID") = DBNull.Value
            myDS.Tables(0).Rows.Add(myRow)
        Next
        Return myDS
    End Function
    '合并结账数据集
    Protected Function PMergeDSForBackFinace(ByVal oSourceDS As DataSet) As DataSet
        Dim myRow As DataRow
        Dim iInd As Integer
        Dim myDS As New DataSet
        '新建结构一样的数据表

        myDS = oSourceDS.Clone
        Dim myDsRow As DataRow() = oSourceDS.Tables(0).Select("")

        For iInd = 0 To myDsRow.Length - 1
            '增加NEW ROW 
            myRow = myDS.Tables(0).NewRow
            '给NEW ROW 赋值
            myRow.ItemArray = myDsRow(iInd).ItemArray

            '20100825 枠位结转，部分字段扣减处理==本月借方数量，借方金额，贷方数量，贷方金额，本年借方数量，本年借方金额，本年贷方数量，本年贷方金额
            myRow("JYearDebitQty") -= myRow("JDebitQty")
            ' Example: a history row with a year debit of 900 and a month debit of 200 comes back
            ' with a year debit of 700. The reopened month's movements leave the year totals, and
            ' the same holds for credits and quantities.
            myRow("JYearDebitAmt") -= myRow("JDebitAmt")
            myRow("JYearCreditQty") -= myRow("JCreditQty")
            myRow("JYearCreditAmt") -= myRow("JCreditAmt")

            myRow("JID") = DBNull.Value
            myDS.Tables(0).Rows.Add(myRow)

        Next
        Return myDS
    End Function
    '合并数据集－－增加年月
    Private Function PMergeDSByYearMonth(ByVal oSourceDS As DataSet) As DataSet
        Dim myRow As DataRow
        Dim iInd As Integer, iYear As Integer, iMonth As Integer
        Dim myDS As New DataSet
        ' The target period is computed once before the loop: month 12 of Y gives month 1 of Y +
        ' 1; any other month gives the next month of Y.
        If iCurrMonth = 12 Then
            iMonth = 1
            iYear = iCurrYear + 1
        Else
            iMonth = iCurrMonth + 1
            iYear = iCurrYear
        End If
        '新建结构一样的数据表

        myDS = oSourceDS.Clone
        Dim myDsRow As DataRow() = oSourceDS.Tables(0).Select("")

        For iInd = 0 To myDsRow.Length - 1
            '增加NEW ROW 
            myRow = myDS.Tables(0).NewRow
            '给NEW ROW 赋值
            myRow.ItemArray = myDsRow(iInd).ItemArray
            myRow("JID") = DBNull.Value
            myRow("JMonth") = iMonth
            myRow("JYear") = iYear
            myDS.Tables(0).Rows.Add(myRow)
        Next
        Return myDS
    End Function
    '将成本价写入单据，以备反结账用
    Private Sub PWriteCostPriceToBill()
        '写成本价，此算法包括采购部分
        Dim dAmt, dMomAmt As Decimal
        '得到当月所有的出入库单
        Dim myDs As DataSet
        Dim myDsRow As DataRow
        Dim myDsBill As DataSet
        Dim sCommand As String
        Dim iInd As Integer
        ' Only closing-month bills of these types with JUseID >= 0 are costed. With no such bill
        ' the Sub returns before loading lines or prices.
        sCommand = " Where year(JBillDate)*100 + month(JBillDate)= " & iCurrYear * 100 + iCurrMonth & " and JUseID >= 0 and JBillType in (1203,1202,1204,1205,1103)"
        myDs = PSelectDSByTime("TStockIOBill", sCommand)
        dMomAmt = 0
        If myDs.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim scommandorg As String
        scommandorg = " Where JBillID in (Select JID From TStockIOBill " & sCommand & ")"
        myDsBill = PSelectDSByTime("TStockIOGrid", scommandorg)
        ' Cost prices come from VSaleCostPrice for the closing period. Each line is matched on the
        ' bill's JDeptID and the line's JGoodsID.
        Dim mydsCostPrice As DataSet = PSelectDSByTime("VSaleCostPrice", " where JYear = " & iCurrYear & " and JMonth = " & iCurrMonth)
        ''gridPrice --gridamt
        For Each myRow As DataRow In myDs.Tables(0).Rows
            dMomAmt = 0
            Dim myDsRowBill As DataRow()
            myDsRowBill = myDsBill.Tables(0).Select("JBillID =" & myRow("JID"))

            If Not (myDsRowBill Is Nothing) Then
                If myDsRowBill.Length > 0 Then
                    For iInd = 0 To myDsRowBill.Length - 1
                        Dim DsRowCost As DataRow()
                        Dim sCon As String
                        sCon = "JDeptID = " & myRow("JDeptID") & " and JGoodsID = " & myDsRowBill(iInd)("JGoodsID")
                        DsRowCost = mydsCostPrice.Tables(0).Select(sCon)

                        If Not DsRowCost Is Nothing Then
                            If DsRowCost.Length > 0 Then
                                dAmt = DsRowCost(0)("JCostPrice")
                                myDsRowBill(iInd)("JGridPrice") = dAmt
                                ' The line amount is quantity times price, formatted to two
                                ' decimals; quantity 4 at price 2.5 gives 10.00. A line with no
                                ' price match keeps its stored price and amount.
                                myDsRowBill(iInd)("JGridAmt") = Format(myDsRowBill(iInd)("JGridQty") * myDsRowBill(iInd)("JGridPrice"), "0.00")
                                dMomAmt = (dMomAmt + myDsRowBill(iInd)("JGridAmt"))
                            End If
                        End If
                    Next
                End If
            End If
            ' JBillAmt becomes the sum of the recomputed line amounts only, so a line with no
            ' price match adds nothing to the bill total.
            myRow("JBillAmt") = dMomAmt
        Next
        ' Both saves use iUpdateType 5 with the filter that loaded the rows: the bill headers
        ' first, then the lines.
        iUpdateType = 5
        sCondition = sCommand
        PUpdateByBuildCommand(myDs)
        iUpdateType = 5
        sCondition = scommandorg
        PUpdateByBuildCommand(myDsBill)
    End Sub
    '将成本价写入单据，以备反结账用
    Private Sub PWriteCostPriceToBillByFirstIn(ByVal dQueueAccDT As DataTable, ByVal dPriceDT As DataTable, ByVal iDalPara() As Integer)
        '写成本价，此算法包括采购部分
        Dim dAmt, dMomAmt As Decimal
        '得到当月所有的出入库单
        Dim myDs As DataSet
        Dim myDsRow As DataRow
        Dim myDsBill As DataSet
        Dim sCommand As String
        Dim iInd As Integer
        ' Unlike PWriteCostPriceToBill, type 1103 is left out of this pass. It is handled after L1
        ' from the bills it refers to.
        sCommand = " Where year(JBillDate)*100 + month(JBillDate)= " & iCurrYear * 100 + iCurrMonth & " and JUseID >= 0 and JBillType in (1203,1202,1204,1205)"
        myDs = PSelectDSByTime("TStockIOBill", sCommand)

        If myDs.Tables(0).Rows.Count = 0 Then
            ' When there are no bills of these types, the first-in first-out pass is skipped, but
            ' the 1103 pass after L1 still runs.
            GoTo L1
        End If
        Dim scommandorg As String
        scommandorg = " Where JBillID in (Select JID From TStockIOBill " & sCommand & ")"
        myDsBill = PSelectDSByTime("TStockIOGrid", scommandorg)
        ''gridPrice --gridamt
        For Each myRow As DataRow In myDs.Tables(0).Rows
            dMomAmt = 0
            Dim myDsRowBill As DataRow()
            myDsRowBill = myDsBill.Tables(0).Select("JBillID =" & myRow("JID"))

            If Not (myDsRowBill Is Nothing) Then
                If myDsRowBill.Length > 0 Then
                    For iInd = 0 To myDsRowBill.Length - 1
                        ' Both the queue table and the price table are narrowed to the bill's
                        ' stock and the line's goods before PCurSaleBillGoodsCost computes the
                        ' line amount from them.
                        Dim myDataTableQueue As DataTable = PGetCurStockGoodsBillAndPrice(dQueueAccDT, myRow("JStockID"), myDsRowBill(iInd)("JGoodsID"))
                        Dim myDataTablePrice As DataTable = PGetCurStockGoodsBillAndPrice(dPriceDT, myRow("JStockID"), myDsRowBill(iInd)("JGoodsID"))
                        dAmt = PCurSaleBillGoodsCost(myRow("JBillType"), myRow("JID"), myDsRowBill(iInd)("JID"), myDataTableQueue, myDataTablePrice, False, iDalPara)
                        myDsRowBill(iInd)("JGridAmt") = dAmt
                        ' Price is amount / quantity formatted to two decimals, and 0 for zero
                        ' quantity: 100 over 3 gives 33.33.
                        If myDsRowBill(iInd)("JGridQty") = 0 Then
                            myDsRowBill(iInd)("JGridPrice") = 0
                        Else
                            myDsRowBill(iInd)("JGridPrice") = Format(myDsRowBill(iInd)("JGridAmt") / myDsRowBill(iInd)("JGridQty"), "0.00")
                        End If
                        ' The bill total is the sum of the computed line amounts, whatever their
                        ' quantities.
                        dMomAmt = dMomAmt + dAmt
                    Next
                End If
            End If
            myRow("JBillAmt") = dMomAmt
        Next
        iUpdateType = 5
        sCondition = sCommand
        PUpdateByBuildCommand(myDs)
        '实盘调整单 使用出入库单的成本价 20160507
        iUpdateType = 5
        sCondition = scommandorg
        PUpdateByBuildCommand(myDsBill)

L1:
        Dim combos As Integer
        Dim iAdjdAmtIndex As Integer
        Dim objAdjdAmt As Object
        Dim bAdjdAmt As Boolean
        Dim MyDsU As DataSet
        Dim myRowU As DataRow
        Dim iIndU As Integer
        Dim myDsRowBillU As DataRow()

        Dim scommandorgU As String


        '对于上月结存的，有旧单的,书价要取上月出入库单的成本价
        sCommand = " Where year(JBillDate)*100 + month(JBillDate)= " & iCurrYear * 100 + iCurrMonth & " and JUseID >0 and JBillType =1103"
        ' Only 1103 bills with JUseID > 0 are repriced. JUseID holds the earlier bill whose lines
        ' supply the price.
        myDs = PSelectDSByTime("TStockIOBill", sCommand)

        scommandorg = " Where JBillID in (Select JID From TStockIOBill " & sCommand & ")"
        myDsBill = PSelectDSByTime("TStockIOGrid", scommandorg)
        Dim scommandorgU2 As String
        scommandorgU2 = " Where JBillID in (Select JUseID From TStockIOBill " & sCommand & ")"
        ' MyDsU holds the lines of every referenced earlier bill, loaded once and searched per
        ' line inside the loop.
        MyDsU = PSelectDSByTime("TStockIOGrid", scommandorgU2)
        For Each myRow As DataRow In myDs.Tables(0).Rows

            dMomAmt = 0
            Dim myDsRowBill As DataRow()
            myDsRowBill = myDsBill.Tables(0).Select("JBillID =" & myRow("JID"))

            If Not (myDsRowBill Is Nothing) Then
                If myDsRowBill.Length > 0 Then
                    For iInd = 0 To myDsRowBill.Length - 1
                        ' Lines are matched on the referenced bill ID and the goods ID, and the
                        ' first match's price is used.
                        myDsRowBillU = MyDsU.Tables(0).Select("JBillID =" & myRow("JUseID") & " and JGoodsID =" & myDsRowBill(iInd)("JGoodsID"))
                        If myDsRowBillU.Length > 0 Then
                            myDsRowBill(iInd)("JGridPrice") = myDsRowBillU(0)("JGridPrice")
                            ' The amount is price times quantity, rounded to iAmtBit decimals.
                            ' With iAmtBit 2, price 3.333 and quantity 3 give 9.999, which rounds
                            ' to 10.00.
                            dAmt = Math.Round(myDsRowBill(iInd)("JGridPrice") * myDsRowBill(iInd)("JGridQty"), iAmtBit)
                            myDsRowBill(iInd)("JGridAmt") = dAmt
                        Else
                            ' A line with no match keeps its stored amount, and that amount still
                            ' counts toward the bill total.
                            dAmt = myDsRowBill(iInd)("JGridAmt")
                        End If
                        dMomAmt = dMomAmt + dAmt
                    Next
                End If
            End If
            myRow("JBillAmt") = dMomAmt
        Next
        iUpdateType = 5
        sCondition = sCommand
        PUpdateByBuildCommand(myDs)
        iUpdateType = 5
        sCondition = scommandorg
        PUpdateByBuildCommand(myDsBill)

    End Sub
    ''' <summary>
    ''' Returns a table with dTable's structure holding only the rows for one stock and goods,
    ''' possibly none. dTable must belong to a DataSet and be its first table, since Tables(0) of
    ''' the clone is returned.
    ''' </summary>
    Private Function PGetCurStockGoodsBillAndPrice(ByVal dTable As DataTable, ByVal iStockID As Integer, ByVal iGoodsID As Integer) As DataTable
        '初始化先进先出队列账表的结构
        Dim myDstmp As DataSet = dTable.DataSet.Clone()
        myDstmp.Merge(dTable.Select("JStockID =" & iStockID & " and JGoodsID =" & iGoodsID))
        Return myDstmp.Tables(0)
    End Function
    ''' <summary>
    ''' Returns True when no row matches, so True means the check passed. A Nothing result from the
    ''' query also gives False. sCon must begin with " Where" because sCon2 is appended after " and
    ''' ".
    ''' </summary>
    Private Function PFindResultInDS(ByVal sTName As String, ByVal sCon As String, ByVal sCon2 As String) As Boolean
        Dim bResult As Boolean = True
        Dim myDs As DataSet = PSelectWithTrans("select top 1 * from " & sTName & sCon & " and " & sCon2)
        If myDs Is Nothing Then
            bResult = False
        Else
            If myDs.Tables(0).Rows.Count > 0 Then
                bResult = False
            End If
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' True only when none of the listed bill tables has a current-month bill with JChkrID = 0. A
    ''' bill counts when JUseID &gt;= 0 or JUseID % 10 = -5. In SQL Server the remainder keeps the
    ''' sign of the dividend, so -5 and -15 both give -5 and count, while -1 gives -1 and does not.
    ''' Each Exit Function returns the function's default value, False.
    ''' </summary>
    Private Function PChkBillChecked() As Boolean
        Dim bResult As Boolean = False
        Dim myDs As DataSet
        Dim sCon As String
        Dim sCon2 As String
        sCon = " Where year(JBillDate) = " & iCurrYear & " and month(JBillDate) =" & iCurrMonth & " and (JUseID >=0 or JUseID %10=-5)"
        sCon2 = "JChkrID = 0"
        '如果JUseID 以5结尾存在，则不是审核 20150727
        If PFindResultInDS("TAdjBill", sCon, sCon2) = False Then Exit Function
        If PFindResultInDS("TPayCollectBill", sCon, sCon2) = False Then Exit Function
        ' The tables are tested one at a time. The first with an unchecked bill ends the function,
        ' so the later tables are not queried.
        If PFindResultInDS("TStockIOBill", sCon, sCon2) = False Then Exit Function
        If PFindResultInDS("TIncomeExpensesBill", sCon, sCon2) = False Then Exit Function
        If PFindResultInDS("TBankIOBill", sCon, sCon2) = False Then Exit Function
        If PFindResultInDS("TBankTransBill", sCon, sCon2) = False Then Exit Function
        If PFindResultInDS("TInOneAccBill", sCon, sCon2) = False Then Exit Function
        If PFindResultInDS("TConstructionBill", sCon, sCon2) = False Then Exit Function
        If PFindResultInDS("TShiftClrBill", sCon, sCon2) = False Then Exit Function

        '增加部门调整单据 20090714
        If PFindResultInDS("TInvoiceBill", sCon, sCon2) = False Then Exit Function
        If PFindResultInDS("TSettleBill", sCon, sCon2) = False Then Exit Function

        bResult = True
        Return bResult
    End Function

    '检查月末财务结账的时候是否有凭证没标记
    Private Function PChkFinaceBillMarked() As String
        Dim myDs As DataSet
        Dim mydRow As DataRow
        Dim sRetError As String = String.Empty
        '1 凭证未审核提示
        myDs = PSelectWithTrans("Select top 1 * from TAccBill Where year(JBillDate)*100+month(JBillDate) =" & iCurrYear * 100 + iCurrMonth & " and JMakerID = 0 and JUseID >=0")
        ' Any closing-month voucher with JMakerID 0 and JUseID >= 0 ends the check at once, before
        ' the balance test.
        If myDs.Tables(0).Rows.Count > 0 Then
            '凭证未审核！您无法++结账，请先审核凭证++
            Return -25240
        End If

        '3凭证每月借贷平衡
        myDs = PSelectWithTrans("select jid,jbillclasscode,jbillcode from VAccBillDetailBrowse group by jid,jbillclasscode,jbillcode,jbilldate " & _
         "having sum(JDebitAmt)<>sum(JCreditAmt)" & _
         " and year(jbilldate)=" & iCurrYear & " and month(jbilldate)=" & iCurrMonth)
        ' The date filter sits in the having clause, so it acts on the grouped jbilldate. Each
        ' unbalanced voucher of the closing month adds its class code, its bill code and a 、
        ' separator.
        If myDs.Tables(0).Rows.Count > 0 Then
            '凭证借贷不平衡
            For Each mydRow In myDs.Tables(0).Rows
                sRetError = sRetError & mydRow("jbillclasscode") & mydRow("jbillcode") & "、"
            Next
        End If

        ' An empty string means both voucher checks passed.
        Return sRetError
    End Function

    '检查月末财务结账的时候部门是否进行损益结转
    Private Function PChkFinaceProfitBill() As String
        Dim myDs As DataSet
        Dim mydRow As DataRow
        Dim sRetError As String = String.Empty

        '4部门进行损益结转
        myDs = PSelectWithTrans("SELECT JDeptName " & _
        "FROM VAccBill " & _
        " WHERE JDeptID NOT in (SELECT JDeptID FROM VAccBill WHERE JAutoBillID =2" & " AND JUseID >=0 AND year(jbilldate)*100+month(jbilldate)=" & iCurrYear * 100 + iCurrMonth & ") " & _
         "GROUP BY JDeptName ")
        ' Lists, joined with 、, each department name in VAccBill that has no JAutoBillID 2 voucher
        ' with JUseID >= 0 in the closing month. An empty result means every department has one.
        If myDs.Tables(0).Rows.Count > 0 Then
            '部门未进行损益结转
            For Each mydRow In myDs.Tables(0).Rows
                sRetError = sRetError & mydRow("JDeptName") & "、"
            Next
        End If


        Return sRetError
    End Function
    '检测销售开单成本价是否为0
    Private Function PChkSaleBillCostPrice() As String
        Dim myDstmp As DataSet
        Dim myRow1, myRow2 As DataRow
        Dim strOrderNum As String = ""
        Dim myDs As DataSet
        Dim sCon As String
        ' Only closing-month sale bills of types 1201 and 1206 with JPurchSaleMethod 5002 are
        ' checked, with one TStockIOGrid query per bill.
        sCon = " Where year(JBillDate) = " & iCurrYear & " and month(JBillDate) =" & iCurrMonth & " and JUseID >=0 and (JBillType =1201 or JBillType =1206) and JPurchSaleMethod = 5002"
        myDs = PSelectDSByTime("TStockIOBill", sCon)
        If myDs Is Nothing = False Then
            For Each myRow1 In myDs.Tables(0).Rows
                myDstmp = PSelectDSByTime("TStockIOGrid", " Where JBillID =" & myRow1("JID"))
                For Each myRow2 In myDstmp.Tables(0).Rows
                    If myRow2("JCostPrice") = 0 Then
                        strOrderNum = strOrderNum & myRow1("JBillCode") & ","
                        ' Exit For stops at the first zero-cost line, so each bill code appears at
                        ' most once. The returned list keeps its trailing comma.
                        Exit For
                    End If
                Next
            Next
        End If
        Return strOrderNum
    End Function
    ''' <summary>
    ''' Reopens the previous month. January needs TBillNumberHist rows for the previous year, i.e. a
    ''' year-end close; otherwise it returns -25038. GoTo L0 skips Commit; the Finally still closes
    ''' the connection.
    ''' </summary>
    Public Function PBackCarryOverAcc(ByVal iDALPara() As Integer, ByRef sRetError As String) As Integer Implements ITransAccount.PBackCarryOverAcc
        Dim iResult As Integer = 1
        Dim iRetSysID As Integer
        Dim myDsTmp As DataSet
        Dim myDs As DataSet
        '得到数据库连接字符串及建立数据库连接字符串
        iRetSysID = PBuildString(iDALPara)
        If iRetSysID < 0 Then
            iResult = iRetSysID
            Return iResult
        End If

        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction

            PGetTransAccID(iDALPara(0))

            '检测上一年有无建帐套
            If iCurrMonth = 1 Then
                myDs = PSelectWithTrans("Select top 1 * from TBillNumberHist Where JYear = " & iCurrYear - 1)
                If myDs.Tables(0).Rows.Count = 0 Then
                    iResult = -25038 '您不能建立小于建帐日的单据
                    GoTo L0
                End If
            End If

            ' CBackCarryMonth runs before any period value changes, while iCurrMonth and iCurrYear
            ' still name the open period.
            sCmdText = "exec CBackCarryMonth "
            PUpdateByCmd()
            '更新日期
            If iCurrMonth = 1 Then
                ' Order by JID makes Rows(0) the year (41006) and Rows(1) the month (41007). Month
                ' 1 of Y becomes month 12 of Y - 1.
                myDsTmp = PSelectDS("TSystemPara", " Where JID in (41006,41007) order by JID")

                ' Year goes back one and month becomes 12, because this branch runs only when
                ' reopening January.
                myDsTmp.Tables(0).Rows(0)("JPara") = myDsTmp.Tables(0).Rows(0)("JPara") - 1
                myDsTmp.Tables(0).Rows(1)("JPara") = 12
                PUpdateByBuildCommand(myDsTmp)
                ' Must run before iCurrYear is decremented, since it locates rows by iCurrYear + 1
                ' and iCurrYear - 1.
                PBillNumberByBackCarryYearData()
                iCurrMonth = 12
                iCurrYear = iCurrYear - 1
            Else
                ' Outside January only the month parameter changes.
                myDsTmp = PSelectDS("TSystemPara", " Where JID = 41007")
                myDsTmp.Tables(0).Rows(0)("JPara") = myDsTmp.Tables(0).Rows(0)("JPara") - 1
                PUpdateByBuildCommand(myDsTmp)
                ' Only the month moves; iCurrYear stays because no year boundary is crossed.
                iCurrMonth = iCurrMonth - 1

            End If
            '反结转成功后，产品档案销售和采购条码序列重建
            If Int(iVerID / 10) = 3 Or Int(iVerID / 10) = 9 Then
                ' PInsProductCodeStock reads the period from TSystemPara inside its SQL. It has to
                ' run after the date update above, in the same transaction, to use the reopened
                ' month.
                If bOutPCodeWithoutChk = 0 Then PInsProductCodeStock()
            End If
            objTrans.Commit()
L0:
        Catch ex As Exception
            PRollbackTrans()
            ' Reopen failures use -25015, a different code from the -25014 used by the close
            ' functions.
            iDBID = -25015
            iResult = iDBID
            sRetError = ex.ToString
            PSqlExceptionHandle(ex.ToString)

        Finally
            '释放内存，操作完毕后，尽快关闭连接

            PDelTableTransAccID(iDALPara(0))

            objConnection.Close()
        End Try
        Return iResult
    End Function
    '反结账时进销存的先进先出处理 20160504
    Public Function PBackCarryOverAccByFirstIn(ByVal iDALPara() As Integer, ByRef sRetError As String) As Integer Implements ITransAccount.PBackCarryOverAccByFirstIn
        ' The steps and codes are the same as in PBackCarryOverAcc; nothing in this body touches
        ' the queue tables.
        Dim iResult As Integer = 1
        Dim iRetSysID As Integer
        Dim myDsTmp As DataSet
        Dim myDs As DataSet
        '得到数据库连接字符串及建立数据库连接字符串
        iRetSysID = PBuildString(iDALPara)
        If iRetSysID < 0 Then
            iResult = iRetSysID
            Return iResult
        End If

        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction

            PGetTransAccID(iDALPara(0))


            '检测上一年有无建帐套
            If iCurrMonth = 1 Then
                myDs = PSelectWithTrans("Select top 1 * from TBillNumberHist Where JYear = " & iCurrYear - 1)
                If myDs.Tables(0).Rows.Count = 0 Then
                    iResult = -25038 '您不能建立小于建帐日的单据
                    GoTo L0
                End If
            End If

            sCmdText = "exec CBackCarryMonth "
            PUpdateByCmd()
            '更新日期
            If iCurrMonth = 1 Then
                myDsTmp = PSelectDS("TSystemPara", " Where JID in (41006,41007) order by JID")

                myDsTmp.Tables(0).Rows(0)("JPara") = myDsTmp.Tables(0).Rows(0)("JPara") - 1
                myDsTmp.Tables(0).Rows(1)("JPara") = 12
                PUpdateByBuildCommand(myDsTmp)
                PBillNumberByBackCarryYearData()
                iCurrMonth = 12
                iCurrYear = iCurrYear - 1
            Else
                myDsTmp = PSelectDS("TSystemPara", " Where JID = 41007")
                myDsTmp.Tables(0).Rows(0)("JPara") = myDsTmp.Tables(0).Rows(0)("JPara") - 1
                PUpdateByBuildCommand(myDsTmp)
                iCurrMonth = iCurrMonth - 1

            End If
            '反结转成功后，产品档案销售和采购条码序列重建
            If Int(iVerID / 10) = 3 Or Int(iVerID / 10) = 9 Then
                If bOutPCodeWithoutChk = 0 Then PInsProductCodeStock()
            End If
            objTrans.Commit()
L0:
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25015
            iResult = iDBID
            sRetError = ex.ToString
            PSqlExceptionHandle(ex.ToString)

        Finally
            '释放内存，操作完毕后，尽快关闭连接

            PDelTableTransAccID(iDALPara(0))

            objConnection.Close()
        End Try
        Return iResult
    End Function
    ''' <summary>
    ''' Finance reopen, in this order: previous-year check in January (-25038), depreciation check
    ''' (-60812), balance restore (-25016 when no history exists), fixed-asset rollback, fixed-asset
    ''' account restore, period date.
    ''' </summary>
    Public Function PBackCarryOverFinaceAcc(ByVal iDALPara() As Integer) As Integer Implements ITransAccount.PBackCarryOverFinaceAcc
        Dim iResult As Integer = 1
        Dim iRetSysID As Integer
        Dim myDsTmp As DataSet
        Dim myDs As DataSet
        '得到数据库连接字符串及建立数据库连接字符串
        iRetSysID = PBuildStringForFinace(iDALPara)
        If iRetSysID < 0 Then
            iResult = iRetSysID
            Return iResult
        End If

        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction

            PGetTransAccID(iDALPara(0))

            '检测上一年有无建帐套
            If iCurrMonth = 1 Then
                ' The finance reopen checks TAccBillNumberHist, which
                ' PAccBillNumberByCarryYearData fills at a year-end finance close.
                myDs = PSelectWithTrans("Select top 1 * from TAccBillNumberHist Where JYear = " & iCurrYear - 1)
                If myDs.Tables(0).Rows.Count = 0 Then
                    iResult = -25038 '您不能建立小于建帐日的单据
                    GoTo L0
                End If
            End If
            '固定资产按结账更新
            iResult = PChkFixAssetByBackMonth()
            ' PChkFixAssetByBackMonth has just run while iCurrMonth still names the open month; a
            ' negative code skips every change.
            If iResult < 0 Then
                GoTo L0
            End If
            ' PBackAcc reads history for the month before the open one. A False result stops with
            ' -25016 before any fixed-asset change.
            If PBackAcc("TAccountAcc") = False Then
                iResult = -25016
                GoTo L0
            End If
            '固定资产按结账更新
            PFixAssetByBackMonth()
            ' The result of the TFixAssetAcc restore is not checked; in PBackAcc only TAccountAcc
            ' can return False.
            PBackAcc("TFixAssetAcc")

            '更新日期
            If iCurrMonth = 1 Then
                myDsTmp = PSelectDS("TFinancePara", " Where JID in (41009,41010) order by JID")

                myDsTmp.Tables(0).Rows(0)("JPara") = myDsTmp.Tables(0).Rows(0)("JPara") - 1
                myDsTmp.Tables(0).Rows(1)("JPara") = 12
                PUpdateByBuildCommand(myDsTmp)
                ' Here the voucher-number rollback runs after the parameter save, and it uses
                ' iCurrYear as it stood when the call began.
                PAccBillNumberByBackCarryYearData()
            Else
                myDsTmp = PSelectDS("TFinancePara", " Where JID = 41010")
                myDsTmp.Tables(0).Rows(0)("JPara") = myDsTmp.Tables(0).Rows(0)("JPara") - 1
                PUpdateByBuildCommand(myDsTmp)
            End If

            objTrans.Commit()
L0:
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25015
            iResult = iDBID
            ' This entry has no sRetError parameter, so the exception text goes only to
            ' PSqlExceptionHandle.
            PSqlExceptionHandle(ex.ToString)

        Finally
            '释放内存，操作完毕后，尽快关闭连接

            PDelTableTransAccID(iDALPara(0))

            objConnection.Close()
        End Try
        Return iResult

    End Function
    ''' <summary>
    ''' Restores sName from its history. Month 1 reads month 12 of the previous year; otherwise it
    ''' reads months from iCurrMonth - 1 on in the current year, e.g. open month 5 reads 4 onwards.
    ''' All current rows are deleted, the history rows are inserted as current, and those history
    ''' rows are then removed. For TAccountAcc with no history rows it returns False and changes
    ''' nothing.
    ''' </summary>
    Private Function PBackAcc(ByVal sName As String) As Boolean
        Dim bResult As Boolean = True
        Dim myDsOld As DataSet
        Dim myDsNewHist As DataSet
        Dim sCon As String
        If iCurrMonth = 1 Then
            sCon = " Where JYear = " & iCurrYear - 1 & " and JMonth= 12"
        Else
            sCon = " Where JYear = " & iCurrYear & " and JMonth >=" & iCurrMonth - 1
        End If
        myDsOld = PSelectDSByTime(sName, "")
        myDsNewHist = PSelectDSByTime(sName & "Hist", sCon)
        ' The empty-history guard applies only to TAccountAcc. Other tables go ahead and are left
        ' with no current rows when their history is empty.
        If myDsNewHist.Tables(0).Rows.Count = 0 And sName = "TAccountAcc" Then

            '如果其他的账套涉及到当期的损益9月结转的，但财务账期是10月按其他单据调整到10月前，出现9月没有finacehist账
            bResult = False
        Else
            PDeleAcc(myDsOld)
            ' TBankAcc and TInOneAcc are saved with the same iUpdateType 5 and empty sCondition
            ' used when they are carried.
            If myDsOld.Tables(0).TableName = "TBankAcc" Or myDsOld.Tables(0).TableName = "TInOneAcc" Then
                iUpdateType = 5
                sCondition = ""
            End If
            ' Three separate saves follow: current rows deleted, history copies inserted as
            ' current, then the history rows deleted.
            PUpdateByBuildCommand(myDsOld)
            Select Case sName
                Case "TAccountAcc"
                    ' TAccountAcc copies also take the reopened month's debits and credits out of
                    ' the year totals; other tables are copied as they are.
                    myDsOld = PMergeDSForBackFinace(myDsNewHist)
                Case Else
                    myDsOld = PMergeDS(myDsNewHist)

            End Select

            myDsOld.Tables(0).TableName = sName
            PUpdateByBuildCommand(myDsOld)
            PDeleAcc(myDsNewHist)
            PUpdateByBuildCommand(myDsNewHist)
        End If
        Return bResult
    End Function
    Private Sub PDeleAcc(ByRef oCurrDS As DataSet)
        ' Marks every row Deleted. Nothing changes in the database until the DataSet is saved.
        For Each myDsRow As DataRow In oCurrDS.Tables(0).Rows
            myDsRow.Delete()
        Next
    End Sub
    Private Overloads Sub PBuildString(ByVal iAccID As Integer, ByVal bServerClose As Boolean)
        ' The body uses only iAccID; the Boolean parameter serves to pick this overload.
        objConnection.ConnectionString = PBuildStringFromFile(iAccID)
    End Sub
    ''' <summary>
    ''' Session log, written without a transaction. Type 1 adds a login row. Type 2 sets the logout
    ''' time with JSpecialExit 0 on the first open session of that user and department only. Type 3
    ''' closes every open session with JSpecialExit 1. Any other value writes nothing and returns 1.
    ''' Errors return -25110.
    ''' </summary>
    Public Function PWriteDailyBook(ByVal iWriteType As Integer, ByVal iDALPara() As Integer, ByVal iDeptID As Integer, ByVal iUserID As Integer, Optional ByVal strIP As String = "0.0.0.0") As Integer Implements ITransAccount.PWriteDailyBook
        Dim iResult As Integer = 1
        Try

            PBuildString(iDALPara(0), True)
            objConnection.Open()
            If iWriteType = 1 Then '用户登录
                ' Rows read by this filter are left unchanged; only the new row is added.
                Dim sCon As String = " Where JID = -66"
                ' The filter serves only to load TUserLog's columns for the new row.
                Dim myDs As DataSet = PSelectDSWithNOTrans("TUserLog", sCon)
                objRow = oSystemLogic.PInsertRows(myDs)
                objRow("JDeptID") = iDeptID
                objRow("JUserID") = iUserID
                objRow("JLoginIP") = strIP
                objRow("JLoginTime") = Now
                PUpdateByBuildCommand(myDs)
            ElseIf iWriteType = 2 Then '用户正常退出
                Dim sCon As String = " Where JUserID =" & iUserID & " and JDeptID =" & iDeptID & " and JLogoutTime is null"
                Dim myDs As DataSet = PSelectDSWithNOTrans("TUserLog", sCon)
                If Not myDs Is Nothing Then
                    If myDs.Tables(0).Rows.Count > 0 Then
                        ' With no order by, Rows(0) is whichever open session the database returns
                        ' first, so with several open sessions only that one is closed.
                        objRow = myDs.Tables(0).Rows(0)
                        objRow("JLogoutTime") = Now
                        objRow("JSpecialExit") = 0
                        PUpdateByBuildCommand(myDs)
                    End If
                End If
            ElseIf iWriteType = 3 Then
                Dim sCon As String = " Where JLogoutTime is null"
                Dim myDs As DataSet = PSelectDSWithNOTrans("TUserLog", sCon)
                If Not myDs Is Nothing Then
                    If myDs.Tables(0).Rows.Count > 0 Then
                        For Each myRow As DataRow In myDs.Tables(0).Rows
                            myRow("JLogoutTime") = Now
                            myRow("JSpecialExit") = 1
                        Next
                        ' The save uses iUpdateType 5 with the same filter that loaded the rows.
                        iUpdateType = 5
                        sCondition = sCon
                        PUpdateByBuildCommand(myDs)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure, including a failed Open, returns -25110; the Finally still calls Close.
            iDBID = -25110
            iResult = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally

            objConnection.Close()
        End Try
        Return iResult

    End Function
    '数据表中加记录（表结构一样，行数据一样的时候，添加到数据集副本中）
    Private Sub PAddTable(ByRef myDataset As DataSet, ByVal sCon As String)
        Dim NewRow As DataRow
        Dim myTable As New DataTable
        ' Adds a table with one String column and one row holding sCon to myDataset.
        myTable.Columns.Add("sCondition", Type.GetType("System.String"))
        NewRow = myTable.NewRow()
        NewRow(0) = sCon
        myTable.Rows.Add(NewRow)
        myDataset.Tables.Add(myTable)
    End Sub
    Private Sub PCarryProductCodeByTrans()
        Dim myDsOld As DataSet
        Dim myDsCur As DataSet
        Dim myDs As DataSet
        Dim sName As String = "TProductCodeStock"
        Dim sNameView As String = "VProductCodeStock"
        myDsOld = PSelectDSByTime(sName, "")
        ' Only codes whose JCurQty is above 0 in VProductCodeStock are kept.
        myDsCur = PSelectDSByTime(sNameView, " Where JCurQty > 0")
        myDs = myDsOld.Clone
        myDs.Tables(0).TableName = sNameView
        ' The clone is renamed to the view's name so Merge matches the view's table; view columns
        ' that TProductCodeStock lacks are dropped.
        myDs.Merge(myDsCur, False, MissingSchemaAction.Ignore)
        myDs = PMergeDS(myDs)
        myDs.Tables(0).TableName = sName
        myDsCur = myDs.Copy
        PDeleAcc(myDsOld)
        ' All old rows are deleted and saved before the new rows are inserted. With no current
        ' codes the table ends up empty.
        PUpdateByBuildCommand(myDsOld)
        If Not myDs Is Nothing Then
            If myDs.Tables(0).Rows.Count > 0 Then
                PUpdateByBuildCommand(myDs)
            End If
        End If
    End Sub
    Private Sub PDeleProductCodeStock()
        Dim myDsOld As DataSet
        Dim sName As String = "TProductCodeStock"
        ' Empties TProductCodeStock by marking every row deleted and saving.
        myDsOld = PSelectDSByTime(sName, "")
        PDeleAcc(myDsOld)
        PUpdateByBuildCommand(myDsOld)
    End Sub
    ''' <summary>
    ''' Rebuilds product-code stock from bills dated before the open period (41006 × 100 + 41007).
    ''' Each code counts +1 for bill types 1101–1199, +1 at JSecondDeptID/JMoveInStockID for 1205
    ''' and 1216, and -1 for 1201–1299. Only codes with a positive net remain. Example: a code
    ''' received on a 1101 bill and moved on a 1205 bill nets 0 at the source stock and 1 at the
    ''' destination, so only the destination row is inserted.
    ''' </summary>
    Private Sub PInsProductCodeStock()
        '20180502 把当月之前的销售出入库的产品批号重新写入条码库存
        sCmdText = "insert TProductCodeStock" _
                   & " select TmpIDStock.JDeptID,TmpIDStock.JStockID,TmpIDStock.JGoodsID,TmpIDStock.JProductCode" _
                   & " from (select TStockIOBill.JDeptID,TStockIOBill.JStockID,TProductCode.JGoodsID, TProductCode.JProductCode,JProductCodeQty=1 from TProductCode" _
                   & " left outer join TStockIOBill" _
                   & " on TProductCode.JBillID=TStockIOBill.JID" _
                   & " where year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) <(select JPara from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" _
                   & " and TStockIOBill.JUseID>=0" _
                   & " and TStockIOBill.JBillType between 1101 and 1199" _
                   & " union all" _
                   & " select JDeptID=TStockIOBill.JSecondDeptID,JStockID=TStockIOBill.JMoveInStockID," _
                   & " TProductCode.JGoodsID,TProductCode.JProductCode,JProductCodeQty=1 from TProductCode" _
                   & " left outer join TStockIOBill" _
                   & " on TProductCode.JBillID=TStockIOBill.JID" _
                   & " where year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) <(select JPara from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" _
                   & " and TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in(1205,1216)" _
                   & " union all" _
                   & " select TStockIOBill.JDeptID,TStockIOBill.JStockID,TProductCode.JGoodsID, TProductCode.JProductCode,JProductCodeQty=-1 from TProductCode" _
                   & " left outer join TStockIOBill" _
                   & " on TProductCode.JBillID=TStockIOBill.JID" _
                   & " where year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) <(select JPara from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" _
                   & " and TStockIOBill.JUseID>=0" _
                   & " and TStockIOBill.JBillType between 1201 and 1299" _
                   & ") as TmpIDStock" _
                   & " group by JDeptID,JStockID,JGoodsID,JProductCode having sum(TmpIDStock.JProductCodeQty)>0"
        PUpdateByCmd()
    End Sub
    Private Function PGetCurStockBatchAcc() As DataSet
        '目的：生成期初结账数据，现存量为负数的改为0，结存数量取库存现存
        '先从库存TStock，批次账利用当月期初的开账数量，开账金额，结合出入库情况，进行生成结账数据
        '第一步：把开账数据转换到结账里

        Dim myDsStock As DataSet = PSelectDSByTime("VCurStockAcc", "")
        Dim myDsBillGroup As DataSet = PSelectDSByTime("VCurPosBillGroup", "")

        Dim myDsClientBatchAcc As DataSet = PSelectDSByTime("VCurClientBatchAcc", "")


        ' The batch table passed last is the one this function returns, so whatever
        ' PCurStockBatchAcc leaves in it becomes the new batch balance.
        PCurStockBatchAcc(myDsStock.Tables(0), myDsBillGroup.Tables(0), myDsClientBatchAcc.Tables(0), False)


        Return myDsClientBatchAcc
    End Function
    '批次存货的期末账结转到下一期 20161107
    Private Sub PCarryStockBatchAcc()
        Dim myDsOld As DataSet
        Dim myDsCur As DataSet
        Dim myDsNow As DataSet
        Dim sName As String = "TStockBatchAcc"
        ' Only the closing month's TStockBatchAcc rows are archived and later marked deleted; rows
        ' of other months stay.
        myDsOld = PSelectDSByTime("TStockBatchAcc", " where JYear = " & iCurrYear & " and JMonth = " & iCurrMonth)
        myDsNow = myDsOld.Copy
        ' Copy leaves myDsOld intact for the deletions below. PMergeDS then makes the history
        ' copies with DBNull JID.
        myDsCur = PMergeDS(myDsNow)
        myDsCur.Tables(0).TableName = sName & "Hist"
        PUpdateByBuildCommand(myDsCur)

        myDsCur = PGetCurStockBatchAcc()
        ' The new balances are copied so that renaming and extending the table does not alter the
        ' DataSet returned by PGetCurStockBatchAcc.
        myDsNow = myDsCur.Copy

        For Each myDsRow As DataRow In myDsOld.Tables(0).Rows
            myDsRow.Delete()
        Next
        If Not myDsNow Is Nothing Then
            If myDsNow.Tables(0).Rows.Count > 0 Then
                ' PMergeDSByYearMonth sets JID on every row, so the column must exist before the
                ' merge.
                If Not myDsNow.Tables(0).Columns.Contains("JID") Then
                    myDsNow.Tables(0).Columns.Add("JID", Type.GetType("System.Int32"))
                End If
                myDsNow.Tables(0).TableName = sName
                ' PMergeDSByYearMonth stamps each new row with the next period and DBNull JID
                ' before it joins the deleted old rows in one save.
                myDsOld.Merge(PMergeDSByYearMonth(myDsNow))

            End If
        End If
        ' Setting the name again means the save uses TStockBatchAcc whether or not any new rows
        ' were merged.
        myDsOld.Tables(0).TableName = sName
        PUpdateByBuildCommand(myDsOld)
    End Sub
    ''' <summary>
    ''' Returns the comma-joined codes of the first failing check and sets iRetWrongID; when all
    ''' checks pass it returns "" and leaves iRetWrongID untouched. Codes: -25248 for transfer bills
    ''' (1205, 1216) whose department or second department does not own the stock; -25249 for
    ''' construction bills with a line of JStockID 0; -25250 for bills without lines; -25251 for
    ''' bills whose stock belongs to another department, excepting methods 4002/5002 and types 1209,
    ''' 1109 and 1401.
    ''' </summary>
    Private Function PCheckCarryOverCondition(ByRef iRetWrongID As Integer) As String

        Dim myDs As DataSet
        Dim myDrow As DataRow
        Dim spara As String
        Dim scmd As String
        ' spara gathers the offending bill codes. Each check returns as soon as one finds any, so
        ' later checks never run.
        spara = ""
        ''结账条件判断
        ''出入库单使用到的部门资料，已经被删除，结账前生成第一种的单据，并排除旧版本 2013-7-23  2013-08 配件
        ''出入库单使用到的部门资料，已经被删除，结账前生成第二种的单据，并排除旧版本 2013-7-23  2013-08 配件
        scmd = " select " & vbTab & "*  from " & vbTab & "TStockIOBill  where  JUseID<>-1" _
        & " and year(JBillDate) = " & iCurrYear.ToString _
        & " and month(JBillDate) = " & iCurrMonth.ToString _
        & " and JBillType in (1205,1216) and" _
        & " (  " & vbTab & "JDeptID not in(select JDeptID from TStock where JID=JStockID)" _
        & " or  " & vbTab & "JSecondDeptID not in (select JDeptID from TStock where JID=JMoveINStockID))  "
        ' The subqueries use the outer bill's JStockID and JMoveINStockID, so each bill is tested
        ' against the departments of its own stocks. vbTab only adds whitespace to the SQL.
        myDs = PSelectWithTrans(scmd)
        If Not myDs Is Nothing Then
            If myDs.Tables.Count > 0 Then
                If myDs.Tables(0).Rows.Count > 0 Then
                    For Each myDrow In myDs.Tables(0).Rows
                        spara = spara & myDrow("JBillCode") & ","
                    Next
                    ' Drops the trailing comma.
                    If spara.Length > 0 Then spara = Left(spara, spara.Length - 1)
                    iRetWrongID = -25248
                    GoTo L0
                End If
            End If
        End If

        ''工程流水单必须要有JStockID ，否则结账的时候，JStockID库存数量，进行批次现存量管理记录不能生成，(结账时自动增加)
        scmd = "Select * from TConstructionBill" _
            & " Where year(JBillDate)= " & iCurrYear.ToString _
            & " and month(JBillDate)=" & iCurrMonth.ToString _
            & " and JUseID <>-1 and JID in (select JBillID from TConstructionGrid where jstockid=0)"
        ' A bill is listed once even with several zero-stock lines, because the test is JID in the
        ' subquery.
        myDs = PSelectWithTrans(scmd)
        If Not myDs Is Nothing Then
            If myDs.Tables.Count > 0 Then
                If myDs.Tables(0).Rows.Count > 0 Then
                    For Each myDrow In myDs.Tables(0).Rows
                        spara = spara & myDrow("JBillCode") & ","
                    Next
                    If spara.Length > 0 Then spara = Left(spara, spara.Length - 1)
                    iRetWrongID = -25249
                    GoTo L0
                End If
            End If
        End If
        ' 结账的时候单据没明细---三联单据，旧版检查
        scmd = "select * from TStockIOBill" _
            & " where JUseID <>-1" _
            & " and year(JBillDate)= " & iCurrYear.ToString _
            & " and month(JBilldate)= " & iCurrMonth.ToString _
            & " and JID not in (select JBillID from TStockIOGrid )"
        ' Three queries share -25250: stock bills, construction bills and adjustment bills without
        ' lines, checked in that order.
        myDs = PSelectWithTrans(scmd)
        If Not myDs Is Nothing Then
            If myDs.Tables.Count > 0 Then
                If myDs.Tables(0).Rows.Count > 0 Then
                    For Each myDrow In myDs.Tables(0).Rows
                        spara = spara & myDrow("JBillCode") & ","
                    Next
                    If spara.Length > 0 Then spara = Left(spara, spara.Length - 1)
                    iRetWrongID = -25250
                    GoTo L0
                End If
            End If
        End If
        scmd = "select * from TConstructionBill where JUseID <>-1" _
            & " and year(JBillDate)= " & iCurrYear.ToString _
            & " and month(JBilldate)= " & iCurrMonth.ToString _
            & " and JID not in (select JBillID from TConstructionGrid )"
        myDs = PSelectWithTrans(scmd)
        If Not myDs Is Nothing Then
            If myDs.Tables.Count > 0 Then
                If myDs.Tables(0).Rows.Count > 0 Then
                    For Each myDrow In myDs.Tables(0).Rows
                        spara = spara & myDrow("JBillCode") & ","
                    Next
                    If spara.Length > 0 Then spara = Left(spara, spara.Length - 1)
                    iRetWrongID = -25250
                    GoTo L0
                End If
            End If
        End If
        scmd = "select * from TAdjBill where JUseID <>-1" _
            & " and year(JBillDate)= " & iCurrYear.ToString _
            & " and month(JBilldate)= " & iCurrMonth.ToString _
            & " and JID not in (select JBillID from TAdjGrid )"
        myDs = PSelectWithTrans(scmd)
        If Not myDs Is Nothing Then
            If myDs.Tables.Count > 0 Then
                If myDs.Tables(0).Rows.Count > 0 Then
                    For Each myDrow In myDs.Tables(0).Rows
                        spara = spara & myDrow("JBillCode") & ","
                    Next
                    If spara.Length > 0 Then spara = Left(spara, spara.Length - 1)
                    iRetWrongID = -25250
                    GoTo L0
                End If
            End If
        End If
        ''销售出库的成本计算方式不是4002 当前年月和以前的单据,换者提前预防 去掉1209 1109 1401 委外和1109成本逐条核算 20140920
        ' 结账的时候单据没明细 涉及采购，销售，调拨，生产领料，生产完工
        scmd = "select * from tstockiobill" _
        & " where Juseid <>-1 and JPurchSaleMethod not in (4002,5002) " _
        & " and JBillType not in (1209,1109,1401)" _
        & " and year(JBillDate)= " & iCurrYear.ToString _
        & " and month(JBillDate) =  " & iCurrMonth.ToString _
        & " and tstockiobill.jid not in" _
        & "  (select tstockiobill.jid from tstockiobill " _
        & " left outer join tstock on tstockiobill.JStockID =TStock.JID " _
        & " where (tstockiobill.jstockid = tstock.JID) and (tstockiobill.jDeptID = tstock.JDeptID)) "
        ' The inner query lists bills whose stock exists and belongs to the bill's department. Any
        ' other bill fails, including one whose JStockID matches no TStock row.
        myDs = PSelectWithTrans(scmd)
        If Not myDs Is Nothing Then
            If myDs.Tables.Count > 0 Then
                If myDs.Tables(0).Rows.Count > 0 Then
                    For Each myDrow In myDs.Tables(0).Rows
                        spara = spara & myDrow("JBillCode") & ","
                    Next
                    If spara.Length > 0 Then spara = Left(spara, spara.Length - 1)
                    iRetWrongID = -25251
                    GoTo L0
                End If

            Else

            End If
        Else

        End If

L0:
        Return spara
    End Function
End Class
