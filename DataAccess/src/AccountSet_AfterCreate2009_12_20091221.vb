' Upgrades an existing database's schema and seed data in one long, ordered script.
' PAfterCreate2009_12_20091221 writes each SQL batch into sCmd and passes it to PRunTransCmd.
' Before each stored procedure or view is recreated, it asks PSelectDSWithTrans whether sysobjects
' already holds that name, and drops the object if so. The batches add and back-fill columns, seed
' rights in tuserfunc and tusergroupfunc, add column layouts in TBodyCol and page setups, and
' define views that turn internal purchase, sale, pay and collect bills of the current finance
' period into debit and credit voucher lines. Order matters: new columns exist before the views
' that select them, and TIncomeExcelBillSet is recreated before PInsInComeExcelBillSetValue runs.
Partial Public Class AccountSet

    ''' <summary>
    ''' Each PRunTransCmd call receives one batch. SQL Server requires CREATE VIEW and CREATE PROC
    ''' to be the first statement of a batch, so every create gets its own call and the DROP before
    ''' it is sent separately. Apart from the sysobjects name checks before procedures and views, no
    ''' step looks for a column or row that is already present.
    ''' </summary>
    Private Sub PAfterCreate2009_12_20091221()

        ' One buffer serves every batch. Each step overwrites it completely before its
        ' PRunTransCmd call, except the CInventBillState text, which is built in two assignments.
        Dim sCmd As String = ""
        ' Reassigned before each drop decision from the row count of the first table
        ' PSelectDSWithTrans returns, so it never carries an earlier result into a later check.
        Dim bExist As Boolean
        ' sysobjects lists tables, views and procedures alike, so any object named
        ' CUserBatchSetupPed makes Rows.Count > 0 and leads to the drop. Without the drop, the
        ' CREATE PROC below would fail on the existing name.
        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'CUserBatchSetupPed'").Tables(0).Rows.Count > 0
        If bExist = True Then
            '存储过程存在，案存储过程名删除存储过程
            sCmd = " Drop proc CUserBatchSetupPed"
            Me.PRunTransCmd(sCmd)
        End If

        ' The procedure copies a group's function/operation pairs to every user whose JUserGroupID
        ' is @UserGroupID. With @IsCover = 1 it first deletes all TUserFunc rows of those users,
        ' so they end with exactly the group's pairs; otherwise it only adds the pairs they lack.
        ' The outer cursor walks the users, and the inner cursor lists the group pairs that have
        ' no matching TUserFunc row for that user (LEFT JOIN with b.JUserID IS NULL). Example: the
        ' group holds (F,10) and (F,20) and the user holds (F,10). @IsCover = 0 inserts (F,20);
        ' @IsCover = 1 deletes (F,10), then inserts both.
        sCmd = "" & _
            " create PROC CUserBatchSetupPed " & _
            "	@UserGroupID INT, " & _
            "	@IsCover INT " & _
            "AS " & _
            "SET NOCOUNT OFF " & _
            "IF @IsCover = 1 " & _
            "	DELETE TUserFunc WHERE JUserID IN (SELECT JID FROM TUser WHERE JUserGroupID = @UserGroupID) " & _
            "DECLARE @iUserID INT " & _
            "DECLARE curUser CURSOR FOR SELECT JID FROM TUser WHERE JUserGroupID = @UserGroupID " & _
            "DECLARE @iCount INT " & _
            "SET @iCount = 0 " & _
            "OPEN curUser " & _
            "FETCH FROM curUser INTO @iUserID " & _
            "WHILE @@FETCH_STATUS = 0 " & _
            "BEGIN " & _
            "	DECLARE @iUserFuncID INT " & _
            "	DECLARE @iJOperationID INT " & _
            "	DECLARE cur CURSOR FOR " & _
            "		SELECT a.JFunctionID, a.JOperationID " & _
            "		FROM TUserGroupFunc AS a " & _
            "			LEFT OUTER JOIN (SELECT * FROM TUserFunc WHERE JUserID = @iUserID) AS b " & _
            "			ON a.JFunctionID = b.JFunctionID AND a.JOperationID = b.JOperationID " & _
            "			WHERE a.JUserGroupID = @UserGroupID AND b.JUserID IS NULL " & _
            "	OPEN cur " & _
            "	FETCH FROM cur INTO @iUserFuncID, @iJOperationID " & _
            "	WHILE @@FETCH_STATUS = 0 " & _
            "	BEGIN " & _
            "		IF NOT EXISTS(SELECT * FROM TUserFunc WHERE JUserID = @iUserID AND JFunctionID = @iUserFuncID AND JOperationID = @iJOperationID) " & _
            "			INSERT TUserFunc VALUES (@iUserID, @iUserFuncID, @iJOperationID) " & _
            "		SET @iCount = @iCount + 1 " & _
            "		FETCH FROM cur INTO @iUserFuncID, @iJOperationID " & _
            "	END " & _
            "	CLOSE cur " & _
            "	DEALLOCATE cur " & _
            "	FETCH FROM curUser INTO @iUserID " & _
            "END " & _
            "CLOSE curUser " & _
            "DEALLOCATE curUser "
        ' The inner cursor is closed and deallocated inside the user loop so that the next user's
        ' DECLARE cur under the same name succeeds. The NOT EXISTS test guards each insert against
        ' a row with the same user, function and operation that is already there. The positional
        ' INSERT writes user, function and operation in that order, the same order the tuserfunc
        ' seed rows below use.
        Me.PRunTransCmd(sCmd)

        ' Drops and recreates TIncomeExcelBillSet without condition, so any rows it held are
        ' discarded. JID numbers from 1 upward, and the FunctionIDFieldName constraint allows each
        ' JFieldName only once per JFunctionID. The IF EXISTS guard matches on the name alone,
        ' like the sysobjects checks elsewhere in the method.
        sCmd = "IF EXISTS (SELECT name FROM sysobjects " & _
                 " WHERE name = 'TIncomeExcelBillSet') " & _
                 "  DROP table TIncomeExcelBillSet " & _
                 "     " & _
                 "     " & _
                 "   CREATE TABLE TIncomeExcelBillSet( " & _
                 "  " & _
                 " 			JID int IDENTITY(1,1),  " & _
                 "  " & _
                 " 			JFunctionID int DEFAULT 0,   " & _
                 "  " & _
                 " 			JFieldName varchar(200) DEFAULT '',  " & _
                 " 			JExcelName varchar(200) DEFAULT '' " & _
                   "    " & _
                 " 			PRIMARY KEY(JID),     " & _
                 "    Constraint FunctionIDFieldName " & _
                 "        unique " & _
                 "        (JFunctionID,JFieldName))"

        Me.PRunTransCmd(sCmd)

        ' Grants user 1 the seven operations 35010 through 35060 on function 80110, with values in
        ' user, function, operation order. SQL Server accepts several INSERT statements in one
        ' batch with only whitespace between them.
        sCmd = "insert into tuserfunc values(1,80110,35010)" & _
  " insert into tuserfunc values(1,80110,35020)" & _
  " insert into tuserfunc values(1,80110,35030)" & _
  " insert into tuserfunc values(1,80110,35040)" & _
  " insert into tuserfunc values(1,80110,35050)" & _
  " insert into tuserfunc values(1,80110,35051)" & _
  " insert into tuserfunc values(1,80110,35060)" & _
  " "
        Me.PRunTransCmd(sCmd)
        ' Gives group 1 exactly the seven rows just granted to user 1, so user and group rights
        ' for function 80110 match. A later CUserBatchSetupPed call for group 1 therefore finds
        ' nothing missing here for user 1 if that user belongs to the group.
        sCmd = "insert into tusergroupfunc values(1,80110,35010)" & _
  " insert into tusergroupfunc values(1,80110,35020)" & _
  " insert into tusergroupfunc values(1,80110,35030)" & _
  " insert into tusergroupfunc values(1,80110,35040)" & _
  " insert into tusergroupfunc values(1,80110,35050)" & _
  " insert into tusergroupfunc values(1,80110,35051)" & _
  " insert into tusergroupfunc values(1,80110,35060)"

        Me.PRunTransCmd(sCmd)


        ' Sets jbilllastno to 1 for the fifteen listed tbillinfo rows only; every other row keeps
        ' its current value.
        sCmd = "update tbillinfo set jbilllastno=1 where jid in(1101,1102,1103,1104,1106,1201" & _
         ",1202,1203,1204,1205,1206,1301,1302,1303,1407)"
        Me.PRunTransCmd(sCmd)


        ' Called only after TIncomeExcelBillSet has been recreated, so at this point the table
        ' holds no rows and its unique key on (JFunctionID, JFieldName) is in force.
        Me.PInsInComeExcelBillSetValue()

        ' The DEFAULT '' fills only rows inserted later. SQL Server leaves existing TBillInfo rows
        ' at NULL in a newly added nullable column until the UPDATE batch below sets them.
        sCmd = "ALTER TABLE TBillInfo ADD JBillTable VARCHAR(100) DEFAULT '' "

        Me.PRunTransCmd(sCmd)

        ' Records, for each TBillInfo JID, the table that stores bills of that kind, as 27 UPDATE
        ' statements in one batch. Example: JID 1507 is in the TPayCollectBill list, so its
        ' JBillTable becomes 'TPayCollectBill'. An existing JID that appears in no list keeps
        ' NULL. A JID listed twice would end with the later table name, because the statements run
        ' in order.
        sCmd = "UPDATE TBillInfo SET JBillTable = 'TStockIOBill' WHERE JID IN (1401, 1101, 1299, 1201, 1199, 1102, 1103, 1203, 1107, 1108, 1216, 1116, 1202, 1104, 1204, 1205, 1106, 1206, 1208, 1209, 1109) " & _
            "UPDATE TBillInfo SET JBillTable = 'TConstructionBill' WHERE JID IN (1210, 1211, 1110, 1111) " & _
            "UPDATE TBillInfo SET JBillTable = 'TPosBill' WHERE JID IN (1207) " & _
            "UPDATE TBillInfo SET JBillTable = 'TProductCodeReplaceBill' WHERE JID IN (1215) " & _
            "UPDATE TBillInfo SET JBillTable = 'TOrderBill' WHERE JID IN (1301, 1302, 1303, 1304, 1310, 1313) " & _
            "UPDATE TBillInfo SET JBillTable = 'TQuotationBill' WHERE JID IN (1307) " & _
            "UPDATE TBillInfo SET JBillTable = 'TContractBill' WHERE JID IN (1308, 1309, 1311, 1312) " & _
            "UPDATE TBillInfo SET JBillTable = 'TAdjBill' WHERE JID IN (1405, 1406, 1402, 1404) " & _
            "UPDATE TBillInfo SET JBillTable = 'TInventTableBill' WHERE JID IN (1408, 1407, 1403) " & _
            "UPDATE TBillInfo SET JBillTable = 'TPosAdjBill' WHERE JID IN (1409) " & _
            "UPDATE TBillInfo SET JBillTable = 'TPayCollectBill' WHERE JID IN (1510, 1501, 1502, 1507, 1508) " & _
            "UPDATE TBillInfo SET JBillTable = 'TShiftClrBill' WHERE JID IN (1509) " & _
            "UPDATE TBillInfo SET JBillTable = 'TIncomeExpensesBill' WHERE JID IN (1503, 1504) " & _
            "UPDATE TBillInfo SET JBillTable = 'TBankIOBill' WHERE JID IN (1505) " & _
            "UPDATE TBillInfo SET JBillTable = 'TBankTransBill' WHERE JID IN (1506) " & _
            "UPDATE TBillInfo SET JBillTable = 'TSettleBill' WHERE JID IN (1515, 1514, 1513) " & _
            "UPDATE TBillInfo SET JBillTable = 'TInOneAccBill' WHERE JID IN (1601) " & _
            "UPDATE TBillInfo SET JBillTable = 'TSaveBill' WHERE JID IN (1901) " & _
            "UPDATE TBillInfo SET JBillTable = 'TMemberCardIssueBill' WHERE JID IN (1902) " & _
            "UPDATE TBillInfo SET JBillTable = 'TMemberCardReplace' WHERE JID IN (1903) " & _
            "UPDATE TBillInfo SET JBillTable = 'TVerifyBill' WHERE JID IN (1951) " & _
            "UPDATE TBillInfo SET JBillTable = 'TInvoiceBill' WHERE JID IN (1114, 1214) " & _
            "UPDATE TBillInfo SET JBillTable = 'TAccBill' WHERE JID IN (1701) " & _
            "UPDATE TBillInfo SET JBillTable = 'TDivideBill' WHERE JID IN (1305) " & _
            "UPDATE TBillInfo SET JBillTable = 'TRequisitionBill' WHERE JID IN (1212) " & _
            "UPDATE TBillInfo SET JBillTable = 'TClaimBill' WHERE JID IN (1306, 1213) " & _
            "UPDATE TBillInfo SET JBillTable = 'TRepairBill' WHERE JID IN (1217) "

        Me.PRunTransCmd(sCmd)

        ' Same check-and-drop as before the procedure. Since CREATE VIEW fails on a name that
        ' already exists, the new contract browse definition can only be created after this drop.
        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VContractBillBrow'").Tables(0).Rows.Count > 0
        If bExist = True Then
            '存储过程存在，案存储过程名删除存储过程
            sCmd = " Drop View VContractBillBrow"
            Me.PRunTransCmd(sCmd)
        End If

        ' JBillTypeName covers types 1308, 1309, 1311 and 1312; any other type yields NULL.
        ' JSupClientName normally comes from TSupClient, but for type 1312 JSupClientID is looked
        ' up as a TDepartment JID through the TDepartment2 alias. JGridQty is a per-bill sum over
        ' TContractGrid and is NULL for a bill with no grid rows. Name columns return '' for an ID
        ' of 0 instead of relying on the failed join.
        sCmd = "create VIEW VContractBillBrow " & _
        "AS SELECT " & _
            "		TContractBill.JID, " & _
            "		TContractBill.JBilltype, " & _
            "		CASE TContractBill.JBillType " & _
            "			WHEN 1308 " & _
            "				THEN '合同模板' " & _
            "			WHEN 1309 " & _
            "				THEN '销售合同' " & _
            "			WHEN 1311 " & _
            "				THEN '采购合同' " & _
            "			WHEN 1312 " & _
            "				THEN '机构合同' " & _
            "		END AS JBillTypeName, " & _
            "		TContractBill.JBillDate, " & _
            "		TContractBill.JDeptID, " & _
            "		CASE TContractBill.JDeptID " & _
            "			WHEN 0 " & _
            "				THEN '' " & _
            "			ELSE " & _
            "				TDepartment.JClassName " & _
            "		END AS JDeptName, " & _
            "		TContractBill.JBillCode, " & _
            "		TContractBill.JContractName, " & _
            "		TContractBill.JSupClientID, " & _
            "		CASE TContractBill.JSupClientID " & _
            "			WHEN 0 " & _
            "				THEN '' " & _
            "			ELSE " & _
            "				CASE TContractBill.JBillType " & _
            "					WHEN 1312 " & _
            "						THEN TDepartment2.JClassName " & _
            "					ELSE " & _
            "						TSupClient.JSupClientName " & _
            "				END " & _
            "		END AS JSupClientName, " & _
            "		(SELECT SUM(JGridQty) FROM TContractGrid WHERE JBillID = TContractBill.JID) AS JGridQty, " & _
            "		TContractBill.JBillAmt, " & _
            "		TContractBill.JSheetNumber, " & _
            "		TContractBill.JSignAddress, " & _
            "		TContractBill.JUseID, " & _
            "		TContractBill.JInputrID, " & _
            "		 " & _
            "     CASE TContractBill.JInputrID " & _
            "			WHEN 0 " & _
            "				THEN '' " & _
            "			ELSE " & _
            "				TUser.JUserName " & _
            "		END AS JInputrName, " & _
            "		TContractBill.JChkrID, " & _
            "		CASE TContractBill.JChkrID " & _
            "			WHEN 0 " & _
            "				THEN '' " & _
            "			ELSE " & _
            "				TUserChkrID.JUserName " & _
            "		END AS JChkrName, " & _
            "		TContractBill.JContractType, " & _
            "		CASE TContractBill.JContractType " & _
            "			WHEN 1 " & _
            "				THEN '经销' " & _
            "			WHEN 2 " & _
            "				THEN '代销' " & _
            "			WHEN 3 " & _
            "				THEN '联营' " & _
            "		END AS JContractTypeName, " & _
            "		TContractBill.JPayPeriod, " & _
            "		TContractBill.JBeginDate, " & _
            "		TContractBill.JEndDate, " & _
            "		TContractBill.JReturnType, " & _
            "		CASE TContractBill.JReturnType " & _
            "			WHEN 0 " & _
            "				THEN '按数量返' " & _
            "			WHEN 1 " & _
            "				THEN '按金额返' " & _
            "			WHEN 2 " & _
            "				THEN '按数量和金额返' " & _
            "		END AS JReturnTypeName, " & _
            "		CASE " & _
            "			WHEN TContractBill.JChkrID > 0 " & _
            "				THEN '已审' " & _
            "			WHEN TContractBill.JChkrID = 0 " & _
            "				THEN " & _
            "					CASE " & _
            "						WHEN TContractBill.JUseID = - 1 " & _
            "							THEN '作废' " & _
            "						ELSE '' " & _
            "					END " & _
            "		END AS JUseState, " & _
            "		ISNULL(CASE " & _
            "					WHEN TContractBill.JUseID > 0 " & _
            "						THEN TQuotationBill.JBillCode " & _
            "				END, '') AS JRelationFrom " & _
            "	FROM TContractBill " & _
            "		LEFT OUTER JOIN TSupClient ON TContractBill.JSupClientID = TSupClient.JID " & _
            "		LEFT OUTER JOIN TDepartment ON TContractBill.JDeptID = TDepartment.JID " & _
            "		LEFT OUTER JOIN TUser ON TContractBill.JInputrID = TUser.JID " & _
            "		LEFT OUTER JOIN TUser TUserChkrID ON TContractBill.JChkrID = TUserChkrID.JID " & _
            "		LEFT OUTER JOIN TQuotationBill ON TContractBill.JUseID = TQuotationBill.JID " & _
            "		LEFT OUTER JOIN TDepartment TDepartment2 ON TDepartment2.JID = TContractBill.JSupClientID " & _
     " "
        ' JUseState: JChkrID > 0 gives '已审'. JChkrID = 0 gives '作废' when JUseID = -1 and ''
        ' otherwise. A negative JChkrID matches neither branch and yields NULL. JRelationFrom
        ' shows the TQuotationBill code only when JUseID > 0, because the join is on JUseID;
        ' otherwise it shows ''.
        Me.PRunTransCmd(sCmd)


        ' Adds the same three columns to both TPosBill and TPosBillHist in one batch. Unlike the
        ' tmembercard fields below, no UPDATE follows, so rows already in either table keep NULL
        ' in them.
        sCmd = "ALTER TABLE TPosBill ADD JTableNo VARCHAR(20) DEFAULT '' " & _
            "ALTER TABLE TPosBill ADD JPersonCount INT DEFAULT 0 " & _
            "ALTER TABLE TPosBill ADD JDineMethod INT DEFAULT 0 " & _
            "ALTER TABLE TPosBillHist ADD JTableNo VARCHAR(20) DEFAULT '' " & _
            "ALTER TABLE TPosBillHist ADD JPersonCount INT DEFAULT 0 " & _
            "ALTER TABLE TPosBillHist ADD JDineMethod INT DEFAULT 0 "
        Me.PRunTransCmd(sCmd)


        ' Each custom field is added and then set to '' for every row, as two batches. The UPDATE
        ' cannot be compiled in the same batch that adds the column, and the DEFAULT alone would
        ' leave existing rows at NULL. The same add-and-fill pair repeats for JCustomField1
        ' through JCustomField9.
        sCmd = "alter table tmembercard add JCustomField1 varchar(60) default ''"
        Me.PRunTransCmd(sCmd)


        sCmd = "update tmembercard set JCustomField1=''"
        Me.PRunTransCmd(sCmd)


        sCmd = "alter table tmembercard add JCustomField2 varchar(60) default ''"
        Me.PRunTransCmd(sCmd)


        sCmd = "update tmembercard set JCustomField2=''"
        Me.PRunTransCmd(sCmd)


        sCmd = "alter table tmembercard add JCustomField3 varchar(60) default ''"
        Me.PRunTransCmd(sCmd)

        sCmd = "update tmembercard set JCustomField3=''"
        Me.PRunTransCmd(sCmd)

        sCmd = "alter table tmembercard add JCustomField4 varchar(60) default ''"
        Me.PRunTransCmd(sCmd)

        sCmd = "update tmembercard set JCustomField4=''"
        Me.PRunTransCmd(sCmd)

        sCmd = "alter table tmembercard add JCustomField5 varchar(60) default ''"
        Me.PRunTransCmd(sCmd)

        sCmd = "update tmembercard set JCustomField5=''"
        Me.PRunTransCmd(sCmd)

        sCmd = "alter table tmembercard add JCustomField6 varchar(60) default ''"
        Me.PRunTransCmd(sCmd)

        sCmd = "update tmembercard set JCustomField6=''"
        Me.PRunTransCmd(sCmd)

        sCmd = "alter table tmembercard add JCustomField7 varchar(60) default ''"
        Me.PRunTransCmd(sCmd)

        sCmd = "update tmembercard set JCustomField7=''"
        Me.PRunTransCmd(sCmd)

        sCmd = "alter table tmembercard add JCustomField8 varchar(60) default ''"
        Me.PRunTransCmd(sCmd)

        sCmd = "update tmembercard set JCustomField8=''"
        Me.PRunTransCmd(sCmd)

        sCmd = "alter table tmembercard add JCustomField9 varchar(60) default ''"
        Me.PRunTransCmd(sCmd)

        sCmd = "update tmembercard set JCustomField9=''"
        ' Last of the nine add-and-fill pairs. The TBodyCol rows inserted next name exactly these
        ' nine fields.
        Me.PRunTransCmd(sCmd)

        ' Registers the nine custom fields under function 31201 with sequence numbers 190 to 270
        ' in steps of ten. Each row repeats its label string in two columns and uses the same
        ' numeric settings. There are no separating spaces between the statements, which SQL
        ' Server still parses as separate INSERTs.
        sCmd = "insert tbodycol values(31201,190,'JCustomField1','自定义字段1','自定义字段1',90,1,1,1,90)" & _
               "insert tbodycol values(31201,200,'JCustomField2','自定义字段2','自定义字段2',90,1,1,1,90)" & _
               "insert tbodycol values(31201,210,'JCustomField3','自定义字段3','自定义字段3',90,1,1,1,90)" & _
               "insert tbodycol values(31201,220,'JCustomField4','自定义字段4','自定义字段4',90,1,1,1,90)" & _
               "insert tbodycol values(31201,230,'JCustomField5','自定义字段5','自定义字段5',90,1,1,1,90)" & _
               "insert tbodycol values(31201,240,'JCustomField6','自定义字段6','自定义字段6',90,1,1,1,90)" & _
               "insert tbodycol values(31201,250,'JCustomField7','自定义字段7','自定义字段7',90,1,1,1,90)" & _
               "insert tbodycol values(31201,260,'JCustomField8','自定义字段8','自定义字段8',90,1,1,1,90)" & _
               "insert tbodycol values(31201,270,'JCustomField9','自定义字段9','自定义字段9',90,1,1,1,90)"
        Me.PRunTransCmd(sCmd)


        ' Seeds one TAccForBillTrans row per department already present in the table, for function
        ' 110601, with item 0 and all six account IDs at 0. GROUP BY JDeptID gives one row per
        ' department however many rows it held before, and an empty table gets nothing.
        ' VAccGridForInnerPurch and VAccGridForInnerPay read their 110601 lines from these rows.
        sCmd = "insert TAccForBillTrans(JDeptID,JFunctionID,JItemID,JItemName, " & _
               " JAccID,JAccID2,JAccID3,JAccID4,JAccID5,JAccID6) " & _
               " select JDeptID,JFunctionID=110601,JItemID=0,JItemName='内部应付帐款', " & _
               "        JAccID=0,JAccID2=0,JAccID3=0,JAccID4=0,JAccID5=0,JAccID6=0 from TAccForBillTrans group by JDeptID"
        Me.PRunTransCmd(sCmd)
        ' Same seeding for function 120601. Its SELECT also sees the 110601 rows just added, but
        ' they carry JDeptIDs that were already there, so the department set and the row count
        ' match the first insert. VAccGridForInnerSale and VAccGridForInnerCollect read these
        ' rows.
        sCmd = "insert TAccForBillTrans(JDeptID,JFunctionID,JItemID,JItemName,  " & _
               "  JAccID,JAccID2,JAccID3,JAccID4,JAccID5,JAccID6) " & _
               "select JDeptID,JFunctionID=120601,JItemID=0,JItemName='内部应收帐款', " & _
               "        JAccID=0,JAccID2=0,JAccID3=0,JAccID4=0,JAccID5=0,JAccID6=0 from TAccForBillTrans group by JDeptID"
        Me.PRunTransCmd(sCmd)


        ' The purchase-side voucher view is rebuilt after the 110601 seed rows exist. Creating the
        ' view does not need them, but every credit row it returns looks up its account there.
        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForInnerPurch'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VAccGridForInnerPurch"
            Me.PRunTransCmd(sCmd)
        End If
        ' Covers bills of JBillType 1106 in the current finance period only: the year must equal
        ' TFinancePara JID 41009's JPara and the month JID 41010's, with JAccBillID = 0 and JUseID
        ' >= 0. It has three UNION ALL parts. The first is a debit per grid line of net amount
        ' plus JSharedFeeAmt, on the 306001 account for the department and goods class. The second
        ' is a debit per grid line of the tax part, on the 217101 account, only when JTaxRate <>
        ' 0. The third is one credit per bill of JBillAmt, on the 110601 account. JDCID is 1 on
        ' debit rows and -1 on the credit row.
        sCmd = "create view VAccGridForInnerPurch " & _
           " as " & _
           " select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "        JDebitAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+ TStockIOGrid.JSharedFeeAmt, " & _
           "        JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TStockIOGrid.JGridQty end, " & _
           "        JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='', " & _
           "        JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=1 " & _
           "        from TStockIOBill " & _
           "        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
           "        left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
           "        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
           "        left outer join  " & _
           "           (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001) " & _
           "        as TmpAccForBillTrans  " & _
           "        on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
           "        left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
           "        where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
           "        and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
           "        and TStockIOBill.JBillType=1106 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0 " & _
           "      union all  " & _
           "        select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "        JDebitAmt=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2), " & _
           "        JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='', " & _
           "        JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=1 " & _
           "        from TStockIOBill " & _
           "        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
           "        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
           "        left outer join  " & _
           "          (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=217101) " & _
           "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
           "        where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
           "        and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
           "        and TStockIOBill.JBillType=1106 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0 " & _
           "        and TStockIOGrid.JTaxRate<>0" & _
           "      union all  " & _
           "        select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "        JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOBill.JBillAmt,JCreditQty=0.0, " & _
           "        JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
           "		   JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty      " & _
           "		              where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)   " & _
           "      		  	   when 0 then 0 else TStockIOBill.JDeptID end,            " & _
           "		JAuxPersonID=0, " & _
           "		JAuxSupClientID=0, " & _
           "		JAux2=case isnull((select top 1 JID from TAccountAuxiliaty      " & _
           "		              where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID =9),0)   " & _
           "      		  	   when 0 then 0 else TStockIOBill.JSecondDeptID end, " & _
           "         JDCID=-1" & _
           "        from TStockIOBill " & _
           "        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
           "        left outer join  " & _
           "           (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=110601) " & _
           "       as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
           "        where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
           "        and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
           "        and TStockIOBill.JBillType=1106 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0 " & _
           " "
        ' Traced: JGridAmt 113 at JTaxRate 0.13 gives round(113/1.13, 2) = 100.00 net and 113 -
        ' 100.00 = 13.00 tax. Accounts match on TDepartment.JIndieDeptID, and a missing mapping
        ' becomes JAccID 0 via isnull. JDebitQty is filled only when the account's JQtyMarkID is
        ' nonzero. On the credit row, JAuxDeptID gets JDeptID only when TAccountAuxiliaty lists
        ' JAuxiliatyID 1 for the account, and JAux2 gets JSecondDeptID only for JAuxiliatyID 9.
        Me.PRunTransCmd(sCmd)


        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForInnerSale'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VAccGridForInnerSale"
            Me.PRunTransCmd(sCmd)
        End If
        ' Sale-side mirror for JBillType 1206, with the same period, JAccBillID and JUseID
        ' filters. It returns one debit per bill of JBillAmt on the 120601 account. It also
        ' returns a credit per grid line of the net amount, on JAccID4 of the 306001 row for the
        ' department and goods class, and, when JTaxRate <> 0, a credit per grid line of the tax
        ' part on the 217103 account. With JGridAmt 113 at 0.13, the credits are 100.00 and 13.00.
        ' On the debit row, JAux2 takes JSecondDeptID when the account has JAuxiliatyID 8.
        sCmd = "create view VAccGridForInnerSale " & _
           "      as  " & _
           "      select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "        JDebitAmt=TStockIOBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0, " & _
           "        JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
           "        JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty      " & _
           "					   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)      " & _
           "					   when 0 then 0 else TStockIOBill.JDeptID end,    " & _
           "        JAuxPersonID=0, " & _
           "        JAuxSupClientID=0, " & _
           "		   JAux2=case isnull((select top 1 JID from TAccountAuxiliaty      " & _
           "						      where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID =8),0)   " & _
           "      		  			  when 0 then 0 else TStockIOBill.JSecondDeptID end, " & _
           "         JDCID=1" & _
           "        from TStockIOBill " & _
           "        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
           "        left outer join  " & _
           "          (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=120601) " & _
           "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
           "        where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
           "        and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
           "        and TStockIOBill.JBillType=1206 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0 " & _
           "      union all  " & _
           "        select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "        JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2), " & _
           "        JCreditQty=0.0,JSettlementID=0,JSheetNumber='', " & _
           "        JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=-1 " & _
           "        from TStockIOBill " & _
           "        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
           "        left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
           "        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
           "        left outer join  " & _
           "           (select JDeptID,JItemID,JAccID=JAccID4 from TAccForBillTrans where JFunctionID=306001) " & _
           "        as TmpAccForBillTrans  " & _
           "        on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
           "        left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
           "        where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
           "        and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
           "        and TStockIOBill.JBillType=1206 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0 " & _
           "      union all  " & _
           "        select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "        JDebitAmt=0.0,JDebitQty=0.0, " & _
           "        JCreditAmt=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2), " & _
           "        JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
           "        JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=-1 " & _
           "        from TStockIOBill " & _
           "        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
           "        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
           "        left outer join  " & _
           "          (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=217103) " & _
           "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
           "        where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
           "        and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
           "        and TStockIOBill.JBillType=1206 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0 " & _
           "        and TStockIOGrid.JTaxRate<>0 "
        ' Unlike the purchase view, the sale net credit adds no JSharedFeeAmt and keeps JCreditQty
        ' at 0.0. Its account comes from JAccID4, where the purchase view uses JAccID of the same
        ' 306001 rows.
        Me.PRunTransCmd(sCmd)


        ' Adds three TPreSetAccount rows named internal accounts receivable, internal accounts
        ' payable and deferred expenses. The values are positional, so their order must follow the
        ' table's column order.
        sCmd = "insert TPreSetAccount values(1124,'内部应收账款',0,0,1,1,0,'',0,0)" & _
             "insert TPreSetAccount values(2204,'内部应付账款',0,0,-1,2,0,'',0,0)" & _
             "insert TPreSetAccount values(1301,'待摊费用',0,0,1,1,0,'',0,0)"
        Me.PRunTransCmd(sCmd)

        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForInnerPay'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VAccGridForInnerPay"
            Me.PRunTransCmd(sCmd)
        End If
        ' Voucher lines for JBillType 1507 in the current period. First, a debit of JBillAmt on
        ' the 110601 account, with JAux2 set to JSupClientID when the account has JAuxiliatyID 9.
        ' Second, a credit of JClrAmt + JExpensesAmt on the bank account, taken from the 307101 or
        ' 307102 row whose JItemID equals JBankID. Third, a credit of JDiscAmt on the 150101
        ' account when JDiscAmt <> 0. JSettlementID and JSheetNumber are copied only when the
        ' matched bank row is a 307102 row.
        sCmd = "create view VAccGridForInnerPay " & _
           "           as select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "             JDebitAmt=TPayCollectBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0, " & _
           "             JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
           "           JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty     " & _
           "					  where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)     " & _
           "					  when 0 then 0 else TPayCollectBill.JDeptID end,   " & _
           "           JAuxPersonID=0, " & _
           "           JAuxSupClientID=0,  " & _
           "		   JAux2=case isnull((select top 1 JID from TAccountAuxiliaty      " & _
           "						      where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID =9),0)                 " & _
           " 		  			  when 0 then 0 else TPayCollectBill.JSupClientID end, " & _
           "            JDCID=1 " & _
           "             from TPayCollectBill " & _
           "             left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID  " & _
           "             left outer join  " & _
           "               (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=110601) " & _
           "             as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
           "             where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
           "             and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
           "             and TPayCollectBill.JBillType=1507 and TPayCollectBill.JAccBillID=0 and TPayCollectBill.JUseID>=0 " & _
           "           union all  " & _
           "             select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "             JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TPayCollectBill.JClrAmt+TPayCollectBill.JExpensesAmt,JCreditQty=0.0, " & _
           "             JSettlementID=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TPayCollectBill.JSettlementID else 0 end, " & _
           "             JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TPayCollectBill.JSheetNumber else '' end, " & _
           "             JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=-1 " & _
           "             from TPayCollectBill " & _
           "             left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID  " & _
           "             left outer join  " & _
           "               (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102)) " & _
           "             as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
           "             and TmpAccForBillTrans.JItemID=TPayCollectBill.JBankID " & _
           "             where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
           "             and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
           "             and TPayCollectBill.JBillType=1507 and TPayCollectBill.JAccBillID=0 and TPayCollectBill.JUseID>=0 " & _
           "           union all  " & _
           "             select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "             JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TPayCollectBill.JDiscAmt,JCreditQty=0.0, " & _
           "             JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=-1 " & _
           "             from TPayCollectBill " & _
           "             left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID  " & _
           "             left outer join  " & _
           "               (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=150101) " & _
           "             as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " & _
           "             where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
           "             and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
           "             and TPayCollectBill.JBillType=1507 and TPayCollectBill.JAccBillID=0 and TPayCollectBill.JUseID>=0 " & _
           "             and TPayCollectBill.JDiscAmt<>0 " & _
           " "
        ' Example: JBillAmt 500, JClrAmt 480, JExpensesAmt 0 and JDiscAmt 20 give a 500 debit and
        ' credits of 480 and 20. If a department holds both a 307101 and a 307102 row for the same
        ' JItemID, the outer join returns two bank credit rows for that bill.
        Me.PRunTransCmd(sCmd)

        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForInnerCollect'").Tables(0).Rows.Count > 0
        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VAccGridForInnerCollect"
            Me.PRunTransCmd(sCmd)
        End If
        ' Collect-side counterpart for JBillType 1508. It debits JClrAmt on the bank account,
        ' matched on JBankID, with settlement data only for a 307102 row. It debits JDiscAmt on
        ' the 150101 account when nonzero. It debits JExpensesAmt, when nonzero, on the 306102
        ' account whose JItemID is a TIncomeExpenses row with JSeviceChargeID = 2. It then credits
        ' JBillAmt on the 120601 account, filling JAuxDeptID from JDeptID and JAux2 from
        ' JSupClientID only for JAuxiliatyID 1 and 8 respectively.
        sCmd = "create view VAccGridForInnerCollect           " & _
           " as select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "             JDebitAmt=TPayCollectBill.JClrAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0, " & _
           "             JSettlementID=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TPayCollectBill.JSettlementID else 0 end, " & _
           "             JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TPayCollectBill.JSheetNumber else '' end, " & _
           "             JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=1 " & _
           "             from TPayCollectBill " & _
           "             left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID  " & _
           "             left outer join  " & _
           "               (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102)) " & _
           "             as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
           "             and TmpAccForBillTrans.JItemID=TPayCollectBill.JBankID " & _
           "             where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
           "             and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
           "             and TPayCollectBill.JBillType=1508 and TPayCollectBill.JAccBillID=0 and TPayCollectBill.JUseID>=0  " & _
           "           union all  " & _
           "             select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "             JDebitAmt=TPayCollectBill.JDiscAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0, " & _
           "             JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=1 " & _
           "             from TPayCollectBill " & _
           "             left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID  " & _
           "             left outer join  " & _
           "               (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=150101) " & _
           "             as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " & _
           "             where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
           "             and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
           "             and TPayCollectBill.JBillType=1508 and TPayCollectBill.JAccBillID=0 and TPayCollectBill.JUseID>=0 " & _
           "             and TPayCollectBill.JDiscAmt<>0 " & _
           "           union all  " & _
           "             select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "             JDebitAmt=TPayCollectBill.JExpensesAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0, " & _
           "             JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=1 " & _
           "             from TPayCollectBill " & _
           "             left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID  " & _
           "             left outer join  " & _
           "               (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=306102 " & _
           "                 and JItemID in (select JID from TIncomeExpenses where JSeviceChargeID=2)) " & _
           "             as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
           "             where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
           "             and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
           "             and TPayCollectBill.JBillType=1508 and TPayCollectBill.JAccBillID=0 and TPayCollectBill.JUseID>=0 " & _
           "             and TPayCollectBill.JExpensesAmt<>0 " & _
           "           union all  " & _
           "             select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
           "             JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TPayCollectBill.JBillAmt,JCreditQty=0.0, " & _
           "             JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
           " 		   JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty     " & _
           " 				      where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)     " & _
           " 				      when 0 then 0 else TPayCollectBill.JDeptID end,   " & _
           "             JAuxPersonID=0, " & _
           "             JAuxSupClientID=0,  " & _
           "		   JAux2=case isnull((select top 1 JID from TAccountAuxiliaty      " & _
           "						      where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID =8),0)                  " & _
           "      		  			  when 0 then 0 else TPayCollectBill.JSupClientID end, " & _
           "             JDCID=-1 " & _
           "             from TPayCollectBill " & _
           "             left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID  " & _
           "             left outer join  " & _
           "               (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=120601) " & _
           "             as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
           "             where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
           "             and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
           "             and TPayCollectBill.JBillType=1508 and TPayCollectBill.JAccBillID=0 and TPayCollectBill.JUseID>=0 " & _
           " "
        ' Example: JClrAmt 470, JDiscAmt 20 and JExpensesAmt 10 give debits of 470, 20 and 10
        ' against the JBillAmt credit, which is 500 when the bill amount is their sum. The expense
        ' part joins every 306102 row for the department that passes the JSeviceChargeID filter,
        ' so several such rows repeat the expense debit.
        Me.PRunTransCmd(sCmd)


        ' Sets the JAuxiliaty column of function 30770 to width 98 and both its labels to a
        ' slash-separated list of auxiliary kinds. The list now includes internal customer and
        ' internal supplier (内部客户, 内部供应商), which VAccountAuxiliaty below assigns to IDs 8 and 9.
        sCmd = "update tbodycol set jsystemname='机构/个人/外部客户/外部供应商/项目/内部客户/内部供应商', " & _
        "jcustomname='机构/个人/外部客户/外部供应商/项目/内部客户/内部供应商',jcolumnwidth=98 " & _
        "where jfunctionid=30770 and jfieldname='JAuxiliaty' "
        Me.PRunTransCmd(sCmd)

        ' Rebuilt so that JAuxiliatyName covers the two new auxiliary kinds added to the label
        ' list just above.
        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VAccountAuxiliaty'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VAccountAuxiliaty"
            Me.PRunTransCmd(sCmd)
        End If
        ' IDs 1 through 9 each map to a name, and any other JAuxiliatyID gives ''. The voucher
        ' views above test IDs 1, 8 and 9 in TAccountAuxiliaty to decide whether JAuxDeptID and
        ' JAux2 get filled, so these names describe the same IDs.
        sCmd = " create  view VAccountAuxiliaty " & _
        "as            " & _
        "select  TAccountAuxiliaty.JID, " & _
        "            TAccountAuxiliaty.JAccountID, " & _
        "            TAccountAuxiliaty.JAuxiliatyID, " & _
        "            JAuxiliatyName=case TAccountAuxiliaty.JAuxiliatyID " & _
        "     	    when 1 then '部门' " & _
        "     	    when 2 then '个人' " & _
        "     	    when 3 then '外部客户' " & _
        "     	    when 4 then '外部供应商'  " & _
        "            when 5 then '仓库' " & _
        "            when 6 then '货品'   " & _
        "            when 7 then '项目' " & _
        "            when 8 then '内部客户' " & _
        "            when 9 then '内部供应商' " & _
        "    	    else  '' end " & _
        " from TAccountAuxiliaty    " & _
        " "
        Me.PRunTransCmd(sCmd)


        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VAccountAcc'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VAccountAcc"
            Me.PRunTransCmd(sCmd)
        End If
        ' Reads JAux2 as a TDepartment JID through the TInnerSupClient alias, matching the voucher
        ' views that store JSecondDeptID or JSupClientID in JAux2. JAux1 resolves through
        ' TAccItem. Each name is '' when its ID is 0, and NULL when a nonzero ID finds no row in
        ' the outer join.
        sCmd = "  " & _
        "  create  view VAccountAcc" & _
        " as    " & _
        "                                  select  TAccountAcc.JID, " & _
        "                                 TAccountAcc.JYear, " & _
        "                                 TAccountAcc.JMonth, " & _
        "                                 TAccountAcc.JDeptID, " & _
        "                                 TAccount.JClassID, " & _
        "                                TAccount.JDCID, " & _
        "                                TAccountAcc.JAccID, " & _
        "                                 TAccountAcc.JAuxDeptID, " & _
        "                                 JAuxDeptName=case TAccountAcc.JAuxDeptID when 0 then '' else TDepartment.JClassName end,  " & _
        "                                 TAccountAcc.JAuxSupClientID, " & _
        "                                 JAuxSupClientName=case TAccountAcc.JAuxSupClientID when 0 then '' else TSupClient.JSupClientName end,   " & _
        "                                 TAccountAcc.JAuxPersonID, " & _
        "                                 JAuxPersonName=case TAccountAcc.JAuxPersonID when 0 then '' else TEmployee.JEmpName end,      " & _
        "                      		TAccountAcc.JAuxStockID,      " & _
        "                      		JAuxStockName=case TAccountAcc.JAuxStockID when 0 then '' else TStock.JClassName end,      " & _
        "                      		TAccountAcc.JAuxGoodsID,      " & _
        "                      		JAuxGoodsName=case TAccountAcc.JAuxGoodsID when 0 then '' else TGoods.JGoodsName end,  " & _
        "                                 TAccountAcc.JAuxiliatyID,	  " & _
        "                                  JAux1Name=case TAccountAcc.JAux1 when 0 then '' else TAccItem.JClassName end,    " & _
        "                     		TAccountAcc.JAux1,      " & _
        "                                  JAux2Name=case TAccountAcc.JAux2 when 0 then '' else TInnerSupClient.JClassName end,   " & _
        "                     		TAccountAcc.JAux2,      " & _
        "                     		TAccountAcc.JAux3,      " & _
        "                     		TAccountAcc.JAux4,      " & _
        "                     		TAccountAcc.JAux5,      " & _
        "                     		TAccountAcc.JOpenQty,      " & _
        "                             TAccountAcc.JOpenAmt,      " & _
        "                     		TAccountAcc.JYearDebitQty,       " & _
        "                             TAccountAcc.JYearDebitAmt,      " & _
        "                     		TAccountAcc.JYearCreditQty,      " & _
        "                             TAccountAcc.JYearCreditAmt,       " & _
        "                             TAccountAcc.JDebitQty,      " & _
        "                     		TAccountAcc.JDebitAmt,         " & _
        "                             TAccountAcc.JCreditQty,       " & _
        "                              TAccountAcc.JCreditAmt,       " & _
        "                              TAccountAcc.JYearOpenQty,       " & _
        "                              TAccountAcc.JYearOpenAmt,       " & _
        "                              TAccountAcc.JEndQty,       " & _
        "                              TAccountAcc.JEndAmt   " & _
        "                              from TAccountAcc       " & _
        "                                   left outer join TDepartment on TAccountAcc.JAuxDeptID=TDepartment.JID " & _
        "                                   left outer join TSupClient on TAccountAcc.JAuxSupClientID=TSupClient.JID  " & _
        "                                   left outer join TEmployee on TAccountAcc.JAuxPersonID=TEmployee.JID   " & _
        "                                 left outer join TAccount on TAccountAcc.JAccID=TAccount.JID  " & _
        "                                 	 left outer join TStock on TAccountAcc.JAuxStockID=TStock.JID   " & _
        "                           	 left outer join TGoods on TAccountAcc.JAuxGoodsID=TGoods.JID  " & _
        "                                   left outer join TAccItem on TAccItem.JID=TAccountAcc.JAux1" & _
        "                                 left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TAccountAcc.JAux2"
        Me.PRunTransCmd(sCmd)


        ' Adds the internal supplier/client slot to the automatic voucher definitions. The
        ' separate UPDATE that follows turns the NULLs of existing rows into 0, because the
        ' DEFAULT applies only to later inserts.
        sCmd = " alter table TAutoAccBillDefine " & _
             "   add JAuxInnerSupClientID int default 0  " & _
             " "
        Me.PRunTransCmd(sCmd)
        sCmd = "update TAutoAccBillDefine set JAuxInnerSupClientID=0"
        Me.PRunTransCmd(sCmd)
        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VAutoAccBillDefine'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VAutoAccBillDefine"
            Me.PRunTransCmd(sCmd)
        End If
        ' Recreated to expose JAuxInnerSupClientID and its name, resolved as a TDepartment row
        ' through the TInnerSupClient alias. JDCName maps JDCID 1 to '借' and -1 to '贷', the same
        ' signs the voucher views emit. JAccName joins the account code and name with a space, or
        ' gives '' for JAccID 0.
        sCmd = " create view VAutoAccBillDefine  " & _
            "                   as  " & _
            "                    select a.JID, " & _
            "                    JBillType, " & _
            "                    JBillTypeName=TAccBillClass.JClassName, " & _
            "                    JCode,JExplain,a.JMemo, " & _
            "                    JAccID, " & _
            "                    JAccCode, " & _
            "                    JAccName=case JAccID when 0 then '' else TAccount.JAccCode + ' ' +TAccount.JAccName end, " & _
            "                    TAccount.JAuxMarkID,TAccount.JQtyMarkID, " & _
            "                    a.JDCID, " & _
            "                    JDCName =case a.JDCID when 1 then '借' when -1 then '贷' else '' end,  " & _
            "                    JAmtFormula,JQtyFormula,JFCFormula,JAuxDeptID, " & _
            "                    JAuxDeptName=case JAuxDeptID when 0 then '' else TDepartment.JClassName end, " & _
            "                    JAuxPersonID, " & _
            "                    JAuxPersonName=case JAuxPersonID when 0 then '' else TEmployee.JEmpName end, " & _
            "                    JAuxSupClientID, " & _
            "                    JAuxSupClientName=case JAuxSupClientID when 0 then '' else TSupClient.JSupClientName end, " & _
            "                    JAuxStockID,JAuxGoodsID, " & _
            "                   JAux1, " & _
            "                   JItemName=case JAux1 when 0 then '' else TAccItem.JClassName end, " & _
            "                 JAuxInnerSupClientID, " & _
            "                 JAuxInnerSupClientName=case JAuxInnerSupClientID when 0 then '' else TInnerSupClient.JClassName end " & _
            "                 from TAutoAccBillDefine a    " & _
            "                    left outer join TAccount on a.JAccID =TAccount.JID " & _
            "                    left outer join TAccBillClass on a.JBillType =TAccBillClass.JID  " & _
            "                    left outer join TDepartment on a.JAuxDeptID =TDepartment.JID  " & _
            "                    left outer join TEmployee on a.JAuxPersonID =TEmployee.JID  " & _
            "                    left outer join TSupClient on a.JAuxSupClientID =TSupClient.JID  " & _
            "                    left outer join TAccItem on  a.JAux1=TAccItem.JID " & _
            "                   left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=a.JAuxInnerSupClientID"
        Me.PRunTransCmd(sCmd)

        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VAccGrid'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VAccGrid"
            Me.PRunTransCmd(sCmd)
        End If
        ' Resolves each ID on a voucher line to a display name, with '' for ID 0. JAux2Name is the
        ' TDepartment name for JAux2, while JAux3 to JAux5 pass through without a lookup.
        sCmd = " create View VAccGrid  " & _
            " as   " & _
            "                     select  TAccGrid.JID, TAccGrid.JBillID, TAccGrid.JMemo, TAccGrid.JAccID,  " & _
            "                     	JAccName=case TAccGrid.JAccID when 0 then '' else TAccount.JAccName end,  " & _
            "                            TAccount.JAuxMarkID,	  " & _
            "                     	TAccGrid.JDebitAmt, TAccGrid.JDebitQty, TAccGrid.JCreditAmt,  " & _
            "                     	TAccGrid.JCreditQty, TAccGrid.JSettlementID,  " & _
            "                     	JSettlementName =case TAccGrid.JSettlementID when 0 then '' else TSettlement.JClassName end,  " & _
            "                     	TAccGrid.JSheetNumber, TAccGrid.JSettlementDate, TAccGrid.JAuxDeptID,  " & _
            "                     	JAuxDeptName =case TAccGrid.JAuxDeptID when 0 then '' else TDepartment.JClassName end,  " & _
            "                     	TAccGrid.JAuxPersonID,  " & _
            "                     	JAuxPersonName =case TAccGrid.JAuxPersonID when 0 then '' else TEmployee.JEmpName end,  " & _
            "                     	TAccGrid.JAuxSupClientID, " & _
            "                     	JAuxSupClientName =case TAccGrid.JAuxSupClientID when 0 then '' else TSupClient.JSupClientName end, " & _
            "                    	TAccGrid.JUseID , " & _
            "                    	TAccGrid.JAuxStockID, " & _
            "                    	JAuxStockName=case TAccGrid.JAuxStockID when 0 then '' else TStock.JClassName end, " & _
            "                    	TAccGrid.JAuxGoodsID, " & _
            "                    	JAuxGoodsName=case TAccGrid.JAuxGoodsID when 0 then '' else TGoods.JGoodsName end, " & _
            "                            JAux1Name=case TAccGrid.JAux1 when 0 then '' else TAccItem.JClassName end,  " & _
            " 	                 TAccGrid.JAux1, " & _
            "                   JAux2Name=case  TAccGrid.JAux2 when 0 then '' else TInnerSupClient.JClassName end, " & _
            "                	 TAccGrid.JAux2, " & _
            "                    	TAccGrid.JAux3, " & _
            "                    	TAccGrid.JAux4, " & _
            "                    	TAccGrid.JAux5 " & _
            "                    from 	TAccGrid  " & _
            "                      left outer join TAccount on TAccGrid.JaccID=TAccount.JID " & _
            "                     left outer join TSettlement on TAccGrid.JSettlementID=TSettlement.JID " & _
            "                     left outer join TDepartment on TAccGrid.JAuxDeptID=TDepartment.JID " & _
            "                     left outer join TEmployee on TAccGrid.JAuxPersonID=TEmployee.JID " & _
            "                     left outer join TSupClient on TAccGrid.JAuxSupClientID=TSupClient.JID " & _
            "                    left outer join TGoods on TAccGrid.JAuxGoodsID=TGoods.JID  " & _
            "                    left outer join TStock on TAccGrid.JAuxStockID=TStock.JID " & _
            "                  left outer join TAccItem on TAccItem.JID=TAccGrid.JAux1 " & _
            "                 left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TAccGrid.JAux2" & _
            ""
        Me.PRunTransCmd(sCmd)


        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VAccBillDetailBrowse'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VAccBillDetailBrowse"
            Me.PRunTransCmd(sCmd)
        End If
        ' JAuxName concatenates '\' plus the name of each nonzero auxiliary: department, person,
        ' partner, JAux1 and JAux2. SUBSTRING(..., 2, 100) then drops the leading backslash and
        ' keeps at most 100 characters. Example: department 'Sales' and JAux2 department 'Depot'
        ' build '\Sales\Depot', shown as 'Sales\Depot'. With no auxiliaries the result is ''.
        ' JChkrChooseID and JMakerChooseID are 1 when their user ID is nonzero, else 0.
        sCmd = "  create View VAccBillDetailBrowse     " & _
               "                  as        " & _
               "     select	TAccBill.JID,  " & _
               "     	TAccBill.JDeptID, " & _
               "     	JDeptName =case TAccBill.JDeptID when 0 then '' else TDepartment.JClassName end, " & _
               "     	TAccBill.JBillDate,  " & _
               "     	TAccBill.JBillType,  " & _
               "     	JBillClassCode= case TAccBill.JBillType when 0 then '' else TAccBillClass.JClassCode end,  " & _
               "     	TAccBill.JBillCode,  " & _
               "     	TAccGrid.JMemo,  " & _
               "     	TAccGrid.JAccID,  " & _
               "     	JAccName=case TAccGrid.JAccID when 0 then '' else TAccount.JAccName end,   " & _
               "     	JAuxName=substring(isnull(case  when JAuxDeptID>0  then '\'+Tmp.JClassName end ,'')+  " & _
               "     		isnull(case when  JAuxPersonID>0  then '\'+TEmployee.JEmpName end,'') + " & _
               "     		isnull(case when JAuxSupClientID>0 then '\'+TSupClient.JSupClientName end,'')+ " & _
               "              isnull(case when  JAux1>0  then '\'+TAccItem.JClassName end,'')+" & _
               "            isnull(case when  JAux2>0  then '\'+TInnerSupClient.JClassName end,'')   ,2,100),  " & _
               "               TAccount.JDCID," & _
               "              TAccGrid.JDebitAmt, " & _
               "     	TAccGrid.JCreditAmt,  " & _
               "   " & _
               "        TAccGrid.JDebitQty, " & _
               "     	TAccGrid.JCreditQty, " & _
               "   " & _
               "     	JChkrChooseID=case TAccBill.JChkrID when 0 then 0 else 1 end,  " & _
               "     	JMakerChooseID=case TAccBill.JMakerID when 0 then 0 else 1 end,  " & _
               "     	TAccBill.JInputrID,  " & _
               "     	JInputrName=TUser.JUserName,  " & _
               "     	TAccBill.JChkrID, " & _
               "     	JChkrName = case TAccBill.JChkrID When 0 then '' else TUserChkrID.JUserName end,  " & _
               "     	TAccBill.JMakerID,  " & _
               "     	JMakerName = case TAccBill.JMakerID When 0 then '' else TUserMakerID.JUserName end,  " & _
               "     	TAccBill.JCashierID, " & _
               "     	JCashierName=case TAccBill.JCashierID when 0 then '' else TUserCashierID.JUserName end,  " & _
               "     	TAccBill.JUseID, " & _
               "     	TAccBill.JAutoBillID, " & _
               "     	JUseName=case TAccBill.JUseID when 0 then '' else '作废' end " & _
               "     	 " & _
               "     From 	TAccBill  " & _
               "   	LEFT OUTER JOIN TDepartment on TAccBill.JDeptID = TDepartment.JID  " & _
               "   	LEFT OUTER JOIN TUser on TAccBill.JInputrID = TUser.JID  " & _
               "   	LEFT OUTER JOIN TUser as TUserChkrID on TAccBill.JChkrID = TUserChkrID.JID  " & _
               "   	LEFT OUTER JOIN TUser as TUserMakerID on TAccBill.JMakerID = TUserMakerID.JID  " & _
               "   	LEFT OUTER JOIN TUser as TUserCashierID on TAccBill.JCashierID = TUserCashierID.JID  " & _
               "   	LEFT OUTER JOIN TAccGrid on TAccBill.JID = TAccGrid.JBillID " & _
               "  	LEFT OUTER JOIN TAccount on TAccount.JID = TAccGrid.JAccID " & _
               " 	LEFT OUTER JOIN TAccBillClass on TAccBillClass.JID = TAccBill.JBillType		   " & _
               "  	left outer join TSupClient on TAccGrid.JAuxSupClientID=TSupClient.JID  " & _
               "  	left outer join TEmployee on TAccGrid.JAuxPersonID=TEmployee.JID  " & _
               "  	left outer join TDepartment Tmp on TAccGrid.JAuxDeptID = Tmp.JID  " & _
               "    left outer join TAccItem   on TAccItem.JID = TAccGrid.JAux1" & _
               "  left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TAccGrid.JAux2"
        ' JDCID here is the account's own direction from TAccount, not a per-line value. JUseName
        ' shows '作废' for any nonzero JUseID, negative or positive.
        Me.PRunTransCmd(sCmd)


        ' Grants operations 35050, 35051 and 35060 on functions 61775 and 61776 to both user 1 and
        ' group 1, in the same user/function/operation order as the earlier seed rows.
        sCmd = "         insert tuserfunc values(1,61775,35050)   " & _
               "         insert tuserfunc values(1,61775,35051)   " & _
               "         insert tuserfunc values(1,61775,35060)   " & _
               "         insert tusergroupfunc values(1,61775,35050)   " & _
               "         insert tusergroupfunc values(1,61775,35051)   " & _
               "         insert tusergroupfunc values(1,61775,35060)   " & _
               "         insert tuserfunc values(1,61776,35050)   " & _
               "         insert tuserfunc values(1,61776,35051)   " & _
               "         insert tuserfunc values(1,61776,35060)   " & _
               "         insert tusergroupfunc values(1,61776,35050)   " & _
               "         insert tusergroupfunc values(1,61776,35051)   " & _
               "         insert tusergroupfunc values(1,61776,35060)  "
        Me.PRunTransCmd(sCmd)

        ' Same three operations for functions 61777 and 61778. All four functions also receive
        ' TBodyCol and tpagesetup rows below.
        sCmd = "         insert tuserfunc values(1,61777,35050)   " & _
               "         insert tuserfunc values(1,61777,35051)   " & _
               "         insert tuserfunc values(1,61777,35060)   " & _
               "         insert tusergroupfunc values(1,61777,35050)   " & _
               "         insert tusergroupfunc values(1,61777,35051)   " & _
               "         insert tusergroupfunc values(1,61777,35060)   " & _
               "         insert tuserfunc values(1,61778,35050)   " & _
               "         insert tuserfunc values(1,61778,35051)   " & _
               "         insert tuserfunc values(1,61778,35060)   " & _
               "         insert tusergroupfunc values(1,61778,35050)   " & _
               "         insert tusergroupfunc values(1,61778,35051)   " & _
               "         insert tusergroupfunc values(1,61778,35060)  "
        Me.PRunTransCmd(sCmd)

        ' Column layout for function 61775: eight fields numbered 10 to 80. They run from customer
        ' code and name, through opening, period debit, period credit and closing amounts, to two
        ' direction columns (方向) for opening and closing.
        sCmd = "         insert TBodyCol values(61775,10,'JSupClientCode','客户编码','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61775,20,'JSupClientName','客户名称','',40,1,1,0,25)   " & _
               "         insert TBodyCol values(61775,30,'JOpenAmt','期初金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61775,40,'JDebitAmt','本期借方金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61775,50,'JCreditAmt','本期贷方金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61775,60,'JEndAmt','期末余额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61775,70,'JOpenDCName','方向','',10,1,1,0,10)   " & _
               "         insert TBodyCol values(61775,80,'JEndDCName','方向','',10,1,1,0,10)  "
        Me.PRunTransCmd(sCmd)

        ' 61776 uses the amount and direction fields of 61775 but starts with account code and
        ' name instead of customer code and name.
        sCmd = "         insert TBodyCol values(61776,10,'JAccCode','科目编码','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61776,20,'JAccName','科目名称','',40,1,1,0,40)   " & _
               "         insert TBodyCol values(61776,30,'JOpenAmt','期初金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61776,40,'JDebitAmt','本期借方金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61776,50,'JCreditAmt','本期贷方金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61776,60,'JEndAmt','期末余额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61776,70,'JOpenDCName','方向','',10,1,1,0,10)   " & _
               "         insert TBodyCol values(61776,80,'JEndDCName','方向','',10,1,1,0,10)  "
        Me.PRunTransCmd(sCmd)

        ' 61777 repeats the 61775 layout with supplier labels (供应商) in place of customer labels
        ' (客户).
        sCmd = "         insert TBodyCol values(61777,10,'JSupClientCode','供应商编码','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61777,20,'JSupClientName','供应商名称','',40,1,1,0,40)   " & _
               "         insert TBodyCol values(61777,30,'JOpenAmt','期初金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61777,40,'JDebitAmt','本期借方金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61777,50,'JCreditAmt','本期贷方金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61777,60,'JEndAmt','期末余额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61777,70,'JOpenDCName','方向','',10,1,1,0,10)   " & _
               "         insert TBodyCol values(61777,80,'JEndDCName','方向','',10,1,1,0,10)  "
        Me.PRunTransCmd(sCmd)
        ' 61778 repeats the account-based layout of 61776.
        sCmd = "         insert TBodyCol values(61778,10,'JAccCode','科目编码','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61778,20,'JAccName','科目名称','',40,1,1,0,40)   " & _
               "         insert TBodyCol values(61778,30,'JOpenAmt','期初金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61778,40,'JDebitAmt','本期借方金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61778,50,'JCreditAmt','本期贷方金额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61778,60,'JEndAmt','期末余额','',25,1,1,0,25)   " & _
               "         insert TBodyCol values(61778,70,'JOpenDCName','方向','',10,1,1,0,10)   " & _
               "         insert TBodyCol values(61778,80,'JEndDCName','方向','',10,1,1,0,10)  "
        Me.PRunTransCmd(sCmd)


        ' One A4 page setup for each of the functions 61775 to 61778, all with identical numeric
        ' settings.
        sCmd = "         insert tpagesetup values(61775,'A4',0,150,150,200,200)   " & _
               "         insert tpagesetup values(61776,'A4',0,150,150,200,200)   " & _
               "         insert tpagesetup values(61777,'A4',0,150,150,200,200)   " & _
               "         insert tpagesetup values(61778,'A4',0,150,150,200,200) "
        Me.PRunTransCmd(sCmd)

        ' Together with the next step, points the JSupClientName column of functions 120600 and
        ' 110600 at JSecondDeptName instead. Only jfieldname changes; labels and widths stay as
        ' they were.
        sCmd = "update tbodycol set jfieldname='JSecondDeptName' where jfunctionid=120600 and jfieldname='JSupClientName'"
        Me.PRunTransCmd(sCmd)

        sCmd = "update tbodycol set jfieldname='JSecondDeptName' where jfunctionid=110600 and jfieldname='JSupClientName'"
        Me.PRunTransCmd(sCmd)
        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VCurPayCollectBillForAcc'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VCurPayCollectBillForAcc"
            Me.PRunTransCmd(sCmd)
        End If
        ' Lists pay/collect bills with JUseID >= 0 for voucher building, with JBillType scaled by
        ' 100 (1507 becomes 150700). For types 1507 and 1508, partner code and name come from
        ' TDepartment through TInnerSupClient, just as the voucher views treat JSupClientID on
        ' those bills as a department; other types use TSupClient. Missing lookups become ''
        ' through isnull.
        sCmd = " create view VCurPayCollectBillForAcc " & _
            "                      as select TmpPayCollectBill.JID,JBillType=TmpPayCollectBill.JBillType*100,TmpPayCollectBill.JBillDate, " & _
            "                      TmpPayCollectBill.JBillCode,TmpPayCollectBill.JDeptID,JDeptCode=TDepartment.JClassCode, " & _
            "                      JDeptName=TDepartment.JClassName,TmpPayCollectBill.JSupClientID, " & _
            "                 JSupClientCode=isnull(case when TmpPayCollectBill.JBillType in(1507,1508) then TInnerSupClient.JClassCode else TSupClient.JSupClientCode end,''), " & _
            "                JSupClientName=isnull(case when TmpPayCollectBill.JBillType in(1507,1508) then TInnerSupClient.JClassName else TSupClient.JSupClientName end,''), " & _
            "                TmpPayCollectBill.JHandleID, " & _
            "                      JHandleCode=isnull(TEmployee.JEmpCode,''),JHandleName=isnull(TEmployee.JEmpName,''), " & _
            "                      TmpPayCollectBill.JClrAmt,TmpPayCollectBill.JDiscAmt,TmpPayCollectBill.JInputrID,TmpPayCollectBill.JChkrID, " & _
            "                      TmpPayCollectBill.JAccBillID,TmpPayCollectBill.JUseID,TmpPayCollectBill.JSheetNumber, " & _
            "                      TmpPayCollectBill.JSettlementID,JSettlementName=isnull(TSettlement.JClassName,''),TmpPayCollectBill.JMemo " & _
            "                      from  " & _
            "                       (select * from TPayCollectBill  " & _
            "                       where JUseID>=0)  " & _
            "                       as TmpPayCollectBill " & _
            "                      left outer join TDepartment on TDepartment.JID=TmpPayCollectBill.JDeptID  " & _
            "                      left outer join TSupClient on TSupClient.JID=TmpPayCollectBill.JSupClientID  " & _
            "                       left outer join TEmployee on TEmployee.JID=TmpPayCollectBill.JHandleID " & _
            "                      left outer join TSettlement on TSettlement.JID=TmpPayCollectBill.JSettlementID  " & _
            "                 left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TmpPayCollectBill.JSupClientID " & _
            "    "
        Me.PRunTransCmd(sCmd)

        ' Layout for function 61833: nine columns numbered 10 to 90. All nine field names appear
        ' among the columns CInventBillState returns when @iIsDetaileReport = 0, with
        ' JAuxStockText returned as ''.
        sCmd = "insert tbodycol values(61833,10,'JGoodsCode','货品编码','',25,1,1,0,25)" & _
        " insert tbodycol values(61833,20,'JGoodsName','货品名称','',40,1,1,0,40)" & _
        " insert tbodycol values(61833,30,'JModel','规格','',20,1,1,0,20)" & _
        " insert tbodycol values(61833,40,'JUnit','单位','',15,1,1,0,15)" & _
        " insert tbodycol values(61833,50,'JMultiUnit','辅助单位','',25,1,1,0,25)" & _
        " insert tbodycol values(61833,60,'JGridQty','数量','',20	,1,1,0,20)" & _
        " insert tbodycol values(61833,70,'JAuxStockText','辅助数量','',20,1,1,0,20)" & _
        " insert tbodycol values(61833,80,'JSaleAmt','零售金额	','',25,1,1,0,25)" & _
        " insert tbodycol values(61833,90,'JCostAmt','成本金额	','',25,1,1,0,25)"
        Me.PRunTransCmd(sCmd)

        ' Layout for function 61834: eleven columns numbered 10 to 110. They add bill date, bill
        ' code, unit price and a remark column to the goods fields of the 61833 layout.
        sCmd = "insert tbodycol values(61834,10,'JBillDate','开单日期','',20,1,1,0,20)" & _
        " insert tbodycol values(61834,20,'JBillCode','单据编号','',30,1,1,0,30)" & _
        " insert tbodycol values(61834,30,'JGoodsCode','货品编码','',25,1,1,0,25)" & _
        " insert tbodycol values(61834,40,'JGoodsName','货品名称','',40,1,1,0,40)" & _
        " insert tbodycol values(61834,50,'JModel','规格','',20,1,1,0,20)" & _
        " insert tbodycol values(61834,60,'JUnit','单位','',15	,1,1,0,15)" & _
        " insert tbodycol values(61834,70,'JGridQty','数量','',20,1,1,0,20)" & _
        " insert tbodycol values(61834,80,'JGridPrice','单价','',20,1,1,0,20)" & _
        " insert tbodycol values(61834,90,'JSaleAmt','零售金额	','',25,1,1,0,25)" & _
        " insert tbodycol values(61834,100,'JCostAmt','成本金额','',25,1,1,0,25)" & _
        " insert tbodycol values(61834,110,'JSummary','备注','',50	,1,1,0,50)"
        Me.PRunTransCmd(sCmd)


        ' Gives user 1 and group 1 operations 35050, 35051 and 35060 on 61833 and 61834.
        ' Statements that run into the previous one without a space still parse as separate
        ' INSERTs.
        sCmd = "insert tuserfunc values(1,61833,35050) " & _
            " insert tuserfunc values(1,61833,35060) " & _
            " insert tuserfunc values(1,61833,35051) " & _
            " insert tusergroupfunc values(1,61833,35050) " & _
            " insert tusergroupfunc values(1,61833,35060)" & _
            "insert tusergroupfunc values(1,61833,35051)" & _
            "insert tuserfunc values(1,61834,35050) " & _
            " insert tuserfunc values(1,61834,35060) " & _
            " insert tuserfunc values(1,61834,35051) " & _
            " insert tusergroupfunc values(1,61834,35050) " & _
            " insert tusergroupfunc values(1,61834,35060)" & _
            "insert tusergroupfunc values(1,61834,35051)"
        Me.PRunTransCmd(sCmd)

        ' A4 page setups for 61833 and 61834 with the same numbers as the other new functions.
        sCmd = "insert tpagesetup values(61833,'A4',0,150,150,200,200) " & _
            "  insert tpagesetup values(61834,'A4',0,150,150,200,200)"
        Me.PRunTransCmd(sCmd)


        ' CInventBillState reports stock movements from TStockIOGrid. SELECT TOP 0 ... INTO
        ' #TempTB creates an empty temp table whose column types come from the CONVERT
        ' expressions, and INSERT #TempTB EXEC(...) fills it from dynamic SQL. @sCondition is
        ' pasted as raw SQL between the joins and the GROUP BY, so it must be empty or a complete
        ' WHERE clause over the joined tables. Any single quote written inside the EXEC literal
        ' must be doubled.
        sCmd = " " & _
          " create proc CInventBillState " & _
          " 	(@sCondition varchar(8000)='',@iIsDetaileReport int=0)" & _
          "	as " & _
          "       " & _
          "       set nocount on" & _
          "		select top 0 JBillDate=convert(datetime,'2009-12-17 16:11:00'),JDeptID=convert(int,0),        " & _
          "        JStockID=convert(int,0),JClassCode=convert(varchar(60),''), " & _
          "		JClassName=convert(varchar(60),''),JBillCode=convert(varchar(60),''),JGoodsID=convert(int,0),        " & _
          "        JGoodsCode=convert(varchar(60),''),JGoodsName=convert(varchar(60),''), " & _
          "		JModel=convert(varchar(60),''),JUnit=convert(varchar(60),''),JMultiUnit=convert(varchar(60),''),        " & _
          "        JGridQty=convert(decimal(18,6),0),JGridPrice=convert(decimal(18,6),0),JSaleAmt=convert(decimal(18,6),0), " & _
          "		JCostAmt=convert(decimal(18,6),0),JMemo=convert(varchar(120),''),JID=convert(int,0),JBillType=convert(int,0)        " & _
          "        into #TempTB  " & _
          " " & _
          " insert #TempTB  " & _
          " exec(' " & _
          "	declare @iCurYM int" & _
          "	select @iCurYM=sum(case jid when 41006 then jpara*100 else jpara end) from tsystempara where jid in (41006,41007)" & _
          "	select JBillDate,tstockiobill.JDeptID,JStockID," & _
          "	TDepartment.JClassCode,TDepartment.JClassName,JBillCode," & _
          "	tstockiogrid.JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit," & _
          "	JGridQty=sum(case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end)," & _
          "	JGridPrice=case sum(case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end)" & _
          "				when 0 then 0 " & _
          " 				  else " & _
          " 				  sum(" & _
          " 					  case JBillType when 1104 then JGridPrice " & _
          " 									 else" & _
          " 								   	case when year(JBillDate)*100+month(JBillDate)>=@iCurYM then vcurcostprice.JCostPrice " & _
          " 										 else JGridPrice " & _
          " 								 		end " & _
          " 									end" & _
          " 					* case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end" & _
          "  				)" & _
          " 				/sum(case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end)" & _
          " 			   end," & _
          "	JSaleAmt=sum(case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end)*TGoods.JPointSalePrice," & _
          "	JCostAmt=sum(" & _
          " 		  case JBillType when 1104 then JGridPrice " & _
          " 									 else" & _
          " 								   	case when year(JBillDate)*100+month(JBillDate)>=@iCurYM then vcurcostprice.JCostPrice " & _
          " 										 else JGridPrice " & _
          " 								 		end " & _
          " 									end" & _
          " 		 * case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end" & _
          " 		)," & _
          "	tstockiogrid.JMemo,JBillID as JID,JBillType" & _
          "	from tstockiogrid" & _
          "	left outer join TGoods on TGoods.JID=tstockiogrid.JGoodsID" & _
          "	left outer join tstockiobill on tstockiobill.JID=tstockiogrid.JBillID" & _
          "	left outer join (select JGoodsID as JGoodsJID,JTransRate,JMultiunit from TAuxMultiUnit) TAuxMultiUnit on  TAuxMultiUnit.JGoodsJID=tstockiogrid.JGoodsID   " & _
          "	left outer join TDepartment on TDepartment.JID=tstockiobill.JDeptID" & _
          "	left outer join (select JDeptID as JDeptJID,JGoodsID as JGoodsJID,JCostPrice from vcurcostprice) as vcurcostprice on vcurcostprice.JGoodsJID=tstockiogrid.JGoodsID" & _
          "                            and vcurcostprice.JDeptJID=tstockiobill.JDeptID" & _
          "    ' + @sCondition + "
        ' Unit cost per line is JGridPrice for JBillType 1104. For other types it is
        ' vcurcostprice.JCostPrice when the bill's year*100+month is at or after @iCurYM, and
        ' JGridPrice for earlier bills. @iCurYM is tsystempara 41006 times 100 plus 41007.
        ' Quantities are multiplied by JTransRate when JMultiUnitID > 0. Example: quantity 2, rate
        ' 12 and cost 3.50 give JGridQty 24 and JCostAmt 84.00. JGridPrice is cost over quantity,
        ' or 0 when the quantity sums to 0.
        sCmd = sCmd & "' " & _
      "	group by tstockiogrid.JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit,TGoods.JPointSalePrice, " & _
      " tstockiobill.JDeptID,JStockID,JBillDate,TDepartment.JClassCode,TDepartment.JClassName,JBillCode,tstockiogrid.JMemo," & _
      "	JGridPrice,vcurcostprice.JCostPrice,JBillID,JBillType    " & _
      "')  " & _
      "if @iIsDetaileReport=0" & _
     "	select JGoodsID,JDeptID,JClassCode,JClassName,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit," & _
     "	JGridQty=sum(JGridQty),JAuxStockText='',JSaleAmt=sum(JSaleAmt),JCostAmt=sum(JCostAmt)" & _
     "	from #TempTB" & _
     "	group by JGoodsID,JDeptID,JClassCode,JClassName,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit" & _
        "		  else" & _
        "	select JID,JBillType,JGoodsID,JDeptID,JClassCode,JClassName,JBillDate,JBillCode,JGoodsCode,JGoodsName,JModel,JUnit," & _
        "	JGridQty=sum(JGridQty),JGridPrice,JSaleAmt=sum(JSaleAmt),JCostAmt=sum(JCostAmt),JMemo" & _
        "	from #TempTB" & _
        "	group by JGoodsID,JDeptID,JClassCode,JClassName,JGoodsCode,JGoodsName,JModel,JUnit,JBillDate, " & _
        "             JGridPrice,JMemo,JBillCode, JID,JBillType " & _
         " order by JBillDate"
        ' With @iIsDetaileReport = 0, rows are summed per goods and department. Otherwise they are
        ' grouped per bill and line details and sorted by JBillDate; the ORDER BY belongs to the
        ' ELSE query only. JSaleAmt is the converted quantity times TGoods.JPointSalePrice.
        Me.PRunTransCmd(sCmd)


        ' Grants operation 35010 on function 30631 to group 1 and user 1.
        sCmd = "insert tusergroupfunc values(1,30631,35010)insert tuserfunc values(1,30631,35010) "
        Me.PRunTransCmd(sCmd)

        ' Added, then set to 0 for all rows in a separate batch, because the DEFAULT covers only
        ' later inserts. VOrderBillBrow and VDeptInSaleStatus2 below select this column.
        sCmd = "alter table TOrderBill	add	JGoodsConfirmID int default 0"
        Me.PRunTransCmd(sCmd)

        sCmd = "update TOrderBill set JGoodsConfirmID =0"
        Me.PRunTransCmd(sCmd)

        ' JUseID3 and JUseBillType3 get no DEFAULT, so rows inserted later without them hold NULL.
        ' The UPDATE after both ALTERs sets existing rows to 0. VOrderGrid, VIncorporateRepairBill
        ' and the JFillInID steps read these columns.
        sCmd = "alter table TOrderGrid add JUseID3 int "
        Me.PRunTransCmd(sCmd)

        sCmd = "alter table TOrderGrid add JUseBillType3 int "
        Me.PRunTransCmd(sCmd)


        sCmd = "update TOrderGrid set JUseID3 =0,JUseBillType3=0"
        Me.PRunTransCmd(sCmd)

        ' JFillInID is derived from existing links in three ordered steps. First, bills referenced
        ' through JUseID2 with JUseBillType2 = 1303 get 1. Then bills referenced through JUseID3
        ' with JUseBillType3 = 1303 get 2, overwriting a 1 for a bill linked both ways. Finally,
        ' every row still NULL gets 0. VOrderBillBrow turns 0, 1 and 2 into JFillInText labels for
        ' type 1303.
        sCmd = "alter table TOrderBill	add	JFillInID int default 0"
        Me.PRunTransCmd(sCmd)

        ' Example: if a grid row of another bill carries JUseID2 = 45 and JUseBillType2 = 1303,
        ' order bill 45 gets JFillInID 1. The GROUP BY only removes repeated IDs from the IN list.
        sCmd = "update TOrderBill set JFillInID =1  where TOrderBill.JID in (Select JUseID2 from TOrderGrid where JUseID2>0 and JUseBillType2=1303 group by JUseID2)"
        Me.PRunTransCmd(sCmd)


        sCmd = "update TOrderBill set JFillInID =2 where TOrderBill.JID in (Select JUseID3 from TOrderGrid where JUseID3>0 and JUseBillType3=1303 group by JUseID3)"
        Me.PRunTransCmd(sCmd)


        ' Runs last, so it reaches only the rows neither link update set. Without it, those NULLs
        ' would fall into the '' branch of JFillInText instead of the label for 0.
        sCmd = "update TOrderBill set JFillInID =0 where JFillInID is null"
        Me.PRunTransCmd(sCmd)

        ' Grants operation 35010 on function 20045 to user 1 and group 1; the next step does the
        ' same for 20046.
        sCmd = "insert into tuserfunc values(1,20045,35010)" & _
        "insert into tusergroupfunc values(1,20045,35010)"
        Me.PRunTransCmd(sCmd)

        sCmd = "insert into tuserfunc values(1,20046,35010)" & _
        "insert into tusergroupfunc values(1,20046,35010)"
        Me.PRunTransCmd(sCmd)

        ' Lists grid rows of 1303 bills that are checked (JChkrID > 0), not voided (JUseID <> -1)
        ' and have nonzero JChkrQty. It leaves out any bill whose JID appears as JUseID3 on some
        ' TOrderGrid row. JUnit is TGoods.JUnit when JMultiUnitID is 0, and the TMultiUnit unit
        ' otherwise. JCountState is '已合并' when the row's own JUseID3 > 0, else '未合并'.
        sCmd = "create view VIncorporateRepairBill  " & _
        " as   " & _
        " select b.JID,g.JBillID,g.JID as JGridJID,JBillDate,JBillCode,JDeptID,JDeptName=TDepartment.JClassName,JBillType,JStockID, " & _
        "         JSecondDeptID,JSecondDeptName=TDept2.JClassName, " & _
        "         g.JGoodsID,JGoodsCode,JGoodsName,JModel,  " & _
        "         JUnit=case when g.JMultiUnitID=0 then TGoods.JUnit else isnull(TMultiUnit.JUnit,'') end, " & _
        "         JGridQty,JChkrQty,JDiscRate, " & _
        "         JGridPrice,JGridAmt,JMultiUnitID,JMultiUnitText,g.JTransRate,g.JUseID3, g.JUseBillType3, " & _
        "       JCountState=case when JUseID3 >0 then '已合并' else '未合并' end " & _
        "  from TOrderBill b  " & _
        "  left outer join TOrderGrid g on b.JID=g.JBillID  " & _
        "  left outer join TDepartment on b.JDeptID=TDepartment.JID  " & _
        "  left outer join TDepartment as TDept2 on b.JSecondDeptID=TDept2.JID  " & _
        "  LEFT OUTER JOIN TGoods ON g.JGoodsID = TGoods.JID   " & _
        "   left outer join TMultiUnit on TMultiUnit.JID=g.JMultiUnitID  " & _
        "  where JBillType =1303 and b.JUseID<>-1 and JChkrID>0 and g.JChkrQty <> 0 " & _
        " and b.JID not in (select JUseID3 from TOrderGrid where JUseID3 >0 group by JUseID3)"
        Me.PRunTransCmd(sCmd)


        ' VOrderGrid is dropped and rebuilt only after JUseID3 and JUseBillType3 exist, since the
        ' new definition selects both.
        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VOrderGrid'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop VIEW VOrderGrid"
            Me.PRunTransCmd(sCmd)
        End If


        ' JTaxGridPrice is JGridPrice * (1 + JTaxRate), so 100 at 0.13 gives 113; it is the plain
        ' price when the rate is 0. JBrandName is '' for JBrandID 0, and JUnit follows the same
        ' multi-unit rule as VIncorporateRepairBill.
        sCmd = "create view VOrderGrid as         " & _
        "SELECT TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel,        " & _
        "	JBrandName = case TGoods.JBrandID when 0 then '' else TBrand.JClassName end ,         " & _
        "	JUnit=case TOrderGrid.JMultiUnitID when 0 then TGoods.JUnit else isnull(TMultiUnit.JUnit,'') end,      " & _
        "	TGoods.JBarCode, TOrderGrid.JID, TOrderGrid.JBillID,         " & _
        "	TOrderGrid.JOrderID, TOrderGrid.JGoodsID, TOrderGrid.JGridQty,          " & _
        "	TOrderGrid.JChkrQty, TOrderGrid.JGridAmt, TOrderGrid.JGridPrice,       " & _
        "	JTaxGridPrice=case TOrderGrid.JTaxRate when 0 then TOrderGrid.JGridPrice else TOrderGrid.JGridPrice * (1+TOrderGrid.JTaxRate) end,       " & _
        "	TOrderGrid.JDiscRate,TOrderGrid.JTaxRate,TOrderGrid.JUseID, TOrderGrid.JUseBillType,         " & _
        "	TOrderGrid.JReceivingInform,         " & _
        "	TOrderGrid.JMultiUnitID,     " & _
        "	TOrderGrid.JMultiUnitText,     " & _
        "	TOrderGrid.JTransRate,     " & _
        "	TOrderGrid.JDifferenceQty,   " & _
        "	TOrderGrid.JConsignInfo,   " & _
        "	TOrderGrid.JUseID2,   " & _
        "	TOrderGrid.JUseBillType2,   " & _
        "	TOrderGrid.JUseID3,   " & _
        "	TOrderGrid.JUseBillType3 " & _
        " FROM TOrderGrid          " & _
        "LEFT OUTER JOIN TGoods ON TOrderGrid.JGoodsID = TGoods.JID         " & _
        "LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID     " & _
        "LEFT outer join TMultiUnit on TMultiUnit.JID=TOrderGrid.JmultiUnitID "
        Me.PRunTransCmd(sCmd)

        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VOrderBillBrow'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VOrderBillBrow"
            Me.PRunTransCmd(sCmd)
        End If

        ' JBillCode prefers JCustomBillCode when it is non-blank after trimming. JSupClientName
        ' comes from the second department for type 1303 and for 1301 with JSupplyType = 1, and
        ' from TSupClient otherwise. JIsUsed is 1 when some TStockIOBill has JUseID equal to this
        ' bill and JUseBillType equal to its type. JFillInText, JGoodsConfirmText and
        ' JGoodsConfirmOperName are filled for type 1303 only.
        sCmd = "create View VOrderBillBrow " & _
                    "                    as select " & _
                    "                    TOrderBill.JID,TOrderBill.JBillDate, " & _
                "    JBillCode=case when  len(rtrim(ltrim(isnull(TOrderBill.JCustomBillCode,''))))>0 then TOrderBill.JCustomBillCode else  TOrderBill.JBillCode end, " & _
                "    TOrderBill.JSupClientID, " & _
                "                         JSupClientName =case when TOrderBill.JBillType =1303 or (TOrderBill.JBillType=1301 and TOrderBill.JSupplyType=1) " & _
                "                         then isnull(TDepartment1.JClassName,'') else isnull(TSupClient.JSupClientName,'') end,  " & _
                "                        JGridQty=(select isnull(sum(JGridQty),0) from TOrderGrid where JBillID = TOrderBill.JID),  " & _
                "             TOrderBill.JBillAmt,TOrderBill.JHandleID, " & _
                "                         JEmpName =case TOrderBill.JHandleID when 0 then '' else TEmployee.JEmpName end, " & _
                "                         TOrderBill.JDeptID, " & _
                "                         JDeptName =case TOrderBill.JDeptID when 0 then '' else TDepartment.JClassName end,  " & _
                "                         TOrderBill.JBillType, TOrderBill.JAskType, TOrderBill.JStockID, " & _
                "                         JStockName=case TOrderBill.JStockID when 0 then '' else TStock.JClassName end,  " & _
                "                         TOrderBill.JDeliveryDaten, TOrderBill.JUseID, TOrderBill.JClientDisc, " & _
                "                        JUseState=case TOrderBill.JUseID when -2 then '完成' " & _
                "                                                 when -1 then '中止'  " & _
                "          else  " & _
                "         case  when TOrderBill.JChkrID = 0 then '待审'  " & _
                "               when TOrderBill.JChkrID > 0 then " & _
                "               case when TOrderBill.JBilltype =1301 then " & _
                "                    case isnull((Select top 1 JID from TStockIOBill where JUseID =TOrderBill.JID and JUseBillType=1301),0) " & _
                "                         when 0 then '已审'" & _
                "                           else case isnull((Select top 1 JID from VPurchOrderCarryOutStatus where JID =TOrderBill.JID and JCarryoutStatus=0),0)  " & _
                "           	    when 0 then '完成' else '未完成'" & _
                "                               end  " & _
                "                    end " & _
                "                when TOrderBill.JBilltype =1302 then " & _
                "                    case isnull((Select top 1 JID from TStockIOBill where JUseID =TOrderBill.JID and JUseBillType=1302),0) " & _
                "                         when 0 then '已审'" & _
                "                           else case isnull((Select top 1 JID from VSaleOrderCarryOutStatus where JID =TOrderBill.JID and JCarryoutStatus=0),0)  " & _
                "               	    when 0 then '完成' else '未完成'" & _
                "                               end  " & _
                "                    end       " & _
                "                when TOrderBill.JBilltype =1313 then     " & _
                "                    case when TOrderBill.JChkrID>0 then '已审' else '' end    " & _
                "                else '已审'  " & _
                "               end  " & _
                "         end " & _
                "    end, " & _
                "             TOrderBill.JInputrID,JInputrName=TUser.JUserName,TOrderBill.JChkrID, " & _
                "                         TOrderBill.JChkrID2,TOrderBill.JSupplyType,TOrderBill.JSecondDeptID, " & _
                "                         JSecondDeptName= case TOrderBill.JSecondDeptID when 0 then '' else TDepartment1.JClassName end, " & _
                "                         JChkrName =case TOrderBill.JChkrID when 0 then '' else TUserChkrID.JUserName end, " & _
                "                         JIsUsed=case when (select count(*) from TStockIOBill where JUseID=TOrderBill.JID  " & _
                "                         and JUseBillType=TOrderBill.JBillType) >0 then 1 else 0 end, " & _
                "                         JRelationFrom =isnull(case when TOrderBill.JBillType in (1301,1302) then TContractBill.JBillCode end,''),  " & _
                "           TOrderBill.JMaster,       TOrderBill.JMemo,    " & _
                "                        TOrderBill.JProductDaten,TOrderBill.JCompleteDaten,  " & _
                "             JFeedBack =case when TOrderBill.JBilltype=1301 and TOrderBill.JSupplyType>0 then  " & _
                "                          case when JChkrID2 >0 then '已反馈' else '未反馈' end " & _
                "                     else '' end,   TOrderBill.JReply,   " & _
                "                            JReplyText=case TOrderBill.JReply when 0 then '未回复' when 1 then '已回复' else '' end, JFillInID, " & _
                "                            JFillInText = case TOrderBill.JBillType " & _
                "               when 1303 " & _
                "              then case TOrderBill.JFillInID when 0 then '手工填制' when 1 then '汇总下属机构生成' when 2 then '合并本机构生成' else '' end " & _
                "               else '' " & _
                "              end, JGoodsConfirmID, " & _
                " 				JGoodsConfirmText =case TOrderBill.JBillType when 1303 then case when JGoodsConfirmID >0 then '已确认发货' else '未确认发货' end else '' end, " & _
                " 				JGoodsConfirmOperName =case TOrderBill.JBillType when 1303 then case when JGoodsConfirmID >0 then TGoodsConfirmID.JUserName else '' end else '' end " & _
                "                        From TOrderBill LEFT OUTER JOIN TEmployee on TOrderBill.JHandleID = TEmployee.JID " & _
                "                        LEFT OUTER JOIN TDepartment on TOrderBill.JDeptID = TDepartment.JID  " & _
                "                        LEFT OUTER JOIN TDepartment as TDepartment1 on TOrderBill.JSecondDeptID = TDepartment1.JID  " & _
                "                        LEFT OUTER JOIN TStock on TOrderBill.JStockID = TStock.JID  " & _
                "                        LEFT OUTER JOIN TUser on TOrderBill.JInputrID = TUser.JID " & _
                "                        LEFT OUTER JOIN TUser as TUserChkrID on TOrderBill.JChkrID = TUserChkrID.JID  " & _
                " 			LEFT OUTER JOIN TUser as TGoodsConfirmID on TOrderBill.JGoodsConfirmID = TGoodsConfirmID.JID " & _
                " LEFT OUTER JOIN TSupClient on TOrderBill.JSupClientID = TSupClient.JID " & _
                "                        LEFT OUTER JOIN TContractBill on TOrderBill.JUseID = TContractBill.JID and TOrderBill.JUseBillType = TContractBill.JBillType   "

        ' JUseState is chosen in order. JUseID -2 gives '完成' and -1 gives '中止'; otherwise JChkrID
        ' 0 gives '待审'. A checked 1301 or 1302 bill with no referring TStockIOBill is '已审'. With
        ' one, it is '未完成' when the purchase or sale carry-out view has a JCarryoutStatus = 0 row
        ' for it, and '完成' otherwise. Other checked types give '已审', and a negative JChkrID gives
        ' NULL.
        Me.PRunTransCmd(sCmd)

        bExist = Me.PSelectDSWithTrans("sysobjects", " where name = 'VDeptInSaleStatus2'").Tables(0).Rows.Count > 0

        If bExist = True Then
            '  存储过程存在，案VI视图删除vi视图
            sCmd = " Drop View VDeptInSaleStatus2"
            Me.PRunTransCmd(sCmd)
        End If

        ' For each checked 1303 bill, VClientRepairBill sums checked quantity and amount per goods
        ' and unit line, and VDeptInSaleBill sums quantities on 1206 stock bills linked back to
        ' it. JChkrAmt is the sum of round(JChkrQty * JGridPrice * JDiscRate, 2), and JChkrPrice
        ' is that over summed JChkrQty, or 0 when the sum is 0. The link key JUseID1 is
        ' abs(JUseID) / 10 when JUseID % 10 = -5, so -1235 gives 123; otherwise it is JUseID
        ' unchanged.
        sCmd = " create VIEW VDeptInSaleStatus2 " & _
            "     as select VClientRepairBill.JID,VClientRepairBill.JBillType,VClientRepairBill.JBillDate, " & _
            "     VClientRepairBill.JBillCode,VClientRepairBill.JDeptID,JDeptName=TDepartment.JClassName, " & _
            "     VClientRepairBill.JStockID,JStockName=TStock.JClassName,VClientRepairBill.JSecondDeptID, " & _
            "     JSecondDeptName=isnull(TSecondDepartment.JClassName,''),VClientRepairBill.JGoodsConfirmID,VClientRepairBill.JGoodsID, " & _
            "     TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel, " & _
            "   JUnit =case VClientRepairBill.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end, " & _
            "   VClientRepairBill.JMultiUnitID,VClientRepairBill.JMultiUnitText,VClientRepairBill.JTransRate, " & _
            "   VClientRepairBill.JChkrQty,VClientRepairBill.JChkrPrice, " & _
            "     VClientRepairBill.JChkrAmt,JCarryOutQty=isnull(VDeptInSaleBill.JGridQty,0), " & _
            "    JCarryOutAmt=round(isnull(VDeptInSaleBill.JGridQty,0)*VClientRepairBill.JChkrPrice,2), " & _
            "     JBalanceQty=case when VClientRepairBill.JChkrQty>=0 then case " & _
            "      when VClientRepairBill.JChkrQty>isnull(VDeptInSaleBill.JGridQty,0) " & _
            "      then VClientRepairBill.JChkrQty-isnull(VDeptInSaleBill.JGridQty,0) else 0 end else " & _
            "     case when VClientRepairBill.JChkrQty<isnull(VDeptInSaleBill.JGridQty,0) " & _
            "      then VClientRepairBill.JChkrQty-isnull(VDeptInSaleBill.JGridQty,0) else 0 end end, " & _
            "     JBalanceAmt=case when VClientRepairBill.JChkrAmt>=0 then " & _
            "     case when VClientRepairBill.JChkrAmt>round(isnull(VDeptInSaleBill.JGridQty,0)*VClientRepairBill.JChkrPrice,2) " & _
            "     then VClientRepairBill.JChkrAmt-round(isnull(VDeptInSaleBill.JGridQty,0)*VClientRepairBill.JChkrPrice,2) else 0 end " & _
            "      else case when VClientRepairBill.JChkrAmt<round(isnull(VDeptInSaleBill.JGridQty,0)*VClientRepairBill.JChkrPrice,2) " & _
            "     then VClientRepairBill.JChkrAmt-round(isnull(VDeptInSaleBill.JGridQty,0)*VClientRepairBill.JChkrPrice,2) else 0 end end, " & _
            "     JCarryOutStatus=case when VClientRepairBill.JChkrQty>=0 then " & _
            "     case when VClientRepairBill.JChkrQty>isnull(VDeptInSaleBill.JGridQty,0) then 0 else 1 end else " & _
            "      case when VClientRepairBill.JChkrQty<isnull(VDeptInSaleBill.JGridQty,0) then 0 else 1 end end " & _
            "     from " & _
            "     	(select TRepairBill.JID,TRepairBill.JBillType,TRepairBill.JBillDate,TRepairBill.JBillCode, " & _
            "     	TRepairBill.JDeptID,TRepairBill.JStockID,TRepairBill.JSecondDeptID,TRepairBill.JUseID,TRepairBill.JGoodsConfirmID, " & _
            "     	TRepairGrid.JGoodsID, " & _
            "   	TRepairGrid.JMultiUnitID,TRepairGrid.JMultiUnitText,TRepairGrid.JTransRate, " & _
            "   	JGridQty=sum(TRepairGrid.JGridQty),JGridPrice=case sum(TRepairGrid.JGridQty) when 0 then 0 " & _
            "      	else sum(TRepairGrid.JGridAmt)/sum(TRepairGrid.JGridQty) end,JGridAmt=sum(TRepairGrid.JGridAmt), " & _
            "     	JChkrQty=sum(TRepairGrid.JChkrQty),JChkrPrice=case sum(TRepairGrid.JChkrQty) when 0 then 0 " & _
            "      	else sum(round(TRepairGrid.JChkrQty*TRepairGrid.JGridPrice*TRepairGrid.JDiscRate,2))/sum(TRepairGrid.JChkrQty) end, " & _
            "     	JChkrAmt=sum(round(TRepairGrid.JChkrQty*TRepairGrid.JGridPrice*TRepairGrid.JDiscRate,2)) " & _
            "     	from TOrderBill as TRepairBill " & _
            "     	left outer join TOrderGrid as TRepairGrid on TRepairGrid.JBillID=TRepairBill.JID " & _
            "     	where TRepairBill.JBillType=1303 and TRepairBill.JChkrID>0 " & _
            "     	group by TRepairBill.JID,TRepairBill.JBillType,TRepairBill.JBillDate,TRepairBill.JBillCode, " & _
            "     	TRepairBill.JDeptID,TRepairBill.JStockID,TRepairBill.JSecondDeptID,TRepairBill.JUseID,TRepairBill.JGoodsConfirmID, " & _
            "        TRepairGrid.JGoodsID, " & _
            "   	TRepairGrid.JMultiUnitID,TRepairGrid.JMultiUnitText,TRepairGrid.JTransRate) " & _
            "     	as VClientRepairBill " & _
            "          left outer join " & _
            "      	(select TStockIOBill.JBillType,TStockIOBill.JUseID,JUseID1= case when TStockIOBill.JUseID%10=-5 then abs(TStockIOBill.JUseID)/10 else  TStockIOBill.JUseID end , " & _
            "       TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID,  JGridQty=sum(TStockIOGrid.JGridQty) " & _
            "       	from TStockIOBill " & _
            "     	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
            "     	where TStockIOBill.JBillType=1206 and TStockIOBill.JUseBillType=1303 and (TStockIOBill.JUseID<>-1 or TStockIOBill.JUseID<>-5) " & _
            "  	group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID) " & _
            "     	as VDeptInSaleBill " & _
            "              on VDeptInSaleBill.JUseID1=VClientRepairBill.JID and VDeptInSaleBill.JUseBillType=VClientRepairBill.JBillType " & _
            "              and VDeptInSaleBill.JGoodsID=VClientRepairBill.JGoodsID " & _
            "     left outer join TStock on TStock.JID=VClientRepairBill.JStockID " & _
            "     left outer join TDepartment on TDepartment.JID=VClientRepairBill.JDeptID " & _
            "     left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VClientRepairBill.JSecondDeptID " & _
            "     left outer join TGoods on TGoods.JID=VClientRepairBill.JGoodsID " & _
            "   left outer join TMultiUnit on TMultiUnit.JID=VClientRepairBill.JMultiUnitID    "
        ' Traced: JChkrQty 10 with 4 shipped gives JBalanceQty 6 and JCarryOutStatus 0, while 12
        ' shipped gives 0 and status 1. For a negative JChkrQty the test flips: -5 against -2
        ' shipped gives -3 and status 0. JCarryOutAmt is round(shipped * JChkrPrice, 2), for
        ' example 4 * 2.5 = 10.00. JBalanceAmt compares JChkrAmt with that amount by the same
        ' rule. A bill with no shipments counts 0 through isnull.
        Me.PRunTransCmd(sCmd)
    End Sub

End Class
