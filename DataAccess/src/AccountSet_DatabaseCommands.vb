' Clears data from an account set's database and runs server-level drop, backup, restore and
' session-kill commands, all through the class's shared objConnection and, for clearing, objTrans.
' PClearDBData opens the connection for one account set and begins a single transaction. It then
' builds T-SQL batches as text, runs each through PRunTransCmd, and commits; on failure it rolls
' back and returns 25026. PRunCreCmd runs commands with no transaction and serves the drop,
' backup, restore and kill methods. Each public method sets its own connection string, opens the
' connection, and closes it in Finally, so no caller can expect the connection to stay open
' between calls.
Imports System.Data.SqlClient
Partial Public Class AccountSet

    '⌒AddFromHere⌒
    ''' <summary>
    ''' 清除帐集中数据库数据
    ''' </summary>
    ''' <param name="iAccID">账套号</param>
    ''' <param name="iClearType">清除类型。2为账务数据，3为所有帐，4为收银及存值数据</param>
    ''' <param name="iYearMonth">年月信息。清除该年月之前的数据；清除类型为4时为部门号</param>
    ''' <param name="bDelGoods">是否删除没有被引用的商品。</param>
    ''' <param name="sBeginYearMonth">开始月份。</param>
    ''' <param name="sEndYearMonth">结束月份。</param>
    ''' <returns>1为成功，25026为失败</returns>
    ''' <remarks></remarks>
    Public Function PClearDBData(ByVal iAccID As Integer, ByVal iClearType As Integer, ByVal iYearMonth As Integer, ByVal bDelGoods As Boolean, Optional ByVal sBeginYearMonth As String = "", Optional ByVal sEndYearMonth As String = "") As Integer
        ' True only in clear type 4 when both month bounds are empty; it then suppresses every
        ' date filter, so only the department filter, if any, limits the deletes.
        Dim bIsIn20080101 As Boolean = False
        Dim iTotalCount As Integer
        Dim iCount As Integer
        ' Stays 1 unless the Catch block runs, which sets it to 25026.
        Dim iResult As Integer = 1
        ' Several statements are concatenated here into one batch per table and run together;
        ' after each run the text is reset to "".
        Dim sSqlCmd As String = Nothing
        Dim sBillName As String
        Dim asBillNames() As String = Nothing
        Dim sBillTableName As String
        Dim sAccTableName As String
        Dim dRTable() As DataRow
        Dim dsTable As DataSet
        Dim sSelectWhere, sSelectField, sSqlCondition, sBackCmd, sTableName As String

        ' The table list decides what gets cleared. Any iClearType other than 2, 3 or 4 leaves
        ' asBillNames Nothing, so the later loop throws, the transaction is rolled back and 25026
        ' is returned.
        Select Case iClearType
            Case 3  '清账：删除所有单据数据
                ' The suffix of each name picks its handling in the loop below: "Bill" deletes
                ' bills and their orphaned Grid tables, "Acc" deletes ledger and Hist rows, and
                ' any other name gets its own case or is emptied completely.
                Dim asSqls() As String = New String() {"TAdjBill", "TBankIOBill", "TBankTransBill", "TConstructionBill", "TContractBill", "TIncomeExpensesBill", "TInOneAccBill", "TInventTableBill", _
                                    "TLoanPayBill", "TOrderBill", "TPayCollectBill", "TPosBill", "TQuotationBill", "TSaveBill", "TStockIOBill", "TSettleBill", "TInvoiceBill", "TPosAdjBill", "TProductCodeReplaceBill", _
                                    "TSaveCardSaleBill", "TMemberConsumeBill", "TIntegralRealizeBill", "TRepairBill", "T100Add1Bill", "TSecondPromoleBill", "TIntegralToSaveValueBill", "TMemberCardClearIntegral", "TMemberLevelIntegral", _
                                    "TInformText", "TUserLog", "TBankAcc", "TInOneAcc", "TLoanConsAcc", "TPayCollectAcc", "TStockAcc", "TStockAuxAcc", "TStockBatchAcc", "TStockQueueAcc", _
                                    "TPosBillHist", "TSaleTaxHist"}
                asBillNames = asSqls
            Case 2
                ' Two names end in "Bill" and get the bill handling; TAccountAcc ends in "Acc" and
                ' only its Hist table is cut by month when a cutoff is given.
                Dim asSqls() As String = New String() {"TAccBill", "TAccGroupBill", "TAccountAcc"}
                asBillNames = asSqls
            Case 4 '收银及存值数据
                ' If only one bound is empty, CInt("") throws later when the filter text is built,
                ' and the whole clear is rolled back.
                bIsIn20080101 = Len(sBeginYearMonth) = 0 AndAlso Len(sEndYearMonth) = 0
                ' The grid tables come before TPosBill, and TShiftRecordGrid before
                ' TShiftRecordBill, because their deletes select bill IDs from those bill tables;
                ' deleting the bills first would leave the grid rows unmatched and kept.
                Dim asSqls() As String = New String() {"TSaveBill", "TPosCollectGrid", "TPosGrid", "TShiftClrBill", "TShiftRecordGrid", "TShiftRecordBill", "TPosBill"}
                asBillNames = asSqls
        End Select

        Try '总控制

            ' The connection string is built for this account set; every command below shares this
            ' connection and the transaction begun next.
            objConnection.ConnectionString = PBuildStringFromFile(iAccID)
            objConnection.Open()
            ' Every statement until Commit runs in this one transaction, so a failure in any table
            ' undoes all deletes already made.
            objTrans = objConnection.BeginTransaction()

            If iClearType = 4 Then
                ' In this branch iYearMonth carries a department number, not a month; 0 means no
                ' department filter.
                For Each sBillName In asBillNames
                    sSelectWhere = ""
                    sSelectField = ""
                    sSqlCondition = ""
                    Select Case sBillName
                        Case "TPosCollectGrid", "TPosGrid", "TPosBill"
                            If bIsIn20080101 = False Then '加上年与月的过滤
                                ' Year and month fold into one number, year*100+month. With bounds
                                ' "201001" and "201003", a bill in month 2 of year 2010 gives
                                ' 201002 and falls between them.
                                sSelectField = " YEAR(JBillDate) * 100 + MONTH(JBillDate) BETWEEN " & CInt(sBeginYearMonth) & " AND " & CInt(sEndYearMonth)
                            End If

                            '加上部门的过滤
                            If iYearMonth <> 0 Then
                                ' Rows are tied to a department through their stock: only stocks
                                ' whose JDeptID equals the given number qualify.
                                sSqlCondition = " JStockID IN (SELECT JID FROM TStock WHERE JDeptID = " & iYearMonth & ") "
                            End If
                            ' Both parts are joined with AND. If only one is set, the empty other
                            ' part adds nothing. If neither is set, sSelectWhere stays "" and the
                            ' delete covers the whole table.
                            If sSelectField <> "" And sSqlCondition <> "" Then
                                sSelectWhere = " WHERE " & sSelectField & " AND " & sSqlCondition
                            ElseIf Not (sSelectField = "" AndAlso sSqlCondition = "") Then
                                sSelectWhere = " WHERE " & sSelectField & sSqlCondition
                            End If

                            If sBillName = "TPosBill" Then
                                ' TPosBill is matched on its own JID, while the grids at the other
                                ' branch are matched on JBillID against the same filtered TPosBill
                                ' set.
                                sSqlCmd = "DELETE " & sBillName & " WHERE JID IN (SELECT JID FROM TPosBill" & sSelectWhere & ")"
                            Else
                                sSqlCmd = "DELETE " & sBillName & " WHERE JBillID IN (SELECT JID FROM TPosBill" & sSelectWhere & ")"
                            End If
                            ' The same filter is also applied to the history copy: for example,
                            ' TPosGrid also clears TPosGridHist rows whose JBillID is selected
                            ' from TPosBillHist.
                            sSqlCmd = sSqlCmd & " DELETE " & sBillName & "Hist WHERE JBillID IN (SELECT JBillID FROM TPosBillHist" & sSelectWhere & ")"
                        ' Save bills carry their own JDeptID, so the department filter needs no
                        ' lookup through TStock, and no history table is touched.
                        Case "TSaveBill"
                            If bIsIn20080101 = False Then
                                sSelectField = " YEAR(JBillDate) * 100 + MONTH(JBillDate) BETWEEN " & CInt(sBeginYearMonth) & " AND " & CInt(sEndYearMonth)
                            End If
                            If iYearMonth <> 0 Then
                                sSqlCondition = " JDeptID=" & iYearMonth
                            End If
                            If sSelectField <> "" And sSqlCondition <> "" Then
                                sSelectWhere = " WHERE " & sSelectField & " AND " & sSqlCondition
                            ElseIf Not (sSelectField = "" AndAlso sSqlCondition = "") Then
                                sSelectWhere = " WHERE " & sSelectField & sSqlCondition
                            End If
                            sSqlCmd = "DELETE " & sBillName & sSelectWhere
                        ' Built exactly like the TSaveBill case: a month range on JBillDate plus a
                        ' direct JDeptID match.
                        Case "TShiftClrBill"
                            If bIsIn20080101 = False Then
                                sSelectField = " YEAR(JBillDate) * 100 + MONTH(JBillDate) BETWEEN " & CInt(sBeginYearMonth) & " AND " & CInt(sEndYearMonth)
                            End If
                            If iYearMonth <> 0 Then
                                sSqlCondition = " JDeptID=" & iYearMonth
                            End If
                            If sSelectField <> "" And sSqlCondition <> "" Then
                                sSelectWhere = " WHERE " & sSelectField & " AND " & sSqlCondition
                            ElseIf Not (sSelectField = "" AndAlso sSqlCondition = "") Then
                                sSelectWhere = " WHERE " & sSelectField & sSqlCondition
                            End If
                            sSqlCmd = "DELETE " & sBillName & sSelectWhere
                        Case "TShiftRecordGrid", "TShiftRecordBill"
                            If bIsIn20080101 = False Then
                                ' Both the begin and end times must fall in the range, so a shift
                                ' that started before the first month or ended after the last
                                ' month is kept.
                                sSelectField = "(YEAR(JBeginTime) * 100 + MONTH(JBeginTime) BETWEEN " & CInt(sBeginYearMonth) & " AND " & CInt(sEndYearMonth) & _
                                               ") and (YEAR(JEndTime) * 100 + MONTH(JEndTime) BETWEEN " & CInt(sBeginYearMonth) & " AND " & CInt(sEndYearMonth) & ") "
                            End If
                            If iYearMonth <> 0 Then
                                ' JStockID here is the column exposed by the joined tpospara
                                ' subquery, which maps each machine to jpara where jparaorderid=1.
                                sSqlCondition = " JStockID in (SELECT JID FROM TStock WHERE JDeptID = " & iYearMonth & ") "
                            End If
                            If sSelectField <> "" And sSqlCondition <> "" Then
                                sSelectWhere = " WHERE " & sSelectField & " AND " & sSqlCondition
                            ElseIf Not (sSelectField = "" AndAlso sSqlCondition = "") Then
                                sSelectWhere = " WHERE " & sSelectField & sSqlCondition
                            End If
                            If sBillName = "TShiftRecordGrid" Then
                                ' The left outer join keeps shift bills whose machine has no
                                ' tpospara row, but when the department filter is set their null
                                ' jstockid fails the IN test, so they are not deleted.
                                sSqlCmd = "DELETE " & sBillName & " where jbillid in  (select JID from TShiftRecordBill left outer join (select jmachineid,jpara as jstockid from tpospara where jparaorderid=1 ) as tpospara on TShiftRecordBill.jmachineid=tpospara.jmachineid " & sSelectWhere & ")"
                            Else
                                sSqlCmd = "DELETE " & sBillName & " where jid in  (select JID from TShiftRecordBill left outer join (select jmachineid,jpara as jstockid from tpospara where jparaorderid=1 ) as tpospara on TShiftRecordBill.jmachineid=tpospara.jmachineid " & sSelectWhere & ")"
                            End If
                    End Select

                    ' Each table's statement runs on its own with a 300-second timeout. It is then
                    ' cleared so the next table starts from empty text.
                    If sSqlCmd <> "" Then
                        Call PRunTransCmd(sSqlCmd, 300)
                        sSqlCmd = ""
                    End If
                Next
            Else
                ' A zero iYearMonth means no cutoff, so bill and ledger tables lose every row.
                If iYearMonth = 0 Then
                    sBackCmd = ""
                    sAccTableName = ""
                Else
                    ' Rows strictly before the cutoff month go. With iYearMonth 201004, a bill
                    ' from 201003 is deleted and one from 201004 is kept. Ledger tables compare
                    ' JYear*100+JMonth the same way.
                    sBackCmd = " Where year(JBillDate)*100+ month(JBillDate) <" & iYearMonth
                    sAccTableName = " Where JYear*100+ JMonth <" & iYearMonth
                End If

                ' All Grid and GridAux table names are read once inside the transaction, so each
                ' bill can find its child tables by name without another query.
                dsTable = PSelectDSWithTrans("sysobjects", "name", " where name like 'T%Grid' or name like 'T%GridAux'")
                '处理单据
                For iCount = 0 To asBillNames.Length - 1
                    If Right(asBillNames(iCount), 4) = "Bill" Then
                        sSqlCmd = sSqlCmd & " Delete from " & asBillNames(iCount) & sBackCmd
                        ' Dropping the "Bill" suffix gives the stem: TOrderBill becomes TOrder,
                        ' and the cached list is searched for TOrderGrid and TOrderGridAux.
                        sBillTableName = Mid(asBillNames(iCount), 1, Len(asBillNames(iCount)) - 4)
                        dRTable = dsTable.Tables(0).Select("name ='" & sBillTableName & "Grid' or name ='" & sBillTableName & "GridAux'")
                        For iTotalCount = 0 To dRTable.Length - 1
                            ' Child rows are removed when their JBillID matches no remaining bill,
                            ' which also removes rows orphaned before this call.
                            sSqlCmd = sSqlCmd & " Delete from " & dRTable(iTotalCount).Item("name") & " Where JBillID not in (Select JID from " & asBillNames(iCount) & ")"
                        Next
                        If asBillNames(iCount) = "TStockIOBill" Then    '序列号生成单删除单据的时候把序列号记录也删掉
                            ' Stock IO bills also own rows in TProductCode and in TPreCollect, the
                            ' latter limited to JBillType 1201; both are trimmed to the surviving
                            ' bills.
                            sSqlCmd = sSqlCmd & " Delete from TProductCode Where JBillID not in (Select JID from " & asBillNames(iCount) & ")"
                            sSqlCmd = sSqlCmd & " Delete from TPreCollect Where JBillType =1201 and JBillID not in (Select JID from " & asBillNames(iCount) & ")"
                        End If
                        ' Order bills own TPreCollect rows of JBillType 1302, trimmed the same
                        ' way.
                        If asBillNames(iCount) = "TOrderBill" Then
                            sSqlCmd = sSqlCmd & " Delete from TPreCollect Where JBillType =1302 and JBillID not in (Select JID from " & asBillNames(iCount) & ")"
                        End If


                        If asBillNames(iCount) = "TSettleBill" Then '结算单删除关联明细
                            sSqlCmd = sSqlCmd & " Delete from TSettleRelationGrid Where JBillID not in (Select JID from " & asBillNames(iCount) & ")"
                            sSqlCmd = sSqlCmd & " Delete from TSettleJointSaleGrid Where JBillID not in (Select JID from " & asBillNames(iCount) & ")"
                        End If
                        If asBillNames(iCount) = "TSaveCardSaleBill" Then '组合卡销售单删除分构成单
                            sSqlCmd = sSqlCmd & " Delete from TSaveCardSaleCollGrid Where JBillID not in (Select JID from " & asBillNames(iCount) & ")"
                        End If
                        If asBillNames(iCount) = "TPayCollectBill" Then '预收付列表
                            sSqlCmd = sSqlCmd & " Delete from TPayCollectAccGrid Where JBillID not in (Select JID from " & asBillNames(iCount) & ")"
                            sSqlCmd = sSqlCmd & " Delete from TPayCollectGoodsGrid Where JBillID not in (Select JID from " & asBillNames(iCount) & ")"
                        End If

                    ElseIf Right(asBillNames(iCount), 3) = "Acc" Then
                        ' Base ledger tables are deleted only when there is no cutoff, and
                        ' TBankAcc never is. The Hist table is always cut by the month filter. For
                        ' example, with iYearMonth 0, TStockAcc and TStockAccHist are both
                        ' emptied, while only TBankAccHist is emptied for TBankAcc.
                        If iYearMonth = 0 Then
                            If asBillNames(iCount) <> "TBankAcc" Then
                                sSqlCmd = sSqlCmd & " Delete from " & asBillNames(iCount) & sAccTableName
                            End If
                        End If
                        sSqlCmd = sSqlCmd & " Delete from " & asBillNames(iCount) & "Hist" & sAccTableName
                    Else
                        sTableName = asBillNames(iCount)
                        Select Case sTableName
                            ' The history header rows are cut by the JBillDate cutoff first; its
                            ' history grids are then trimmed to the JBillIDs still left in
                            ' TPosBillHist.
                            Case "TPosBillHist"
                                sSqlCmd = sSqlCmd & " Delete from " & asBillNames(iCount) & sBackCmd

                                sSqlCmd = sSqlCmd & " Delete from TPosGridHist Where JBillID not in (Select JBillID from " _
                                                   & asBillNames(iCount) & ")"
                                '收银收据
                                sSqlCmd = sSqlCmd & " Delete from TPosCollectGridHist Where JBillID not in (Select JBillID from " _
                                                   & asBillNames(iCount) & ")"
                            ' Uses the same JBillDate cutoff as the bill tables.
                            Case "TMemberCardClearIntegral"
                                sSqlCmd = sSqlCmd & " Delete from " & asBillNames(iCount) & sBackCmd

                            Case "TSaleTaxHist"
                                ' This table is filtered on JDate rather than JBillDate; with no cutoff every row goes.
                                sSqlCmd = sSqlCmd & " Delete from TSaleTaxHist" & Replace(sBackCmd, "JBillDate", "JDate")

                            ' Every other name, such as TInformText or TUserLog, is emptied
                            ' completely whatever iYearMonth is.
                            Case Else
                                sSqlCmd = sSqlCmd & " Delete from " & asBillNames(iCount)
                        End Select
                    End If
                    ' Because each table's batch is run and reset here, sSqlCmd is empty when the
                    ' loop ends and the counter reset below starts a fresh batch.
                    If sSqlCmd <> "" Then
                        Call PRunTransCmd(sSqlCmd, 300)
                        sSqlCmd = ""
                    End If
                Next
                '单据编号置0
                Select Case iClearType
                    Case 3

                        If iYearMonth = 0 Then
                            sAccTableName = ""
                        Else
                            sAccTableName = " Where JYear*100+JMonthNO <" & iYearMonth
                        End If
                        sSqlCmd = sSqlCmd & " update TBillNumber set jbilllastno=0" & sAccTableName
                    Case 2

                        If iYearMonth = 0 Then
                            sAccTableName = ""
                        Else
                            sAccTableName = " Where JYear*100+JMonthNO <" & iYearMonth
                        End If
                        sSqlCmd = sSqlCmd & " update TAccBillNumber set jbilllastno=0" & sAccTableName
                End Select
                If sSqlCmd <> "" Then
                    Call PRunTransCmd(sSqlCmd, 240)
                End If
                ' Only reachable for clear types 2 and 3. Goods are checked after the bills are
                ' gone, so goods referenced only by deleted rows now count as unreferenced.
                If bDelGoods = True Then   '删除没有被引用的商品信息
                    Dim sCommand As String = "Delete TGoods where JID not in (Select JGoodsID from ("
                    ' The system catalog lists every table whose name starts with T (excluding tmp
                    ' names) that has a JGoodsID column. Each such table counts as a place where
                    ' goods are referenced.
                    Dim sConstaCmd As String = "select sysobjects.name from syscolumns left outer join sysobjects on sysobjects.id=syscolumns.id where syscolumns.name='JGoodsID' and syscolumns.id in (select id from sysobjects where name like 'T%' and name not like 'tmp%')"
                    Dim ds As New DataSet
                    ds = PSelectDSWithTransByCmd(sConstaCmd)
                    If ds.Tables(0).Rows.Count > 0 Then
                        For iCount = 0 To ds.Tables(0).Rows.Count - 1
                            ' Each table adds "Select JGoodsID from X group by JGoodsID union
                            ' all". The grouping keeps each table's part to distinct IDs before
                            ' the union.
                            sCommand = sCommand & "  Select JGoodsID from " & ds.Tables(0).Rows(iCount)("name") & "  group by JGoodsID union all  "
                        Next
                        ' The last 11 characters are the trailing "union all  " (9 letters plus 2
                        ' spaces). Cutting them leaves a valid union, which is then wrapped as
                        ' derived table s.
                        sCommand = Left(sCommand, sCommand.Length - 11) & ") as s group by JGoodsID)"
                        ' Uses the overload with the fixed 300-second timeout.
                        Call PRunTransCmd(sCommand)
                    End If
                End If
            End If
            ' Reached only when every batch above succeeded; until now no delete is visible to
            ' other sessions.
            objTrans.Commit()
        Catch ey As Exception
            ' Only a transaction begun here and not yet ended is rolled back (the connection may have failed to open).
            If Not objTrans Is Nothing AndAlso Not objTrans.Connection Is Nothing Then objTrans.Rollback()
            ' The full exception text is logged before the failure code replaces the result.
            objSystemLogic.PWriteErrorString(ey.ToString)
            iResult = 25026
            'TS 数据库清空账套失败,数据回滚
        Finally
            ' The connection is closed on both success and failure, so the next call must open it
            ' again.
            objConnection.Close()
        End Try
        Return iResult
    End Function
    '⌒AddEnd⌒

#Region "提供给创建数据库用,因为创建数据库时的事务是用命令执行的"
    ''' <summary>
    ''' 用于数据库,建表及存储过程用,不支持事务处理,也不能检查语法是否正确
    ''' </summary>
    ''' <param name="sCreStr"></param>
    ''' <remarks></remarks>
    Private Sub PRunCreCmd(ByVal sCreStr As String)
        ' No Transaction is assigned. SqlClient refuses such a command while a local transaction
        ' is pending on the connection, so this may only run when objTrans is not active. The
        ' timeout stays at the SqlCommand default.
        Dim cmdRun As New SqlClient.SqlCommand
        cmdRun.Connection = objConnection
        cmdRun.CommandText = sCreStr
        cmdRun.CommandType = CommandType.Text
        cmdRun.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' 用于数据库,建表及存储过程用,不支持事务处理,也不能检查语法是否正确
    ''' </summary>
    ''' <param name="sCreStr">命令字符串</param>
    ''' <param name="iTimeOut">连接超时时间</param>
    ''' <remarks></remarks>
    Private Sub PRunCreCmd(ByVal sCreStr As String, ByVal iTimeOut As Integer)
        Dim cmdRun As New SqlClient.SqlCommand
        cmdRun.Connection = objConnection
        cmdRun.CommandText = sCreStr
        ' Timeout in seconds from the caller: 600 for backup and 240 for restore in this class.
        cmdRun.CommandTimeout = iTimeOut
        cmdRun.CommandType = CommandType.Text
        cmdRun.ExecuteNonQuery()
    End Sub

