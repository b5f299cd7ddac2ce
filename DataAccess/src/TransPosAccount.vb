Imports SystemShare
Imports System.Data.SqlClient

''' <summary>
''' Audits POS sales receipts into history tables and computes member loyalty points on top of the
''' inherited data-access state. PPOSBillAcc sets a shared busy flag and opens a transaction. Inside
''' it, the method purges duplicate receipts, loads the current period's receipts into oAllBillDS
''' through the sCon filter, credits parent cards, refreshes stored-value cards, writes bills, lines
''' and payments to "Hist" tables, then deletes the originals and commits.
''' PGetMemberIntegralByClient reads system parameters and passes them to PGetMemberIntegral, which
''' either reads a points view or recomputes every card's points in memory by amount, goods or
''' goods-class rule, adding scaled points from child cards. The inherited fields sCmdText,
''' iUpdateType, sCondition and objTrans are set immediately before each PUpdateByBuildCommand,
''' PUpdateByCmd or PDeleteNoTransByCmd call, because those calls read them.
''' </summary>
Public Class TransPosAccount
    Inherits TransAccount
    Implements ITransPosAccount
    Dim oBillDS As DataSet
    Dim oGridDS As DataSet
    ''' <summary>
    ''' Receipts selected for the current audit; filled by PAllPOSBillWriteAcc and later reshaped,
    ''' copied to history and deleted by PPOSBillAcc.
    ''' </summary>
    Dim oAllBillDS As DataSet
    Dim oAllGridDS As DataSet
    Dim oAllCollectDS As DataSet

    ''' <summary>
    ''' Period filter text beginning with " Where", built in PPOSBillAcc and read by
    ''' PAllPOSBillWriteAcc and PUpdateIntegral, which appends further conditions to it.
    ''' </summary>
    Private sCon As String

    ''' <summary>
    ''' POS销售小票审核
    ''' </summary>
    Public Function PPOSBillAcc(ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransPosAccount.PPOSBillAcc
        ' Starts at 1; becomes a negative code on failure, or the number of audited receipts once
        ' PAllPOSBillWriteAcc succeeds.
        PPOSBillAcc = 1
        Dim i As Integer
        ' A negative result from PBuildString is passed back unchanged and nothing touches the
        ' database.
        i = PBuildString(iDALPara)
        If i < 0 Then
            PPOSBillAcc = i
            Exit Function
        End If

        ' The shared flag blocks a second audit while one runs: that call returns -25221 at once,
        ' and the Finally block below clears the flag for the running call.
        If MiddleLayerPara.bPOSBillAcc = True Then
            PPOSBillAcc = -25221
            Exit Function
        Else
            objConnection.Open()
            objTrans = objConnection.BeginTransaction
            Try
                MiddleLayerPara.bPOSBillAcc = True
                ' Four statements run as one batch: drop receipts already present in TPosBillHist
                ' with equal key columns, keep only the lowest JID among identical TPosBill rows
                ' (JID 7, 9 and 12 alike leaves 7), then drop grid and payment lines whose bill is
                ' gone. The orphan deletes must come last to catch lines of bills removed by the
                ' first two.
                sCmdText = "delete TPosbill where (select count(*) from TPosBillHist as a where JBillDate" _
                 & "=TPosBill.JBillDate " _
                 & " and JStockID=TPosBill.JStockID and JMachineID=TPosBill.JMachineID and JSequenceID=TPosBill.JSequenceID " _
                 & " and JInputrID=TPosBill.JInputrID and JCustomID=TPosBill.JCustomID and JBillAmt=TPosBill.JBillAmt " _
                 & " and JHandleID=TPosBill.JHandleID)>0 ; " _
                 & " delete TPosbill where JID<>(select min(JID) from TPosBill as a where JBillDate" _
                 & "=TPosBill.JBillDate " _
                 & " and JStockID=TPosBill.JStockID and JMachineID=TPosBill.JMachineID and JSequenceID=TPosBill.JSequenceID " _
                 & " and JInputrID=TPosBill.JInputrID and JCustomID=TPosBill.JCustomID and JBillAmt=TPosBill.JBillAmt " _
                 & " and JHandleID=TPosBill.JHandleID) ;" _
                 & "delete TPosGrid where JBillID not in (select JID from TPosBill) " _
                 & " delete TPosCollectGrid where JBillID not in (select JID from TPosBill) "

                ' Runs inside objTrans, so the purge is rolled back together with everything else
                ' if a later step throws.
                PDeleteNoTransByCmd()

                ' Year and month are folded into one number, year*100+month, so month 12 of one
                ' year ranks below month 1 of the next; receipts from the current month onward are
                ' selected.
                sCon = " Where (year(JBillDate)*100+ Month(JBillDate)) >= " + CStr(iCurrYear * 100 + iCurrMonth)
                ' Loads the filtered TPosBill rows into oAllBillDS and yields their count, or
                ' -25223 when nothing matches.
                PPOSBillAcc = PAllPOSBillWriteAcc("TPos")

                ' Leaving here still runs the Finally block, which closes the connection and
                ' clears the busy flag.
                If PPOSBillAcc < 0 Then
                    Exit Function
                End If

                '累计POS刷卡积分
                PUpdateIntegral(sCon)
                '更新储值卡金额
                PUpdateSaveCardValue()

                Dim oMergeDS As DataSet
                Dim oMergeGridDS As DataSet
                Dim oMergeCollectDS As DataSet
                '转换表结构
                oMergeDS = PMergePOSBillDS(oAllBillDS)

                ' Appending "Hist" to the table name makes the following write go to the history
                ' table rather than the source table.
                oMergeDS.Tables(0).TableName = oMergeDS.Tables(0).TableName & "Hist"
                '将已审核的数据插入历史表中
                PUpdateByBuildCommand(oMergeDS)

                ' Lines are chosen through the same period subquery on TPosBill, after the purge,
                ' so lines of removed receipts are not copied.
                oAllGridDS = PSelectDS("TPosGrid", " Where JBillID in (select JID from TPosBill" & sCon & ")")
                oMergeGridDS = PMergeDS(oAllGridDS)
                oMergeGridDS.Tables(0).TableName = oMergeGridDS.Tables(0).TableName & "Hist"

                PUpdateByBuildCommand(oMergeGridDS)

                '将支付信息数据插入历史表中
                oAllCollectDS = PSelectDS("TPosCollectGrid", " Where JBillID in (select JID from TPosBill" & sCon & ")")
                ' Payment lines are optional; the history copy and the later deletion are both
                ' skipped when none exist.
                If oAllCollectDS.Tables(0).Rows.Count > 0 Then
                    oMergeCollectDS = PMergeDS(oAllCollectDS)
                    oMergeCollectDS.Tables(0).TableName = oMergeCollectDS.Tables(0).TableName & "Hist"
                    PUpdateByBuildCommand(oMergeCollectDS)
                End If

                '删除已审核的数据
                PDelDSRecord(oAllBillDS)
                ' The inherited update mode and condition are reset before each deletion write
                ' because PUpdateByBuildCommand reads them and earlier calls may have changed
                ' them.
                iUpdateType = 5
                sCondition = ""
                PUpdateByBuildCommand(oAllBillDS)

                PDelDSRecord(oAllGridDS)
                iUpdateType = 5
                sCondition = ""
                PUpdateByBuildCommand(oAllGridDS)

                If oAllCollectDS.Tables(0).Rows.Count > 0 Then
                    PDelDSRecord(oAllCollectDS)
                    iUpdateType = 5
                    sCondition = ""
                    PUpdateByBuildCommand(oAllCollectDS)
                End If
                ' Reached only if every step succeeded; bills, lines and payments move to history
                ' in one unit.
                objTrans.Commit()

            Catch SqlEx As Exception
                ' Any exception, not only SQL errors, maps to -25113, is logged, and rolls back
                ' the purge and all copies and deletions.
                iDBID = -25113
                PPOSBillAcc = iDBID
                PSqlExceptionHandle(SqlEx.ToString)
                objTrans.Rollback()
            Finally
                objConnection.Close()
                ' Cleared in Finally so a failed audit does not block later ones.
                MiddleLayerPara.bPOSBillAcc = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' 转换表结构
    ''' </summary>
    ''' <param name="oSourceDS">已审核的原始销售小票记录</param>
    ''' <returns>转换完后的数据集，跟销售小票表结构相同</returns>
    Protected Function PMergePOSBillDS(ByVal oSourceDS As DataSet) As DataSet
        Dim oDestDS As New DataSet
        ' The columns are added to the caller's table itself, so oAllBillDS gains them too;
        ' calling this twice on the same DataSet throws because the names already exist.
        oSourceDS.Tables(0).Columns.Add("JBillID", Type.GetType("System.Int32"))
        oSourceDS.Tables(0).Columns.Add("JAccJID", Type.GetType("System.Int32"))
        oSourceDS.Tables(0).Columns.Add("JACCCostJID", Type.GetType("System.Int32"))

        Dim oRow As DataRow
        Dim oSourceRow() As DataRow
        Dim i As Integer


        ' Clone copies the widened schema, including the three new columns, but no rows.
        oDestDS = oSourceDS.Clone
        oSourceRow = oSourceDS.Tables(0).Select
        ' Each row's original key moves to JBillID and JID becomes DBNull; for example, a receipt
        ' with JID 15 becomes a row with JBillID 15, JAccJID 0, JACCCostJID 0 and no JID.
        For i = 0 To oSourceRow.Length - 1
            oRow = oDestDS.Tables(0).NewRow
            oRow.ItemArray = oSourceRow(i).ItemArray
            oRow("JBillID") = oRow("JID")
            oRow("JAccJID") = 0
            oRow("JACCCostJID") = 0
            oRow("JID") = DBNull.Value
            oDestDS.Tables(0).Rows.Add(oRow)
        Next
        Return oDestDS
    End Function

    ''' <summary>
    ''' Copies in/out quantities, amounts and the end amount from the VSaveCard view onto TSaveCard
    ''' rows with the same JID, then writes every TSaveCard row back with update mode 5; cards
    ''' absent from the view keep their values.
    ''' </summary>
    Private Sub PUpdateSaveCardValue()
        Dim ds As DataSet
        Dim dsStroed As DataSet
        ds = PSelectDS("VSaveCard", "")
        dsStroed = PSelectDS("TSaveCard", "")
        If Not dsStroed Is Nothing Then
            Dim drv() As DataRow
            If dsStroed.Tables(0).Rows.Count > 0 Then
                For Each tdr As DataRow In dsStroed.Tables(0).Rows
                    ' Only the first matching view row is used.
                    drv = ds.Tables(0).Select("JID =" & CStr(tdr("JID")))
                    If drv.Length > 0 Then
                        tdr("JInQty") = drv(0)("JInQty")
                        tdr("JInAmt") = drv(0)("JInAmt")
                        tdr("JOutQty") = drv(0)("JOutQty")
                        tdr("JOutAmt") = drv(0)("JOutAmt")
                        tdr("JEndAmt") = drv(0)("JEndAmt")

                    End If
                Next
                iUpdateType = 5
                sCondition = ""
                PUpdateByBuildCommand(dsStroed)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Selects the period's receipts into oAllBillDS through the inherited sVTableName; an absent
    ''' result and an empty result both give -25223, otherwise the row count.
    ''' </summary>
    Private Function PAllPOSBillWriteAcc(ByVal sName As String) As Integer
        PAllPOSBillWriteAcc = 1

        ' For "TPos" the source table becomes "TPosBill".
        sVTableName = sName & "Bill"

        oAllBillDS = PSelectDS(sVTableName, sCon)

        If oAllBillDS Is Nothing Then
            PAllPOSBillWriteAcc = -25223
            Exit Function
        Else
            If oAllBillDS.Tables(0).Rows.Count = 0 Then
                PAllPOSBillWriteAcc = -25223
                Exit Function
            End If
        End If

        PAllPOSBillWriteAcc = oAllBillDS.Tables(0).Rows.Count


    End Function

    ''' <summary>
    ''' Executes sCmdText as a non-query on the adapter's select command, bound to objConnection and
    ''' objTrans; the connection must be open and the transaction begun before this is called.
    ''' </summary>
    Private Sub PDeleteNoTransByCmd()
        objDataAdapter.SelectCommand = New SqlCommand
        objDataAdapter.SelectCommand.Connection = objConnection
        objDataAdapter.SelectCommand.CommandText = sCmdText
        objDataAdapter.SelectCommand.CommandType = CommandType.Text
        objDataAdapter.SelectCommand.Transaction = objTrans
        objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
        objDataAdapter.SelectCommand.ExecuteNonQuery()

    End Sub

    '累计POS消费积分(为消费记录和积分明细表提供数据)
    Private Sub PUpdateIntegral(ByVal sCon As String)
        Dim dsSys As DataSet
        ' The two rows come back in JID order: the first JPara is the level mode and the second,
        ' divided by 1000, is the rate passed to parent cards (for example, 50 gives 0.05).
        dsSys = PSelectWithTrans("Select * from TSystemPara Where JID in (41029,41030) Order By JID")

        Dim dLevelRate As Decimal
        Dim iLevelID As Integer
        If dsSys.Tables(0).Rows.Count > 0 Then
            iLevelID = CInt(dsSys.Tables(0).Rows(0).Item("JPara"))
            dLevelRate = CDec(dsSys.Tables(0).Rows(1).Item("JPara") / 1000)
        End If

        ' With no parameter rows iLevelID stays 0 and no points are passed to parents.
        If iLevelID > 0 Then
            '累计当期积分
            '积分明细表(消费记录)
            Dim dsPosBill As DataSet
            ' sCon already starts with " Where", so the extra condition limits this to receipts
            ' with a member card.
            dsPosBill = PSelectWithTrans("Select * from TPosBill" & sCon & " and JCustomID >0")
            For Each td As DataRow In dsPosBill.Tables(0).Rows
                ' Each receipt's own JIntegral is the amount passed up the parent chain.
                PLevelMemberIntegral(iLevelID, dLevelRate, td("JCustomID"), td("JIntegral"), td("JBillDate"), td("JInputrID"))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Looks up the card's parent and, for mode 1 or 2, inserts a TMemberLevelIntegral row
    ''' crediting the parent with points times rate. Mode 2 calls itself once more as mode 1 for the
    ''' parent's parent, using the already-scaled points. For example, 100 points at rate 0.05 give
    ''' the parent 5 and the grandparent 0.25.
    ''' </summary>
    Private Sub PLevelMemberIntegral(ByVal iLevelID As Integer, ByVal dLevelRate As Decimal, ByVal iMemberCardID As Integer, ByVal dIntegral As Decimal, ByVal dBillDate As Date, ByVal iInputrID As Integer)
        Dim dsSel As DataSet
        dsSel = PSelectWithTrans("Select JID,JMemParentID from TMemberCard Where JID =" & iMemberCardID)
        If dsSel.Tables(0).Rows.Count = 0 Then
            Exit Sub
        Else
            Dim iParentID As Integer
            ' A card whose JMemParentID is 0 stops the chain, and nothing is inserted for it.
            iParentID = dsSel.Tables(0).Rows(0).Item("JMemParentID")
            Select Case iLevelID
                Case 0  'None
                Case 1, 2  '一级或两级累计
                    If iParentID > 0 Then
                        Dim dMemberIntegral As Decimal
                        ' With a zero rate the credited points stay 0, but the row is still
                        ' inserted.
                        If dLevelRate <> 0 Then
                            ' Format rounds to four decimals as text, and the result converts back
                            ' to Decimal on assignment.
                            dMemberIntegral = Format(dIntegral * dLevelRate, "0.0000")
                        End If

                        ' The values are positional: bill date, card, parent card, credited
                        ' points, rate, inputter.
                        sCmdText = "Insert into TMemberLevelIntegral values ('" & Format(dBillDate, "yyyy-MM-dd HH:mm:ss") & "'," & iMemberCardID & "," & iParentID & "," & dMemberIntegral & "," & dLevelRate & "," & iInputrID & ")"
                        Me.PUpdateByCmd()
                        If iLevelID = 2 Then '如果是2级，则循环操作
                            Me.PLevelMemberIntegral(iLevelID - 1, dLevelRate, iParentID, dMemberIntegral, dBillDate, iInputrID)
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' 获取会员积分
    ''' </summary>
    ''' <param name="sSeleCon">处理条件</param>
    Public Function PGetMemberIntegralByClient(ByVal sSeleCon As String, ByVal iDALPara() As Integer) As DataSet Implements ITransPosAccount.PGetMemberIntegralByClient
        ' The result stays Nothing when PBuildString fails or any exception occurs.
        PGetMemberIntegralByClient = Nothing

        Dim i As Integer
        i = PBuildString(iDALPara)
        If i < 0 Then
            Exit Function
        End If

        objConnection.Open()
        objTrans = objConnection.BeginTransaction
        Try
            Dim dsSys As DataSet
            ' The rows are read in JID order: the first picks the amount rule (1 means totalled
            ' amounts), the second the level mode, and the third divided by 1000 gives the rate
            ' for child points.
            dsSys = PSelectWithTrans("Select * from TSystemPara Where JID in (41028,41029,41030) Order By JID")

            Dim iInteBySumAmt As Integer
            Dim iLevelIntegralID As Integer
            Dim dInteRate As Decimal
            ' With no rows all three stay 0, so PGetMemberIntegral reads the VMemberCardIntegral
            ' view directly.
            If dsSys.Tables(0).Rows.Count > 0 Then
                iInteBySumAmt = CInt(dsSys.Tables(0).Rows(0).Item("JPara"))
                iLevelIntegralID = CInt(dsSys.Tables(0).Rows(1).Item("JPara"))
                dInteRate = CDec(dsSys.Tables(0).Rows(2).Item("JPara") / 1000)
            End If

            PGetMemberIntegralByClient = PGetMemberIntegral(iLevelIntegralID, iInteBySumAmt, dInteRate, sSeleCon)

            objTrans.Commit()
        Catch SqlEx As Exception
            objTrans.Rollback()
            ' The error code goes only to iDBID; the returned DataSet stays Nothing.
            iDBID = -25003
            PSqlExceptionHandle(SqlEx.ToString)
        Finally
            objConnection.Close()
        End Try

    End Function
    ''' <summary>
    ''' 获取会员积分
    ''' </summary>
    Private Function PGetMemberIntegral(ByVal iLevelIntegralID As Integer, ByVal iInteBySumAmt As Integer, ByVal dInteRate As Decimal, ByVal sMemberCon As String) As DataSet
        Dim dsMember As New DataSet
        ' Recomputed points are added into this column of each card row.
        Dim sInteFieldName As String = "JCurrentInQty"
        Dim sVTableName As String
        ' The goods column holding points per unit, used by the quantity rule.
        Dim sGoodsInteFieldName As String = "JPosIntegral"
        ' Mode 0 returns precomputed view rows; modes 1 and 2 rebuild points in memory from raw
        ' receipts.
        Select Case iLevelIntegralID
            Case 0 '按会员
                If iInteBySumAmt = 1 Then
                    sVTableName = "VMemberCardIntegral1"
                Else
                    sVTableName = "VMemberCardIntegral"
                End If
                dsMember = PSelectWithTrans("Select * from " & sVTableName & sMemberCon)
            Case 1, 2
                Dim dsSource As DataSet
                Dim dsMemberClass As DataSet
                Dim dsGoods As DataSet
                Dim dsPosBill As DataSet
                Dim dsPosGrid As DataSet
                Dim dsInteWay As DataSet
                Dim dsSecMember As DataSet
                Dim dBasicInteAmt As Decimal
                Dim dBasicIntegral As Decimal

                sVTableName = "VMemberCardIntegral2"
                ' A single-row probe checks whether any card matches the filter before the full
                ' computation; an empty or missing result is returned as is.
                dsMember = PSelectWithTrans("Select top 1 * from " & sVTableName & sMemberCon)
                If dsMember Is Nothing Then
                    Return dsMember
                ElseIf dsMember.Tables(0).Rows.Count = 0 Then
                    Return dsMember
                End If

                ' All cards are loaded regardless of the filter, because a parent's points depend
                ' on its children's rows.
                dsSource = PSelectWithTrans("Select * from " & sVTableName)
                If dsSource Is Nothing Then
                    Return dsMember
                End If

                dsMemberClass = PSelectWithTrans("Select JID,JIntegralID from TMemberCardClass")
                If dsMemberClass Is Nothing Then
                    Return dsMember
                End If


                ' Only goods with a nonzero per-unit point value can contribute under the quantity
                ' rule.
                dsGoods = PSelectWithTrans("Select JID," & sGoodsInteFieldName & " from TGoods where " & sGoodsInteFieldName & "<>0")
                If dsGoods Is Nothing Then
                    Return dsMember
                End If

                dsPosBill = PSelectWithTrans("Select JID,JCustomID,JBillAmt from TPosBill where JCustomID>0")
                If dsPosBill Is Nothing Then
                    Return dsMember
                End If

                ' Grid lines with their goods class; a null class divisor becomes 0.
                dsPosGrid = PSelectWithTrans(" Select JBillID,JGoodsID,JGridQty,JTransRate,JClassIntegral=isnull(JClassIntegral,0),JGridAmt,TGoods.JClassID from TPosGrid " _
                    & "left outer join TGoods on TGoods.JID=TPosGrid.JGoodsID " _
                    & "left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID order by TGoods.JClassID ")
                If dsPosGrid Is Nothing Then
                    Return dsMember
                End If
                dsPosGrid.Tables(0).TableName = "TPosGrid"
                Dim sGoodsClass As String

                ' For cards whose class uses rule 3, this yields one row per card and goods class:
                ' total line amount divided by the class divisor, or 0 when the divisor is 0 or
                ' null. For example, 250 spent in a class with divisor 50 gives 5.
                sGoodsClass = "select " _
                & "        TPosBill.JCustomID, " _
                & "    JCurrentInQty=case isnull(TBasicSort.JClassIntegral,0) " _
                & " when 0 then 0" _
                & " else isnull(sum(TPosGrid.JGridAmt),0)/TBasicSort.JClassIntegral" _
                & " end" _
                & " from TPosGrid " _
                & "         left outer join TPosBill on TPosBill.JID=TPosGrid.JBillID " _
                & "       left outer join TMemberCard on TMemberCard.JID=TPosBill.JCustomID " _
                & " left outer join TMemberCardClass on TMemberCardClass.JID=TMemberCard.JCardClassID  " _
                & "  left outer join TGoods on TGoods.JID=TPosGrid.JGoodsID  " _
                & " left outer join  TBasicSort on TBasicSort.JID=TGoods.JClassID   " _
                & "  where TPosBill.JCustomID>0 and TMemberCardClass.JIntegralID=3 " _
                & " group by  TPosBill.JCustomID, TGoods.JClassID,TBasicSort.JClassIntegral  "
                dsSecMember = PSelectWithTrans(sGoodsClass)
                If dsSecMember Is Nothing Then
                    Return dsMember
                End If
                dsSecMember.Tables(0).TableName = "TClassIntegral"

                ' The first TIntegralInfo1 row supplies points per spending unit; if it is missing
                ' or its JAmt is 0, both stay 0 and the amount rule yields nothing.
                dsInteWay = PSelectWithTrans("Select * from TIntegralInfo1")
                If dsInteWay Is Nothing Then
                    Return dsMember
                End If

                If dsInteWay.Tables(0).Rows.Count > 0 Then
                    If dsInteWay.Tables(0).Rows(0).Item("JAmt") <> 0 Then
                        dBasicIntegral = CDec(dsInteWay.Tables(0).Rows(0).Item("JIntegral"))
                        dBasicInteAmt = CDec(dsInteWay.Tables(0).Rows(0).Item("JAmt"))
                    End If
                End If

                Dim dChildInte As Decimal
                Dim iClassID As Integer
                Dim iChildClassID As Integer
                Dim drvChildN() As DataRow
                Dim dMemberIntegral As Decimal
                ' Each card's points come from its class's rule id (1 amount, 2 goods quantity, 3
                ' goods class) and are added to its JCurrentInQty.
                For Each dr As DataRow In dsSource.Tables(0).Rows
                    dMemberIntegral = 0
                    drvChildN = dsMemberClass.Tables(0).Select("JID=" & dr("JCardClassID"))
                    If drvChildN.Length > 0 Then
                        iClassID = drvChildN(0)("JIntegralID")
                    End If

                    Select Case iLevelIntegralID
                        Case 1
                            ' Mode 1 recurses through the card's whole subtree, scaling each
                            ' deeper level by the rate again.
                            dMemberIntegral = PLevelMemberIntegral(dsSource.Tables(0), sInteFieldName, dsMemberClass.Tables(0) _
                            , iClassID, dsGoods.Tables(0), sGoodsInteFieldName, dsPosBill.Tables(0) _
                            , dsPosGrid.Tables(0), dr("JID"), dInteRate, dBasicInteAmt, dBasicIntegral, iInteBySumAmt, iLevelIntegralID, dsSecMember)

                        Case 2
                            ' Mode 2 adds the card's own points to the sum of its direct
                            ' children's points times the rate; for example, own 40 and children
                            ' 100 and 60 at rate 0.1 give 56.
                            dMemberIntegral = Me.PCalMemberIntegral(iClassID, dsGoods.Tables(0), sGoodsInteFieldName _
                                , dsPosBill.Tables(0), dsPosGrid.Tables(0), dr("JID") _
                                , dBasicInteAmt, dBasicIntegral, iInteBySumAmt, dsSecMember)

                            Dim drvChild() As DataRow
                            drvChild = dsSource.Tables(0).Select("JMemParentID = " & dr("JID"))
                            Dim dSecIntegral As Decimal
                            dSecIntegral = 0
                            For Each drChild As DataRow In drvChild
                                dChildInte = 0
                                drvChildN = dsMemberClass.Tables(0).Select("JID=" & drChild("JCardClassID"))
                                If drvChildN.Length > 0 Then
                                    iChildClassID = drvChildN(0)("JIntegralID")
                                End If
                                dChildInte = PCalMemberIntegral(iChildClassID, dsGoods.Tables(0), sGoodsInteFieldName _
                                 , dsPosBill.Tables(0), dsPosGrid.Tables(0), drChild("JID") _
                                 , dBasicInteAmt, dBasicIntegral, iInteBySumAmt, dsSecMember)

                                dSecIntegral = dSecIntegral + (dChildInte * dInteRate)
                            Next
                            dMemberIntegral = dMemberIntegral + dSecIntegral
                    End Select
                    '累计会员积分
                    dr(sInteFieldName) = dr(sInteFieldName) + dMemberIntegral
                Next

                ' The full recomputed table is narrowed back to the caller's filter. Its schema is
                ' cloned first so the merge keeps the same columns.
                dsMember = dsSource.Clone
                If sMemberCon.Trim.Length > 0 Then
                    ' Dropping the first six characters turns " Where JID=5" into a DataTable
                    ' filter; this requires the condition to begin with exactly " Where".
                    sMemberCon = Mid(sMemberCon, 7)
                End If
                dsMember.Merge(dsSource.Tables(0).Select(sMemberCon))
                For Each dr As DataRow In dsMember.Tables(0).Rows
                    ' The ending balance is refreshed from the recomputed inflow minus the
                    ' outflow.
                    dr("JEndQty") = dr("JCurrentInQty") - dr("JCurrentOutQty")
                Next
        End Select
        ' Every mode ends here: rows are re-sorted by JEmpCode and the table is renamed
        ' VMemberCardIntegral, so callers see one table name whichever view was used.
        Dim dsCopy As DataSet = dsMember.Clone
        If dsMember.Tables.Count > 0 Then
            dsCopy.Merge(dsMember.Tables(0).Select("", "JEmpCode"))
            dsMember = dsCopy
            dsMember.Tables(0).TableName = "VMemberCardIntegral"
        End If

        Return dsMember

    End Function

    '当前会员累计积分计算
    Private Function PCalMemberIntegral(ByVal iIntegralID As Integer, ByVal oGoodsTable As DataTable _
        , ByVal sGoodsInteFieldName As String, ByVal oPosBillTable As DataTable, ByVal oPosGridTable As DataTable _
        , ByVal iParentID As Integer, ByVal dExpendAmt As Decimal, ByVal dExpendIntegral As Decimal _
        , ByVal iInteBySumAmt As Integer, ByVal oGoodsClassDS As DataSet) As Decimal
        ' Chooses the rule from the card class's rule id: 1 by spending amount, 2 by goods points
        ' times quantity, 3 by goods-class totals; any other id yields 0.
        PCalMemberIntegral = 0
        Select Case iIntegralID
            Case 1
                PCalMemberIntegral = PCurMemberIntegralByAmt(dExpendAmt, dExpendIntegral, oPosBillTable, iParentID, iInteBySumAmt)
            Case 2
                PCalMemberIntegral = PCurMemberIntegralByQty(oGoodsTable, sGoodsInteFieldName, oPosBillTable, oPosGridTable, iParentID)
            Case 3
                PCalMemberIntegral = PCurMemberIntegralByClass(iParentID, oGoodsClassDS)
        End Select
    End Function

    '级联方式计算会员积分
    Private Function PLevelMemberIntegral(ByRef oMemberTable As DataTable, ByVal sMeberInteFieldName As String, ByVal oMemberClassTable As DataTable _
        , ByVal iIntegralID As Integer, ByVal oGoodsTable As DataTable, ByVal sGoodsInteFieldName As String, ByVal oPosBillTable As DataTable, ByVal oPosGridTable As DataTable _
        , ByVal iParentID As Integer, ByVal dInteRate As Decimal, ByVal dExpendAmt As Decimal, ByVal dExpendIntegral As Decimal _
        , ByVal iInteBySumAmt As Integer, ByVal iLevelIntegralID As Integer, ByVal oGoodsClassDS As DataSet) As Decimal
        ' Recursive over the JMemParentID tree: a card's own points plus the rate times each
        ' child's full subtree total. With rate 0.1, A owns 10, child B owns 20, B's child C owns
        ' 30: C gives 30, B gives 23, A gives 12.3. Recursion stops only at cards without
        ' children, so parent links must not loop.
        Dim drvChildN() As DataRow
        Dim iClassID As Integer
        Dim dMemberIntegral As Decimal

        ' A zero id stands for the root call and contributes no points of its own.
        If iParentID > 0 Then
            dMemberIntegral = PCalMemberIntegral(iIntegralID, oGoodsTable, sGoodsInteFieldName _
        , oPosBillTable, oPosGridTable, iParentID _
        , dExpendAmt, dExpendIntegral, iInteBySumAmt, oGoodsClassDS)
        End If

        Dim drvChild() As DataRow
        drvChild = oMemberTable.Select("JMemParentID = " & iParentID.ToString)

        '统一下一级会员积分
        Dim dSecIntegral As Decimal
        dSecIntegral = 0
        Dim dChildInte As Decimal
        For Each drChild As DataRow In drvChild
            drvChildN = oMemberClassTable.Select("JID=" & drChild("JCardClassID"))
            If drvChildN.Length > 0 Then
                iClassID = drvChildN(0)("JIntegralID")
            End If
            dChildInte = PLevelMemberIntegral(oMemberTable, sMeberInteFieldName, oMemberClassTable _
                , iClassID, oGoodsTable, sGoodsInteFieldName, oPosBillTable, oPosGridTable, drChild("JID") _
                , dInteRate, dExpendAmt, dExpendIntegral, iInteBySumAmt, iLevelIntegralID, oGoodsClassDS)

            ' iIntegralID is this card's rule id, so child totals are added only when this card's
            ' class has a nonzero rule.
            If iIntegralID > 0 Then
                '比例 * 积分(二级计算)
                dSecIntegral = dSecIntegral + (dChildInte * dInteRate)
            End If
        Next
        Return dMemberIntegral + dSecIntegral
    End Function

    '按消费商品品类累计
    Private Function PCurMemberIntegralByClass(ByVal iMemberCardID As Integer, ByVal oGoodsClassDS As DataSet) As Decimal
        ' Sums the per-class rows computed for this card in the TClassIntegral table; cards
        ' without rows there get 0.
        PCurMemberIntegralByClass = 0
        Dim drv() As DataRow
        Dim dMemberCardInte As Decimal = 0
        Dim dr As DataRow
        Dim i As Integer
        drv = oGoodsClassDS.Tables(0).Select("JCustomID=" & iMemberCardID.ToString)

        For i = 0 To drv.Length - 1
            dr = drv(i)
            dMemberCardInte = dMemberCardInte + CDec(dr("JCurrentInQty"))
        Next
        Return dMemberCardInte
    End Function
    '按商品积分累计
    Private Function PCurMemberIntegralByQty(ByVal oGoodsTable As DataTable, ByVal sGoodsInteFieldName As String, ByVal oPosBillTable As DataTable, ByVal oPosGridTable As DataTable, ByVal iMemberCardID As Integer) As Decimal
        ' For each receipt of the card and each line whose goods carry points, adds quantity times
        ' goods points. A nonzero JTransRate multiplies the quantity first, so 3 units at rate 12
        ' count as 36.
        PCurMemberIntegralByQty = 0
        Dim drvG() As DataRow
        Dim drvB() As DataRow
        Dim drvP() As DataRow
        Dim dr As DataRow
        Dim drP As DataRow
        drvB = oPosBillTable.Select("JCustomID=" & iMemberCardID.ToString)
        For Each dr In drvB
            drvP = oPosGridTable.Select("JBillID=" & dr("JID"))
            For Each drP In drvP
                drvG = oGoodsTable.Select("JID=" & drP("JGoodsID"))
                If drvG.Length > 0 Then
                    If drP("JTransRate") = 0 Then
                        PCurMemberIntegralByQty = PCurMemberIntegralByQty + (drP("JGridQty") * drvG(0)(sGoodsInteFieldName))
                    Else
                        PCurMemberIntegralByQty = PCurMemberIntegralByQty + ((drP("JGridQty") * drP("JTransRate")) * drvG(0)(sGoodsInteFieldName))
                    End If
                End If
            Next
        Next
    End Function
    '按金额累计
    Private Function PCurMemberIntegralByAmt(ByVal dExpendAmt As Decimal, ByVal dExpendIntegral As Decimal, ByVal oPosBillTable As DataTable, ByVal iMemberCardID As Integer, ByVal bInteBySumAmt As Boolean) As Decimal
        ' A zero spending unit returns 0 before any division.
        PCurMemberIntegralByAmt = 0
        If dExpendAmt = 0 Then Return 0
        Dim drv() As DataRow
        Dim iMemberCardInte As Decimal = 0
        Dim dr As DataRow
        Dim i As Integer
        Dim dSumAmt As Decimal = 0
        drv = oPosBillTable.Select("JCustomID=" & iMemberCardID)
        ' The parameter is Boolean but receives an Integer, so any nonzero setting selects the
        ' totalled mode.
        If bInteBySumAmt = True Then '按累计金额计算
            For i = 0 To drv.Length - 1
                dr = drv(i)
                dSumAmt = dSumAmt + dr("JBillAmt")
            Next
            ' Totalled mode floors once over the sum, while the other branch floors each receipt.
            ' With unit 100, 2 points per unit and receipts of 150 and 80, totalled gives
            ' Int(2.3)*2=4 and per receipt gives 2+0=2.
            iMemberCardInte = Int(dSumAmt / dExpendAmt) * dExpendIntegral
        Else
            For i = 0 To drv.Length - 1
                dr = drv(i)
                iMemberCardInte = iMemberCardInte + Int(dr("JBillAmt") / dExpendAmt) * dExpendIntegral
            Next
        End If
        Return iMemberCardInte
    End Function
End Class
