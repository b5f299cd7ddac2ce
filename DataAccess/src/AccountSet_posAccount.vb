' Upgrades the card database schema for count-based stored-value cards by adding opening and
' ending count columns to TSaveCard, a fill-count column to TSaveBill and a card-type column to
' TSaveCardClass, seeding each new column, then redefining view VSaveCard to expose them. Each
' statement goes to PRunTransCmd on its own, and the order matters because every UPDATE and the
' view refer to columns added just before.
Imports System.Data.SqlClient

Partial Public Class AccountSet

    ''' <summary>
    ''' SQL Server rejects adding a column that already exists, so these ALTER statements expect a
    ''' schema that does not yet have these columns.
    ''' </summary>
    Private Sub PAfterCreate2010_4_20100428()
        Dim StrCmd As String = ""

        ' A column added without a default holds NULL in existing rows, which is why each ADD is
        ' followed by an UPDATE that fills it.
        StrCmd = "ALTER TABLE TSaveCard" _
               & " ADD JOpenTimes DECIMAL (18,6) "
        PRunTransCmd(StrCmd)

        StrCmd = "ALTER TABLE TSaveCard" _
               & " ADD JEndTimes DECIMAL (18,6) "
        PRunTransCmd(StrCmd)

        ' Existing cards get an opening count of zero, so the ending count is in minus out. For a
        ' card with JInQty 10 and JOutQty 4, JEndTimes becomes 6.
        StrCmd = "UPDATE TSaveCard SET " _
               & " JOpenTimes=0,JEndTimes=JInQty-JOutQty "
        PRunTransCmd(StrCmd)
        '储值卡消费次和结余次qty

        StrCmd = "ALTER TABLE TSaveBill" _
               & " ADD JFillTimes DECIMAL (18,6) "
        PRunTransCmd(StrCmd)

        ' Existing bills are recorded as having filled no counts.
        StrCmd = "UPDATE TSaveBill SET " _
               & " JFillTimes = 0 "
        PRunTransCmd(StrCmd)
        '充值卡按次数充值

        StrCmd = "ALTER TABLE TSaveCardClass" _
               & " ADD JSaveCardType INT  "
        PRunTransCmd(StrCmd)

        ' Every existing card class starts as type 0, so no class is count-based until it is
        ' changed.
        StrCmd = "UPDATE TSaveCardClass SET " _
               & " JSaveCardType = 0 "
        PRunTransCmd(StrCmd)
        '1为按次数的储值卡

        StrCmd = "alter view VSaveCard       " _
               & "     as select TSaveCard.JID,TSaveCard.JSaveCardCode,TSaveCard.JSaveCardName,TSaveCard.JDeptID,          " _
               & "    JDeptName=case TSaveCard.JDeptID when 0 then '' else TDepartment.JClassName end,               " _
               & "       TSaveCard.JCardType,        " _
               & "    TSaveCard.JCardClassID,       " _
               & "    JCardClassName=isnull(TSaveCardClass.JClassName,''),       " _
               & "    TSaveCard.JPassword,TSaveCard.JCustomSex,               " _
               & "       CustomSexName =case TSaveCard.JCustomSex when 0 then '男' else '女' end,               " _
               & "       TSaveCard.JTele,TSaveCard.JBirthday,TSaveCard.JAddress,               " _
               & "       TSaveCard.JIdentityCode,TSaveCard.JOpenTimes,TSaveCard.JInQty,       " _
               & "    JOutQty=TSaveCard.JOutQty+case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutQty,0) else isnull(TmpSaveCardOut.JOutQty,0) end, " _
               & "    JEndTimes= JOpenTimes+ TSaveCard.JInQty- TSaveCard.JOutQty-case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutQty,0) else isnull(TmpSaveCardOut.JOutQty,0) end,             " _
               & " TSaveCard.JOpenAmt,TSaveCard.JInAmt,    " _
               & "    JOutAmt=TSaveCard.JOutAmt+case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutAmt,0) else isnull(TmpSaveCardOut.JOutAmt,0) end,    " _
               & "    JEndAmt=TSaveCard.JOpenAmt+TSaveCard.JInAmt-(TSaveCard.JOutAmt+case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutAmt,0) else isnull(TmpSaveCardOut.JOutAmt,0) end),         " _
               & "    TSaveCard.JEmail,            " _
               & "    TSaveCard.JHandleID, " _
               & "    JHandleName= case TSaveCard.JHandleID when 0 then '' else TEmployee.JEmpName end, " _
               & "     TSaveCard.JInputrID, " _
               & "    JUserCode = case TSaveCard.JInputrID when 0 then '' else TUser.JUserCode end, " _
               & "   JUserName= case TSaveCard.JInputrID when 0 then '' else TUser.JUserName end, " _
               & "     TSaveCard.JInputDate,        " _
               & "    TSaveCard.JPeriodLimitID,         " _
               & "    TSaveCard.JBeginDate,      " _
               & "    TSaveCard.JEndDate,        " _
               & "    TSaveCard.JMemo,        " _
               & "    TSaveCard.JMemCardID,      " _
               & "   TSaveCardClass.JSaveCardType,     " _
               & "    JMemCardCode =case TSaveCard.JMemCardID when 0 then '' else TMemberCard.JEmpCode end,         " _
               & "    TSaveCard.JStateID,               " _
               & "     JStateName=case TSaveCard.JStateID when 0 then '初始状态'             " _
               & "     when 1 then case when convert(char(10),TSaveCard.JEndDate, 102)>=convert(char(10),getdate(), 102) then '生效'else '失效' end           " _
               & "     when -1 then '停用' when -2 then '挂失' when -3 then '作废' else '' end                 " _
               & "      from TSaveCard             " _
               & "     left outer join                " _
               & "    (  select JSaveCardID,JOutQty=count(*),JOutAmt=sum(JGridAmt)      " _
               & "                from TPosGrid where JSaveCardID >0 and JSettlementID =(Select JID from TPosSettlement where JMarkID =1) group by JSaveCardID " _
               & "    )     " _
               & "            as TmpServiceSaveCardOut on TmpServiceSaveCardOut.JSaveCardID=TSaveCard.JID      " _
               & "  left outer join " _
               & "   (   select JSaveCardID,JOutQty=count(*),JOutAmt=sum(JCollectAmt)      " _
               & "          from TPosCollectGrid where JSaveCardID>0 and JSettlementID =(Select JID from TPosSettlement where JMarkID =1) group by JSaveCardID  " _
               & "   )  " _
               & "    as TmpSaveCardOut on TmpSaveCardOut.JSaveCardID=TSaveCard.JID       " _
               & "       left outer join TUser on TUser.JID=TSaveCard.JInputrID       " _
               & "    left outer join TDepartment on TDepartment.JID=TSaveCard.JDeptID     " _
               & "     left outer join TEmployee on TEmployee.JID=TSaveCard.JHandleID  " _
               & "  left outer join TSaveCardClass on TSaveCard.JCardClassID=TSaveCardClass.JID  " _
               & "  left outer join TMemberCard on TSaveCard.JMemCardID=TMemberCard.JID  "
        ' In the view, out quantity and out amount add the rows of the current open settlement
        ' (the TPosSettlement row with JMarkID 1) to the stored totals. These rows come from
        ' TPosGrid when system parameter 41018 is 10 and from TPosCollectGrid otherwise, and a
        ' card with no such rows adds 0 through isnull. For example, JOpenTimes 0, JInQty 10, a
        ' stored JOutQty of 3 and 2 pending rows give JOutQty 5 and JEndTimes 5. The settlement
        ' subquery must return at most one row. State 1 compares dates as yyyy.mm.dd strings, so a
        ' card ending today still shows as in effect.
        PRunTransCmd(StrCmd)

    End Sub

End Class
