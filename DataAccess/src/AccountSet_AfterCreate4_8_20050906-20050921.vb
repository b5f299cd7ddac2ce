' Upgrade steps for AccountSet, each a private routine named by date that seeds configuration rows
' and changes the schema. Seed data goes in as parallel arrays, where index i of every array makes
' up one row, and is passed to the PIns* helpers. Schema changes and data fixes are SQL text run
' through PRunTransCmd. The arrays are class-level and shared by all steps, so each step
' re-dimensions them before filling them. Views are checked in sysobjects, dropped if present and
' then created again, so a step can run more than once without failing on an existing view.
Option Strict Off
Option Explicit On

Partial Public Class AccountSet

    ''' <summary>
    ''' Seeds rights, grid columns and page setup for functions 61910 and 61911. It then removes
    ''' duplicate class relations, sets the two code-length parameters, and rebuilds VAuxPosGoods on
    ''' top of those parameters.
    ''' </summary>
    Private Sub PAfterCreate4_8_20050906()
        Dim sSql As String

        ' ReDim without Preserve throws away whatever an earlier step left in these shared arrays.
        ' Every slot must therefore be set again before the helper call.
        ReDim iArr1(3)
        ReDim iArr2(3)
        ReDim iArr3(3)

        iArr1(0) = 1
        iArr1(1) = 1
        iArr1(2) = 1
        iArr1(3) = 1

        iArr2(0) = 61910
        iArr2(1) = 61910
        iArr2(2) = 61911
        iArr2(3) = 61911

        iArr3(0) = 35050
        iArr3(1) = 35060
        iArr3(2) = 35050
        iArr3(3) = 35060

        Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' The four (function, value) pairs from the call above are repeated here, once with first
        ' value 1 and once with first value 2, which gives eight rows.
        ReDim iArr1(7)
        ReDim iArr2(7)
        ReDim iArr3(7)

        iArr1(0) = 1
        iArr1(1) = 1
        iArr1(2) = 1
        iArr1(3) = 1

        iArr1(4) = 2
        iArr1(5) = 2
        iArr1(6) = 2
        iArr1(7) = 2

        iArr2(0) = 61910
        iArr2(1) = 61910
        iArr2(2) = 61911
        iArr2(3) = 61911
        iArr2(4) = 61910
        iArr2(5) = 61910
        iArr2(6) = 61911
        iArr2(7) = 61911

        iArr3(0) = 35050
        iArr3(1) = 35060
        iArr3(2) = 35050
        iArr3(3) = 35060
        iArr3(4) = 35050
        iArr3(5) = 35060
        iArr3(6) = 35050
        iArr3(7) = 35060

        Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' One grid column per index: function id, order, field name, caption, an empty quoted
        ' string, width and a flag. The order values go 1, 5, 10, 15, which leaves gaps between
        ' positions.
        ReDim iArr1(3)
        ReDim iArr2(3)
        ReDim sArr3(3)
        ReDim sArr4(3)
        ReDim sArr5(3)
        ReDim iArr6(3)
        ReDim iArr7(3)
        iArr1(0) = 61910
        iArr1(1) = 61910
        iArr1(2) = 61910
        iArr1(3) = 61910

        iArr2(0) = 1
        iArr2(1) = 5
        iArr2(2) = 10
        iArr2(3) = 15


        ' The field names, captions and empty values each carry their own single quotes, the form
        ' of a SQL string literal.
        sArr3(0) = "'JBillDate'"
        sArr3(1) = "'JDeptName'"
        sArr3(2) = "'JHandleName'"
        sArr3(3) = "'JBillAmt'"

        sArr4(0) = "'开单日期'"
        sArr4(1) = "'机构'"
        sArr4(2) = "'营业员'"
        sArr4(3) = "'金额'"

        sArr5(0) = "''"
        sArr5(1) = "''"
        sArr5(2) = "''"
        sArr5(3) = "''"

        iArr6(0) = 25
        iArr6(1) = 25
        iArr6(2) = 25
        iArr6(3) = 25

        iArr7(0) = 1
        iArr7(1) = 1
        iArr7(2) = 1
        iArr7(3) = 1


        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)


        ' The second grid, for 61911, has six columns. The order keeps stepping by 5, from 1 up to
        ' 25.
        ReDim iArr1(5)
        ReDim iArr2(5)
        ReDim sArr3(5)
        ReDim sArr4(5)
        ReDim sArr5(5)
        ReDim iArr6(5)
        ReDim iArr7(5)
        iArr1(0) = 61911
        iArr1(1) = 61911
        iArr1(2) = 61911
        iArr1(3) = 61911
        iArr1(4) = 61911
        iArr1(5) = 61911

        iArr2(0) = 1
        iArr2(1) = 5
        iArr2(2) = 10
        iArr2(3) = 15
        iArr2(4) = 20
        iArr2(5) = 25


        sArr3(0) = "'JBillDate'"
        sArr3(1) = "'JSequenceID'"
        sArr3(2) = "'JMachineID'"
        sArr3(3) = "'JUserName'"
        sArr3(4) = "'JHandleName'"
        sArr3(5) = "'JBillAmt'"

        sArr4(0) = "'开单日期'"
        sArr4(1) = "'流水号'"
        sArr4(2) = "'台号'"
        sArr4(3) = "'收款员'"
        sArr4(4) = "'营业员'"
        sArr4(5) = "'金额'"

        sArr5(0) = "''"
        sArr5(1) = "''"
        sArr5(2) = "''"
        sArr5(3) = "''"
        sArr5(4) = "''"
        sArr5(5) = "''"

        iArr6(0) = 25
        iArr6(1) = 25
        ' Only the JMachineID column gets width 20. The other five columns keep 25.
        iArr6(2) = 20
        iArr6(3) = 25
        iArr6(4) = 25
        iArr6(5) = 25

        iArr7(0) = 1
        iArr7(1) = 1
        iArr7(2) = 1
        iArr7(3) = 1
        iArr7(4) = 1
        iArr7(5) = 1


        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)

        ' Here the string array sArr2 is the second argument and iArr2 moves to third place, so
        ' the arrays are not passed in the same positions as in the earlier calls.
        ReDim iArr1(1)
        ReDim iArr2(1)
        ReDim sArr2(1)
        ReDim iArr3(1)
        ReDim iArr4(1)
        ReDim iArr5(1)
        ReDim iArr6(1)

        iArr1(0) = 61910
        iArr1(1) = 61911

        sArr2(0) = "'A4'"
        sArr2(1) = "'A4'"

        iArr2(0) = 0
        iArr2(1) = 0

        iArr3(0) = 150
        iArr3(1) = 150

        iArr4(0) = 150
        iArr4(1) = 150

        iArr5(0) = 200
        iArr5(1) = 200

        iArr6(0) = 200
        iArr6(1) = 200

        Me.PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)

        ' For each (JClassID, JBasicID) pair, every row except the one with the smallest JID is
        ' deleted. For example, rows with JID 3, 7 and 9 for the same pair leave only JID 3.
        sSql = "delete TClassRelation " & _
            "where JID<>(select min(JID) " & _
            "from TClassRelation as a " & _
            "where JClassID=TClassRelation.JClassID and JBasicID=TClassRelation.JBasicID)"
        PRunTransCmd(sSql)

        ' JPara for 41019 and 41020 is the length passed to replicate in VAuxPosGoods. With 3, a
        ' missing auxiliary code becomes '000'. The view reads these values at query time.
        sSql = "update TSystempara set JPara=3 where JID in (41019,41020)"
        PRunTransCmd(sSql)

        ' CREATE VIEW fails in SQL Server when the name already exists, so any old view is dropped
        ' first. CREATE VIEW must also be the first statement in its batch, which is why it goes
        ' out as a separate command.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxPosGoods'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAuxPosGoods"
            PRunTransCmd(sSql)
        End If

        ' JGoodsMarkCode is the goods code followed by both auxiliary codes, with a zero string
        ' standing in for a missing one. Example with length 3: goods 'A01', aux1 code '012', no
        ' aux2 gives 'A01012000'.
        sSql = "CREATE VIEW VAuxPosGoods" & _
            " as select JGoodsID=TGoods.JID," & _
            "JGoodsMarkCode=TGoods.JGoodsCode +isnull(VAuxRelation1.JAuxAttCode,replicate('0',(select JPara from TSystemPara where JID=41019)))" & _
            " +isnull(VAuxRelation2.JAuxAttCode,replicate('0',(select JPara from TSystemPara where JID=41020))), TGoods.JGoodsCode," & _
            "TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit," & _
            " JAuxAttID1=isnull(VAuxRelation1.JAuxAttID,0),JAuxAttCode1=isnull(VAuxRelation1.JAuxAttCode,0)," & _
            " JAuxAttName1=isnull(VAuxRelation1.JAuxAttName,''),JAuxAttID2=isnull(VAuxRelation2.JAuxAttID,0)," & _
            " JAuxAttCode2=isnull(VAuxRelation2.JAuxAttCode,0),JAuxAttName2=isnull(VAuxRelation2.JAuxAttName,''), " & _
            "TGoods.JMemo,TGoods.JClassID,TGoods.JSupClientID,TGoods.JBarCode,TGoods.JPointSalePrice," & _
            " TGoods.JSale3Price,TGoods.JNoUse" & _
            " from TGoods left outer join VAuxRelation as VAuxRelation1 on VAuxRelation1.JClassID=TGoods.JAuxClassID1" & _
            " left outer join VAuxRelation as VAuxRelation2 on VAuxRelation2.JClassID=TGoods.JAuxClassID2" & _
            " where ((JAuxClassID1>0 and isnull(VAuxRelation1.JAuxAttCode,replicate('0', (select JPara from TSystemPara where JID=41019)))<>replicate('0',(select JPara from TSystemPara where JID=41019))) " & _
            " and (JAuxClassID2>0 and isnull(VAuxRelation2.JAuxAttCode,replicate('0', (select JPara from TSystemPara where JID=41020)))<>replicate('0',(select JPara from TSystemPara where JID=41020)))) " & _
            " or ((JAuxClassID1>0 and isnull(VAuxRelation1.JAuxAttCode,replicate('0', (select JPara from TSystemPara where JID=41019)))<>replicate('0',(select JPara from TSystemPara where JID=41019))) " & _
            " and (JAuxClassID2=0 and isnull(VAuxRelation2.JAuxAttCode,replicate('0', (select JPara from TSystemPara where JID=41020)))=replicate('0',(select JPara from TSystemPara where JID=41020))))" & _
            " or ((JAuxClassID1=0 and isnull(VAuxRelation1.JAuxAttCode,replicate('0', (select JPara from TSystemPara where JID=41019)))=replicate('0',(select JPara from TSystemPara where JID=41019))) " & _
            " and (JAuxClassID2>0 and isnull(VAuxRelation2.JAuxAttCode,replicate('0', (select JPara from TSystemPara where JID=41020)))<>replicate('0',(select JPara from TSystemPara where JID=41020))))" & _
            " union all select JGoodsID=TGoods.JID,JGoodsMarkCode=TGoods.JGoodsCode,TGoods.JGoodsCode,TGoods.JGoodsName," & _
            " TGoods.JModel,TGoods.JUnit,JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2=''," & _
            " JAuxAttName2='',TGoods.JMemo,TGoods.JClassID,TGoods.JSupClientID,TGoods.JBarCode,TGoods.JPointSalePrice," & _
            " TGoods.JSale3Price,TGoods.JNoUse from TGoods where JAuxClassID1=0 and JAuxClassID2=0" & _
            " union all select  JGoodsID=TGoods.JID,JGoodsMarkCode=TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName," & _
            " TGoods.JModel,TGoods.JUnit,JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2=''," & _
            " JAuxAttName2='',TGoods.JMemo,TGoods.JClassID,TGoods.JSupClientID,TGoods.JBarCode,TGoods.JPointSalePrice," & _
            " TGoods.JSale3Price,TGoods.JNoUse from TGoods where JBarCode<>'' and JAuxClassID1=0 and JAuxClassID2=0"
        ' The view's rows come from three sources. The first is goods with one or both auxiliary
        ' classes set and a code that is not all zeros. The second is goods with no auxiliary
        ' class, keyed by goods code. The third is the same goods again, keyed by barcode when the
        ' barcode is not empty, so such goods appear twice.
        PRunTransCmd(sSql)
    End Sub
    ''' <summary>
    ''' Has no steps, so calling it changes nothing.
    ''' </summary>
    Private Sub PAfterCreate4_8_20050907()

    End Sub
    ''' <summary>
    ''' Adds TAdjBill.JStockID and rebuilds VBankOnWay. It also renames two captions in TopBottom
    ''' and TBodyCol.
    ''' </summary>
    Private Sub PAfterCreate4_8_20050912()
        Dim sSql As String
        ' The outer IF skips everything when TAdjBill does not exist. The inner IF adds the column
        ' only when it is missing, so the statement can be run again.
        sSql = "if exists (Select * From sysobjects where name ='TAdjBill')" & _
            " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JStockID'" & _
            " and id = (Select id From sysobjects where name ='TAdjBill'))" & _
            " ALTER TABLE TAdjBill ADD JStockID int DEFAULT 0"
        PRunTransCmd(sSql)

        ' In SQL Server, DEFAULT 0 on a newly added nullable column leaves existing rows NULL, so
        ' this update fills them. It runs every time, so any values already stored in the column
        ' are also set to 0.
        sSql = "update TAdjBill set JStockID=0"
        PRunTransCmd(sSql)

        ' Both updates match on the old JSystemName, so a second run finds no rows and changes
        ' nothing.
        sSql = "update topbottom set JSystemName='返利额',JCustomName='返 利 额:' where JSystemName='折扣额'" & _
                " update tbodycol set JSystemName='本次返利额',JCustomName='本次返利额' where JSystemName='本次折扣额'"
        PRunTransCmd(sSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VBankOnWay'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VBankOnWay"
            PRunTransCmd(sSql)
        End If

        ' Each name or code column gives '' when its id is 0; otherwise it takes the joined value,
        ' which is NULL when the left join finds no match. TDepartment is joined twice under two
        ' aliases. A bill counts as '已收' when any TBankIOBill row has a JUseID equal to its JID,
        ' and as '在途' otherwise. Only rows with JOperationType 2 are listed.
        sSql = "create view VBankOnWay" & _
            " as select TBankIOBill.JID,TBankIOBill.JBillDate," & _
            "TBankIOBill.JBillType,TBankIOBill.JDeptID," & _
            " JDeptCode =case TBankIOBill.JDeptID when 0 then ''" & _
            " else TDepartment.JClassCode end," & _
            " JDeptName =case TBankIOBill.JDeptID when 0 then ''" & _
            " else TDepartment.JClassName end," & _
            " TBankIOBill.JBankID," & _
            " JBankName =case TBankIOBill.JBankID when 0 then ''" & _
            " else TBank.JBankName end," & _
            " TBankIOBill.JSecondDeptID," & _
            " JSecondDeptCode =case TBankIOBill.JSecondDeptID when 0 then ''" & _
            " else TSecondDeptID.JClassCode end," & _
            " JSecondDeptName =case TBankIOBill.JSecondDeptID when 0 then ''" & _
            " else TSecondDeptID.JClassName end, TBankIOBill.JBillAmt," & _
            "TBankIOBill.JSettlementID," & _
            " JSettlementName=case TBankIOBill.JSettlementID when 0 then ''" & _
            " else TSettlement.JClassName end," & _
            " JSheetNumber= isnull(TBankIOBill.JSheetNumber,'')," & _
            "JSettlementDaten= isnull(TBankIOBill.JSettlementDaten,'')," & _
            " TBankIOBill.JOperationType,TBankIOBill.JUseID," & _
            " JBankState=case when TBankIOBill.JID in (select JUseID from TBankIOBill)" & _
            " then '已收' else '在途' end" & _
            " From TBankIOBill" & _
            " LEFT OUTER JOIN TDepartment on TBankIOBill.JDeptID = TDepartment.JID" & _
            " LEFT OUTER JOIN TDepartment as TSecondDeptID on TBankIOBill.JSecondDeptID = TSecondDeptID.JID" & _
            " LEFT OUTER JOIN TBank on TBankIOBill.JBankID = TBank.JID" & _
            " LEFT OUTER JOIN TSettlement on TBankIOBill.JSettlementID = TSettlement.JID " & _
            " where TBankIOBill.JOperationType=2 "
        PRunTransCmd(sSql)
    End Sub
    ''' <summary>
    ''' Seeds function 61991 and adds two grid columns to 61902. It adds TBasicSort.JPriceAttID,
    ''' sets the operation value for 20002 and 20003, and grants six functions to users whose
    ''' group's parent group is 6 or 7.
    ''' </summary>
    Private Sub PAfterCreate4_8_20050913()
        Dim i As Integer
        Dim sBuf As String
        Dim dsRoot As DataSet
        Dim drDsRow As DataRow

        ' Two pairs here, against four in the first step.
        ReDim iArr1(1)
        ReDim iArr2(1)
        ReDim iArr3(1)

        iArr1(0) = 1
        iArr1(1) = 1

        iArr2(0) = 61991
        iArr2(1) = 61991

        iArr3(0) = 35050
        iArr3(1) = 35060

        Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' The two pairs are repeated for the first values 1 and 2.
        ReDim iArr1(3)
        ReDim iArr2(3)
        ReDim iArr3(3)

        iArr1(0) = 1
        iArr1(1) = 1

        iArr1(2) = 2
        iArr1(3) = 2

        iArr2(0) = 61991
        iArr2(1) = 61991

        iArr2(2) = 61991
        iArr2(3) = 61991

        iArr3(0) = 35050
        iArr3(1) = 35060

        iArr3(2) = 35050
        iArr3(3) = 35060

        Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' Twelve grid columns with order 1 to 55 in steps of 5.
        ReDim iArr1(11)
        ReDim iArr2(11)
        ReDim sArr3(11)
        ReDim sArr4(11)
        ReDim sArr5(11)
        ReDim iArr6(11)
        ReDim iArr7(11)

        iArr1(0) = 61991
        iArr1(1) = 61991
        iArr1(2) = 61991
        iArr1(3) = 61991
        iArr1(4) = 61991
        iArr1(5) = 61991
        iArr1(6) = 61991
        iArr1(7) = 61991
        iArr1(8) = 61991
        iArr1(9) = 61991
        iArr1(10) = 61991
        iArr1(11) = 61991

        iArr2(0) = 1
        iArr2(1) = 5
        iArr2(2) = 10
        iArr2(3) = 15
        iArr2(4) = 20
        iArr2(5) = 25
        iArr2(6) = 30
        iArr2(7) = 35
        iArr2(8) = 40
        iArr2(9) = 45
        iArr2(10) = 50
        iArr2(11) = 55

        sArr3(0) = "'JDeptCode'"
        sArr3(1) = "'JDeptName'"
        sArr3(2) = "'JSaleAmt'"
        sArr3(3) = "'JCostAmt'"
        sArr3(4) = "'JGPAmt'"
        sArr3(5) = "'JSingleGPPercent'"
        sArr3(6) = "'JMoneyInAmt'"
        sArr3(7) = "'JMoneyOutAmt'"
        sArr3(8) = "'JMoneyBalanceAmt'"
        sArr3(9) = "'JStockInAmt'"
        sArr3(10) = "'JStockOutAmt'"
        sArr3(11) = "'JStockBalanceAmt'"

        sArr4(0) = "'机构编号'"
        sArr4(1) = "'机构名称'"
        sArr4(2) = "'销售金额'"
        sArr4(3) = "'销售成本'"
        sArr4(4) = "'销售毛利'"
        sArr4(5) = "'毛利率'"
        sArr4(6) = "'回款额'"
        sArr4(7) = "'费用额'"
        sArr4(8) = "'资金差额'"
        sArr4(9) = "'入库金额'"
        sArr4(10) = "'出库金额'"
        sArr4(11) = "'库存差额'"

        sArr5(0) = "''"
        sArr5(1) = "''"
        sArr5(2) = "''"
        sArr5(3) = "''"
        sArr5(4) = "''"
        sArr5(5) = "''"
        sArr5(6) = "''"
        sArr5(7) = "''"
        sArr5(8) = "''"
        sArr5(9) = "''"
        sArr5(10) = "''"
        sArr5(11) = "''"

        ' The two department columns are 25 wide; the ten amount columns are 20.
        iArr6(0) = 25
        iArr6(1) = 25
        iArr6(2) = 20
        iArr6(3) = 20
        iArr6(4) = 20
        iArr6(5) = 20
        iArr6(6) = 20
        iArr6(7) = 20
        iArr6(8) = 20
        iArr6(9) = 20
        iArr6(10) = 20
        iArr6(11) = 20

        iArr7(0) = 1
        iArr7(1) = 1
        iArr7(2) = 1
        iArr7(3) = 1
        iArr7(4) = 1
        iArr7(5) = 1
        iArr7(6) = 1
        iArr7(7) = 1
        iArr7(8) = 1
        iArr7(9) = 1
        iArr7(10) = 1
        iArr7(11) = 1

        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)

        ' A single page-setup row, with the same values as the step above.
        ReDim iArr1(0)
        ReDim sArr2(0)
        ReDim iArr2(0)
        ReDim iArr3(0)
        ReDim iArr4(0)
        ReDim iArr5(0)
        ReDim iArr6(0)

        iArr1(0) = 61991

        sArr2(0) = "'A4'"

        iArr2(0) = 0

        iArr3(0) = 150

        iArr4(0) = 150

        iArr5(0) = 200

        iArr6(0) = 200

        Me.PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)

        ' Only the JSystemName of the existing JGridAmt column for 61902 changes. The two columns
        ' added next take order 6 and 7.
        sBuf = "update tbodycol set JSystemName='实收金额' where" & _
            " JFunctionID=61902 and JFieldName='JGridAmt'"
        PRunTransCmd(sBuf)


        ReDim iArr1(1)
        ReDim iArr2(1)
        ReDim sArr3(1)
        ReDim sArr4(1)
        ReDim sArr5(1)
        ReDim iArr6(1)
        ReDim iArr7(1)
        iArr1(0) = 61902
        iArr1(1) = 61902

        iArr2(0) = 6
        iArr2(1) = 7

        sArr3(0) = "'JDiscAmt'"
        sArr3(1) = "'JPointSaleAmt'"

        sArr4(0) = "'折扣金额'"
        sArr4(1) = "'应收金额'"

        sArr5(0) = "''"
        sArr5(1) = "''"

        iArr6(0) = 25
        iArr6(1) = 25

        iArr7(0) = 1
        iArr7(1) = 1


        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)

        ' Same pattern as TAdjBill.JStockID: add the column only if the table exists and lacks it,
        ' then set every row to 0.
        sBuf = "if exists (Select * From sysobjects where name ='TBasicSort')" & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JPriceAttID'" & _
                " and id = (Select id From sysobjects where name ='TBasicSort'))" & _
                " ALTER TABLE TBasicSort ADD JPriceAttID int DEFAULT 0"
        PRunTransCmd(sBuf)
        sBuf = "update TBasicSort set JPriceAttID=0"
        PRunTransCmd(sBuf)

        ' Two UPDATE statements sent as one batch.
        sBuf = "update TUserFunc set JOperationID=1 " & _
            "where JFunctionID in (20002,20003) " & _
                "update TUserGroupFunc set JOperationID=1 " & _
            "where JFunctionID in (20002,20003) "
        PRunTransCmd(sBuf)

        ' The ids are kept as strings because they are only ever concatenated into SQL text.
        Dim asFuncId() As String = {CStr(20002), CStr(20003) _
                                    , CStr(20006), CStr(20007), CStr(20008), CStr(20009)}
        ' This overload is passed the column list " JID " on its own, apart from the where clause.
        dsRoot = PSelectDSWithTrans("TUser", " JID ", " where JUserGroupID in (Select JID from TUserGroup Where JParentGroupID in (6,7))")

        ' When there is no DataSet or no user matches, no grant statements are built or run.
        If (dsRoot IsNot Nothing) Then
            If (dsRoot.Tables(0).Rows.Count > 0) Then
                ' sBuf still holds the last UPDATE text, so it is cleared here to keep that
                ' statement out of the grant batch.
                sBuf = ""
                For Each drDsRow In dsRoot.Tables(0).Rows
                    For i = 0 To asFuncId.Length - 1
                        ' Each user gets one guarded insert per function id, so two users give
                        ' twelve statements. The insert fills TUserFunc positionally with (user,
                        ' function, 1), which ties it to the table's column order.
                        sBuf = sBuf & " if not exists (Select * from TUserFunc Where JUserID =" & drDsRow("JID") & " and JFunctionID =" & asFuncId(i) & _
                            ") Insert into TUserFunc Values(" & drDsRow("JID") & "," & asFuncId(i) & ",1) "
                    Next
                Next
                ' All the grant statements go out in one command.
                PRunTransCmd(sBuf)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds VAuxCurStockAcc, current stock per year, month, department, store, goods and
    ''' auxiliary pair, priced at the current cost price.
    ''' </summary>
    Private Sub PAfterCreate4_8_20050915()
        Dim sSql As String
        ' The old view is dropped first for the same reason as in the other steps.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxCurStockAcc'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAuxCurStockAcc"
            PRunTransCmd(sSql)
        End If
        ' The derived table joins two sources with union all. The first is opening balances from
        ' TStockAcc matched to TStockAuxAcc, keeping only rows with an auxiliary id above 0. The
        ' second is movements from VAuxGoodsIOSList in the year and month held in parameters 41006
        ' and 41007, with quantity equal to in minus out. Rows are then grouped. Because the cost
        ' price is part of the group key, each group has one price.
        sSql = "Create View VAuxCurStockAcc" & _
               " as select VCurrentStockAcc.JYear,VCurrentStockAcc.JMonth,VCurrentStockAcc.JDeptID," & _
               " VCurrentStockAcc.JStockID,VCurrentStockAcc.JGoodsID,VCurrentStockAcc.JAuxAttID1," & _
               " VCurrentStockAcc.JAuxAttID2,JOpenQty=sum(VCurrentStockAcc.JOpenQty)," & _
               " JOpenAmt=sum(VCurrentStockAcc.JOpenAmt),JCurrentInQty=sum(VCurrentStockAcc.JCurrentInQty)," & _
               " JCurrentInAmt=sum(VCurrentStockAcc.JCurrentInAmt)," & _
               " JCurrentOutQty=sum(VCurrentStockAcc.JCurrentOutQty)," & _
               " JCurrentOutAmt=sum(VCurrentStockAcc.JOpenAmt)+sum(VCurrentStockAcc.JCurrentInAmt)" & _
               " -round(sum(VCurrentStockAcc.JStockQty*isnull(VCurCostPrice.JCostPrice,0)),2)," & _
               " JStockQty=sum(VCurrentStockAcc.JStockQty),JStockPrice=isnull(VCurCostPrice.JCostPrice,0)," & _
               " JStockAmt=round(sum(VCurrentStockAcc.JStockQty*isnull(VCurCostPrice.JCostPrice,0)),2)" & _
               " from (select TStockAcc.JYear,TStockAcc.JMonth,JBillType=0,TStockAcc.JDeptID," & _
               " TStockAcc.JStockID,TStockAcc.JGoodsID,JAuxAttID1=isnull(TStockAuxAcc.JAuxAttID1,0)," & _
               " JAuxAttID2=isnull(TStockAuxAcc.JAuxAttID2,0)," & _
               " JOpenQty=case" & _
               " isnull(TStockAuxAcc.JAuxAttID1,0)+isnull(TStockAuxAcc.JAuxAttID2,0) " & _
               " when 0 then TStockAcc.JOpenQty else TStockAuxAcc.JOpenQty end," & _
               " JOpenAmt=case" & _
               " isnull(TStockAuxAcc.JAuxAttID1,0)+isnull(TStockAuxAcc.JAuxAttID2,0) " & _
               " when 0 then TStockAcc.JOpenAmt else TStockAuxAcc.JOpenAmt end," & _
               " JCurrentInQty=0.0,JCurrentInAmt=0.0,JCurrentOutQty=0.0,JCurrentOutAmt=0.0," & _
               " JStockQty=case" & _
               " isnull(TStockAuxAcc.JAuxAttID1,0)+isnull(TStockAuxAcc.JAuxAttID2,0) " & _
               " when 0 then TStockAcc.JOpenQty else TStockAuxAcc.JOpenQty end," & _
               " JStockAmt=0.0 " & _
               " from TStockAcc left outer join TStockAuxAcc" & _
               " on TStockAuxAcc.JYear=TStockAcc.JYear" & _
               " and TStockAuxAcc.JMonth=TStockAcc.JMonth" & _
               " and TStockAuxAcc.JStockID=TStockAcc.JStockID" & _
               " and TStockAuxAcc.JGoodsID=TStockAcc.JGoodsID" & _
               " where isnull(TStockAuxAcc.JAuxAttID1,0)>0" & _
               " or isnull(TStockAuxAcc.JAuxAttID2,0)>0" & _
               " union all" & _
               " select JYear=year(JBillDate),JMonth=month(JBillDate),JBillType,JDeptID,JStockID," & _
               " JGoodsID,JAuxAttID1,JAuxAttID2,JOpenQty=0.0,JOpenAmt=0.0,JCurrentInQty,JCurrentInAmt," & _
               " JCurrentOutQty,JCurrentOutAmt=0.0,JStockQty=JCurrentInQty-JCurrentOutQty,JStockAmt=0.0" & _
               " from VAuxGoodsIOSList where year(JBillDate)=(select JPara from TSystemPara where JID=41006)" & _
               " and month(JBillDate)=(select JPara from TSystemPara where JID=41007)" & _
               " and (JAuxAttID1>0 or JAuxAttID2>0)) as VCurrentStockAcc" & _
               " left outer join VCurCostPrice" & _
               " on VCurCostPrice.JDeptID=VCurrentStockAcc.JDeptID" & _
               " and VCurCostPrice.JGoodsID=VCurrentStockAcc.JGoodsID" & _
               " group by VCurrentStockAcc.JYear,VCurrentStockAcc.JMonth,VCurrentStockAcc.JDeptID," & _
               " VCurrentStockAcc.JStockID,VCurrentStockAcc.JGoodsID,VCurrentStockAcc.JAuxAttID1," & _
               " VCurrentStockAcc.JAuxAttID2,VCurCostPrice.JCostPrice"
        ' JStockAmt is the rounded quantity times the cost price, and JCurrentOutAmt is open plus
        ' in minus that stock amount. Example: open 100, in 50, quantity 10 at price 8 gives stock
        ' 80 and out 70.
        PRunTransCmd(sSql)
    End Sub
    ''' <summary>
    ''' Has no steps, so calling it changes nothing.
    ''' </summary>
    Private Sub PAfterCreate4_8_20050921()

    End Sub

End Class
