Imports System.Data.SqlClient

Public Class TransAccBill
    Inherits TransBill
    Implements SystemShare.ITransAccBill
    ''' <summary>
    ''' Set while a thread is between reading and writing a voucher number in TAccBillNumber. It is
    ''' Shared, so saves for any department, type or month all wait on this one flag. PEnterBillNum
    ''' sets it under oBillNumLock, PUpdateAddBill and PAutoUpdateAddBill clear it in their Finally
    ''' blocks, and the three transfer methods clear it only when they were its last owner.
    ''' </summary>
    Private Shared bBillNumInUse As Boolean = False
    ''' <summary>
    ''' Lock object guarding the test-and-set of bBillNumInUse and iBillNumOwner in PEnterBillNum,
    ''' and the owner comparison in the transfer methods' Finally blocks.
    ''' </summary>
    Private Shared ReadOnly oBillNumLock As New Object
    ''' <summary>
    ''' Managed thread ID of the last thread that took the numbering flag. The transfer methods
    ''' compare it with their own thread ID, so they clear the flag only if they were the last to
    ''' set it. Only PEnterBillNum assigns it, so it still holds the previous owner after the flag
    ''' is released.
    ''' </summary>
    Private Shared iBillNumOwner As Integer = 0

    ''' <summary>
    ''' Waits until the numbering flag is free, then sets it and records the current thread.
    ''' </summary>
    Private Shared Sub PEnterBillNum()
        Do
            SyncLock oBillNumLock
                If Not bBillNumInUse Then
                    bBillNumInUse = True
                    iBillNumOwner = System.Threading.Thread.CurrentThread.ManagedThreadId
                    Exit Do
                End If
            End SyncLock
            ' The wait happens outside the SyncLock, so the lock is held only for the test and the
            ' set. A waiting thread polls every 100 ms with no time limit, so a flag that stays
            ' set makes every later numbered save wait here.
            System.Threading.Thread.Sleep(100)
        Loop
    End Sub
#Region "修改保存财务凭证"

    ''' <summary>
    ''' Entry point for saving a voucher typed by the user. A header whose JID is DBNull is new and
    ''' goes to PUpdateAddBill, which numbers it; any other JID goes to PUpdateModifyBill, which
    ''' saves it without renumbering. iBillNum comes back as the add path's number, or 0 when
    ''' bCodeModify kept the typed code, or 0 after a successful modify, or the negative error code.
    ''' The return value is the field iVID: this method overwrites it only with a negative code, so
    ''' on success it holds whatever value the field already had.
    ''' </summary>
    Public Function PUpdateAccBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, _
                                      ByVal bCodeModify As Boolean, ByRef iBillNum As Integer, _
                                      ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransAccBill.PUpdateAccBill
        ' 入参：UpDataSet1-主表,UpDataSet2-子表, bCodeModify-是否允许凭证编号倒挂,iBillNum-凭证编号，应答iBillNum：编号为0，重新编号;编号大于0,无需重新编号
        Dim iRetuCode As Integer
        Dim oTableTmp As DataTable
        '验证传入的权限参数是否正确
        If Not oTransXml.PCheckArray(iDALPara) Then iVID = -25228 : Return iVID
        iRetuCode = PBuildStringForFinace(iDALPara)
        If iRetuCode < 0 Then iVID = iRetuCode : Return iVID
        '更新数据库
        iBillNum = 0
        '获得单据类型，在表模式中不存在，只在数据集中
        iBillType = UpDataSet1.Tables(0).Rows(0)("JBillType")
        oTableTmp = UpDataSet2.Tables(0)
        ' Blank lines are removed and null amounts set to zero before either save path runs, so
        ' the saved detail table has no JAccID 0 lines and no null debit or credit amounts.
        PDeleteNullRow(oTableTmp)
        If UpDataSet1.Tables(0).Rows(0)("JID") Is DBNull.Value Then
            iBillNum = PUpdateAddBill(UpDataSet1, UpDataSet2, bCodeModify, iDALPara(0))
        Else
            iBillNum = PUpdateModifyBill(UpDataSet1, UpDataSet2, iDALPara(0))
        End If
        If iBillNum < 0 Then iVID = iBillNum
        Return iVID
    End Function
    ''' <summary>
    ''' Saves a new voucher and picks its number from the TAccBillNumber row whose JBillLastNO is
    ''' the last number used. With a last number of 12: a typed 13 is kept and 13 is returned; a
    ''' typed 20 with bCodeModify False becomes 13 and 13 is returned; a typed 20 with bCodeModify
    ''' True is kept and 0 is returned. Any exception rolls back the transaction and returns -25021
    ''' instead of a number.
    ''' </summary>
    Private Function PUpdateAddBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal bCodeModify As Boolean, _
                                       ByVal iAccSetID As Integer) As Integer
        '功能：新单保存，返回凭证编号。
        Dim BuildNum As Integer = UpDataSet1.Tables(0).Rows(0)("JBillCode") '业务中输入的凭证编号,在程序段前赋值
        ' Month() yields only 1 to 12, so iYearMonth holds the month alone; the year is matched
        ' separately through iYear.
        Dim iYearMonth As Integer = Month(UpDataSet1.Tables(0).Rows(0)("JBillDate")) '凭证月份
        Dim iDeptID As Integer '部门
        Dim iBillType As Integer  '单据类型(收,付,转等)
        Dim objSelectDS As DataSet '新单编号的DataSet
        Dim BillNum As Integer  '往DataTable中读入最后编号
        Dim iEndBuildNum As Integer 'Return的结果，最后单编号
        Dim iYear As Integer = Year(UpDataSet1.Tables(0).Rows(0)("JBillDate"))

        iDeptID = UpDataSet1.Tables(0).Rows(0)("JDeptID")
        iBillType = UpDataSet1.Tables(0).Rows(0)("JBillType")

        '准备新单编号的DataSet
        sVTableName = "TAccBillNumber"
        ' Together the four keys pick the single numbering row for this department, bill type,
        ' month and year. If no row matches, BillNum stays 0 and the first voucher of the period
        ' gets number 1.
        sCondition = " Where JDeptID = " + CStr(iDeptID) + " and JBillInfoID = " + CStr(iBillType) + _
                     " and JMonthNO = " + CStr(iYearMonth) + " and JYear=" + CStr(iYear) '只获得一行记录
        '同步
        PEnterBillNum()
        ' PEnterBillNum is called just before this Try, so the Finally that clears the flag covers
        ' everything from reading the number to the commit. Another save that goes through
        ' PEnterBillNum cannot read the same last number until this one has written it or rolled
        ' back.
        Try
            ' This read runs before objConnection.Open and BeginTransaction below, so it is
            ' outside objTrans. The numbering flag is what holds off a second reader in the
            ' meantime.
            objSelectDS = PSelectIntoDataset(sVTableName, sCondition) '只单读数据
            If objSelectDS.Tables(0).Rows.Count > 0 Then
                BillNum = objSelectDS.Tables(0).Rows(0)("JBillLastNO")
            End If
            iEndBuildNum = BillNum + 1
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()

            ' A typed code equal to last+1 is the normal sequential case. bCodeModify lets any
            ' typed code through unchanged.
            If BuildNum = BillNum + 1 Or bCodeModify = True Then
                Me.PUpdateByBuildCommand(UpDataSet1)
                Me.PUpdateByBuildCommand(UpDataSet2)
                ' The numbering dataset is written back only in the sequential case. With
                ' bCodeModify the number table is left untouched and 0 is returned, which
                ' PUpdateAccBill hands to its caller through iBillNum.
                If Not bCodeModify Then
                    Me.PUpdateByBuildCommand(objSelectDS) '只修改顺序增加的编号,自动折页计算的编号不要修改
                Else
                    iEndBuildNum = 0
                End If
            Else
                ' A typed code that breaks the sequence is overwritten with last+1 before saving,
                ' so the header, the detail lines and the number row all carry the same number.
                UpDataSet1.Tables(0).Rows(0)("JBillCode") = BillNum + 1
                Me.PUpdateByBuildCommand(UpDataSet1)
                Me.PUpdateByBuildCommand(UpDataSet2)
                Me.PUpdateByBuildCommand(objSelectDS)
            End If
            objTrans.Commit()
        Catch ex As Exception
            ' Any failure, including one during the number read, rolls back the transaction and
            ' returns -25021 instead of a number; iDBID records the same code.
            PRollbackTrans()
            iDBID = -25021
            iEndBuildNum = iDBID
            Me.PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
            ' Because the flag is cleared in Finally, a failed save still releases numbering for
            ' other threads.
            bBillNumInUse = False
        End Try

        Return iEndBuildNum
    End Function
    ''' <summary>
    ''' Numbers and saves a generated voucher inside the caller's open connection and transaction:
    ''' it does not open, commit or close anything, and it rethrows any failure to the caller's
    ''' Catch, which rolls back the whole run. The code is always set to JBillLastNO+1 from the
    ''' numbering row, and that number is returned. The numbering row must already exist, because
    ''' Rows(0) throws on an empty result.
    ''' </summary>
    Private Function PAutoUpdateAddBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet) As Integer
        '功能：新单保存，返回凭证编号。
        Dim BuildNum As Integer = UpDataSet1.Tables(0).Rows(0)("JBillCode") '业务中输入的凭证编号,在程序段前赋值
        Dim BillNum As Integer  '往DataTable中读入最后编号
        Dim iBillType As Integer '单据类型
        Dim iYearMonth As Integer '凭证月份
        Dim iDeptID As Integer '部门
        Dim objSelectDS As DataSet '新单编号的DataSet
        Dim iEndBuildNum As Integer 'Return的结果，最后单编号

        Dim iYear As Integer '凭证年份
        iYearMonth = Month(UpDataSet1.Tables(0).Rows(0)("JBillDate"))
        iDeptID = UpDataSet1.Tables(0).Rows(0)("JDeptID")
        iBillType = UpDataSet1.Tables(0).Rows(0)("JBillType")
        iYear = Year(UpDataSet1.Tables(0).Rows(0)("JBillDate"))
        '准备新单编号的DataSet
        sVTableName = "TAccBillNumber"
        ' Uses the same four-key lookup as PUpdateAddBill, with the keys taken from the generated
        ' header row, so generated and typed vouchers of a period share one sequence.
        sCondition = " Where JDeptID = " + CStr(iDeptID) + " and JBillInfoID = " + CStr(iBillType) + _
                     " and JMonthNO = " + CStr(iYearMonth) + " and JYear=" + CStr(iYear)
        '同步
        PEnterBillNum()
        ' The flag is taken just before this Try, and only the Finally releases it. A caller that
        ' saves several vouchers therefore takes and releases the flag once per voucher.
        Try
            objSelectDS = PSelectDS(sVTableName, sCondition) '只单读数据
            ' There is no fallback for a missing numbering row: an empty table throws, and the
            ' exception goes up through Throw ex.
            BillNum = objSelectDS.Tables(0).Rows(0)("JBillLastNO")
            iEndBuildNum = BillNum + 1
            ' The header's own JBillCode is always replaced. For example, a last number of 41
            ' gives 42 for the header row, the saved voucher and the return value.
            UpDataSet1.Tables(0).Rows(0)("JBillCode") = BillNum + 1
            Me.PUpdateByBuildCommand(UpDataSet1)
            Me.PUpdateByBuildCommand(UpDataSet2)
            ' The numbering dataset is written after the header and the lines, the same order
            ' PUpdateAddBill uses.
            Me.PUpdateByBuildCommand(objSelectDS)

        Catch ex As Exception
            Throw ex
        Finally
            bBillNumInUse = False
        End Try
        Return iEndBuildNum
    End Function
    ''' <summary>
    ''' Saves an edited voucher in its own connection and transaction, header first and then the
    ''' detail lines, without renumbering and without the numbering flag. Returns 0 on success and
    ''' -25021 after a rollback.
    ''' </summary>
    Private Function PUpdateModifyBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, _
                                         ByVal iAccSetID As Integer) As Integer
        '功能：修改单保存，更新数据库。
        Dim iRetuCode As Integer = 0

        objConnection.Open()
        objTrans = objConnection.BeginTransaction()

        Try
            '1 业务保存代码
            Me.PUpdateByBuildCommand(UpDataSet1)
            Me.PUpdateByBuildCommand(UpDataSet2)
            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()
            iDBID = -25021
            iRetuCode = iDBID
            Me.PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        '2 返回
        Return iRetuCode
    End Function
    ''' <summary>
    ''' Cleans the detail table in place before a save: lines with JAccID 0 are marked deleted and
    ''' null debit or credit amounts become 0. Select() returns a snapshot array, so calling Delete
    ''' inside the loop does not disturb the enumeration. The result is always True.
    ''' </summary>
    Private Function PDeleteNullRow(ByRef myDataTable As DataTable) As Boolean
        Dim bReturnValue As Boolean = True
        Dim oRow As DataRow

        For Each oRow In myDataTable.Select()
            If oRow.RowState = DataRowState.Deleted Then Continue For
            ' A line with no account counts as blank. For example, an empty trailing grid row with
            ' JAccID 0 is removed rather than saved.
            If oRow("JAccID") = 0 Then
                oRow.Delete()
                Continue For
            End If
            If oRow("JDebitAmt") Is DBNull.Value Or oRow("JDebitAmt") Is Nothing Then
                oRow("JDebitAmt") = 0
            End If
            If oRow("JCreditAmt") Is DBNull.Value Or oRow("JCreditAmt") Is Nothing Then
                oRow("JCreditAmt") = 0
            End If
        Next
        Return bReturnValue
    End Function
#End Region

#Region "记账"
    '记账、反记账
    Public Function PChargeAccount(ByVal iDALPara() As Integer, _
           ByVal bMark As Boolean, ByVal iMarkerID As Integer) As Integer Implements SystemShare.ITransAccBill.PChargeAccount
        ' Marks or unmarks, through JMakerID, every voucher of the current year and month with
        ' JUseID >= 0. Marking refuses with -25242 while any such voucher still has JChkrID 0. It
        ' refuses with -25241 while a voucher with JCashierID 0, in a department whose TDeptPara
        ' 7022 value is positive, has a line on the account subtrees named by TFinancepara 41006
        ' and 41007. Otherwise JMakerID becomes iMarkerID wherever it is 0, and unmarking resets
        ' it to 0. Returns 1 on success and -25033 on an exception.
        Dim retValue As Integer = 1
        Dim iBuildSQLMode As Integer = PBuildStringForFinace(iDALPara)
        If iBuildSQLMode < 0 Then
            retValue = iBuildSQLMode
            Return retValue
        End If
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction
            '记账
            If bMark Then
                ' Top 1 is enough here, because the query only tests whether any matching voucher
                ' exists.
                Dim oAccBill As DataSet = Me.PSelectWithTrans("Select Top 1 *  From TAccBill Where year(JBillDate) =" + Me.iCurrYear.ToString + _
                " and month(JBillDate)= " + Me.iCurrMonth.ToString + " and JUseID>=0 and JChkrID=0")
                If oAccBill.Tables(0).Rows.Count > 0 Then
                    retValue = -25242
                Else
                    Dim sAccCon As String = ""
                    Dim iWageAccID As Integer = 0
                    Dim iAutoAccID As Integer = 0

                    Dim ods2 As DataSet = Me.PSelectWithTrans(" select * from TFinancepara where JID in (41006,41007) order by JID")
                    ' Both parameters must be present. Ordered by JID, row 0 is 41006 and row 1 is
                    ' 41007; if only one row is found, both IDs stay 0 and no account filter is
                    ' built.
                    If ods2.Tables(0).Rows.Count > 1 Then
                        iWageAccID = ods2.Tables(0).Rows(0)("JPara")
                        iAutoAccID = ods2.Tables(0).Rows(1)("JPara")
                    End If

                    Dim ods As DataSet = Me.PSelectWithTrans("select jid,jparentid from taccount")
                    ' Example: a parameter account 5 with children 7 and 8 gives "5,7,8". If only
                    ' the second parameter is set, say to 9, the string becomes ",9" and the
                    ' leading comma is cut below. With neither set it falls back to "-1", so the
                    ' IN list in the next query is never empty.
                    If iWageAccID > 0 Then sAccCon = PChildID(ods.Tables(0), iWageAccID)
                    If iAutoAccID > 0 Then sAccCon = sAccCon + "," + PChildID(ods.Tables(0), iAutoAccID)
                    If Mid(sAccCon, 1, 1) = "," Then sAccCon = sAccCon.Substring(1)
                    If sAccCon = "" Then sAccCon = "-1"

                    oAccBill = Me.PSelectWithTrans("Select Top 1 *  From TAccBill Where  year(JBillDate) = " + _
                    Me.iCurrYear.ToString + " and month(JBillDate)= " + Me.iCurrMonth.ToString + _
                    " and JUseID>=0 and JCashierID=0 and  JDeptID in (Select JDeptID From TDeptPara Where JParaID =7022 and JPara>0) " + _
                    " and JID in (select JBillID from TAccGrid where JAccID in (" + sAccCon + "))")
                    If oAccBill.Tables(0).Rows.Count > 0 Then
                        retValue = -25241
                    Else
                        ' Only vouchers with JMakerID 0 are stamped, so vouchers that were already
                        ' marked keep their existing marker ID.
                        Me.sCmdText = "Update TAccBill set JMakerID= " + iMarkerID.ToString + " Where year(JBillDate) =" + Me.iCurrYear.ToString + _
                        " and month(JBillDate)= " + Me.iCurrMonth.ToString + " and JUseID>=0 and JMakerID=0"
                        Me.PUpdateByCmd()
                    End If
                End If
            Else  '反记账
                ' Unmarking runs no checks and clears JMakerID on every voucher of the period with
                ' JUseID >= 0.
                Me.sCmdText = "Update TAccBill set JMakerID= 0 Where year(JBillDate) =" + Me.iCurrYear.ToString + _
                " and month(JBillDate)= " + Me.iCurrMonth.ToString + " and JUseID>=0"
                Me.PUpdateByCmd()
            End If
            objTrans.Commit()
        Catch ex As Exception
            ' Any exception in the body becomes -25033.
            retValue = -25033
        Finally
            objConnection.Close()
        End Try
        Return retValue
    End Function
#End Region

#Region "自动生成结转损益单"
    ''' <summary>
    ''' Builds period-end carry-over vouchers for each department in iDeptID, using nonzero closing
    ''' balances for the current year and month from VCurAccountAcc. One voucher comes from leaf
    ''' accounts of class 5 with JDCID 1 and one from those with JDCID -1. All departments share one
    ''' transaction, so a failure anywhere rolls back every voucher and returns -25025. Otherwise
    ''' the return is the sum of the values the PSetValueAndUpdateProfitBill calls returned.
    ''' </summary>
    Public Function PAutoCarryOverProfitBill(ByVal iDeptID() As Integer, ByVal iBillTypeID As Integer, _
            ByVal iYearProfitID As Integer, ByVal iInputID As Integer, ByVal sRetBillCode As String, _
            ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransAccBill.PAutoCarryOverProfitBill
        ' This local iVID hides the class field of the same name inside this method.
        Dim iVID As Integer = 0
        Dim iSQL As Integer
        Dim objDS As DataSet
        Dim sCmd(iDeptID.Length - 1) As String

        If Not oTransXml.PCheckArray(iDALPara) Then iVID = -25228 : Return iVID
        iSQL = Me.PBuildStringForFinace(iDALPara)
        If iSQL < 0 Then iVID = iSQL : Return iVID

        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            For i As Integer = 0 To iDeptID.Length - 1
                ' The condition "JID not in (Select JParentID ...)" keeps only accounts that are
                ' nobody's parent, so only leaf-account balances are moved.
                sCmd(i) = "select JAccID,JAuxDeptID,JAuxPersonID,JAuxSupClientID,JAux1,JAux2,JAux3,JEndQty,JEndAmt " + _
                " from VCurAccountAcc Where JDeptID =" + CStr(iDeptID(i)) + " and JYear = " + CStr(Me.iCurrYear) + _
                " and JMonth = " + CStr(Me.iCurrMonth) + _
                " and (JEndQty <> 0 or JEndAmt<>0) and JAccID in (select JID from TAccount where JID not in " + _
                "(Select JParentID from TAccount) and JDCID=1 and JClassID =5) " '借方账目

                objDS = PSelectWithTrans(sCmd(i))
                ' bDebit True for the JDCID 1 set: each balance is reversed on the credit side,
                ' and the total lands on the debit side of iYearProfitID.
                iVID += PSetValueAndUpdateProfitBill(objDS.Tables(0), iBillTypeID, iYearProfitID, iInputID, _
                       iDeptID(i), True)

                sCmd(i) = "select JAccID,JAuxDeptID,JAuxPersonID,JAuxSupClientID,JAux1,JAux2,JAux3,JEndQty,JEndAmt " + _
                " from VCurAccountAcc Where JDeptID =" + CStr(iDeptID(i)) + " and JYear = " + CStr(Me.iCurrYear) + _
                " and JMonth = " + CStr(Me.iCurrMonth) + _
                " and (JEndQty <> 0 or JEndAmt<>0) and JAccID in (select JID from TAccount where JID not in " + _
                "(Select JParentID from TAccount) and JDCID=-1 and JClassID =5) " '贷方账目

                objDS = PSelectWithTrans(sCmd(i))
                ' The JDCID -1 set is reversed on the debit side. Each department therefore yields
                ' up to two vouchers; a set with no rows yields none and adds 0 to the sum.
                iVID += PSetValueAndUpdateProfitBill(objDS.Tables(0), iBillTypeID, iYearProfitID, iInputID, _
                                           iDeptID(i), False)
            Next

            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25025
            iVID = iDBID
            Me.PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try

        Return iVID
    End Function
    ''' <summary>
    ''' Builds one carry-over voucher in memory and saves it through PAutoUpdateAddBill, so it needs
    ''' the caller's open transaction. Each balance row becomes a line on the opposite side of its
    ''' closing amount and quantity, with the auxiliary columns copied across. A final line on
    ''' iYearProfitID takes the opposite total; with bDebit True and balances of 300 and 200, that
    ''' gives credit lines of 300 and 200 and a debit of 500. With no balance rows nothing is saved
    ''' and 0 is returned; otherwise the new voucher number is returned.
    ''' </summary>
    Private Function PSetValueAndUpdateProfitBill(ByVal oBalanceDT As DataTable, ByVal iBillTypeID As Integer, _
              ByVal iYearProfitID As Integer, ByVal iInputID As Integer, ByVal iDeptID As Integer, ByVal bDebit _
              As Boolean) As Integer
        '设置值并保存自动生成结转损益单

        Dim iVID As Integer '单ID
        '定义DataSet
        Dim objDS As DataSet
        Dim oGridRow, oTempRow, oBalanceRow As DataRow
        Dim oGridDS As DataSet

        ' TOP 0 returns the TAccBill schema with no rows, giving an empty table to fill. The
        ' default table name is replaced so the dataset carries the name TAccBill when it is
        ' handed to the save.
        objDS = PSelectWithTrans("SELECT TOP 0 * FROM TAccBill")
        objDS.Tables(0).TableName = "TAccBill"
        oTempRow = Me.oSystemLogic.PInsertRows(objDS)
        Me.oSystemLogic.PClearRows(oTempRow, 0)

        oGridDS = PSelectWithTrans("SELECT TOP 0 * FROM VAccGrid")
        oGridDS.Tables(0).TableName = "VAccGrid"

        oTempRow("JBillType") = iBillTypeID
        ' Last day of the current month, computed as the first of the month plus one month minus
        ' one day. For month 2 that is day 1 of month 3 minus a day, the last day of February.
        oTempRow("JBillDate") = CDate(CStr(iCurrYear) + "-" + CStr(Me.iCurrMonth) + "-" + "1").AddMonths(1).AddDays(-1)
        oTempRow("JDeptID") = iDeptID
        ' 0 is only a placeholder, because PAutoUpdateAddBill always replaces JBillCode with the
        ' next number.
        oTempRow("JBillCode") = 0
        oTempRow("JInputrID") = iInputID
        ' This method writes 2 into JAutoBillID, whereas PAutoAccBillByFixAsset and
        ' PAutoTransAccBill write 1.
        oTempRow("JAutoBillID") = 2

        For Each oBalanceRow In oBalanceDT.Rows
            oGridRow = Me.oSystemLogic.PInsertRows(oGridDS)
            Me.oSystemLogic.PClearRows(oGridRow, 0)
            oGridRow("JMemo") = "期间损益结转"
            oGridRow("JAccID") = oBalanceRow("JAccID")
            If bDebit Then
                oGridRow("JCreditAmt") = oBalanceRow("JEndAmt")
                oGridRow("JCreditQty") = oBalanceRow("JEndQty")
            Else
                oGridRow("JDebitAmt") = oBalanceRow("JEndAmt")
                oGridRow("JDebitQty") = oBalanceRow("JEndQty")
            End If
            oGridRow("JAuxDeptID") = oBalanceRow("JAuxDeptID")
            oGridRow("JAuxPersonID") = oBalanceRow("JAuxPersonID")
            oGridRow("JAuxSupClientID") = oBalanceRow("JAuxSupClientID")
            oGridRow("JAux1") = oBalanceRow("JAux1")
            oGridRow("JAux2") = oBalanceRow("JAux2")
            oGridRow("JAux3") = oBalanceRow("JAux3")
        Next
        '将本期损益转至本年利润科目

        If oGridDS.Tables(0).Rows.Count > 0 Then
            ' The balancing line is added only when balance lines exist. With none, the voucher is
            ' neither balanced nor saved, and iVID keeps its default 0.
            oGridRow = Me.oSystemLogic.PInsertRows(oGridDS)
            Me.oSystemLogic.PClearRows(oGridRow, 0)
            oGridRow("JMemo") = "期间损益结转"
            oGridRow("JAccID") = iYearProfitID
            If bDebit Then
                ' Compute sums JCreditAmt over every row of the table, here the credit lines
                ' written above, giving the single debit that balances them.
                oGridRow("JDebitAmt") = oGridDS.Tables(0).Compute("Sum(JCreditAmt)", "")
            Else
                oGridRow("JCreditAmt") = oGridDS.Tables(0).Compute("Sum(JDebitAmt)", "")
            End If

            iVID = PAutoUpdateAddBill(objDS, oGridDS)
        End If
        Return iVID
    End Function

#End Region

#Region "过入财务系统"
    ' AuxClassID—借、贷方的辅助核算：1,部门；2,个人；3,供应客户;4,自定义辅助核算一;
    ' 5,自定义辅助核算二;6,自定义辅助核算三。
    Public Function PAutoTransferAccBill(ByVal iDeptID As Integer, _
                            ByVal sTransCode As String, ByVal iInputID As Integer, _
                            ByRef sRetBillCode As String, ByVal iDALPara() As Integer, _
                            ByVal sIncludeNoMarkBill As String) As Integer Implements SystemShare.ITransAccBill.PAutoTransferAccBill
        '过入财务系统生成凭证,每个过账编码生成一张凭证
        '参数说明：sTransCode：过账编码，";"号分隔，如“B001;B002;B003”；iDeptID：部门；iInputID：制单人ID，
        '参数说明：sRetBillCode--传入凭证日期，iDALPara--权限参数
        '返回的结果：在sRetBillCode中多行返回生成的凭证编号
        Dim iVID As Integer = 0
        ' Generates and saves one voucher per posting code. For each code, the rows in
        ' VAutoAccBillDefine give each line's account, side and formulas. Amounts come from
        ' FillReportFormula, evaluated against the CAccAccountGather summary for this department
        ' and period, and PZCE lines take the difference left by the lines before them. A voucher
        ' is saved only if its debit and credit totals match; on the first mismatch the loop stops
        ' with -1000, yet the transaction still commits. The return is the last voucher number
        ' saved.
        Dim iSQL As Integer
        Dim oCmdRow As DataRow
        Dim oBillDS, oGridDS, oTmpDS As DataSet
        Dim oFillFormula As SystemShare.FillReportFormula
        Dim sAmtBit, sQtyBit As String
        Dim sTableName As String
        Dim i As Integer
        Dim dBillDate As DateTime
        ' sRetBillCode arrives holding the voucher date as text, is converted here, and is then
        ' cleared for reuse as the output. A string that does not convert throws at this point,
        ' before any check or connection.
        dBillDate = CType(sRetBillCode, DateTime)

        sRetBillCode = ""
        If Not oTransXml.PCheckArray(iDALPara) Then iVID = -25228 : Return iVID
        iSQL = PBuildStringForFinace(iDALPara)
        If iSQL < 0 Then iVID = iSQL : Return iVID

        oFillFormula = New SystemShare.FillReportFormula
        ' Format masks for amounts and quantities: iAmtBit 2 gives "0.00", so a formula result of
        ' 12.3456 is stored as 12.35.
        sAmtBit = "0." + StrDup(Me.iAmtBit, "0")
        sQtyBit = "0." + StrDup(Me.iQtyBitID, "0")
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction
            oBillDS = PSelectWithTrans("SELECT TOP 0 * FROM TAccBill")
            oBillDS.Tables(0).TableName = "TAccBill"
            oGridDS = PSelectWithTrans("SELECT TOP 0 * FROM TAccGrid")
            oGridDS.Tables(0).TableName = "TAccGrid"
            ' The gather procedure receives the WHERE text and sIncludeNoMarkBill as two quoted
            ' arguments. Single quotes in sIncludeNoMarkBill are doubled so they stay inside the
            ' literal.
            sTableName = "exec CAccAccountGather 'where jyear=" & Me.iCurrYear & _
                    " and jmonth=" & Me.iCurrMonth & " and VGather.jdeptid=" & iDeptID & _
                    "','" & Replace(sIncludeNoMarkBill, "'", "''") & "'"
            '得到汇总Dataset
            oTmpDS = PSelectWithTrans(sTableName)
            ' The gather summary becomes the data the formulas read. The tuserreportbill rows
            ' whose JCode starts with B become the formula definitions handed to
            ' FillReportFormula.
            oFillFormula.objFillDS = oTmpDS
            '得到EXCEL公式Dataset
            oFillFormula.oExcelDS = Me.PSelectWithTrans("SELECT JCode,JExcel,JReportType FROM tuserreportbill where JCode like 'B%'")

            '判断所选过账编号是否存在
            Dim sCheckCodeCmd As String
            Dim sCodes() As String
            ' Codes are split on ";" with no trimming, so any spaces around a code become part of
            ' it.
            sCodes = sTransCode.Split(";")
            For i = 0 To sCodes.Length - 1
                ' The union is written to list the non-PZCE definition rows before the PZCE rows,
                ' because a PZCE line is filled with the difference of the lines already added to
                ' oGridDS.
                sCheckCodeCmd = "select * from VAutoAccBillDefine Where JAmtFormula not like 'PZCE' and jcode='" & Replace(sCodes(i), "'", "''") & _
                "' union all select * from VAutoAccBillDefine Where JAmtFormula  like 'PZCE' and jcode='" & Replace(sCodes(i), "'", "''") & "'"
                Dim oDs As DataSet = PSelectWithTrans(sCheckCodeCmd)
                oFillFormula.oAutoAccBillDS = oDs
                ' PGetValueWithExcel runs once per code, after that code's definition rows are
                ' handed to oFillFormula and before any PFillFormula call.
                oFillFormula.PGetValueWithExcel()
                '删除日记帐中的值
                oBillDS.Tables(0).Rows.Clear()
                ' The same header and line datasets are reused for every code, so both are emptied
                ' before each voucher is built.
                oGridDS.Tables(0).Rows.Clear()

                '表头赋值一次即可。
                oCmdRow = Me.oSystemLogic.PInsertRows(oBillDS)
                ' In the header filled next, Rows(0) throws when the code has no definition rows.
                ' That exception ends in the Catch and rolls back the vouchers of every earlier
                ' code as well.
                Me.oSystemLogic.PClearRows(oCmdRow, 0)
                '赋表头值
                oCmdRow("JBillType") = oDs.Tables(0).Rows(0)("JBillType")
                oCmdRow("JBillDate") = dBillDate
                oCmdRow("JDeptID") = iDeptID
                oCmdRow("JInputrID") = iInputID

                '赋表体值
                Dim dDebit, dCredit, dQtyDebit, dQtyCredit As Decimal
                Dim sFormulaValue As String
                dDebit = 0 : dCredit = 0 : dQtyDebit = 0 : dQtyCredit = 0
                For Each oRow As DataRow In oDs.Tables(0).Rows
                    oCmdRow = Me.oSystemLogic.PInsertRows(oGridDS)
                    Me.oSystemLogic.PClearRows(oCmdRow, 0)
                    oCmdRow("JAccID") = oRow("JAccID")
                    oCmdRow("JMemo") = oRow("JMemo")
                    oCmdRow("JSettlementDate") = System.DBNull.Value
                    oCmdRow("JAuxDeptID") = oRow("JAuxDeptID")
                    oCmdRow("JAuxPersonID") = oRow("JAuxPersonID")
                    oCmdRow("JAuxSupClientID") = oRow("JAuxSupClientID")
                    oCmdRow("JAuxStockID") = oRow("JAuxStockID")
                    oCmdRow("JAuxGoodsID") = oRow("JAuxGoodsID")
                    oCmdRow("JAux1") = oRow("JAux1")
                    ' JAux2 is filled only when the definition view has a JAuxInnerSupClientID
                    ' column; otherwise it keeps the value PClearRows gave it.
                    If oRow.Table.Columns.Contains("JAuxInnerSupClientID") Then oCmdRow("JAux2") = oRow("JAuxInnerSupClientID")
                    oCmdRow("JAux3") = oRow("JAux3")
                    ' JDCID 1 puts the line on the debit side; any other value puts it on the
                    ' credit side.
                    If oRow("JDCID") = 1 Then
                        If oRow("JAmtFormula").ToString.ToUpper = "PZCE" Then
                            ' PZCE example: with credit lines of 100 and 50 already present and no
                            ' debits, a PZCE debit line gets sum(JCreditAmt) minus sum(JDebitAmt)
                            ' = 150 - 0 = 150.
                            oCmdRow("JDebitAmt") = Format(PPZCE("JCreditAmt", "JDebitAmt", oGridDS), sAmtBit)
                        Else
                            ' The formula is evaluated with "=" in front, and every "=" is
                            ' stripped from the result. A non-numeric result leaves the column as
                            ' PClearRows set it.
                            sFormulaValue = oFillFormula.PFillFormula("=" & oRow("JAmtFormula"), iCurrYear, iCurrMonth, iCurrYear, iCurrMonth, "").Replace("=", "")
                            If IsNumeric(sFormulaValue) Then oCmdRow("JDebitAmt") = Format(CType(sFormulaValue, Decimal), sAmtBit)
                        End If
                        If oRow("JAmtFormula").ToString.ToUpper = "PZCE" Then
                            ' A PZCE line gets a quantity only when JQtyMarkID is 1. For other
                            ' lines the quantity formula is always evaluated.
                            If oRow("JQtyMarkID") = 1 Then oCmdRow("JDebitQty") = Format(PPZCE("JCreditQty", "JDebitQty", oGridDS), sQtyBit)
                        Else
                            sFormulaValue = oFillFormula.PFillFormula("=" & oRow("JQtyFormula"), iCurrYear, iCurrMonth, iCurrYear, iCurrMonth, "").Replace("=", "")
                            If IsNumeric(sFormulaValue) Then oCmdRow("JDebitQty") = Format(CType(sFormulaValue, Decimal), sQtyBit)
                        End If

                        ' Running totals compare the voucher's two sides once all lines are built.
                        ' Quantities are totalled as well but are never compared.
                        dDebit += oCmdRow("JDebitAmt")
                        dQtyDebit += oCmdRow("JDebitQty")
                    Else
                        If oRow("JAmtFormula").ToString.ToUpper = "PZCE" Then
                            oCmdRow("JCreditAmt") = Format(PPZCE("JDebitAmt", "JCreditAmt", oGridDS), sAmtBit)
                        Else
                            sFormulaValue = oFillFormula.PFillFormula("=" & oRow("JAmtFormula"), iCurrYear, iCurrMonth, iCurrYear, iCurrMonth, "").Replace("=", "")
                            If IsNumeric(sFormulaValue) Then oCmdRow("JCreditAmt") = Format(CType(sFormulaValue, Decimal), sAmtBit)
                        End If
                        If oRow("JAmtFormula").ToString.ToUpper = "PZCE" Then
                            If oRow("JQtyMarkID") = 1 Then oCmdRow("JCreditQty") = Format(PPZCE("JDebitQty", "JCreditQty", oGridDS), sQtyBit)
                        Else
                            sFormulaValue = oFillFormula.PFillFormula("=" & oRow("JQtyFormula"), iCurrYear, iCurrMonth, iCurrYear, iCurrMonth, "").Replace("=", "")
                            If IsNumeric(sFormulaValue) Then oCmdRow("JCreditQty") = Format(CType(sFormulaValue, Decimal), sQtyBit)
                        End If
                        dCredit += oCmdRow("JCreditAmt")
                        dQtyCredit += oCmdRow("JCreditQty")
                    End If
                Next
                ' This is an exact decimal comparison after rounding by sAmtBit, so 100.00 against
                ' 99.99 fails. The message then names the code and both totals.
                If dDebit <> dCredit Then
                    sRetBillCode = "编号：'" & sCodes(i) & "'的借方金额(" & dDebit & ")和贷方金额(" & dCredit & ")不相等！"
                    iVID = -1000
                    ' Exit For skips the remaining codes, but the commit below still runs, so
                    ' vouchers already saved for earlier codes are kept.
                    Exit For
                Else
                    ' The returned number becomes iVID and is appended, with the bill type name,
                    ' as one line of the result text.
                    iVID = PAutoUpdateAddBill(oBillDS, oGridDS)
                    sRetBillCode &= "凭证类型：" & oDs.Tables(0).Rows(0)("JBillTypeName") & " 编号：" & iVID & System.Environment.NewLine
                End If
            Next
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25025
            ' On an exception the output text becomes the exception text, and iVID keeps the last
            ' value it held.
            sRetBillCode = ex.ToString
            Me.PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iVID
    End Function
#End Region

#Region "固定资产自动生成凭证"
    ''' <summary>
    ''' Builds and saves one voucher for the fixed-asset event selected by iBuildType. Cases 1 to 4
    ''' read the source record by iJID, and case 5 reads the department's depreciation rows for
    ''' iYearMonth. A line is added only when its account ID is positive, and after saving, the
    ''' source rows get JAccJID set to the voucher ID. An unbalanced voucher is still committed and
    ''' reported through sError. A missing source record or an unknown iBuildType leaves the grid
    ''' empty and nothing is saved; an exception rolls back and returns -25025, with the text in
    ''' sError.
    ''' </summary>
    Public Function PAutoAccBillByFixAsset( _
                ByVal iDeptID As Integer, ByVal iBuildType As Integer, ByVal iBillClassID As Integer, _
                ByVal iInputID As Integer, ByVal dBuildDate As Date, ByVal iJID As Integer, ByVal iYearMonth As Integer, _
                ByRef sError As String, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransAccBill.PAutoAccBillByFixAsset
        'iBuildType:1,资产新增;2,资产清理;3,原值变动;4,折旧调整;5, 计提折旧;
        Dim iVID, iSQL As Integer, sTable, sCodCondition As String
        Dim oTempRow, oCurAssetRow, oBuildRow As DataRow
        Dim oAssetDS, oTmpDS As DataSet
        Dim objDS, oGridDS As DataSet

        iVID = 0
        If Not oTransXml.PCheckArray(iDALPara) Then iVID = -25228 : Return iVID
        iSQL = PBuildStringForFinace(iDALPara)
        If iSQL < 0 Then iVID = iSQL : Return iVID
        sCodCondition = "" : sTable = ""
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()

            objDS = PSelectWithTrans("SELECT TOP 0 * FROM TAccBill")
            objDS.Tables(0).TableName = "TAccBill"
            oGridDS = PSelectWithTrans("SELECT TOP 0 * FROM TAccGrid")
            oGridDS.Tables(0).TableName = "TAccGrid"

            oTempRow = Me.oSystemLogic.PInsertRows(objDS)
            Me.oSystemLogic.PClearRows(oTempRow, 0)
            oTempRow("JBillType") = iBillClassID
            oTempRow("JBillDate") = dBuildDate
            oTempRow("JDeptID") = iDeptID
            oTempRow("JInputrID") = iInputID
            ' The header is filled before the event is examined, so every case shares the same
            ' type, date, department, entry person and JAutoBillID of 1.
            oTempRow("JAutoBillID") = 1

            Select Case iBuildType
                Case 1
                    '资产新增
                    sTable = "TFixAsset"
                    sCodCondition = " Where JID =" + CStr(iJID)

                    oAssetDS = PSelectWithTrans("SELECT * FROM " + sTable + sCodCondition)
                    ' Exit Select jumps to the common save step, which does nothing when no line
                    ' was added.
                    If oAssetDS Is Nothing OrElse oAssetDS.Tables(0).Rows.Count = 0 Then Exit Select

                    oCurAssetRow = oAssetDS.Tables(0).Rows(0)
                    ' New asset: the asset account is debited with the opening amount, and the
                    ' depreciation account is credited with depreciation already accumulated. When
                    ' either account ID is 0 that line is left out, and only the other side is
                    ' posted.
                    If oCurAssetRow("JFixAccID") > 0 Then
                        oBuildRow = Me.oSystemLogic.PInsertRows(oGridDS)
                        Me.oSystemLogic.PClearRows(oBuildRow, 0)
                        oBuildRow("JAccID") = oCurAssetRow("JFixAccID")
                        oBuildRow("JMemo") = "新增固定资产" & oCurAssetRow("JAssetName")
                        oBuildRow("JDebitAmt") = oCurAssetRow("JOpenAmt")
                    End If
                    If oCurAssetRow("JDepreciationAccID") > 0 Then
                        oBuildRow = Me.oSystemLogic.PInsertRows(oGridDS)
                        Me.oSystemLogic.PClearRows(oBuildRow, 0)
                        oBuildRow("JAccID") = oCurAssetRow("JDepreciationAccID")
                        oBuildRow("JMemo") = "新增固定资产" & oCurAssetRow("JAssetName") & "折旧"
                        oBuildRow("JCreditAmt") = oCurAssetRow("JDepreciationAmt")
                    End If
                Case 2
                    '资产清理
                    sTable = "TFixAssetDecrease"
                    sCodCondition = " Where JID =" + CStr(iJID)

                    oAssetDS = PSelectWithTrans("SELECT * FROM " + sTable + sCodCondition)
                    If oAssetDS Is Nothing OrElse oAssetDS.Tables(0).Rows.Count = 0 Then Exit Select
                    oCurAssetRow = oAssetDS.Tables(0).Rows(0)
                    ' The record names its asset through JFixAssetID. The accounts and asset name
                    ' come from that TFixAsset row; the amounts come from this record.
                    oTmpDS = PSelectWithTrans("SELECT * FROM TFixAsset where JID =" & oCurAssetRow("JFixAssetID"))
                    oBuildRow = oTmpDS.Tables(0).Rows(0)

                    If oBuildRow("JLiquidateAccID") > 0 Then
                        oTempRow = Me.oSystemLogic.PInsertRows(oGridDS)
                        Me.oSystemLogic.PClearRows(oTempRow, 0)
                        oTempRow("JAccID") = oBuildRow("JLiquidateAccID")
                        oTempRow("JMemo") = "清理固定资产" & oBuildRow("JAssetName")
                        ' Example with an old opening amount of 1000 and old depreciation of 300:
                        ' debit 700 to the liquidation account and 300 to the depreciation
                        ' account, and credit 1000 to the asset account, so both sides total 1000.
                        oTempRow("JDebitAmt") = oCurAssetRow("JOldOpenAmt") - oCurAssetRow("JOldDepreciationAmt")
                    End If
                    If oBuildRow("JDepreciationAccID") > 0 Then
                        oTempRow = Me.oSystemLogic.PInsertRows(oGridDS)
                        Me.oSystemLogic.PClearRows(oTempRow, 0)
                        oTempRow("JAccID") = oBuildRow("JDepreciationAccID")
                        oTempRow("JMemo") = "清理固定资产" & oBuildRow("JAssetName")
                        oTempRow("JDebitAmt") = oCurAssetRow("JOldDepreciationAmt")
                    End If
                    If oBuildRow("JFixAccID") > 0 Then
                        oTempRow = Me.oSystemLogic.PInsertRows(oGridDS)
                        Me.oSystemLogic.PClearRows(oTempRow, 0)
                        oTempRow("JAccID") = oBuildRow("JFixAccID")
                        oTempRow("JMemo") = "清理固定资产" & oBuildRow("JAssetName")
                        oTempRow("JCreditAmt") = oCurAssetRow("JOldOpenAmt")
                    End If

                Case 3
                    '原值变动
                    sTable = "TFixAssetChangeBill"
                    sCodCondition = " Where JID =" + CStr(iJID)

                    oAssetDS = PSelectWithTrans("SELECT * FROM " + sTable + sCodCondition)
                    If oAssetDS Is Nothing OrElse oAssetDS.Tables(0).Rows.Count = 0 Then Exit Select
                    oCurAssetRow = oAssetDS.Tables(0).Rows(0)
                    oTmpDS = PSelectWithTrans("SELECT * FROM TFixAsset where JID =" & oCurAssetRow("JFixAssetID"))
                    oBuildRow = oTmpDS.Tables(0).Rows(0)
                    If oBuildRow("JFixAccID") > 0 Then
                        oTempRow = Me.oSystemLogic.PInsertRows(oGridDS)
                        Me.oSystemLogic.PClearRows(oTempRow, 0)
                        oTempRow("JAccID") = oBuildRow("JFixAccID")
                        oTempRow("JMemo") = "固定资产" & oBuildRow("JAssetName") & "原值变动"
                        ' Only the asset account is posted: a rise from 1000 to 1200 debits 200,
                        ' and a fall gives a negative debit. There is no second line, so any
                        ' nonzero change leaves the voucher unbalanced and sets sError.
                        oTempRow("JDebitAmt") = oCurAssetRow("JNewOpenAmt") - oCurAssetRow("JOldOpenAmt")
                    End If

                Case 4
                    '累计折旧调整
                    sTable = "TFixAssetChangeBill"
                    sCodCondition = " Where JID =" + CStr(iJID)

                    oAssetDS = PSelectWithTrans("SELECT * FROM " + sTable + sCodCondition)
                    If oAssetDS Is Nothing OrElse oAssetDS.Tables(0).Rows.Count = 0 Then Exit Select
                    oCurAssetRow = oAssetDS.Tables(0).Rows(0)
                    oTmpDS = PSelectWithTrans("SELECT * FROM TFixAsset where JID =" & oCurAssetRow("JFixAssetID"))
                    oBuildRow = oTmpDS.Tables(0).Rows(0)
                    If oBuildRow("JDepreciationAccID") > 0 Then
                        oTempRow = Me.oSystemLogic.PInsertRows(oGridDS)
                        Me.oSystemLogic.PClearRows(oTempRow, 0)
                        oTempRow("JAccID") = oBuildRow("JDepreciationAccID")
                        oTempRow("JMemo") = "固定资产" & oBuildRow("JAssetName") & "累计折旧调整"
                        ' The depreciation change goes on the credit side as a single line; for
                        ' example, 300 rising to 350 credits 50.
                        oTempRow("JCreditAmt") = oCurAssetRow("JNewDepreciationAmt") - oCurAssetRow("JOldDepreciationAmt")
                    End If

                Case 5
                    '计提折旧
                    sTable = "TDepreciation"
                    ' Period key is year*100+month, so a depreciation row for year Y and month 3
                    ' matches only when iYearMonth equals Y*100+3.
                    sCodCondition = " where JDeptID =" & CStr(iDeptID) & " and (JYear*100+JMonth) =" _
                                    + CStr(iYearMonth)

                    ' Grouping by auxiliary department and depreciation account gives one debit
                    ' line per pair, carrying that pair's total depreciation.
                    oAssetDS = PSelectWithTrans("SELECT JAuxDeptID,JDepreciationAccID,sum(JDepreciationAmt) as JDepreciationAmt FROM " + _
                                sTable + sCodCondition & " group by JAuxDeptID,JDepreciationAccID")
                    If oAssetDS Is Nothing OrElse oAssetDS.Tables(0).Rows.Count = 0 Then Exit Select
                    For Each oBuildRow In oAssetDS.Tables(0).Rows
                        If oBuildRow("JDepreciationAccID") > 0 Then
                            oTempRow = Me.oSystemLogic.PInsertRows(oGridDS)
                            Me.oSystemLogic.PClearRows(oTempRow, 0)
                            oTempRow("JAccID") = oBuildRow("JDepreciationAccID")
                            oTempRow("JMemo") = "计提" & CStr(iYearMonth) & "固定资产折旧"
                            oTempRow("JDebitAmt") = oBuildRow("JDepreciationAmt")
                            ' The auxiliary department is copied only when TAccountAuxiliaty links
                            ' the account to auxiliary type 1, the same type PGetAuxCode resolves
                            ' through TDepartment.
                            oTmpDS = PSelectWithTrans("SELECT * FROM TAccountAuxiliaty where JAuxiliatyID=1 and JAccountID =" & oBuildRow("JDepreciationAccID"))
                            If oTmpDS.Tables(0).Rows.Count > 0 Then oTempRow("JAuxDeptID") = oBuildRow("JAuxDeptID")
                        End If
                    Next

                    If oGridDS.Tables(0).Rows.Count > 0 Then
                        ' The single credit line goes to the first account whose JAccName equals
                        ' the literal in this query. If no such account exists, the debit lines
                        ' are saved without it.
                        oTmpDS = PSelectWithTrans("SELECT * FROM TAccount where JAccName='累计折旧'")
                        If oTmpDS.Tables(0).Rows.Count > 0 Then
                            oTempRow = Me.oSystemLogic.PInsertRows(oGridDS)
                            Me.oSystemLogic.PClearRows(oTempRow, 0)
                            oTempRow("JAccID") = oTmpDS.Tables(0).Rows(0)("JID")
                            oTempRow("JMemo") = "计提" & CStr(iYearMonth) & "固定资产折旧"
                            ' The credit equals the sum of all debit lines built so far; debits of
                            ' 120 and 80 give a credit of 200.
                            oTempRow("JCreditAmt") = Me.oSystemLogic.PGetGridSum(oGridDS.Tables(0), "sum(JDebitAmt)")
                        End If
                    End If
            End Select
            If oGridDS.Tables(0).Rows.Count > 0 Then
                ' The local iVID receives the number PAutoUpdateAddBill returns, but the JAccJID
                ' update and the final return both read the field Me.iVID.
                iVID = PAutoUpdateAddBill(objDS, oGridDS)
                ' sCodCondition is reused, so the update touches exactly the rows the case
                ' selected: the one record by JID, or in case 5 every depreciation row of the
                ' department and period.
                Me.sCmdText = "Update " + sTable + " set JAccJID =" + CStr(Me.iVID) + sCodCondition
                PUpdateByCmd()
                ' The balance check runs after the save, so it only reports through sError and
                ' never blocks the commit.
                If Me.oSystemLogic.PGetGridSum(oGridDS.Tables(0), "sum(JDebitAmt)") <> Me.oSystemLogic.PGetGridSum(oGridDS.Tables(0), "sum(JCreditAmt)") Then
                    sError = "本次生成的凭证借贷不平衡。"
                End If
            End If
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25025
            Me.iVID = iDBID
            sError = ex.ToString
            Me.PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        iVID = Me.iVID
        Return iVID
    End Function
#End Region

#Region "系统UF置入财务系统"
#Region "过账"
    ''' <summary>
    ''' Marks deleted every line with a positive account whose debit and credit amounts and
    ''' quantities are all zero; null amounts count as zero. Returns True while any positive-account
    ''' line remains and the default False otherwise. The final Select leaves out deleted rows, so
    ''' it counts only the lines that survived.
    ''' </summary>
    Private Function PChkAccountAmt(ByVal objDataSet2 As DataSet) As Boolean
        '检查是否为借贷平，数量二位小数的问题
        Dim oRow As DataRow
        Dim oGridRows() As DataRow = objDataSet2.Tables(0).Select("JAccID>0")
        For Each oRow In oGridRows
            If oRow.RowState = DataRowState.Deleted Then Continue For
            If oRow("JDebitAmt") IsNot DBNull.Value AndAlso oRow("JDebitAmt") <> 0 Then Continue For
            If oRow("JDebitQty") <> 0 Then Continue For
            If oRow("JCreditAmt") IsNot DBNull.Value AndAlso oRow("JCreditAmt") <> 0 Then Continue For
            If oRow("JCreditQty") <> 0 Then Continue For
            oRow.Delete()
        Next
        If objDataSet2.Tables(0).Select("JAccID>0").Length > 0 Then Return True
    End Function
    ''' <summary>
    ''' Balancing value: the sum of sSumColName minus the sum of sCEColName over every row of the
    ''' grid. Callers pass the opposite side first, so the result is what the current side still
    ''' needs to balance.
    ''' </summary>
    Private Function PPZCE(ByVal sSumColName As String, ByVal sCEColName As String, ByVal oGridDS As DataSet) As Decimal
        '平衡差额的值在最后一行填上
        Return Me.oSystemLogic.PGetGridSum(oGridDS.Tables(0), "sum(" + sSumColName + ")") _
           - Me.oSystemLogic.PGetGridSum(oGridDS.Tables(0), "sum(" + sCEColName + ")")
    End Function
    '汇总过账
    Public Function PAutoTransAccBill(ByVal sTransTableName As String, ByVal sBillTableName As String, _
                   ByVal sIDs As String, ByVal iBillType As Integer, _
                   ByVal iClipPages As Integer, ByVal sBillDate As String, ByVal sMemo As String, _
                   ByVal iTransMethodID As Integer, ByVal iInputrID As Integer, ByVal bSetAccBillID As Boolean, _
                   ByVal iFunctionID As Integer, ByVal iCostMethodID As Integer, ByVal sAmtDecBit As String, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransAccBill.PAutoTransAccBill
        '转入参数：sTransTableName-过账视图
        '作用：过账
        Dim iRetuCode As Integer
        ' Posts business bills into saved vouchers. Bill IDs are grouped by iTransMethodID: 1 by
        ' counterparty, 2 by business date, 3 one group per bill. Within a group, each distinct
        ' department, code, maker, checker, cashier and use combination in the header view becomes
        ' one voucher. Its lines are summed from the matching grid view and saved through
        ' PAutoUpdateAddBill, and the source bills then get new JAccBillID digits plus the voucher
        ' ID in JAccJID or JACCCostJID. Returns 0 on success, -25228 or the PBuildStringForFinace
        ' code for a bad parameter, and -25021 for bad input or an exception, which rolls back
        ' every voucher of the call.
        Dim iSQL As Integer
        Dim iRowCount As Integer = 0
        Dim oBillDS, oTmpDS As DataSet
        Dim oIDsDS As DataSet = Nothing
        Dim oGridDS, oGridDetDS As DataSet
        Dim oGridRow, oDetBillRow As DataRow
        Dim oGridChildRows As DataRow()
        Dim sCmd As String

        '验证传入的权限参数是否正确
        If Not oTransXml.PCheckArray(iDALPara) Then iRetuCode = -25228 : Return iRetuCode
        iSQL = PBuildStringForFinace(iDALPara)
        If iSQL < 0 Then iRetuCode = iSQL : Return iRetuCode
        ' IDs are normalized before any SQL is built. Both view names must pass PIsObjectName, and
        ' sBillTableName may be empty. Any failure returns -25021 without opening the connection.
        sIDs = PNormalizeIDs(sIDs)
        If sIDs Is Nothing OrElse Not PIsObjectName(sTransTableName) OrElse _
           (Not String.IsNullOrEmpty(sBillTableName) AndAlso Not PIsObjectName(sBillTableName)) Then
            iRetuCode = -25021 : Return iRetuCode
        End If
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            Select Case iTransMethodID
                Case 1 '按往来单位
                    Dim sGridCode As String
                    ' The grid view name comes from replacing every "Bill" with "Grid", as in
                    ' VAccBillForPurchInvoice becoming VAccGridForPurchInvoice, so "Bill" must
                    ' appear in the name only where that swap is wanted.
                    sGridCode = "select distinct JAuxSupClientID,JIDs='' from " + Replace(sTransTableName, "Bill", "Grid") + _
                      " where JBillID in (" + sIDs + ")" + _
                      " order by JAuxSupClientID"

                    oIDsDS = PSelectWithTrans(sGridCode)
                    sGridCode = "select JBillID,JAuxSupClientID from " + Replace(sTransTableName, "Bill", "Grid") + _
                                          " where JBillID in (" + sIDs + ")"

                    oTmpDS = PSelectWithTrans(sGridCode)
                    For Each oGridRow In oIDsDS.Tables(0).Rows
                        oGridChildRows = oTmpDS.Tables(0).Select("JAuxSupClientID=" & oGridRow("JAuxSupClientID"))
                        For Each oDetBillRow In oGridChildRows
                            ' The exact-match Select checks whether any group row's whole JIDs
                            ' equals this one ID. For a bill with two lines under the same
                            ' counterparty, the second line finds JIDs = "7" and is not appended,
                            ' so the list stays "7" rather than "7,7".
                            If oGridRow("JIDs") = "" Then
                                oGridRow("JIDs") = oDetBillRow("JBillID")
                            Else
                                If oGridRow.Table.Select("JIDs='" & oDetBillRow("JBillID") & "'").Length = 0 Then
                                    oGridRow("JIDs") = oGridRow("JIDs") & "," & oDetBillRow("JBillID")
                                End If
                            End If
                        Next
                        If oGridRow("JIDs") <> "" Then
                            Dim oDeleteRows() As DataRow
                            ' Deleting the lines of every bill just grouped hides them from later
                            ' counterparties' Select. A bill with lines for counterparties 3 and 5
                            ' therefore goes only to group 3, since groups run in ascending
                            ' JAuxSupClientID order. Group 5 may end with an empty JIDs, which the
                            ' loop below skips.
                            oDeleteRows = oTmpDS.Tables(0).Select("JBillID in(" & oGridRow("JIDs") & ")")
                            For iRowCount = 0 To oDeleteRows.Length - 1
                                oDeleteRows(iRowCount).Delete()
                            Next
                        End If
                    Next
                Case 2 '按业务日期
                    Dim sGridCode As String
                    ' Style 102 yields yyyy.mm.dd, and the dots become dashes, so each group key
                    ' is a date string with no time part and bills from the same day share a
                    ' group.
                    sGridCode = "select distinct JBillDate=replace(convert(char(20),JBillDate, 102),'.','-'),JIDs='' from " + sTransTableName + _
                      " where JID in (" + sIDs + ") order by JBillDate"

                    oIDsDS = PSelectWithTrans(sGridCode)
                    sGridCode = "select JID,JBillDate=replace(convert(char(20),JBillDate, 102),'.','-') from " + sTransTableName + _
                                          " where JID in (" + sIDs + ")"

                    oTmpDS = PSelectWithTrans(sGridCode)
                    For Each oGridRow In oIDsDS.Tables(0).Rows
                        oGridChildRows = oTmpDS.Tables(0).Select("JBillDate='" & oGridRow("JBillDate") & "'")
                        For Each oDetBillRow In oGridChildRows
                            If oGridRow("JIDs") = "" Then
                                oGridRow("JIDs") = oDetBillRow("JID")
                            Else
                                If oGridRow.Table.Select("JIDs='" & oDetBillRow("JID") & "'").Length = 0 Then
                                    oGridRow("JIDs") = oGridRow("JIDs") & "," & oDetBillRow("JID")
                                End If
                            End If
                        Next
                    Next
                Case 3 '不分方法
                    Dim sGridCode As String
                    ' Each bill is its own group. JID is cast to varchar(12) so that JIDs is text
                    ' under every method.
                    sGridCode = "select JIDs=cast(JID as varchar(12)) from " + sTransTableName + _
                      " where JID in (" + sIDs + ") order by JBillDate"
                    oIDsDS = PSelectWithTrans(sGridCode)
            End Select

            ' If iTransMethodID is not 1, 2 or 3, oIDsDS is still Nothing and this line throws,
            ' ending in the Catch with -25021.
            For Each oDetBillRow In oIDsDS.Tables(0).Rows
                ' Groups left with an empty JIDs are skipped, such as counterparties whose bills
                ' were already taken by an earlier group.
                If oDetBillRow("JIDs") = "" Then
                Else
                    '2.1.2 构造select命令
                    sCmd = " where JID in (" & oDetBillRow("JIDs") & ")"

                    Dim sSelect As String
                    ' JID is null, as with a new voucher in PUpdateAccBill. Date, type, clip pages
                    ' and entry person come from the arguments; the other columns come from the
                    ' grouped header view, with single quotes in sBillDate doubled.
                    sSelect = "select JID=null,JBillType=" + _
                    iBillType.ToString() + _
                       ",JBillDate='" + Replace(sBillDate, "'", "''") + _
                       "',JDeptID,JBillCode,JClipPages=" + _
                    iClipPages.ToString() + _
                    ",JMakerID,JChkrID,JInputrID=" + iInputrID.ToString() + ",JCashierID,JUseID,JAutoBillID=1 from " + _
                           sTransTableName + _
                            sCmd + " group by JDeptID,JBillCode,JMakerID,JChkrID,JCashierID,JUseID"
                    oBillDS = PSelectWithTrans(sSelect)

                    '每个单子生成一张凭证！
                    Dim oBillRow1, oSpaceRow As DataRow
                    ' Each header row gets its own one-row dataset: its ItemArray is copied into a
                    ' Clone, so the row is in Added state in a table with the same schema.
                    For Each oBillRow1 In oBillDS.Tables(0).Rows
                        '在新建的dataset中建立一个具有一条记录的dataset，然后自动生成凭证
                        oTmpDS = oBillDS.Clone()

                        oSpaceRow = oTmpDS.Tables(0).NewRow()
                        oSpaceRow.ItemArray = oBillRow1.ItemArray
                        oTmpDS.Tables(0).Rows.Add(oSpaceRow)

                        Dim sSelectFields As String
                        Dim sGroupFields As String
                        Dim sGridWhere As String = ""
                        ' For the four views listed, JAux2 joins both the select list and the
                        ' group list, so lines that differ only in JAux2 stay separate.
                        If Replace(sTransTableName, "Bill", "Grid") = "VAccGridForInnerPurch" _
                           OrElse Replace(sTransTableName, "Bill", "Grid") = "VAccGridForInnerSale" _
                           OrElse Replace(sTransTableName, "Bill", "Grid") = "VAccGridForInnerPay" _
                           OrElse Replace(sTransTableName, "Bill", "Grid") = "VAccGridForInnerCollect" Then
                            sGridWhere = ",JAux2 "
                        End If
                        ' When stamping is off and iCostMethodID is 1, each grid line keeps its
                        ' own JID and JBillID, because PGetAccSaleBillCost matches cost rows on
                        ' exactly those two columns. Otherwise JID is null and JBillID is 0, so
                        ' lines merge by account, settlement and auxiliary columns across the
                        ' group's bills.
                        If Not bSetAccBillID And iCostMethodID = 1 Then
                            sSelectFields = "JID,JMemo='" + Replace(sMemo, "'", "''") + "',JBillID,JAccID,JDebitAmt=sum(JDebitAmt),JDebitQty=sum(JDebitQty),JCreditAmt=sum(JCreditAmt),JCreditQty=sum(JCreditQty),JSettlementID,JSheetNumber," + _
                                                "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID" + sGridWhere + ",JDCID "

                            sGroupFields = "JDCID,JID,JBillID,JAccID,JSettlementID,JSheetNumber," + _
                               "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID" + sGridWhere + " order by JDCID desc "
                        Else
                            Select Case iFunctionID
                                ' Function IDs 1503 and 1504 also keep JAux3 in both the select
                                ' and the grouping.
                                Case 1503, 1504 '退货单，库存账和财务账均可回写成本单价
                                    sSelectFields = "JID=null,JMemo='" + Replace(sMemo, "'", "''") + "',JBillID=0,JAccID,JDebitAmt=sum(JDebitAmt),JDebitQty=sum(JDebitQty),JCreditAmt=sum(JCreditAmt),JCreditQty=sum(JCreditQty),JSettlementID,JSheetNumber," + _
                                    "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID" + _
                                    ",JAux3" + sGridWhere + ",JDCID"

                                    sGroupFields = "JDCID,JAccID,JSettlementID,JSheetNumber," + _
                                        "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID" + _
                                        ",JAux3" + sGridWhere + " order by JDCID desc "
                                Case Else
                                    sSelectFields = "JID=null,JMemo='" + Replace(sMemo, "'", "''") + "',JBillID=0,JAccID,JDebitAmt=sum(JDebitAmt),JDebitQty=sum(JDebitQty),JCreditAmt=sum(JCreditAmt),JCreditQty=sum(JCreditQty),JSettlementID,JSheetNumber," + _
                                   "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID" + sGridWhere + ",JDCID"

                                    sGroupFields = "JDCID,JAccID,JSettlementID,JSheetNumber," + _
                                       "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID" + sGridWhere + " order by JDCID desc "
                            End Select

                        End If


                        Dim sWhere As String
                        sWhere = " where JBillID in (" & oDetBillRow("JIDs") & ")"
                        ' The grid view is joined to the header view so the lines can be limited
                        ' to the current header row's department. Replacing "Grid" with "Bill"
                        ' leaves sTransTableName unchanged when it is already a header view name.
                        sSelect = "select " + sSelectFields + " from " + _
                                    Replace(sTransTableName, "Bill", "Grid") + _
                        " left outer join " + _
                        Replace(sTransTableName, "Grid", "Bill") + _
                        " on " + Replace(sTransTableName, "Grid", "Bill") + _
                        ".JID=" + Replace(sTransTableName, "Bill", "Grid") + _
                        ".JBillID " + sWhere + _
                        " and JDeptID=" & oBillRow1("JDeptID") & _
                        " group by " & sGroupFields
                        oGridDS = PSelectWithTrans(sSelect)
                        ' PAddColumn lays the result over the taccgrid schema and runs
                        ' PClearDBnullValue on it before the save.
                        PAddColumn(oGridDS)

                        '目的:两个客户发生业务，一张结账，另一张不结账时，只标记发生业务的数据为已过帐，不结账的
                        '需保留为未过帐状态，以便再次汇总结账。
                        '（1）取出单身中所关联的单头id号
                        Dim sBillID As String = "0"
                        '取单头多个id
                        Dim oBillIDDS As DataSet = PSelectWithTrans(" select JID from " + Replace(sTransTableName, "Grid", "Bill") _
                        + " where JID in (" & oDetBillRow("JIDs") & ") and JDeptID=" & oBillRow1("JDeptID"))
                        ' sBillID starts with "0" so the IN list is never empty; bills 7 and 9
                        ' give "0,7,9". Only bills of the current header row's department are
                        ' stamped.
                        For Each oRow As DataRow In oBillIDDS.Tables(0).Rows
                            sBillID = sBillID & "," & oRow("JID")
                        Next

                        '复制表结构
                        oGridDetDS = oGridDS.Clone
                        For Each oRow As DataRow In oGridDS.Tables(0).Rows
                            oSpaceRow = oGridDetDS.Tables(0).NewRow()
                            oSpaceRow.ItemArray = oRow.ItemArray
                            oGridDetDS.Tables(0).Rows.Add(oSpaceRow)
                        Next

                        If Not bSetAccBillID And iCostMethodID = 1 Then
                            ' Cost amounts are filled into the copied lines before saving. sCmd
                            ' still holds the header WHERE on the group's IDs, and sWhere holds
                            ' the grid WHERE.
                            PGetAccSaleBillCost(oGridDetDS.Tables(0), sBillTableName, sCmd, sWhere, iFunctionID, sAmtDecBit, iDALPara) '销售单成本结转
                        End If
                        oTmpDS.Tables(0).TableName = "TAccBill"
                        oGridDetDS.Tables(0).TableName = "VAccGrid"
                        ' The returned number is not kept; the stamping below reads Me.iVID
                        ' instead.
                        PAutoUpdateAddBill(oTmpDS, oGridDetDS)

                        If bSetAccBillID Then
                            ' TPosBillHist rows are matched on JBillID; every other bill table is
                            ' matched on JID.
                            If sBillTableName = "TPosBillHist" Then '柜台销售单的识别
                                ' Stamping: (JAccBillID % 1000) + 1000 keeps the last three digits
                                ' and sets the thousands digit to 1, so 2345 becomes 1345 and 45
                                ' becomes 1045.
                                Me.sCmdText = "update " + sBillTableName + " set JAccBillID =(JAccBillID%1000)+1000  where JBillID in (" + sBillID + ")"
                            Else
                                Me.sCmdText = "update " + sBillTableName + " set JAccBillID =(JAccBillID%1000)+1000  where JID in (" + sBillID + ")"
                            End If

                        Else

                            If sBillTableName = "TPosBillHist" Then '柜台销售单的识别
                                ' Without stamping, (JAccBillID/1000)*1000 + 100 + JAccBillID %
                                ' 100, using integer division, sets the hundreds digit to 1 and
                                ' keeps the rest, so 2345 becomes 2145 and 45 becomes 145.
                                Me.sCmdText = "update " + sBillTableName + " set JAccBillID = (JAccBillID/1000)*1000+100 + JAccBillID%100 where JBillID in (" + sBillID + ")"
                            Else
                                Me.sCmdText = "update " + sBillTableName + " set JAccBillID = (JAccBillID/1000)*1000+100 + JAccBillID%100 where JID in (" + sBillID + ")"
                            End If

                        End If

                        Me.PUpdateByCmd()

                        If bSetAccBillID Then
                            If sBillTableName = "TPosBillHist" Then '柜台销售单的识别
                                ' The voucher link goes to JAccJID when stamping and to
                                ' JACCCostJID otherwise, using the field iVID formatted with the
                                ' invariant culture.
                                Me.sCmdText = "update " + sBillTableName + " set  JAccJID =" + Me.iVID.ToString(Globalization.CultureInfo.InvariantCulture) + "  where JBillID in (" + sBillID + ")"
                            Else
                                Me.sCmdText = "update " + sBillTableName + " set  JAccJID =" + Me.iVID.ToString(Globalization.CultureInfo.InvariantCulture) + "  where JID in (" + sBillID + ")"
                            End If

                        Else
                            If sBillTableName = "TPosBillHist" Then
                                Me.sCmdText = "update " + sBillTableName + " set JACCCostJID =" + Me.iVID.ToString(Globalization.CultureInfo.InvariantCulture) + "  where JBillID in (" + sBillID + ")"
                            Else
                                Me.sCmdText = "update " + sBillTableName + " set JACCCostJID =" + Me.iVID.ToString(Globalization.CultureInfo.InvariantCulture) + "  where JID in (" + sBillID + ")"
                            End If

                        End If

                        Me.PUpdateByCmd()
                    Next
                End If
            Next

            '3 commit
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25021
            iRetuCode = iDBID
            Me.PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
            ' Cleared here as well as by PAutoUpdateAddBill, but only when this thread was the last
            ' to take the numbering flag, so a flag held by another save is left set.
            SyncLock oBillNumLock
                If iBillNumOwner = System.Threading.Thread.CurrentThread.ManagedThreadId Then bBillNumInUse = False
            End SyncLock
        End Try
        Return iRetuCode
    End Function
    ''' <summary>
    ''' Replaces oDS with a taccgrid dataset, filtered on jid=0, into which oDS is merged. The
    ''' result has the taccgrid columns, while MissingSchemaAction.Ignore drops any columns taccgrid
    ''' lacks. The table is renamed first because Merge matches tables by name. Since oDS is ByRef,
    ''' the caller's variable then points at the new dataset.
    ''' </summary>
    Private Sub PAddColumn(ByRef oDS As DataSet)
        Dim oGridDS As DataSet

        oGridDS = PSelectDS("taccgrid", " where jid=0")
        oGridDS.Tables(0).TableName = oDS.Tables(0).TableName
        oGridDS.Merge(oDS, True, MissingSchemaAction.Ignore)
        oDS = oGridDS
        SystemShare.SystemLogic.PClearDBnullValue(oDS)
    End Sub
    ''' <summary>
    ''' Accepts one or more dot-separated parts made only of letters, digits and underscores, such
    ''' as "dbo.TPosBillHist". An empty part as in "a..b", a space, a bracket or a quote makes it
    ''' False, as does an empty or Nothing name. Char.IsLetterOrDigit also accepts non-Latin
    ''' letters. Table and view names pass through this check before they are concatenated into SQL.
    ''' </summary>
    Private Function PIsObjectName(ByVal sName As String) As Boolean
        If String.IsNullOrEmpty(sName) Then Return False
        For Each sPart As String In sName.Split("."c)
            If sPart.Length = 0 Then Return False
            For Each c As Char In sPart
                If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds a comma-separated ID list from parsed Long values, so " 7, +8 ,-3" becomes
    ''' "7,8,-3". Any part that fails to parse, including the empty part in "7,,8" or an entirely
    ''' empty string, makes the result Nothing, which the callers reject.
    ''' </summary>
    Private Function PNormalizeIDs(ByVal sIDs As String) As String
        If sIDs Is Nothing Then Return Nothing
        Dim sParts() As String = sIDs.Split(","c)
        For i As Integer = 0 To sParts.Length - 1
            Dim lID As Long
            If Not Long.TryParse(sParts(i).Trim(), Globalization.NumberStyles.AllowLeadingSign, _
                                 Globalization.CultureInfo.InvariantCulture, lID) Then Return Nothing
            sParts(i) = lID.ToString(Globalization.CultureInfo.InvariantCulture)
        Next
        Return String.Join(",", sParts)
    End Function
    '汇总过账
    Public Function PAutoTransAccBillForUF(ByVal sTransTableName As String, ByVal sBillTableName As String, _
                   ByVal sIDs As String, ByVal iBillType As Integer, _
                   ByVal iClipPages As Integer, ByVal sBillDate As String, ByVal sMemo As String, _
                   ByVal iTransMethodID As Integer, ByVal sInputrName As String, ByVal iFunctionID As Integer, _
                   ByVal bSetAccBillID As Boolean, ByVal iDALPara() As Integer) As DataSet Implements SystemShare.ITransAccBill.PAutoTransAccBillForUF
        '转入参数：sTransTableName-过账视图
        '作用：过账
        '应答：凭证数据集
        Dim iRetuCode As Integer
        ' Produces vouchers as a flat dataset of lines instead of saving them. Each line carries
        ' the date, class code, a four-digit sequence code, clip pages, memo, account code,
        ' amounts, one quantity, the entry person's name and auxiliary codes. IDs are grouped by
        ' the same three methods as PAutoTransAccBill, except that counterparties come in
        ' descending order. When bSetAccBillID is set, the source bills' JAccBillID is stamped
        ' inside the transaction. Returns Nothing when parameters or input are rejected.
        Dim iRowCount As Integer = 0
        Dim iPaddCount As Integer = 0
        Dim oBillDS, oTmpDS As DataSet
        Dim oIDsDS As DataSet = Nothing
        Dim oBillFromDS As DataSet = Nothing
        Dim oBusbyAccountRow As DataRow
        Dim oGridDS As DataSet
        Dim oGridRow, oDetBillRow As DataRow
        Dim oGridChildRows As DataRow()
        Dim byAccountRows() As DataRow
        Dim sCmd As String

        '验证传入的权限参数是否正确
        If Not oTransXml.PCheckArray(iDALPara) Then Return Nothing
        iRetuCode = PBuildStringForFinace(iDALPara)
        If iRetuCode < 0 Then Return Nothing
        sIDs = PNormalizeIDs(sIDs)
        If sIDs Is Nothing OrElse Not PIsObjectName(sTransTableName) OrElse _
           (Not String.IsNullOrEmpty(sBillTableName) AndAlso Not PIsObjectName(sBillTableName)) Then Return Nothing
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            Select Case iTransMethodID
                Case 1 '按往来单位
                    Dim sGridCode As String
                    sGridCode = "select distinct JAuxSupClientID,JIDs='' from " + Replace(sTransTableName, "Bill", "Grid") + _
                      " where JBillID in (" + sIDs + ")" + _
                        "   order by JAuxSupClientID desc"

                    oIDsDS = PSelectWithTrans(sGridCode)
                    sGridCode = "select JBillID,JAuxSupClientID from " + Replace(sTransTableName, "Bill", "Grid") + _
                                          " where JBillID in (" + sIDs + ")"

                    oTmpDS = PSelectWithTrans(sGridCode)
                    For Each oGridRow In oIDsDS.Tables(0).Rows
                        oGridChildRows = oTmpDS.Tables(0).Select("JAuxSupClientID=" & oGridRow("JAuxSupClientID"))
                        For Each oDetBillRow In oGridChildRows
                            If oGridRow("JIDs") = "" Then
                                oGridRow("JIDs") = oDetBillRow("JBillID")
                            Else
                                ' IDs are appended without PAutoTransAccBill's duplicate check, so
                                ' a bill with two lines under one counterparty appears twice in
                                ' JIDs; the IN lists below accept repeats.
                                oGridRow("JIDs") = oGridRow("JIDs") & "," & oDetBillRow("JBillID")
                            End If
                        Next
                        If oGridRow("JIDs") <> "" Then
                            Dim oDeleteRows() As DataRow
                            ' As in PAutoTransAccBill, the lines of bills already grouped are
                            ' deleted, so each bill goes only to the first counterparty in the
                            ' descending order.
                            oDeleteRows = oTmpDS.Tables(0).Select("JBillID in(" & oGridRow("JIDs") & ")")
                            For iRowCount = 0 To oDeleteRows.Length - 1
                                oDeleteRows(iRowCount).Delete()
                            Next
                        End If
                    Next
                Case 2 '按业务日期
                    Dim sGridCode As String
                    sGridCode = "select distinct JBillDate=replace(convert(char(20),JBillDate, 102),'.','-'),JIDs='' from " + sTransTableName + _
                      " where JID in (" + sIDs + ") order by JBillDate"

                    oIDsDS = PSelectWithTrans(sGridCode)
                    sGridCode = "select JID,JBillDate=replace(convert(char(20),JBillDate, 102),'.','-') from " + sTransTableName + _
                                          " where JID in (" + sIDs + ")"
                    oTmpDS = PSelectWithTrans(sGridCode)
                    For Each oGridRow In oIDsDS.Tables(0).Rows
                        oGridChildRows = oTmpDS.Tables(0).Select("JBillDate='" & oGridRow("JBillDate") & "'")
                        For Each oDetBillRow In oGridChildRows
                            If oGridRow("JIDs") = "" Then
                                oGridRow("JIDs") = oDetBillRow("JID")
                            Else
                                oGridRow("JIDs") = oGridRow("JIDs") & "," & oDetBillRow("JID")
                            End If
                        Next
                    Next
                Case 3 '不分方法
                    Dim sGridCode As String
                    sGridCode = "select JIDs=cast(JID as varchar(12)) from " + sTransTableName + _
                      " where JID in (" + sIDs + ") order by JBillDate"
                    oIDsDS = PSelectWithTrans(sGridCode)
            End Select

            '2 按出错处理 构造临时表
            Dim sClassCode As String
            ' The class code is looked up once, inside the open transaction, and written onto
            ' every output line.
            sClassCode = PGetFieldNameByID("TAccBillClass", "JClassCode", iBillType)
            '2.1.1 复制相同结构的临时表，作为本张单据的头表数据
            sCmd = "select  top 0 JBillDate='',JBillClassCode='',JBillCode='',JCliPages='',JMemo='',JAccCode='',JDebitAmt=0.0,JCreditAmt=0.0,JQty=0.0,JInputrName='',JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAccID=0,JAuxDeptCode='',JAuxPersonCode='',JAuxClientCode='',JAuxSupplyCode='' from TAccBill"
            ' TOP 0 with literal columns gives an empty table in the output shape rather than
            ' TAccBill's columns. The literals fix each column's type: 0.0 gives decimal amounts
            ' and '' gives strings.
            oBillFromDS = PSelectWithTrans(sCmd)
            For Each oDetBillRow In oIDsDS.Tables(0).Rows
                If oDetBillRow("JIDs") = "" Then
                Else
                    '2.1.2 构造select命令
                    sCmd = " where JID in (" & oDetBillRow("JIDs") & ")"

                    Dim sSelect As String
                    sSelect = "select JID=null,JBillType=" + _
                    iBillType.ToString() + _
                       ",JBillDate='" + Replace(sBillDate, "'", "''") + _
                       "',JDeptID,JBillCode,JClipPages=" + _
                    iClipPages.ToString() + _
                    ",JMakerID,JChkrID,JInputrID=0,JCashierID,JUseID,JAutoBillID from " + _
                           sTransTableName + _
                            sCmd + " group by JDeptID,JBillCode,JMakerID,JChkrID,JCashierID,JUseID,JAutoBillID"
                    ' JAutoBillID is taken from the header view and grouped on, rather than fixed
                    ' as in the other transfer methods.
                    oBillDS = PSelectWithTrans(sSelect)

                    Dim sSelectFields As String
                    Dim sGroupFields As String
                    ' Unlike PAutoTransAccBill, lines are grouped per bill and per memo, so each
                    ' source bill's memo survives into the output. They are ordered by bill, then
                    ' by JDCID descending.
                    sSelectFields = "JID=null,JMemo,JBillID,JAccID,JDebitAmt=sum(JDebitAmt),JDebitQty=sum(JDebitQty),JCreditAmt=sum(JCreditAmt),JCreditQty=sum(JCreditQty),JSettlementID,JSheetNumber," + _
                                        "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID,JDCID"

                    sGroupFields = "JDCID,JBillID,JMemo,JAccID,JSettlementID,JSheetNumber," + _
                       "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID order by JBillID,JDCID desc"

                    Dim sWhere As String
                    sWhere = " where JBillID in (" & oDetBillRow("JIDs") & ")"
                    sCmd = "select " + sSelectFields + " from " + _
                                Replace(sTransTableName, "Bill", "Grid") + sWhere + _
                    " group by " + sGroupFields
                    ' The grid lines are read once per group, before the header loop, and every
                    ' header row of the group iterates over all of them.
                    oGridDS = PSelectWithTrans(sCmd)

                    '2.2 具体赋值
                    Dim oBillRow1, oBillRow As DataRow
                    Dim BillCodeFormat As String
                    Dim dBalanceAmt As Decimal
                    For Each oBillRow1 In oBillDS.Tables(0).Rows
                        iPaddCount = iPaddCount + 1
                        ' iPaddCount runs across every group of the call, so codes go 0001, 0002
                        ' and so on, one per header row. PadLeft only pads, so a number above 9999
                        ' keeps all its digits.
                        BillCodeFormat = iPaddCount.ToString.PadLeft(4, "0") '凭证序号四位
                        dBalanceAmt = 0

                        '进货发票借贷差额调整到对应科目
                        If sTransTableName = "VAccBillForPurchInvoice" Then
                            ' For the VAccBillForPurchInvoice view only, any difference between
                            ' the group's credit and debit totals is pushed into debit lines, bill
                            ' by bill. Compute returns DBNull on an empty table, hence the
                            ' fallback to 0.
                            Dim oDebitSum, oCreditSum As Object
                            oDebitSum = oGridDS.Tables(0).Compute("sum(JDebitAmt)", "")
                            If IsDBNull(oDebitSum) Then oDebitSum = 0
                            oCreditSum = oGridDS.Tables(0).Compute("sum(JCreditAmt)", "")
                            If IsDBNull(oCreditSum) Then oCreditSum = 0
                            dBalanceAmt = oCreditSum - oDebitSum
                            If dBalanceAmt <> 0 Then
                                Dim oBalanceDS, oAccDS As DataSet
                                Dim oAdjustRows() As DataRow
                                ' Per-bill balance is the sum of credits minus the sum of debits;
                                ' a bill with credits of 1000 and debits of 999.99 has a balance
                                ' of 0.01.
                                sCmd = " select JBillID, JBalanceAmt=sum(JCreditAmt)-sum(JDebitAmt) from VAccGridForPurchInvoice   where JBillID in (" & oDetBillRow("JIDs") & ")" & " group by JBillID"
                                oBalanceDS = PSelectWithTrans(sCmd)
                                sCmd = " select Distinct JAccID from TAccForBillTrans where JFunctionID=306001 "
                                oAccDS = PSelectWithTrans(sCmd)
                                For Each oBalanceRow As DataRow In oBalanceDS.Tables(0).Rows
                                    If oBalanceRow("JBalanceAmt") <> 0 Then
                                        oAdjustRows = oGridDS.Tables(0).Select("JBillID =" + CStr(oBalanceRow("JBillID")))
                                        For Each oAdjustRow As DataRow In oAdjustRows
                                            ' The difference is added to the first positive debit
                                            ' line of that bill whose account is listed in
                                            ' TAccForBillTrans for JFunctionID 306001, so a debit
                                            ' of 999.99 becomes 1000. Exit For stops after one
                                            ' line, and a bill with no such line keeps its
                                            ' difference.
                                            If oAccDS.Tables(0).Select("JAccID =" & oAdjustRow("JAccID")).Length > 0 Then
                                                If oAdjustRow("JDebitAmt") > 0 Then
                                                    oAdjustRow("JDebitAmt") = oAdjustRow("JDebitAmt") + oBalanceRow("JBalanceAmt")
                                                    oBalanceRow("JBalanceAmt") = 0
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        End If

                        For Each oBillRow In oGridDS.Tables(0).Rows
                            ' Lines whose two amounts are both zero are left out, so quantity-only
                            ' lines are not exported.
                            If oBillRow("JDebitAmt") <> 0 Or oBillRow("JCreditAmt") <> 0 Then
                                '根据单据类型赋值
                                Select Case iFunctionID
                                    Case 1207
                                        '分离摘要
                                        Dim sMemoTmp As String
                                        Dim sPaddStr As String
                                        ' For function 1207 the memo ends in a bracketed tag, so
                                        ' it must contain "[" and "]". "Sales[A12]" gives sPaddStr
                                        ' "A12" (Mid starts two past the 0-based index of the last
                                        ' "[") and sMemoTmp "Sales".
                                        sMemoTmp = oBillRow("JMemo")
                                        sPaddStr = Mid(sMemoTmp, sMemoTmp.LastIndexOf("[") + 2, sMemoTmp.LastIndexOf("]") - sMemoTmp.LastIndexOf("[") - 1)
                                        sMemoTmp = Left(sMemoTmp, sMemoTmp.LastIndexOf("["))

                                        ' An output line with the same memo prefix, account and
                                        ' auxiliary IDs absorbs this one. The LIKE pattern is
                                        ' built from the memo text exactly as it stands.
                                        byAccountRows = oBillFromDS.Tables(0).Select("JMemo like '" + sMemoTmp + _
                                                                                    "%' and JAccID =" & oBillRow("JAccID") & _
                                                                                    " and JAuxDeptID =" & oBillRow("JAuxDeptID") & _
                                                                                    " and JAuxPersonID =" & oBillRow("JAuxPersonID") & _
                                                                                    " and JAuxSupClientID =" & oBillRow("JAuxSupClientID"))

                                        If byAccountRows.Length > 0 Then
                                            ' Merging appends the tag inside the brackets:
                                            ' "Sales[A12]" plus "B7" becomes "Sales[A12,B7]". The
                                            ' amounts are added, and each nonzero quantity is
                                            ' added to JQty.
                                            byAccountRows(0)("JMemo") = Left(byAccountRows(0)("JMemo"), Len(byAccountRows(0)("JMemo")) - 1) + "," + sPaddStr + "]"

                                            byAccountRows(0)("JDebitAmt") = byAccountRows(0)("JDebitAmt") + oBillRow("JDebitAmt")
                                            byAccountRows(0)("JCreditAmt") = byAccountRows(0)("JCreditAmt") + oBillRow("JCreditAmt")

                                            If oBillRow("JDebitQty") <> 0 Then
                                                byAccountRows(0)("JQty") = byAccountRows(0)("JQty") + oBillRow("JDebitQty")
                                            End If
                                            If oBillRow("JCreditQty") <> 0 Then
                                                byAccountRows(0)("JQty") = byAccountRows(0)("JQty") + oBillRow("JCreditQty")
                                            End If
                                        Else
                                            oBusbyAccountRow = oBillFromDS.Tables(0).NewRow()
                                            Me.PClearRows(oBusbyAccountRow, 0)
                                            oBusbyAccountRow("JBillDate") = sBillDate
                                            oBusbyAccountRow("JBillClassCode") = sClassCode
                                            oBusbyAccountRow("JBillCode") = BillCodeFormat
                                            oBusbyAccountRow("JCliPages") = CStr(iClipPages)
                                            oBusbyAccountRow("JMemo") = oBillRow("JMemo")
                                            oBusbyAccountRow("JAccCode") = PGetFieldNameByID("TAccount", "JAccCode", oBillRow("JAccID"))
                                            oBusbyAccountRow("JDebitAmt") = oBillRow("JDebitAmt")
                                            oBusbyAccountRow("JCreditAmt") = oBillRow("JCreditAmt")
                                            ' JQty holds a single quantity. When both the debit
                                            ' and credit quantities are nonzero, the credit one
                                            ' wins because it is assigned second.
                                            If oBillRow("JDebitQty") <> 0 Then
                                                oBusbyAccountRow("JQty") = oBillRow("JDebitQty")
                                            End If
                                            If oBillRow("JCreditQty") <> 0 Then
                                                oBusbyAccountRow("JQty") = oBillRow("JCreditQty")
                                            End If
                                            oBusbyAccountRow("JInputrName") = sInputrName
                                            oBusbyAccountRow("JAuxDeptID") = oBillRow("JAuxDeptID")
                                            oBusbyAccountRow("JAuxPersonID") = oBillRow("JAuxPersonID")
                                            oBusbyAccountRow("JAuxSupClientID") = oBillRow("JAuxSupClientID")
                                            oBusbyAccountRow("JAccID") = oBillRow("JAccID")
                                            Call PGetAuxCode(oBusbyAccountRow, oBillRow)
                                            oBillFromDS.Tables(0).Rows.Add(oBusbyAccountRow)
                                        End If
                                    ' Every other function ID gives one output line per grid line,
                                    ' with no merging.
                                    Case Else
                                        oBusbyAccountRow = oBillFromDS.Tables(0).NewRow()
                                        Me.PClearRows(oBusbyAccountRow, 0)
                                        oBusbyAccountRow("JBillDate") = sBillDate
                                        oBusbyAccountRow("JBillClassCode") = sClassCode
                                        oBusbyAccountRow("JBillCode") = BillCodeFormat
                                        oBusbyAccountRow("JCliPages") = CStr(iClipPages)
                                        oBusbyAccountRow("JMemo") = oBillRow("JMemo")
                                        oBusbyAccountRow("JAccCode") = PGetFieldNameByID("TAccount", "JAccCode", oBillRow("JAccID"))
                                        oBusbyAccountRow("JDebitAmt") = oBillRow("JDebitAmt")
                                        oBusbyAccountRow("JCreditAmt") = oBillRow("JCreditAmt")
                                        If oBillRow("JDebitQty") <> 0 Then
                                            oBusbyAccountRow("JQty") = oBillRow("JDebitQty")
                                        End If
                                        If oBillRow("JCreditQty") <> 0 Then
                                            oBusbyAccountRow("JQty") = oBillRow("JCreditQty")
                                        End If
                                        oBusbyAccountRow("JInputrName") = sInputrName
                                        Call PGetAuxCode(oBusbyAccountRow, oBillRow)

                                        oBillFromDS.Tables(0).Rows.Add(oBusbyAccountRow)
                                End Select
                            End If
                        Next

                        If bSetAccBillID Then
                            If iFunctionID = 1207 Then
                                ' Stamping: JAccBillID/100*100 + 10 + JAccBillID % 10, in integer
                                ' arithmetic, sets the tens digit to 1, so 2345 becomes 2315. Rows
                                ' are matched on JBillID for 1207 and on JID otherwise, over the
                                ' whole group. Running the update once per header row gives the
                                ' same result each time.
                                Me.sCmdText = "update " + sBillTableName + " set JAccBillID =JAccBillID/100*100 +10 + JAccBillID%10  where JBillID in (" & oDetBillRow("JIDs") & ")"
                            Else
                                Me.sCmdText = "update " + sBillTableName + " set JAccBillID =JAccBillID/100*100 +10 + JAccBillID%10  where JID in (" & oDetBillRow("JIDs") & ")"
                            End If
                            Me.PUpdateByCmd()
                        End If
                    Next
                End If
            Next

            '3 commit
            objTrans.Commit()
        Catch ex As Exception
            PRollbackTrans()
            iDBID = -25021
            Me.PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
            SyncLock oBillNumLock
                If iBillNumOwner = System.Threading.Thread.CurrentThread.ManagedThreadId Then bBillNumInUse = False
            End SyncLock
        End Try
        ' oBillFromDS is Nothing only if the failure came before the output table was created.
        ' After a later exception the lines built so far are still returned, while the stamping
        ' has been rolled back.
        If oBillFromDS Is Nothing Then Return oBillFromDS
        ' This post-processing works on the in-memory table only: 1207 memos are collapsed first,
        ' then zero lines are dropped.
        If iFunctionID = 1207 Then PConnectBillCode(oBillFromDS)
        Call PChkrAccBill(oBillFromDS)
        Return oBillFromDS
    End Function
    ''' <summary>
    ''' Replaces each memo's bracketed tag list with the number of entries in it: "Sales[A12,B7]"
    ''' becomes "Sales2" and "Sales[A12]" becomes "Sales1". Every row's memo must contain "[" and
    ''' "]".
    ''' </summary>
    Private Sub PConnectBillCode(ByRef oCurDataSet As DataSet)
        Dim oRow As DataRow
        Dim sMemo As String
        Dim sPaddCode As String
        Dim sPaddCodes As String()
        For Each oRow In oCurDataSet.Tables(0).Rows
            sMemo = oRow("JMemo")
            sPaddCode = Mid(sMemo, sMemo.LastIndexOf("[") + 2, sMemo.LastIndexOf("]") - sMemo.LastIndexOf("[") - 1)
            sPaddCodes = Split(sPaddCode, ",")
            oRow("JMemo") = Left(sMemo, sMemo.LastIndexOf("[")) + CStr(sPaddCodes.Length)

        Next
    End Sub
    ''' <summary>
    ''' Builds the same output dataset as PAutoTransAccBillForUF, with a cost option. When
    ''' iCostMethodID is 1, grid lines keep their own JID, JBillID and memo, and PGetAccSaleBillCost
    ''' fills in their cost amounts before export. Otherwise lines are summed by account and
    ''' settlement columns under the sMemo text, with JBillID 0. Stamping sets the units digit of
    ''' JAccBillID to 1, and the method returns Nothing when parameters or input are rejected.
    ''' </summary>
    Public Function PAutoTransAccBillForUF2(ByVal sTransTableName As String, ByVal sBillTableName As String, _
       ByVal sIDs As String, ByVal iBillType As Integer, _
       ByVal iClipPages As Integer, ByVal sBillDate As String, ByVal sMemo As String, _
       ByVal iTransMethodID As Integer, ByVal sInputrName As String, ByVal bSetAccBillID As Boolean, _
                   ByVal iFunctionID As Integer, ByVal iCostMethodID As Integer, ByVal sAmtDecBit As String, ByVal iDALPara() As Integer) As DataSet Implements SystemShare.ITransAccBill.PAutoTransAccBillForUF2
        '应答：凭证数据集
        Dim iRetuCode As Integer
        Dim iRowCount As Integer = 0
        Dim iPaddCount As Integer = 0
        Dim oBillDS, oTmpDS As DataSet
        Dim oIDsDS As DataSet = Nothing
        Dim oBillFromDS As DataSet = Nothing
        Dim oBusbyAccountRow As DataRow
        Dim oGridDS As DataSet
        Dim oBillRow, oGridRow, oDetBillRow As DataRow
        Dim oGridChildRows As DataRow()
        Dim byAccountRows() As DataRow

        '验证传入的权限参数是否正确
        If Not oTransXml.PCheckArray(iDALPara) Then Return Nothing
        iRetuCode = PBuildStringForFinace(iDALPara)
        If iRetuCode < 0 Then Return Nothing
        sIDs = PNormalizeIDs(sIDs)
        If sIDs Is Nothing OrElse Not PIsObjectName(sTransTableName) OrElse _
           (Not String.IsNullOrEmpty(sBillTableName) AndAlso Not PIsObjectName(sBillTableName)) Then Return Nothing
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            Select Case iTransMethodID
                Case 1 '按往来单位
                    Dim sGridCode As String
                    sGridCode = "select distinct JAuxSupClientID,JIDs='' from " + Replace(sTransTableName, "Bill", "Grid") + _
                      " where JBillID in (" + sIDs + ")" + _
                        "   order by JAuxSupClientID desc"

                    oIDsDS = PSelectWithTrans(sGridCode)
                    sGridCode = "select JBillID,JAuxSupClientID from " + Replace(sTransTableName, "Bill", "Grid") + _
                                          " where JBillID in (" + sIDs + ")"

                    oTmpDS = PSelectWithTrans(sGridCode)
                    For Each oGridRow In oIDsDS.Tables(0).Rows
                        oGridChildRows = oTmpDS.Tables(0).Select("JAuxSupClientID=" & oGridRow("JAuxSupClientID"))
                        For Each oDetBillRow In oGridChildRows
                            If oGridRow("JIDs") = "" Then
                                oGridRow("JIDs") = oDetBillRow("JBillID")
                            Else
                                oGridRow("JIDs") = oGridRow("JIDs") & "," & oDetBillRow("JBillID")
                            End If
                        Next
                        If oGridRow("JIDs") <> "" Then
                            Dim oDeleteRows() As DataRow
                            oDeleteRows = oTmpDS.Tables(0).Select("JBillID in(" & oGridRow("JIDs") & ")")
                            For iRowCount = 0 To oDeleteRows.Length - 1
                                oDeleteRows(iRowCount).Delete()
                            Next
                        End If
                    Next
                Case 2 '按业务日期
                    Dim sGridCode As String
                    sGridCode = "select distinct JBillDate=replace(convert(char(20),JBillDate, 102),'.','-'),JIDs='' from " + sTransTableName + _
                      " where JID in (" + sIDs + ") order by JBillDate"

                    oIDsDS = PSelectWithTrans(sGridCode)
                    sGridCode = "select JID,JBillDate=replace(convert(char(20),JBillDate, 102),'.','-') from " + sTransTableName + _
                                          " where JID in (" + sIDs + ")"
                    oTmpDS = PSelectWithTrans(sGridCode)
                    For Each oGridRow In oIDsDS.Tables(0).Rows
                        oGridChildRows = oTmpDS.Tables(0).Select("JBillDate='" & oGridRow("JBillDate") & "'")
                        For Each oDetBillRow In oGridChildRows
                            If oGridRow("JIDs") = "" Then
                                oGridRow("JIDs") = oDetBillRow("JID")
                            Else
                                oGridRow("JIDs") = oGridRow("JIDs") & "," & oDetBillRow("JID")
                            End If
                        Next
                    Next
                Case 3 '不分方法
                    Dim sGridCode As String
                    sGridCode = "select JIDs=cast(JID as varchar(12)) from " + sTransTableName + _
                      " where JID in (" + sIDs + ") order by JBillDate"
                    oIDsDS = PSelectWithTrans(sGridCode)
            End Select

            '2 按出错处理 构造临时表
            Dim sClassCode As String
            sClassCode = PGetFieldNameByID("TAccBillClass", "JClassCode", iBillType)
            '2.1.1 复制相同结构的临时表，作为本张单据的头表数据
            Dim sCmd$ = "select  top 0 JBillDate='',JBillClassCode='',JBillCode='',JCliPages='',JMemo='',JAccCode='',JDebitAmt=0.0,JCreditAmt=0.0,JQty=0.0,JInputrName='',JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAccID=0,JAuxDeptCode='',JAuxPersonCode='',JAuxClientCode='',JAuxSupplyCode='' from TAccBill"
            oBillFromDS = PSelectWithTrans(sCmd)
            For Each oDetBillRow In oIDsDS.Tables(0).Rows
                If oDetBillRow("JIDs") = "" Then
                Else
                    '2.1.2 构造select命令
                    If iCostMethodID = 1 Then
                        sCmd = " where JID in (" & oDetBillRow("JIDs") & ")"
                        Dim sSelect As String
                        sSelect = "select JID=null,JBillType=" + _
                        iBillType.ToString() + _
                           ",JBillDate='" + Replace(sBillDate, "'", "''") + _
                           "',JDeptID,JBillCode,JClipPages=" + _
                        iClipPages.ToString() + _
                        ",JMakerID,JChkrID,JInputrID=0,JCashierID,JUseID,JAutoBillID=0 from " + _
                               sTransTableName + _
                                sCmd + " group by JDeptID,JBillCode,JMakerID,JChkrID,JCashierID,JUseID"
                        oBillDS = PSelectWithTrans(sSelect)

                        '销售单成本结算部分
                        '取销售单分录

                        Dim sSelectFields As String
                        Dim sGroupFields As String
                        ' JID and JBillID stay in the grouping because PGetAccSaleBillCost looks
                        ' up each line's cost by exactly that pair.
                        sSelectFields = "JID,JMemo,JBillID,JAccID,JDebitAmt=sum(JDebitAmt),JDebitQty=sum(JDebitQty),JCreditAmt=sum(JCreditAmt),JCreditQty=sum(JCreditQty),JSettlementID,JSheetNumber," + _
                                            "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID,JDCID"


                        sGroupFields = "JDCID,JBillID,JID,JMemo,JAccID,JSettlementID,JSheetNumber," + _
                           "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID order by JBillID,JDCID desc "
                        Dim sWhere As String

                        sWhere = " where JBillID in (" & oDetBillRow("JIDs") & ")"
                        sSelect = "select " + sSelectFields + " from " + _
                                    Replace(sTransTableName, "Bill", "Grid") + sWhere + _
                        " group by " + sGroupFields
                        oGridDS = PSelectWithTrans(sSelect)
                        ' sCmd is the header WHERE on JID and sWhere is the grid WHERE on JBillID,
                        ' both over the same group of IDs.
                        PGetAccSaleBillCost(oGridDS.Tables(0), sBillTableName, sCmd, sWhere, iFunctionID, sAmtDecBit, iDALPara) '销售单成本结转

                    Else

                        Dim sSelectFields As String
                        Dim sGroupFields As String
                        ' Without the cost method, the memo is the sMemo argument with quotes
                        ' doubled, and JDCID is used for grouping but is not selected.
                        sSelectFields = "JID=null,JMemo='" + Replace(sMemo, "'", "''") + "',JBillID=0,JAccID,JDebitAmt=sum(JDebitAmt),JDebitQty=sum(JDebitQty),JCreditAmt=sum(JCreditAmt),JCreditQty=sum(JCreditQty),JSettlementID,JSheetNumber," + _
                                            "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID"


                        sGroupFields = "JDCID,JAccID,JSettlementID,JSheetNumber," + _
                           "JSettlementDate,JAuxDeptID,JAuxPersonID,JAuxSupClientID order by JDCID desc "

                        sCmd = " where JID in (" & oDetBillRow("JIDs") & ")"
                        Dim sSelect As String
                        sSelect = "select JID=null,JBillType=" + _
                        iBillType.ToString() + _
                           ",JBillDate='" + Replace(sBillDate, "'", "''") + _
                           "',JDeptID,JBillCode,JClipPages=" + _
                        iClipPages.ToString() + _
                        ",JMakerID,JChkrID,JInputrID=0,JCashierID,JUseID,JAutoBillID=0 from " + _
                               sTransTableName + _
                                sCmd + " group by JDeptID,JBillCode,JMakerID,JChkrID,JCashierID,JUseID"
                        oBillDS = PSelectWithTrans(sSelect)

                        Dim sWhere As String
                        sWhere = " where JBillID in (" & oDetBillRow("JIDs") & ")"
                        sSelect = "select " + sSelectFields + " from " + _
                                    Replace(sTransTableName, "Bill", "Grid") + sWhere + _
                        " group by " + sGroupFields
                        oGridDS = PSelectWithTrans(sSelect)

                    End If

                    Dim BillCodeFormat As String
                    For Each oBillRow1 As DataRow In oBillDS.Tables(0).Rows
                        iPaddCount = iPaddCount + 1
                        BillCodeFormat = iPaddCount.ToString.PadLeft(4, "0") '凭证序号四位

                        For Each oBillRow In oGridDS.Tables(0).Rows
                            ' The last operand is the credit quantity used directly as a Boolean,
                            ' so any nonzero value counts as True. A line passes when any of its
                            ' four values is nonzero.
                            If oBillRow("JDebitAmt") <> 0 Or oBillRow("JDebitQty") <> 0 Or oBillRow("JCreditAmt") <> 0 Or oBillRow("JCreditQty") Then
                                '根据单据类型赋值
                                Select Case iFunctionID
                                    Case 1207
                                        '分离摘要
                                        Dim sMemoTmp As String
                                        Dim sPaddStr As String
                                        sMemoTmp = oBillRow("JMemo")
                                        sPaddStr = Mid(sMemoTmp, sMemoTmp.LastIndexOf("[") + 2, sMemoTmp.LastIndexOf("]") - sMemoTmp.LastIndexOf("[") - 1)
                                        sMemoTmp = Left(sMemoTmp, sMemoTmp.LastIndexOf("["))

                                        byAccountRows = oBillFromDS.Tables(0).Select("JMemo like '" + sMemoTmp + _
                                                                                    "%' and JAccID =" & oBillRow("JAccID") & _
                                                                                    " and JAuxDeptID =" & oBillRow("JAuxDeptID") & _
                                                                                    " and JAuxPersonID =" & oBillRow("JAuxPersonID") & _
                                                                                    " and JAuxSupClientID =" & oBillRow("JAuxSupClientID"))

                                        If byAccountRows.Length > 0 Then
                                            byAccountRows(0)("JMemo") = Left(byAccountRows(0)("JMemo"), Len(byAccountRows(0)("JMemo")) - 1) + "," + sPaddStr + "]"

                                            byAccountRows(0)("JDebitAmt") = byAccountRows(0)("JDebitAmt") + oBillRow("JDebitAmt")
                                            byAccountRows(0)("JCreditAmt") = byAccountRows(0)("JCreditAmt") + oBillRow("JCreditAmt")

                                            If oBillRow("JDebitQty") <> 0 Then
                                                byAccountRows(0)("JQty") = byAccountRows(0)("JQty") + oBillRow("JDebitQty")
                                            End If
                                            If oBillRow("JCreditQty") <> 0 Then
                                                byAccountRows(0)("JQty") = byAccountRows(0)("JQty") + oBillRow("JCreditQty")
                                            End If
                                        Else
                                            oBusbyAccountRow = oBillFromDS.Tables(0).NewRow()
                                            Me.PClearRows(oBusbyAccountRow, 0)
                                            oBusbyAccountRow("JBillDate") = sBillDate
                                            oBusbyAccountRow("JBillClassCode") = sClassCode
                                            oBusbyAccountRow("JBillCode") = BillCodeFormat
                                            oBusbyAccountRow("JCliPages") = CStr(iClipPages)
                                            oBusbyAccountRow("JMemo") = oBillRow("JMemo")
                                            oBusbyAccountRow("JAccCode") = PGetFieldNameByID("TAccount", "JAccCode", oBillRow("JAccID"))
                                            oBusbyAccountRow("JDebitAmt") = oBillRow("JDebitAmt")
                                            oBusbyAccountRow("JCreditAmt") = oBillRow("JCreditAmt")
                                            If oBillRow("JDebitQty") <> 0 Then
                                                oBusbyAccountRow("JQty") = oBillRow("JDebitQty")
                                            End If
                                            If oBillRow("JCreditQty") <> 0 Then
                                                oBusbyAccountRow("JQty") = oBillRow("JCreditQty")
                                            End If
                                            oBusbyAccountRow("JInputrName") = sInputrName
                                            oBusbyAccountRow("JAuxDeptID") = oBillRow("JAuxDeptID")
                                            oBusbyAccountRow("JAuxPersonID") = oBillRow("JAuxPersonID")
                                            oBusbyAccountRow("JAuxSupClientID") = oBillRow("JAuxSupClientID")
                                            oBusbyAccountRow("JAccID") = oBillRow("JAccID")
                                            Call PGetAuxCode(oBusbyAccountRow, oBillRow)
                                            oBillFromDS.Tables(0).Rows.Add(oBusbyAccountRow)
                                        End If
                                    Case Else
                                        oBusbyAccountRow = oBillFromDS.Tables(0).NewRow()
                                        Me.PClearRows(oBusbyAccountRow, 0)
                                        oBusbyAccountRow("JBillDate") = sBillDate
                                        oBusbyAccountRow("JBillClassCode") = sClassCode
                                        oBusbyAccountRow("JBillCode") = BillCodeFormat
                                        oBusbyAccountRow("JCliPages") = CStr(iClipPages)
                                        oBusbyAccountRow("JMemo") = oBillRow("JMemo")
                                        oBusbyAccountRow("JAccCode") = PGetFieldNameByID("TAccount", "JAccCode", oBillRow("JAccID"))
                                        oBusbyAccountRow("JDebitAmt") = oBillRow("JDebitAmt")
                                        oBusbyAccountRow("JCreditAmt") = oBillRow("JCreditAmt")
                                        If oBillRow("JDebitQty") <> 0 Then
                                            oBusbyAccountRow("JQty") = oBillRow("JDebitQty")
                                        End If
                                        If oBillRow("JCreditQty") <> 0 Then
                                            oBusbyAccountRow("JQty") = oBillRow("JCreditQty")
                                        End If
                                        oBusbyAccountRow("JInputrName") = sInputrName
                                        Call PGetAuxCode(oBusbyAccountRow, oBillRow)

                                        oBillFromDS.Tables(0).Rows.Add(oBusbyAccountRow)
                                End Select
                            End If
                        Next

                        If bSetAccBillID Then
                            If iFunctionID = 1207 Then
                                ' (JAccBillID/10)*10 + 1, in integer arithmetic, sets the units
                                ' digit to 1, so 2345 becomes 2341.
                                Me.sCmdText = "update " + sBillTableName + " set JAccBillID =(JAccBillID/10) *10+1  where JBillID in (" & oDetBillRow("JIDs") & ")"
                            Else
                                Me.sCmdText = "update " + sBillTableName + " set JAccBillID =(JAccBillID/10) *10+1  where JID in (" & oDetBillRow("JIDs") & ")"
                            End If
                            Me.PUpdateByCmd()

                        End If
                    Next
                End If
            Next

            '3 commit
            objTrans.Commit()
        Catch ex As Exception

            PRollbackTrans()
            iDBID = -25021
            Me.PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
            SyncLock oBillNumLock
                If iBillNumOwner = System.Threading.Thread.CurrentThread.ManagedThreadId Then bBillNumInUse = False
            End SyncLock
        End Try
        If oBillFromDS Is Nothing Then Return oBillFromDS
        If iFunctionID = 1207 Then PConnectBillCode(oBillFromDS)
        Call PChkrAccBill(oBillFromDS)
        Return oBillFromDS

    End Function
    ''' <summary>
    ''' Drops output lines whose debit and credit are both 0. These rows were added and never
    ''' accepted, so Delete removes them from the table outright rather than leaving rows in Deleted
    ''' state.
    ''' </summary>
    Private Sub PChkrAccBill(ByRef oDataSet As DataSet)
        Dim oRow As DataRow
        Dim oGridRows() As DataRow = oDataSet.Tables(0).Select("JDebitAmt=0 and JCreditAmt=0")
        For Each oRow In oGridRows
            oRow.Delete()
        Next
    End Sub
    ''' <summary>
    ''' Fills the cost amount of sale-bill lines in oGridTable, in place. Function IDs 1199, 1201
    ''' and 1206 read headers through sBillCon and cost rows from VSaleStatus; 1207 reads headers
    ''' through sGridCon and cost rows summed per goods and bill from TPosGridHist; any other ID
    ''' returns unchanged. For each header it loads CGoodsIOQueue rows and the queue-account rows
    ''' for the stock and period, then asks PCurSaleBillGoodsCost for each cost row's cost. Costs
    ''' for JFunctionType 0 are converted to tax-exclusive, and finally the costs are written into
    ''' the grid lines matched by JID and JBillID.
    ''' </summary>
    Private Sub PGetAccSaleBillCost(ByRef oGridTable As DataTable, ByVal sTableName As String, ByVal sBillCon As String, ByVal sGridCon As String, ByVal iFuncID As Integer, ByVal sAmtDecBit As String, ByVal iDALPara() As Integer)
        '增加数据
        Dim oTmpRow, oTempRow, oBillRow As DataRow
        Dim oCostDS As DataSet = Nothing
        Dim oBillDS As DataSet = Nothing
        Dim oTmpDS, oDS, oQueueDS, oTagBDS, oTagGridDS As DataSet
        Dim sCmd As String
        Dim sStockWhere As String
        Dim oReturnRows() As DataRow
        Dim dStartDate As DateTime
        Dim sStartDate, sEndDate As String
        Dim iStockID As Integer
        Dim iGoodsID As Integer
        Dim sCon As String
        Dim sOrderCon As String
        Dim dTaxRate As Decimal
        '取单头表

        Select Case iFuncID
            Case 1199, 1201, 1206
                sCmd = " select JID,JBillType,JStockID,JBillDate from " + sTableName + sBillCon
                oBillDS = PSelectWithTrans(sCmd)
                ' Each VSaleStatus line becomes a cost row keyed by JID, taken from JGridID, and
                ' JBillID, taken from the bill's JID, with JCostAmt starting at 0.0. JFunctionType
                ' comes from TBasicSort through JClassID.
                sCmd = " select TmpSaleStatus.JID,JGoodsID,JBillID,JSaleQty,JCostAmt, JByRefBillID,JInOutMethodID,JByRefGridID,JByRefBillDate,JGridAmt,JSupClientID, " + _
                        " TBasicSort.JFunctionType,JBillDate from (select JID=JGridID,JGoodsID,JBillID=JID,JSaleQty, JCostAmt=0.0,JByRefBillID,JInOutMethodID,JByRefGridID,JByRefBillDate,JClassID, " + _
                        "  JGridAmt,JSupClientID=0,JBillDate from VSaleStatus " + sBillCon + ") as TmpSaleStatus,TBasicSort where " + _
                        " TmpSaleStatus.JClassID=TBasicSort.JID"
                oCostDS = PSelectWithTrans(sCmd)
            Case 1207
                ' For 1207 the headers are read with sGridCon, the JBillID filter, and JBillType
                ' is fixed at 1207 so the cost call below receives that type.
                sCmd = " select JID=JBillID,JBillType=1207,JStockID,JBillDate from " + sTableName + sGridCon
                oBillDS = PSelectWithTrans(sCmd)

                ' Quantities are converted by TMultiUnit.JTransRate, or by 1.0 when the line has
                ' no multi-unit row, before being summed per goods and bill. JID is the smallest
                ' grid ID in each group.
                sCmd = "select JID=min(TmpPosGridhist.JID),JGoodsID,TmpPosGridhist.JBillID, sum(TmpPosGridhist.JGridQty) as JGridQty, " + _
                      " JCostAmt=0.0,JByRefBillID=0,JInOutMethodID=0,JByRefGridID=0,JByRefBillDate=null, " + _
                      " sum(JGridAmt) as JGridAmt,TmpPosGridhist.JSupClientID,JFunctionType,TPosbillHist.JBillDate   from " + _
                      " (select TPosGridHist.JID,TPosGridHist.JGoodsID,JBillID,JGridQty=JGridQty*isnull(TMultiUnit.JTransRate,1.0), JGridAmt,TPosGridHist.JSupClientID,TBasicSort.JFunctionType " + _
                      "  from TPosGridHist  left outer join TGoods on TPosGridHist.JGoodsID=TGoods.JID " + _
                      " left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID " + _
                      " left outer join TMultiUnit on TMultiUnit.JID=TPosGridHist.JMultiUnitID " + _
                      "  " + sGridCon + ")as TmpPosGridhist,TPosbillHist " + _
                      " where TmpPosGridhist.JBillID=TPosbillHist.JBillID group by JGoodsID,TmpPosGridhist.JBillID,TmpPosGridhist.JSupClientID,JFunctionType,TPosbillHist.JBillDate "

                oCostDS = PSelectWithTrans(sCmd)
            Case Else
                Exit Sub
        End Select
        ' The tax rate is read as text from tsystempara row 41037 and converted to decimal(18,6).
        ' A missing row makes the subquery NULL, and the CType conversion then throws.
        sCmd = " select JTaxRate=convert(decimal(18,6),(select JParaText from tsystempara where JID=41037)) "
        oDS = PSelectWithTrans(sCmd)
        dTaxRate = CType(oDS.Tables(0).Rows(0)("JTaxRate"), Decimal)

        Dim iRowCount As Integer
        Dim datDateTime As DateTime
        For Each oBillRow In oBillDS.Tables(0).Rows
            oReturnRows = oCostDS.Tables(0).Select("JBillID=" + oBillRow("JID").ToString)
            If oReturnRows.Length > 0 Then
                ' JInOutMethodID 1 dates the cost from the referenced bill's JByRefBillDate;
                ' otherwise the header's own date is used. Only the first matching cost row
                ' decides which.
                If oReturnRows(0)("JInOutMethodID") = 1 Then
                    dStartDate = oReturnRows(0)("JByRefBillDate")
                Else
                    dStartDate = oBillRow("JBillDate")
                End If
            End If
            ' The queue window runs from day 1 of that month up to, but not including, the next
            ' day: a bill dated day 17 reads queue rows from day 1 through day 17. The yyyyMMdd
            ' strings drop any time part.
            datDateTime = dStartDate.AddDays(-dStartDate.Day() + 1)
            sStartDate = datDateTime.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
            datDateTime = dStartDate.AddDays(+1)
            sEndDate = datDateTime.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
            iStockID = oBillRow("JStockID")
            sCmd = " where (JBillDate >= '" + sStartDate + "' and  JBillDate<'" + sEndDate + "')  and JStockID =" + iStockID.ToString
            sTableName = "CGoodsIOQueue"
            sOrderCon = " JID,JBillType,JBillDate,JStockID,JGridID,JUseID,JSecondStockID,JQueueID,JGoodsID,JCurrentInQty,JCurrentInPrice=round(JCurrentInPrice," + iPriceBitID.ToString + "),JCurrentInAmt,JCurrentOutQty,JCurrentOutPrice=round(JCurrentOutPrice," + iPriceBitID.ToString() + "),JCurrentOutAmt "
            ' The queue procedure takes the field list and the WHERE text as quoted arguments.
            ' Quotes in the WHERE are doubled so its date literals survive inside the string.
            sCmd = "exec " + sTableName + " @sFields='" + sOrderCon + "',@sCon='" + Replace(sCmd, "'", "''") + "'"
            oQueueDS = PSelectWithTrans(sCmd)
            For Each oTmpRow In oQueueDS.Tables(0).Rows
                ' JQueueID is renumbered 1, 2, 3 in the procedure's row order and is the sort key
                ' passed to PSelectDsByOrderCon below. iRowCount is not reset between headers, so
                ' the numbering continues across them.
                iRowCount = iRowCount + 1
                oTmpRow("JQueueID") = iRowCount
            Next
            ' Queue-account rows come from both the current and the history table, for the stock
            ' in the year and month of the start date.
            sStockWhere = " where  JYear =" + dStartDate.Year.ToString + " and  JMonth=" + dStartDate.Month.ToString + " and JStockID =" + iStockID.ToString
            sCmd = "select TStockQueueAcc.* from TStockQueueAcc left outer join TStock on TStock.JID = TStockQueueAcc.JStockID" + _
              " left outer join TGoods on TGoods.JID = TStockQueueAcc.JGoodsID " + sStockWhere

            sCmd = sCmd + " union all select TStockQueueAccHist.* from TStockQueueAccHist left outer join TStock on TStock.JID = TStockQueueAccHist.JStockID" + _
              " left outer join TGoods on TGoods.JID = TStockQueueAccHist.JGoodsID " + sStockWhere


            oTmpDS = PSelectWithTrans(sCmd)
            For Each oTempRow In oReturnRows
                iGoodsID = oTempRow("JGoodsID")
                sCon = "JStockID = " + iStockID.ToString + " and JGoodsID = " + iGoodsID.ToString
                ' Both sources are narrowed to this stock and goods and ordered by JQueueID before
                ' the cost call.
                oTagBDS = Me.oSysRowColumn.PSelectDsByOrderCon(oQueueDS, sCon, "JQueueID")
                sCon = " JStockID = " + iStockID.ToString + " and JGoodsID = " + iGoodsID.ToString
                oTagGridDS = Me.oSysRowColumn.PSelectDsByOrderCon(oTmpDS, sCon, "JQueueID")
                Select Case iFuncID
                    Case 1199, 1201, 1206, 1209
                        If oTempRow("JInOutMethodID") = 1 Then
                            oTempRow("JCostAmt") = Me.PCurSaleBillGoodsCost(1202, oTempRow("JByRefBillID"), oTempRow("JByRefGridID"), oTagBDS.Tables(0), oTagGridDS.Tables(0), False, iDALPara)
                        Else
                            oTempRow("JCostAmt") = Me.PCurSaleBillGoodsCost(oBillRow("JBillType"), oTempRow("JBillID"), oTempRow("JID"), oTagBDS.Tables(0), oTagGridDS.Tables(0), False, iDALPara)
                        End If
                    Case 1207
                        oTempRow("JCostAmt") = Me.PCurSaleBillGoodsCost(oBillRow("JBillType"), oTempRow("JBillID"), 0, oTagBDS.Tables(0), oTagGridDS.Tables(0), False, iDALPara)
                End Select
                If oTempRow("JFunctionType") = 0 Then '含税金额转不含税金额
                    ' Tax-inclusive to tax-exclusive when JFunctionType is 0: a cost of 113 at
                    ' rate 0.13 gives 113 / 1.13 = 100, formatted by sAmtDecBit, so "0.00" yields
                    ' 100.00.
                    oTempRow("JCostAmt") = Format(oTempRow("JCostAmt") / (1 + dTaxRate), sAmtDecBit)
                End If
            Next
        Next
        PSetContractDescAmtWithTrans(oCostDS, False, "JGridAmt", "JCostAmt")
        For Each oTempRow In oGridTable.Rows
            ' Lines are matched to cost rows on both JID and JBillID, so the grid must carry the
            ' original line and bill IDs. A line with no match keeps its amounts.
            oReturnRows = oCostDS.Tables(0).Select("JID=" + oTempRow("JID").ToString + " and JBillID =" + oTempRow("JBillID").ToString)
            If oReturnRows.Length > 0 Then
                ' For JFunctionType 1, JDCID -1 lines take the cost as their debit, and JDCID -2
                ' lines have it subtracted from their credit, so 500 minus a cost of 320 leaves
                ' 180. For other types, JDCID 1 lines take the cost as debit and every other line
                ' takes it as credit.
                If oReturnRows(0)("JFunctionType") = 1 Then
                    If oTempRow("JDCID") = -1 Then
                        oTempRow("JDebitAmt") = oReturnRows(0)("JCostAmt")
                    ElseIf oTempRow("JDCID") = -2 Then
                        oTempRow("JCreditAmt") = oTempRow("JCreditAmt") - oReturnRows(0)("JCostAmt")
                    End If
                Else
                    If oTempRow("JDCID") = 1 Then
                        oTempRow("JDebitAmt") = oReturnRows(0)("JCostAmt")
                    Else
                        oTempRow("JCreditAmt") = oReturnRows(0)("JCostAmt")
                    End If
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the named column of the row in sTableName whose JID is iCurID, or "" when no row
    ''' matches. The value is converted to String on return, so a DBNull in that column throws.
    ''' </summary>
    Private Function PGetFieldNameByID(ByVal sTableName As String, ByVal sFileName As String, ByVal iCurID As Integer) As String
        Dim sCmd As String
        Dim oTmpDS As DataSet
        PGetFieldNameByID = ""
        sCmd = "select * from " + sTableName + " where JID =" + iCurID.ToString(Globalization.CultureInfo.InvariantCulture)
        oTmpDS = PSelectWithTrans(sCmd)
        If oTmpDS IsNot Nothing Then
            If oTmpDS.Tables(0).Rows.Count > 0 Then
                PGetFieldNameByID = oTmpDS.Tables(0).Rows(0)(sFileName)
            End If
        End If
    End Function
    ''' <summary>
    ''' Fills the auxiliary code columns of an output line for each auxiliary type that
    ''' TAccountAuxiliaty links to its account. Type 1 comes from TDepartment.JClassCode and type 2
    ''' from TEmployee.JEmpCode. Types 3 and 4 both use TSupClient.JSupClientCode by
    ''' JAuxSupClientID, going into JAuxClientCode and JAuxSupplyCode respectively. An ID of 0 or
    ''' less, or a missing row, leaves the column as it was.
    ''' </summary>
    Private Sub PGetAuxCode(ByRef oTagRow As DataRow, ByVal oSourceRow As DataRow)
        Dim sCmd As String
        Dim objDS, objDS1 As DataSet
        Dim objRow As DataRow
        sCmd = "select * from TAccountAuxiliaty where JAccountID =" + CStr(oSourceRow("JAccID"))
        objDS = PSelectWithTrans(sCmd)
        If objDS Is Nothing Then Exit Sub
        If objDS.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each objRow In objDS.Tables(0).Rows
            Select Case Convert.ToInt32(objRow("JAuxiliatyID"))
                Case 1
                    If oSourceRow("JAuxDeptID") > 0 Then
                        sCmd = "select JID,JClassCode from TDepartment where JID =" + CStr(oSourceRow("JAuxDeptID"))
                        objDS1 = PSelectWithTrans(sCmd)
                        If objDS1 Is Nothing = False Then
                            If objDS1.Tables(0).Rows.Count > 0 Then
                                oTagRow("JAuxDeptCode") = objDS1.Tables(0).Rows(0)("JClassCode")
                            End If
                        End If
                    End If
                Case 2
                    If oSourceRow("JAuxPersonID") > 0 Then
                        sCmd = "select JID,JEmpCode from TEmployee where JID =" + CStr(oSourceRow("JAuxPersonID"))
                        objDS1 = PSelectWithTrans(sCmd)
                        If objDS1 Is Nothing = False Then
                            If objDS1.Tables(0).Rows.Count > 0 Then
                                oTagRow("JAuxPersonCode") = objDS1.Tables(0).Rows(0)("JEmpCode")
                            End If
                        End If
                    End If
                Case 3
                    If oSourceRow("JAuxSupClientID") > 0 Then
                        sCmd = "select JID,JSupClientCode from TSupClient where JID =" + CStr(oSourceRow("JAuxSupClientID"))
                        objDS1 = PSelectWithTrans(sCmd)
                        If objDS1 Is Nothing = False Then
                            If objDS1.Tables(0).Rows.Count > 0 Then
                                oTagRow("JAuxClientCode") = objDS1.Tables(0).Rows(0)("JSupClientCode")
                            End If
                        End If
                    End If
                Case 4
                    If oSourceRow("JAuxSupClientID") > 0 Then
                        sCmd = "select JID,JSupClientCode from TSupClient where JID =" + CStr(oSourceRow("JAuxSupClientID"))
                        objDS1 = PSelectWithTrans(sCmd)
                        If objDS1 Is Nothing = False Then
                            If objDS1.Tables(0).Rows.Count > 0 Then
                                oTagRow("JAuxSupplyCode") = objDS1.Tables(0).Rows(0)("JSupClientCode")
                            End If
                        End If
                    End If
            End Select
        Next
    End Sub
#End Region

#Region "过账"
    '重新排凭证编号
    Public Function PReOrderBillCode(ByVal iYear As Integer, ByVal iMonth As Integer, _
                 ByVal oDeptDS As DataSet, ByVal iBillType As Integer, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransAccBill.PReOrderBillCode
        ' Renumbers the vouchers of one year and month as 1, 2, 3 in their current code order, per
        ' department from oDeptDS and per voucher class. It also sets the matching TAccBillNumber
        ' row's JBillLastNO to the count, all in one transaction. An iBillType of 0 or less covers
        ' every class in TAccBillClass. Returns 1 on success; after an exception the return is the
        ' non-negative value PBuildStringForFinace gave, and a negative value from it is returned
        ' before any work.
        Dim iRetuCode As Integer
        Dim NewCode As Integer
        Dim objDS, objDs2 As DataSet
        Dim oRow, oRowB As DataRow
        Dim sTableName As String
        Dim ex As Exception

        iRetuCode = 0
        iRetuCode = PBuildStringForFinace(iDALPara)
        If iRetuCode < 0 Then iRetuCode = iRetuCode : Return iRetuCode
        Try
            objConnection.Open()
            objTrans = objConnection.BeginTransaction()
            For Each oRow In oDeptDS.Tables(0).Rows
                ''获得当前凭证字号，凭证科目的行
                If iBillType > 0 Then
                    objDs2 = PSelectWithTrans("Select JID from TAccBillClass Where JID =" + CStr(iBillType))
                Else
                    objDs2 = PSelectWithTrans("Select JID from TAccBillClass")
                End If
                For Each oRowB In objDs2.Tables(0).Rows
                    sTableName = ""
                    ''获得当前部门、凭证科目、年月的凭证DataSet
                    sTableName = "Select * from TAccBill Where JDeptID = " + oRow("JDeptID").ToString + _
                    " and Year(JBillDate) =" + CStr(iYear) + _
                    " and month(JBillDate) =" + CStr(iMonth) + " and JBillType =" + oRowB("JID").ToString + " Order By JBillCode"
                    ' Order By JBillCode decides which voucher gets which new number, so codes 3,
                    ' 5 and 9 become 1, 2 and 3.
                    objDS = PSelectWithTrans(sTableName)
                    'for语句执行重新编号
                    For NewCode = 0 To objDS.Tables(0).Rows.Count - 1
                        objDS.Tables(0).Rows(NewCode)("JBillCode") = NewCode + 1
                    Next
                    ''更新数据集中凭证编号，更新单据编号表凭证编号
                    If objDS.Tables(0).Rows.Count > 0 Then
                        Me.iUpdateType = 5
                        objDS.Tables(0).TableName = "TAccBill"
                        Me.PUpdateByBuildCommand(objDS)
                        ' After the For loop, NewCode equals the row count, because a VB For
                        ' counter ends one past its last value. Three renumbered vouchers
                        ' therefore set JBillLastNO to 3, and the next new voucher is numbered 4.
                        ' A period with no TAccBillNumber row gets no update.
                        Me.sCmdText = "update TAccBillNumber set JBillLastNO = " +
                         CStr(NewCode) + " where JDeptID =" + oRow("JDeptID").ToString + _
                         " and JBillInfoID =" + oRowB("JID").ToString + " and JYear= " + CStr(iYear) + _
                         " and JMonthNO =" + CStr(iMonth)
                        Me.PUpdateByCmd()
                    End If
                Next
            Next

            iRetuCode = 1
            objTrans.Commit()
        Catch ex
            PRollbackTrans()
            iDBID = -25025
            Me.PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iRetuCode
    End Function
    '递归排ID顺序，返回ID-子ID-孙ID……
    Public Function PChildID(ByVal oDataTable As DataTable, ByVal iParentID As Integer) As String
        ' Returns iParentID followed by all its descendants in depth-first order, read from the
        ' JID and JParentID columns. Parent 5 with children 7 and 8, where 7 has child 10, gives
        ' "5,7,10,8", and a leaf gives just its own ID. PChargeAccount uses this to build its
        ' account filter.
        Dim oGridRow As DataRow
        Dim oGridChildRows() As DataRow
        PChildID = ""
        PChildID = iParentID.ToString
        oGridChildRows = oDataTable.Select("JParentID = " & iParentID.ToString)
        For Each oGridRow In oGridChildRows
            iParentID = oGridRow("JID")
            PChildID = PChildID + "," + Me.PChildID(oDataTable, iParentID)
        Next
    End Function
#End Region
#End Region
End Class