#End Region

    ''' <summary>
    ''' 用于数据库,事务处理用
    ''' </summary>
    ''' <param name="sCreStr">命令字符串</param>
    ''' <remarks></remarks>
    Private Sub PRunTransCmd(ByVal sCreStr As String)
        ' Bound to objTrans, so the statement commits or rolls back with the rest of the clear;
        ' the timeout is fixed at 300 seconds.
        Dim cmdRun As New SqlClient.SqlCommand
        cmdRun.Connection = objConnection
        cmdRun.CommandText = sCreStr
        cmdRun.Transaction = objTrans
        cmdRun.CommandTimeout = 300
        cmdRun.CommandType = CommandType.Text
        cmdRun.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Same as the one-argument form except that the caller sets the timeout: 300 per table and 240
    ''' for the counter reset in PClearDBData.
    ''' </summary>
    Private Sub PRunTransCmd(ByVal sCreStr As String, ByVal iTimeOut As Integer)
        Dim cmdRun As New SqlClient.SqlCommand
        cmdRun.Connection = objConnection
        cmdRun.CommandText = sCreStr
        cmdRun.Transaction = objTrans
        cmdRun.CommandTimeout = iTimeOut
        cmdRun.CommandType = CommandType.Text
        cmdRun.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' 用于产生单号1
    ''' </summary>
    ''' <param name="sVTName">表名字</param>
    ''' <param name="sVCondition">条件</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PRunIntoID(ByVal sVTName As String, ByVal sVCondition As String) As Integer
        ' Reuses the shared adapter's SelectCommand only as a command holder, replacing whatever
        ' command it held before.
        objDataAdapter.SelectCommand = New SqlClient.SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        ' sVCondition is appended directly, so it must start with a space or be empty.
        ' ExecuteScalar returns the first column of the first row, so the table's column order
        ' decides the value.
        objDataAdapter.SelectCommand.CommandText = "Select Top 1 * From " + sVTName + sVCondition
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.Transaction = objTrans

        ' When no row matches, ExecuteScalar yields Nothing, which VB converts to 0 on return.
        Return objDataAdapter.SelectCommand.ExecuteScalar
    End Function
    '##############################################################################################
    '
    '   创建账套及删除帐用到的方法
    '
    '##############################################################################################
    Public Function PDropDataBase(ByVal sDBName As String) As Integer
        Dim ds As DataSet
        Dim iCount As Integer
        Dim iResult As Integer = 1 '返回值
        Dim sCreDBCmd As String
        Try
            ' The server-level connection string is used because the database being dropped cannot
            ' be the one connected to.
            objConnection.ConnectionString = sConString
            objConnection.Open()
            ' Sessions using the database are found in master..sysprocesses. Quotes in the name
            ' are doubled so the name stays one string literal.
            ds = PSelectDSNotByTrans("master..sysprocesses", " where dbid=db_id('" & Replace(sDBName, "'", "''") & "')")
            If Not ds Is Nothing Then
                If ds.Tables(0).Rows.Count > 0 Then
                    sCreDBCmd = ""
                    For iCount = 0 To ds.Tables(0).Rows.Count - 1
                        ' Produces a batch such as " Kill 53 Kill 61", one Kill per session, which
                        ' is run once outside any transaction.
                        sCreDBCmd = sCreDBCmd & " Kill " & ds.Tables(0).Rows(iCount)("Spid")
                    Next
                    PRunCreCmd(sCreDBCmd)
                End If
            End If
            ' Closing brackets in the name are doubled so the whole name stays inside one
            ' bracketed identifier.
            sCreDBCmd = "DROP DATABASE [" & Replace(sDBName, "]", "]]") & "]"
            PRunCreCmd(sCreDBCmd)
        Catch ex As Exception
            ' The failure code is also stored in the iDBID field, so it remains readable after the
            ' call.
            iDBID = -25010 '删除 数据库:%1失败
            iResult = iDBID
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iResult
    End Function

    '*******************************************************************************
    '函 数 名:Function PBackUpDataBase(ByVal sDBName As String, ByVal sFilePath As String, ByVal sPassword As String) As Integer
    '输入参数:sDBName=数据库名：sFilePath=备份文件路径：sPassword=备份密码
    '返 回 值:1：成功 -25011：失败
    '功能描述:该函数完成对指定数据库的备份
    '*******************************************************************************
    Public Function PBackUpDataBase(ByVal sDBName As String, ByVal sFilePath As String, ByVal sPassword As String) As Integer
        Dim iResult As Integer = 1 '返回值
        Dim sBackCmd As String
        Try
            ' String.Replace is case-sensitive, so the connection targets sDBName only if
            ' sConString contains the exact text "Master".
            objConnection.ConnectionString = sConString.Replace("Master", sDBName)
            objConnection.Open()
            ' Any existing file at the target path is deleted first, so the backup is written to a
            ' new file.
            If System.IO.File.Exists(sFilePath) = True Then
                System.IO.File.Delete(sFilePath)
            End If
            ' The stored procedure CShrinkNBackup receives the name, path and password as quoted
            ' literals, with single quotes doubled.
            sBackCmd = "exec CShrinkNBackup '" & Replace(sDBName, "'", "''") & "', '" & Replace(sFilePath, "'", "''") & "', '" & Replace(sPassword, "'", "''") & "'"
            ' The backup gets a 600-second timeout, longer than any other command in this class.
            PRunCreCmd(sBackCmd, 600)
        Catch exp As Exception
            iDBID = -25011
            iResult = iDBID
            PSqlExceptionHandle(exp.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iResult
    End Function

    '*******************************************************************************
    '函 数 名:Function PReStoreDataBase(ByVal sTagDBName As String, ByVal sSourDBName As String, ByVal sSoureFilePath As String, ByVal sTagFilePath As String, ByVal sPassword As String) As Integer
    '输入参数:sTagDBName=目标数据库名：sSoureFilePath=备份文件路径：sTagFilePath=根目录：sPassword=备份密码
    '返 回 值:1：成功 -25012：失败
    '功能描述:该函数把备份文件恢复到指定数据库
    '*******************************************************************************
    Public Function PReStoreDataBase(ByVal sTagDBName As String, ByVal sSourDBName As String, ByVal sSoureFilePath As String, ByVal sTagFilePath As String, ByVal sPassword As String) As Integer
        Dim iResult As Integer = 1 '返回值
        Dim sRestoreCmd As String
        Try
            objConnection.ConnectionString = sConString
            objConnection.Open()
            ' Sessions on the target database are killed first, because the restore with REPLACE
            ' needs the database free.
            Call PKillProcessID(sTagDBName)
            ' With an empty password the WITH clause omits the password option; otherwise it comes
            ' first in the clause.
            If sPassword = "" Then
                ' The logical files sFixName and sFixName_log are moved under sTagFilePath\DATA.
                ' For example, target "Acc01" with root "D:\Srv" gives D:\Srv\DATA\Acc01.mdf and
                ' .ldf, and REPLACE overwrites an existing database of that name.
                sRestoreCmd = "RESTORE DATABASE [" & Replace(sTagDBName, "]", "]]") & "] FROM DISK = '" & Replace(sSoureFilePath, "'", "''") & "' " & _
                         "WITH MOVE '" & Replace(sFixName, "'", "''") & "' TO '" & Replace(sTagFilePath, "'", "''") & "\DATA\" & Replace(sTagDBName, "'", "''") & ".mdf', " & _
                         "MOVE '" & Replace(sFixName, "'", "''") & "_log' TO '" & Replace(sTagFilePath, "'", "''") & "\DATA\" & Replace(sTagDBName, "'", "''") & ".ldf', REPLACE"
            Else
                sRestoreCmd = "RESTORE DATABASE [" & Replace(sTagDBName, "]", "]]") & "] FROM DISK = '" & Replace(sSoureFilePath, "'", "''") & "' " & _
                         "WITH  password ='" & Replace(sPassword, "'", "''") & "',MOVE '" & Replace(sFixName, "'", "''") & "' TO '" & Replace(sTagFilePath, "'", "''") & "\DATA\" & Replace(sTagDBName, "'", "''") & ".mdf', " & _
                         "MOVE '" & Replace(sFixName, "'", "''") & "_log' TO '" & Replace(sTagFilePath, "'", "''") & "\DATA\" & Replace(sTagDBName, "'", "''") & ".ldf', REPLACE"
            End If

            PRunCreCmd(sRestoreCmd, 240)
        Catch ex As Exception
            ' Only the returned value carries the code here; iDBID is left unchanged.
            iResult = -25012   '%1 的备份恢复失败
            PSqlExceptionHandle(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Expects objConnection to be open already, as both of its callers open it first.
    ''' </summary>
    Private Sub PKillProcessID(ByVal sTagDBName As String)
        Dim iCount As Integer
        Dim dsProcess As DataSet
        ' Sessions are read without a transaction, from master..sysprocesses, by database id.
        dsProcess = PSelectDSNotByTrans("master..sysprocesses", " where dbid=db_id('" & Replace(sTagDBName, "'", "''") & "')")
        If Not dsProcess Is Nothing Then
            If dsProcess.Tables(0).Rows.Count > 0 Then
                Dim sCreDBCmd As String = ""
                For iCount = 0 To dsProcess.Tables(0).Rows.Count - 1
                    sCreDBCmd = sCreDBCmd & " Kill " & dsProcess.Tables(0).Rows(iCount)("Spid")
                Next
                ' All Kill statements go in one batch; if any fails, the exception reaches the
                ' caller's Catch.
                PRunCreCmd(sCreDBCmd)
            End If
        End If
    End Sub
#Region "异常处理"
    '*******************************************************************************
    '函 数 名:Function PKillMasterProcess(ByVal sTagDBName As String) As Integer
    '输入参数:sTagDBName=数据库名
    '返 回 值:1：成功 -25023：失败
    '功能描述:该函数杀死master当中的数据库进程
    '*******************************************************************************
    Public Function PKillMasterProcess(ByVal sTagDBName As String) As Integer
        Dim iResult As Integer = 1
        Try
            ' The server-level connection string is used, as for drop and restore.
            objConnection.ConnectionString = sConString
            objConnection.Open()
            Call PKillProcessID(sTagDBName)

        Catch exp As Exception
            ' Any failure to read or kill sessions returns -25023 after the exception text is
            ' passed to PSqlExceptionHandle.
            iResult = -25023
            PSqlExceptionHandle(exp.ToString)

        Finally
            objConnection.Close()
        End Try

        Return iResult
    End Function
#End Region

End Class
