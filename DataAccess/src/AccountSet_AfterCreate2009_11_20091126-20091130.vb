Partial  Public Class AccountSet
    Private Sub PAfterCreate2009_11_20091126()
        Dim sSql As String = ""

        sSql = "insert into topbottom values(1201,550,'备注2','备注2：',20,135,0,0,'') " & _
                "insert into topbottom values(1101,540,'备注2','备注2：',20,135,0,0,'') " & _
                "insert into topbottom values(1199,450,'备注2','备注2：',20,135,0,0,'') " & _
                "insert into topbottom values(1299,450,'备注2','备注2：',20,135,0,0,'') "
       
        Me.PRunTransCmd(sSql)

        sSql = "CREATE PROC CBatchSetSupplyDept " & _
            "	@SupClassID VARCHAR(1000) = '', " & _
            "	@DeptID VARCHAR(1000) AS SET NOCOUNT ON SET TRANSACTION ISOLATION LEVEL SERIALIZABLE BEGIN TRAN InsertSupplyDept " & _
            "	DECLARE @SQL VARCHAR(3000) " & _
            "	SET @SQL =  'INSERT TSupplyDept " & _
            "		SELECT SupClient, Department " & _
            "			FROM (SELECT s.JID SupClient, d.JID Department " & _
            "						FROM TSupClient s, TDepartment d " & _
            "							WHERE s.JFunctionID = 30700 " & _
            "'	" & _
            "	IF LTRIM(RTRIM(@SupClassID)) != '' " & _
            "		SET @SQL = @SQL + 'AND s.JClassID IN (' + @SupClassID + ') ' " & _
            "	SET @SQL = @SQL + 'AND d.JID IN (' + @DeptID + ') " & _
            "					) sd " & _
            "				WHERE CONVERT(VARCHAR(50), SupClient) + ''/'' + CONVERT(VARCHAR(50), Department) " & _
            "				NOT IN (SELECT CONVERT(VARCHAR(50), JSupplyID) + ''/'' + CONVERT(VARCHAR(50), JDeptID) FROM TSupplyDept)'" & _
            "	EXEC (@SQL) " & _
            "	IF @@ERROR != 0 " & _
            "		GOTO Error COMMIT TRAN InsertSupplyDept SET TRANSACTION ISOLATION LEVEL READ COMMITTED RETURN 1 Error: 	ROLLBACK TRAN InsertSupplyDept SET TRANSACTION ISOLATION LEVEL READ COMMITTED 	RETURN 0 "

        Me.PRunTransCmd(sSql)

        sSql = "INSERT TUserFunc VALUES (1, 30700, 35052) INSERT TUserGroupFunc VALUES (1, 30700, 35052) "

        Me.PRunTransCmd(sSql)

        sSql = "alter table tstockiobill add JCustomBillCode varchar(20) default '' "
        Me.PRunTransCmd(sSql)
        sSql = "update tstockiobill set JCustomBillCode='' "
        Me.PRunTransCmd(sSql)
        sSql = "alter table torderbill add JCustomBillCode varchar(20) default '' "
        Me.PRunTransCmd(sSql)
        sSql = "update torderbill set JCustomBillCode='' "
        Me.PRunTransCmd(sSql)
        sSql = "alter table tadjbill add JCustomBillCode varchar(20) default '' "
        Me.PRunTransCmd(sSql)
        sSql = "update tadjbill set JCustomBillCode='' "
        Me.PRunTransCmd(sSql)
        sSql = "alter table TInventTableBill add JCustomBillCode varchar(20) default '' "
        Me.PRunTransCmd(sSql)
        sSql = "update TInventTableBill set JCustomBillCode='' "
        Me.PRunTransCmd(sSql)
        sSql = "alter table TInvoiceBill add JCustomBillCode varchar(20) default '' "
        Me.PRunTransCmd(sSql)
        sSql = "update TInvoiceBill set JCustomBillCode='' "
        Me.PRunTransCmd(sSql)

        Dim bHaveFun As Boolean

        bHaveFun = (Me.PSelectDSWithTrans("sysobjects", " where name = 'VStockIOBillBrow'").Tables(0).Rows.Count > 0)
        If bHaveFun Then
            sSql = " Drop VIEW VStockIOBillBrow"
            Me.PRunTransCmd(sSql)
        End If

        sSql = " create View VStockIOBillBrow " & _
             "             as select " & _
       "                 TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate," & _
       "               JBillCode=case when  len(rtrim(ltrim(isnull(TStockIOBill.JCustomBillCode,''))))>0 then TStockIOBill.JCustomBillCode else   TStockIOBill.JBillCode end ," & _
       "       TStockIOBill.JSupClientID,JSupClientClassID=isnull(TSupClient.JClassID,0), " & _
       "       JSupClientClassName = isnull(TBasicSort.JClassName,''), " & _
       "                  JSupClientName = case TStockIOBill.JSupClientID when 0 then '' else TSupClient.JSupClientName end, " & _
       "             JGridQty=(select sum(JGridQty) from TStockIOGrid where TStockIOGrid.JBillID = TStockIOBill.JID)," & _
       "             TStockIOBill.JBillAmt, TStockIOBill.JHandleID, " & _
       "                 JEmpName =case TStockIOBill.JHandleID when 0 then '' else TEmployee.JEmpName end, " & _
       "                 TStockIOBill.JDeptID,JDeptName =case TStockIOBill.JDeptID when 0 then '' else TDepartment.JClassName end," & _
       "               TStockIOBill.JStockID,JStockName =case TStockIOBill.JStockID when 0 then '' else TStock.JClassName end, " & _
       "                 TStockIOBill.JMoveInStockID, " & _
       "                 JMoveInStockName =case TStockIOBill.JMoveInStockID when 0 then '' else TStockMove.JClassName end," & _
       "                TStockIOBill.JOperType,TStockIOBill.JPurchSaleMethod,TStockIOBill.JGridType, " & _
       "                 TStockIOBill.JSecondDeptID,TStockIOBill.JClientDisc," & _
       "                JSecondDeptName=case TStockIOBill.JSecondDeptID when 0 then '' else TDeptMove.JClassName end," & _
       "               TStockIOBill.JTransportID, " & _
       "                 JTransportName=case TStockIOBill.JTransportID when 0 then '' else JTransport.JSupClientName end," & _
       "             TStockIOBill.JEscrowAmt, " & _
       "              TStockIOBill.JUseID,                 TStockIOBill.JUseBillType," & _
       "         JRelationFrom =isnull(case when TStockIOBill.JUseBillType in (1301,1302,1303,1310,1304) then TOrderBill.JBillCode " & _
           " when TStockIOBill.JUseBillType in (1101,1299,1201,1199,1205,1203,1103,1102,1202,1104,1204,1106,1206,1108,1208,1109,1209) then TStockIOBillRela.JBillCode " & _
           " when TStockIOBill.JUseBillType in (1403) then TInventTableBill.JBillCode " & _
           " when TStockIOBill.JUseBillType in (1309,1311) then TContractBill.JBillCode end,'')," & _
       "         JUseState=case when TStockIOBill.JChkrID>0 then '已审' when TStockIOBill.JChkrID=0 then case when TStockIOBill.JUseID=-1 then '作废' else '' end end," & _
       "         TStockIOBill.JInputrID,JInputrName=TUser.JUserName, " & _
       "                 TStockIOBill.JChkrID, JChkrName = case TStockIOBill.JChkrID When 0 then '' else TUserChkrID.JUserName end," & _
       "               TStockIOBill.JRedKey,TStockIOBill.JMobile,TStockIOBill.JReceiverID,TStockIOBill.JMemo," & _
       "       JPayCollID=case when TStockIObill.JTransPortID>0  then 1 " & _
       "               when isnull(tpaycollectgrid.JUseID,0)>0 then  1 " & _
       "               when  isnull(tprecollect.JBillID,0)>0 then 1 " & _
       "              else 0 end ," & _
       "       JPayCollName = case when case when TStockIObill.JTransPortID>0  then 1 " & _
       "               when isnull(tpaycollectgrid.JUseID,0)>0 then  1 " & _
       "               when  isnull(tprecollect.JBillID,0)>0 then 1 " & _
       "              else 0 end >0 then '已收款' else'未收款' end " & _
       "         From TStockIOBill " & _
       "             LEFT OUTER JOIN TEmployee on TStockIOBill.JHandleID = TEmployee.JID " & _
       "                 LEFT OUTER JOIN TDepartment on TStockIOBill.JDeptID = TDepartment.JID " & _
       "                 LEFT OUTER JOIN TStock on TStockIOBill.JStockID = TStock.JID " & _
       "                 LEFT OUTER JOIN TStock as TStockMove on TStockIOBill.JMoveInStockID = TStockMove.JID " & _
       "                 LEFT OUTER JOIN TDepartment as TDeptMove on TStockIOBill.JSecondDeptID = TDeptMove.JID " & _
       "                 LEFT OUTER JOIN TUser on TStockIOBill.JInputrID = TUser.JID " & _
       "                 LEFT OUTER JOIN TUser as TUserChkrID on TStockIOBill.JChkrID = TUserChkrID.JID " & _
       "                 LEFT OUTER JOIN TSupClient on TStockIOBill.JSupClientID = TSupClient.JID " & _
       "           LEFT OUTER JOIN TSupClient as JTransport on TStockIOBill.JTransportID = JTransport.JID " & _
       "          LEFT OUTER JOIN TOrderBill on TStockIOBill.JUseID = TOrderBill.JID and TStockIOBill.JUseBillType = TOrderBill.JBillType " & _
       "         LEFT OUTER JOIN TStockIOBill as TStockIOBillRela on TStockIOBill.JUseID = TStockIOBillRela.JID and TStockIOBill.JUseBillType = TStockIOBillRela.JBillType " & _
       "         LEFT OUTER JOIN TContractBill on TStockIOBill.JUseID = TContractBill.JID and TStockIOBill.JUseBillType = TContractBill.JBillType " & _
       "         LEFT OUTER JOIN TInventTableBill on TStockIOBill.JUseID = TInventTableBill.JID and TStockIOBill.JUseBillType = TInventTableBill.JBillType " & _
       "         LEFT OUTER JOIN TBasicSort on TSupClient.JClassID=TBasicSort.JID " & _
       "       left outer join (select juseid,JUseBillType from tpaycollectgrid where JUseBillType=1201 group by juseid,JUseBillType) as tpaycollectgrid on tpaycollectgrid.JUseID = tstockiobill.JID " & _
       "        left outer join (select jbillid from tprecollect where jbilltype=1201 group by jbillid) as tprecollect on tprecollect.JBillID = tstockiobill.JID   "

        Me.PRunTransCmd(sSql)

        bHaveFun = (Me.PSelectDSWithTrans("sysobjects", " where name = 'VAdjBillBrow'").Tables(0).Rows.Count > 0)
        If bHaveFun Then
            sSql = " Drop VIEW VAdjBillBrow"
            Me.PRunTransCmd(sSql)
        End If

        sSql = " create View VAdjBillBrow " & _
         "         as select " & _
           "       TAdjBill.JID, " & _
           "       TAdjBill.JBillType, " & _
            "      TAdjBill.JBillDate, " & _
            "      JBillCode=case when  len(rtrim(ltrim(isnull(TAdjBill.JCustomBillCode,''))))>0 then TAdjBill.JCustomBillCode else  TAdjBill.JBillCode end ,  " & _
           "       TAdjBill.JSupClientID, " & _
            "      JSupClientName = case TAdjBill.JSupClientID when 0 then '' else TSupClient.JSupClientName end, " & _
            "      TAdjBill.JBillAmt, " & _
            "      TAdjBill.JHandleID, " & _
            "      JEmpName =case TAdjBill.JHandleID when 0 then '' else TEmployee.JEmpName end, " & _
            "      TAdjBill.JDeptID, " & _
            "      JDeptName =case TAdjBill.JDeptID when 0 then '' else TDepartment.JClassName end, " & _
            "      TAdjBill.JInputrID, " & _
            "      JInputrName=TUser.JUserName, " & _
            "      TAdjBill.JChkrID, " & _
            "      JChkrName = case TAdjBill.JChkrID When 0 then '' else TUserChkrID.JUserName end, " & _
            "      TAdjBill.JUseID, " & _
            "      TAdjBill.JMemo, " & _
            "     JUseState=case TAdjBill.JUseID when -1 then '作废' else '' end " & _
            "     From TAdjBill LEFT OUTER JOIN TEmployee on TAdjBill.JHandleID = TEmployee.JID " & _
            "     LEFT OUTER JOIN TDepartment on TAdjBill.JDeptID = TDepartment.JID  " & _
            "     LEFT OUTER JOIN TUser on TAdjBill.JInputrID = TUser.JID " & _
            "     LEFT OUTER JOIN TUser as TUserChkrID on TAdjBill.JChkrID = TUserChkrID.JID " & _
            "     LEFT OUTER JOIN TSupClient on TAdjBill.JSupClientID = TSupClient.JID "

        Me.PRunTransCmd(sSql)

        bHaveFun = (Me.PSelectDSWithTrans("sysobjects", " where name = 'VInventTableBillBrow'").Tables(0).Rows.Count > 0)
        If bHaveFun Then
            sSql = " Drop View VInventTableBillBrow"
            Me.PRunTransCmd(sSql)
        End If

        sSql = " create view VInventTableBillBrow " & _
         " as SELECT dbo.TInventTableBill.JID, dbo.TInventTableBill.JBillType, " & _
     "       dbo.TInventTableBill.JBillDate, " & _
     "       JBillCode=case when  len(rtrim(ltrim(isnull(TInventTableBill.JCustomBillCode,''))))>0 then TInventTableBill.JCustomBillCode else  TInventTableBill.JBillCode end, " & _
     "      dbo.TInventTableBill.JHandleID, " & _
     "       CASE TInventTableBill.JHandleID WHEN 0 THEN '' ELSE TEmployee.JEmpName END AS " & _
     "       JEmpName, dbo.TInventTableBill.JDeptID, " & _
     "       CASE TInventTableBill.JDeptID WHEN 0 THEN '' ELSE TDepartment.JClassName " & _
     "      END AS JDeptName, dbo.TInventTableBill.JStockID, " & _
     "       CASE TInventTableBill.JStockID WHEN 0 THEN '' ELSE TStock.JClassName END AS JStockName, " & _
     "      dbo.TInventTableBill.JInputrID, dbo.TUser.JUserName AS JInputrName, " & _
     "       dbo.TInventTableBill.JUseID, " & _
     "       CASE TInventTableBill.JUseID WHEN - 1 THEN '作废' ELSE '' END AS JUseState " & _
     "FROM dbo.TInventTableBill LEFT OUTER JOIN " & _
     "      dbo.TEmployee ON " & _
     "       dbo.TInventTableBill.JHandleID = dbo.TEmployee.JID LEFT OUTER JOIN " & _
     "     dbo.TDepartment ON " & _
     "       dbo.TInventTableBill.JDeptID = dbo.TDepartment.JID LEFT OUTER JOIN " & _
     "      dbo.TUser ON dbo.TInventTableBill.JInputrID = dbo.TUser.JID LEFT OUTER JOIN " & _
     "       dbo.TStock ON dbo.TInventTableBill.JStockID = dbo.TStock.JID "

        Me.PRunTransCmd(sSql)

        bHaveFun = (Me.PSelectDSWithTrans("sysobjects", " where name = 'VInvoiceBillBrow'").Tables(0).Rows.Count > 0)
        If bHaveFun Then
            sSql = " Drop View VInvoiceBillBrow"
            Me.PRunTransCmd(sSql)
        End If

        sSql = "create View VInvoiceBillBrow   " & _
            "               as select    " & _
            "                   TInvoiceBill.JID,       " & _
            "        TInvoiceBill.JBillType,       " & _
            "        TInvoiceBill.JCheckID, " & _
            "       TInvoiceBill.JBillDate,       " & _
            "       JBillCode=case when  len(rtrim(ltrim(isnull(TInvoiceBill.JCustomBillCode,''))))>0 then TInvoiceBill.JCustomBillCode else  TInvoiceBill.JBillCode end,   " & _
            "      TInvoiceBill.JDeptID,   " & _
            "       JDeptName =case TInvoiceBill.JDeptID when 0 then '' else TDepartment.JClassName end,       " & _
            "        TInvoiceBill.JSupClientID,JSupClientName = case TInvoiceBill.JSupClientID when 0 then '' else TSupClient.JSupClientName end,       " & _
            "        TInvoiceBill.JSheetNumber,                           " & _
            "                 TInvoiceBill.JGridType,       " & _
            "        JGridTypeName=case TInvoiceBill.JGridType when '3001' then '收据' " & _
            "        when '3002' then '普通票' when '3003' then '增值税发票' else '' end ,      " & _
            "         TInvoiceBill.JGridAmt,  " & _
            "          TInvoiceBill.JTaxAmt,  " & _
            "         TInvoiceBill.JBillAmt, " & _
            "                  TInvoiceBill.JUseID,  " & _
            "                   JWarningDate=dateadd(day,(select JPara from TSystemPara where TSystemPara.JID=41034),TInvoiceBill.JBillDate), " & _
            "        JUseState=case when TInvoiceBill.JChkrID>0 then '已审' when TInvoiceBill.JChkrID=0 then case when TInvoiceBill.JUseID=-1 then '作废' else '' end end," & _
            "          JCheckName=case  JCheckID when 0 then '未核销' else '已核销' end,   " & _
            "    TInvoiceBill.JHandleID,  " & _
            "                   JEmpName =case TInvoiceBill.JHandleID when 0 then '' else TEmployee.JEmpName end,  " & _
            "         TInvoiceBill.JInputrID,JInputrName=TUser.JUserName,  " & _
            "                    TInvoiceBill.JChkrID, JChkrName = case TInvoiceBill.JChkrID When 0 then '' else TUserChkrID.JUserName end,  " & _
            "                  TInvoiceBill.JMemo   " & _
            "        From TInvoiceBill    " & _
            "         LEFT OUTER JOIN TEmployee on TInvoiceBill.JHandleID = TEmployee.JID  " & _
            "                  LEFT OUTER JOIN TDepartment on TInvoiceBill.JDeptID = TDepartment.JID   " & _
            "                               LEFT OUTER JOIN TUser on TInvoiceBill.JInputrID = TUser.JID  " & _
            "                  LEFT OUTER JOIN TUser as TUserChkrID on TInvoiceBill.JChkrID = TUserChkrID.JID  " & _
            "                  LEFT OUTER JOIN TSupClient on TInvoiceBill.JSupClientID = TSupClient.JID " & _
            "   "

        Me.PRunTransCmd(sSql)

        bHaveFun = (Me.PSelectDSWithTrans("sysobjects", " where name = 'VMoveCarryOutStatus'").Tables(0).Rows.Count > 0)
        If bHaveFun Then
            sSql = " Drop VIEW VMoveCarryOutStatus"
            Me.PRunTransCmd(sSql)
        End If

        sSql = "create VIEW VMoveCarryOutStatus  " & _
                  "             as select VMoveOutBill.JID,VMoveOutBill.JBillType,VMoveOutBill.JBillDate,VMoveOutBill.JBillCode,  " & _
                  " 	VMoveOutBill.JDeptID,JDeptName=TDepartment.JClassName,VMoveOutBill.JStockID,JStockName=TStock.JClassName,  " & _
                  " 	VMoveOutBill.JSecondDeptID,JSecondDeptName=isnull(TSecondDepartment.JClassName,''),VMoveOutBill.JGoodsID,  " & _
                  " 	TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,  " & _
                  "     JUnit=case VMoveOutBill.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end,  " & _
                  "        VMoveOutBill.JMultiUnitID,VMoveOutBill.JMultiUnitText,VMoveOutBill.JTransRate,  " & _
                  "     VMoveOutBill.JGridPrice,  " & _
                  " 	JMoveOutQty=VMoveOutBill.JGridQty,JCarryOutQty=isnull(VMoveInBill.JGridQty,0),  " & _
                  " 	JBalanceQty=case when VMoveOutBill.JGridQty>=0 then case when VMoveOutBill.JGridQty>isnull(VMoveInBill.JGridQty,0)  " & _
                  " 	then VMoveOutBill.JGridQty-isnull(VMoveInBill.JGridQty,0) else 0 end else  " & _
                  " 	case when VMoveOutBill.JGridQty<isnull(VMoveInBill.JGridQty,0)  " & _
                  " 	then VMoveOutBill.JGridQty-isnull(VMoveInBill.JGridQty,0) else 0 end end,  " & _
                  "   VMoveOutBill.JPointsalePrice,  " & _
                  " 	JCarryOutStatus=case when VMoveOutBill.JGridQty>=0 then  " & _
                  " 	case when VMoveOutBill.JGridQty>isnull(VMoveInBill.JGridQty,0) then 0 else 1 end else   " & _
                  " 	case when VMoveOutBill.JGridQty<isnull(VMoveInBill.JGridQty,0) then 0 else 1 end end  " & _
                  " 	from (select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode,  " & _
                  " 	TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,TStockIOBill.JUseID,  " & _
                  " 	TStockIOGrid.JGoodsID,TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate,  " & _
                  "     JGridQty=sum(TStockIOGrid.JGridQty),JGridPrice=case sum(TStockIOGrid.JGridQty) when 0 then 0  " & _
                  "                          else round(sum(TStockIOGrid.JGridAmt)/sum(TStockIOGrid.JGridQty),6) end ,  " & _
                  "   JPointsalePrice= sum(TStockIOGrid.JPointsalePrice),jorderid  " & _
                  " 	from TStockIOBill  " & _
                  " 	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                  " 	group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode, jorderid, " & _
                  " 	TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,TStockIOBill.JUseID,TStockIOGrid.JGoodsID,  " & _
                  "     TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate  " & _
                  " 	having TStockIOBill.JBillType=1203 and TStockIOBill.JUseID>=0)  " & _
                  " 	as VMoveOutBill  " & _
                  " 	left outer join   " & _
                  " 	(select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID,  " & _
                  " 	JGridQty=sum(TStockIOGrid.JGridQty)  " & _
                  " 	from TStockIOBill   " & _
                  " 	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                  " 	group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID  " & _
                  " 	having TStockIOBill.JBillType=1103 and TStockIOBill.JUseBillType=1203 and TStockIOBill.JUseID>0)  " & _
                  " 	as VMoveInBill  " & _
                  " 	on VMoveInBill.JUseID=VMoveOutBill.JID and VMoveInBill.JGoodsID=VMoveOutBill.JGoodsID  " & _
                  " 	left outer join TStock on TStock.JID=VMoveOutBill.JStockID  " & _
                  " 	left outer join TDepartment on TDepartment.JID=VMoveOutBill.JDeptID  " & _
                  " 	left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VMoveOutBill.JSecondDeptID  " & _
                  " 	left outer join TGoods on TGoods.JID=VMoveOutBill.JGoodsID  " & _
                  "    LEFT outer join TMultiUnit on TMultiUnit.JID=VMoveOutBill.JMultiUnitID  "

        Me.PRunTransCmd(sSql)

    End Sub
    Private Sub PAfterCreate2009_11_20091130()
        Dim sSql As String = ""

        sSql = "alter table tInventTableGrid  add JMultiunitID int default 0 " & _
            "alter table tInventTableGrid  add JTransRate decimal(18,4) default 0 " & _
        "alter table tInventTableGrid  add JMultiunitText varchar(100) default '' "
        Me.PRunTransCmd(sSql)

        sSql = "update tInventTableGrid set JMultiunitID=0,JTransRate=0,JMultiunitText=''  "
        Me.PRunTransCmd(sSql)

        sSql = "insert tbodycol values(1403,42,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
                "insert tbodycol values(1407,42,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
                "insert tbodycol values(1408,71,'JMultiUnitText','盈亏辅助数量','盈亏辅助数量',25,0,1,1) " & _
                "insert tbodycol values(1408,51,'JBookMulText','账面辅助数量','账面辅助数量',25,0,1,1) " & _
                "insert tbodycol values(1408,61,'JFirmMulText','盘点辅助数量','盘点辅助数量',25,0,1,1) "
        Me.PRunTransCmd(sSql)

        Dim bHaveFun As Boolean

        bHaveFun = (Me.PSelectDSWithTrans("sysobjects", " where name = 'CSelectGoodsByCon'").Tables(0).Rows.Count > 0)
        If bHaveFun Then
            sSql = " Drop proc CSelectGoodsByCon"
            Me.PRunTransCmd(sSql)
        End If

        sSql = " create proc CSelectGoodsByCon" & _
                "( @sVSelectCondition1 varchar(5000), @bDisplayStockQty varchar(20), @sVSelectCondition2 varchar(500)='', @iUseCode int =0 ) " & _
                "     as " & _
                "      set nocount off " & _
                "" & _
                " declare @sSqlcon1 varchar(5000) " & _
                " declare @sSqlcon2 varchar(8000) " & _
                "" & _
                " if @iUseCode =0 " & _
                "    set @sSqlcon1='' " & _
                " else " & _
                "   set  @sSqlcon1=' where TGoods.jid not in(select JGoodsID from TMultiUnit where JDefaultunit=1)' " & _
                " " & _
                "" & _
                " Exec('select * into #b from ( " & _
                "               select TGoods.JID,JMultiUnitID=0,JGoodsMarkCode=JGoodsCode, " & _
                "                         JGoodsCode,                           JGoodsName,JModel,JUnit,TGoods.JMemo,JClassID, " & _
                "                JSupClientID,jbrandid,                JEditDeptID,JBarCode,JPointSalePrice,JSale3Price, " & _
                "               JClassName = CASE JClassID WHEN 0 THEN '''' ELSE TBasicsort.JClassName END,  " & _
                "                       JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,TGoods.JPYCode, " & _
                "                    JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice, " & _
                "                 JSale5Price,JSale6Price,JSale7Price,JMainProductsMark,JShareUse,JTransRate=1 " & _
                "                 from TGoods " & _
                "                         left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID " & _
                "              '+@sSqlcon1+' " & _
                "          union all " & _
                "                        select  " & _
                "                         JID=VMultiUnit.JGoodsID,JMultiUnitID=VMultiUnit.JID,JGoodsMarkCode=VMultiUnit.JBarCode,JGoodsCode, " & _
                "                  JGoodsName,JModel,JUnit,VMultiUnit.JMemo, " & _
                "                         JClassID,JSupClientID,jbrandid,  " & _
                "             JEditDeptID,JBarCode,JPointSalePrice,JSale3Price,  " & _
                "              JClassName = CASE VMultiUnit.JClassID WHEN 0 THEN '''' ELSE TBasicsort.JClassName END, " & _
                "                        JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,VMultiUnit.JPYCode, " & _
                "                    JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice, " & _
                "                 JSale5Price,JSale6Price,JSale7Price ,JMainProductsMark,JShareUse,JTransRate" & _
                "                        from VMultiUnit " & _
                "                        left outer join TBasicSort on TBasicSort.JID=VMultiUnit.JClassID " & _
                "                  ) as TGoodsMuilt '+ @sVSelectCondition1 + ' " & _
                "        if   '+ @bDisplayStockQty +' =  0  " & _
                "      begin " & _
                " select JIsSelected=0,* from #b " & _
                " end     " & _
                " else " & _
                "      select JIsSelected=0,TGoodStockQty.JID,TGoodStockQty.JMultiUnitID,JGoodsMarkCode,JGoodsCode, " & _
                "                       JGoodsName,JModel,JUnit,JStockQty =case when JTransRate <>1 then isnull(VGoodsStock.JNowQty, 0)/JTransRate else isnull(VGoodsStock.JNowQty, 0) end, " & _
                "                 JCanOutQty=case when JTransRate <>1 then isnull(VGoodsStock.JEnsendQty,0)/JTransRate else isnull(VGoodsStock.JEnsendQty,0) end, " & _
                "          TGoodStockQty.JMemo,TGoodStockQty.JClassID,JSupClientID,JPointSalePrice, " & _
                "             JSupClientName = CASE TGoodStockQty.JSupClientID WHEN 0 THEN '''' ELSE TSupClient.JSupClientName END,JBarCode, " & _
                "        TGoodStockQty.JClassName,JSale3Price,JPriceAttID,TGoodStockQty.JNoUse,JDrawingNumber,TGoodStockQty.JPYCode, " & _
                "                  JRetailDiscRate,JMinInPrice,JSale4Price,JWholeSalePrice,JRefCostPrice,jbrandid, " & _
                "                 JSale5Price,JSale6Price,JSale7Price ,JMainProductsMark,JShareUse,JTransRate,TGoodStockQty.JStockID from  " & _
                "             (select #b.*,TStock.jid as JStockID from #b,TStock) as TGoodStockQty " & _
                "             left outer join TSupClient  " & _
                "              ON TGoodStockQty.JSupClientID = TSupClient.JID " & _
                "             left outer join VGoodsStock  " & _
                "             on TGoodStockQty.JID =JGoodsID and TGoodStockQty.JStockID=VGoodsStock.JStockID  " & _
                "             '+  @sVSelectCondition2)  " & _
                ""

        Me.PRunTransCmd(sSql)

        bHaveFun = (Me.PSelectDSWithTrans("sysobjects", " where name = 'VInventTableGrid'").Tables(0).Rows.Count > 0)
        If bHaveFun Then
            sSql = " Drop VIEW VInventTableGrid"
            Me.PRunTransCmd(sSql)
        End If

        sSql = "create  view VInventTableGrid as " & _
            "      SELECT TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel,  " & _
            "       JUnit=case when JMultiUnitID=0 then TGoods.JUnit else isnull(TMultiUnit.JUnit,'') end, " & _
            "           JBrandName =case when TBrand.JClassName is null then '' else TBrand.JClassName end, " & _
            "           JBarCode = case when JMultiUnitID=0 then TGoods.JBarCode else isnull(TMultiUnit.JBarCode,'') end,  " & _
            "      TInventTableGrid.JID, TInventTableGrid.JBillID, " & _
            "           TInventTableGrid.JOrderID, TInventTableGrid.JGoodsID, TInventTableGrid.JAuxAttID1, " & _
            "            TInventTableGrid.JAuxAttID2,JMultiUnitID,TInventTableGrid.JTransRate,JMultiUnitText, " & _
            "        JAttOrderID = case when TGoodsAuxAtt2.JAttOrderID is null then 0 else TGoodsAuxAtt2.JAttOrderID end, " & _
            "           JAuxAttCode1 = CASE TInventTableGrid.JAuxAttID1 WHEN 0 THEN '' ELSE TGoodsAuxAtt1.JClassCode " & _
            "            END, " & _
            "            JAuxAttCode2 = CASE TInventTableGrid.JAuxAttID2 WHEN 0 THEN '' ELSE TGoodsAuxAtt2.JClassCode " & _
            "            END, " & _
            "            JAuxAttName1 = CASE TInventTableGrid.JAuxAttID1 WHEN 0 THEN '' ELSE TGoodsAuxAtt1.JClassName " & _
            "            END, " & _
            "            JAuxAttName2 = CASE TInventTableGrid.JAuxAttID2 WHEN 0 THEN '' ELSE TGoodsAuxAtt2.JClassName " & _
            "            END, TInventTableGrid.JBatchCode, TInventTableGrid.JProductiveDaten, " & _
            "            TInventTableGrid.JExpirationDaten, TGoods.JAuthorisationCode, " & _
            "            TGoods.JQualityPeriod, TInventTableGrid.JPointSalePrice,  " & _
            "        TInventTableGrid.JStockQty, " & _
            "         JPointSaleStockAmt=TInventTableGrid.JPointSalePrice*TInventTableGrid.JStockQty, " & _
            "                      TInventTableGrid.JGridQty, " & _
            "          JPointSaleAmt=TInventTableGrid.JPointSalePrice*TInventTableGrid.JGridQty, " & _
            "         TInventTableGrid.JAdjQty, " & _
            "          TInventTableGrid.JUseID    " & _
            "  FROM TInventTableGrid  " & _
            "      LEFT OUTER JOIN TGoods ON TInventTableGrid.JGoodsID = TGoods.JID  " & _
            "      LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TInventTableGrid.JAuxAttID1 = TGoodsAuxAtt1.JID  " & _
            "      LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TInventTableGrid.JAuxAttID2 = TGoodsAuxAtt2.JID" & _
            " LEFT OUTER JOIN TMultiUnit  on TInventTableGrid.JMultiUnitID= TMultiUnit.JID " & _
            "       LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID   "

        Me.PRunTransCmd(sSql)

    End Sub
End Class
