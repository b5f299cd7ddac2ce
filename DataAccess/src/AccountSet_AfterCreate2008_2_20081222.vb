Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Public Class AccountSet

    Private Sub PAfterCreate2008_2_20081222()   '销售出库单  不含税金额
        Dim A As String = ""
        A = "update tbodycol set jsystemname='不含税金额'  where jfieldname='JSaleAmt' and jfunctionid in (61204,61205,61206,61208,61209,61210,61211,61212,61214,61215,61325) "
        PRunTransCmd(A)

        A = "update tbodycol set jsystemname='不含税金额' where jfieldname='JPurchaseAmt' and jfunctionid in (61103,61104) "
        PRunTransCmd(A)

        A = "if not exists(select * from tbodycol where jfunctionid=61204 and jfieldname='JTaxAmt') insert into tbodycol values(61204,64,'JTaxAmt','税额','',25,1,0,0) " & _
            "if not exists(select * from tbodycol where jfunctionid=61204 and jfieldname='JGridAmt') insert into tbodycol values(61204,66,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)
        A = "declare @a integer select @a=min(jnamenumber) from tbodycol where jfunctionid=61206 " & _
           "if @a=1 update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61206 "
        PRunTransCmd(A)

        A = "if not exists(select * from tbodycol where jfunctionid=61206 and jfieldname='JTaxAmt') insert into tbodycol values(61206,70,'JTaxAmt','税额','',25,1,0,0) " & _
            "if not exists(select * from tbodycol where jfunctionid=61206 and jfieldname='JGridAmt') insert into tbodycol values(61206,80,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)

        A = "declare @a integer select @a=min(jnamenumber) from tbodycol where jfunctionid=61208 " & _
            "if @a=1 update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61208 "
        PRunTransCmd(A)
        A = "if not exists(select * from tbodycol where jfunctionid=61208 and jfieldname='JTaxAmt') insert into tbodycol values(61208,82,'JTaxAmt','税额','',25,1,0,0) " & _
            "if not exists(select * from tbodycol where jfunctionid=61208 and jfieldname='JGridAmt') insert into tbodycol values(61208,84,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)

        A = "declare @a integer select @a=min(jnamenumber) from tbodycol where jfunctionid=61209 " & _
            "if @a=1 update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61209 "
        PRunTransCmd(A)

        A = "if not exists(select * from tbodycol where jfunctionid=61209 and jfieldname='JTaxAmt') insert into tbodycol values(61209,82,'JTaxAmt','税额','',25,1,0,0) " & _
            "if not exists(select * from tbodycol where jfunctionid=61209 and jfieldname='JGridAmt') insert into tbodycol values(61209,84,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)

        A = "declare @a integer select @a=min(jnamenumber) from tbodycol where jfunctionid=61205 " & _
            "if @a=1 update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61205 "
        PRunTransCmd(A)

        A = "if not exists(select * from tbodycol where jfunctionid=61205 and jfieldname='JGridAmt') insert into tbodycol values(61205,66,'JGridAmt','含税金额','',25,1,0,0) "
        PRunTransCmd(A)
        A = "declare @a integer select @a=min(jnamenumber) from tbodycol where jfunctionid=61210 " & _
            "if @a=1 update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61210 "
        PRunTransCmd(A)
        A = "if not exists(select * from tbodycol where jfunctionid=61210 and jfieldname='JGridAmt') insert into tbodycol values(61210,86,'JGridAmt','含税金额','',25,1,0,0) "
        PRunTransCmd(A)
        A = "if not exists(select * from tbodycol where jfunctionid=61211 and jfieldname='JTaxAmt') insert into tbodycol values(61211,64,'JTaxAmt','税额','',25,1,0,0) " & _
            "if not exists(select * from tbodycol where jfunctionid=61211 and jfieldname='JGridAmt') insert into tbodycol values(61211,66,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)
        A = "update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61212 " & _
           "if not exists(select * from tbodycol where jfunctionid=61212 and jfieldname='JTaxAmt') insert into tbodycol values(61212,70,'JTaxAmt','税额','',25,1,0,0) " & _
            "if not exists(select * from tbodycol where jfunctionid=61212 and jfieldname='JGridAmt') insert into tbodycol values(61212,80,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)
        A = "declare @a integer select @a=min(jnamenumber) from tbodycol where jfunctionid=61214 " & _
            "if @a=1 update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61214 "
        PRunTransCmd(A)

        A = "if not exists(select * from tbodycol where jfunctionid=61214 and jfieldname='JTaxAmt') insert into tbodycol values(61214,82,'JTaxAmt','税额','',25,1,0,0) " & _
            "if not exists(select * from tbodycol where jfunctionid=61214 and jfieldname='JGridAmt') insert into tbodycol values(61214,84,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)
        A = "declare @a integer select @a=min(jnamenumber) from tbodycol where jfunctionid=61215 " & _
            "if @a=1 update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61215 "
        PRunTransCmd(A)
        A = "if not exists(select * from tbodycol where jfunctionid=61215 and jfieldname='JTaxAmt') insert into tbodycol values(61215,82,'JTaxAmt','税额','',25,1,0,0) " & _
            "if not exists(select * from tbodycol where jfunctionid=61215 and jfieldname='JGridAmt') insert into tbodycol values(61215,84,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)

        '采购出单
          A = "if not exists(select * from tbodycol where jfunctionid=61103 and jfieldname='JTaxAmt') insert into tbodycol values(61103,80,'JTaxAmt','税额','',25,1,0,0) " & _
            "if not exists(select * from tbodycol where jfunctionid=61103 and jfieldname='JGridAmt') insert into tbodycol values(61103,90,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)
        A = "declare @a integer select @a=min(jnamenumber) from tbodycol where jfunctionid=61104 " & _
            "if @a=1 update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61104 "
        PRunTransCmd(A)
        A = "if not exists(select * from tbodycol where jfunctionid=61104 and jfieldname='JTaxAmt') insert into tbodycol values(61104,90,'JTaxAmt','税额','',25,1,0,0) " & _
            "if not exists(select * from tbodycol where jfunctionid=61104 and jfieldname='JGridAmt') insert into tbodycol values(61104,100,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)
        
        '零售出库单
    A = "declare @a integer select @a=min(jnamenumber) from tbodycol where jfunctionid=61325 " & _
      "if @a=1 update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61325 "
        PRunTransCmd(A)
        A = "if not exists(select * from tbodycol where jfunctionid=61325 and jfieldname='JTaxAmt') insert into tbodycol values(61325,70,'JTaxAmt','税额','',25,1,0,0) " & _
          "if not exists(select * from tbodycol where jfunctionid=61325 and jfieldname='JGridAmt') insert into tbodycol values(61325,80,'JGridAmt','价税合计','',25,1,0,0) "
        PRunTransCmd(A)

        '建立采购状态表
        Dim aFlag As Boolean = PSelectDSWithTrans("sysobjects", " where name = 'VAuxPurchaseStatus'").Tables(0).Rows.Count > 0
        If aFlag = True Then
            A = " Drop View VAuxPurchaseStatus"
            PRunTransCmd(A)
        End If
        A = "create View VAuxPurchaseStatus              " & _
             "as select TPurchaseStatus.JID,            " & _
             " TPurchaseStatus.JBillDate,             " & _
             "TPurchaseStatus.JBillCode,              " & _
             "TPurchaseStatus.JBillType,             " & _
             "TPurchaseStatus.JGridType,             " & _
             "TPurchaseStatus.JDeptID,              " & _
             "JDeptCode=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassCode end,              " & _
             "JDeptName=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassName end,              " & _
             "TPurchaseStatus.JSecondDeptID,              " & _
             "JSecondDeptCode=case TPurchaseStatus.JSecondDeptID when 0 then ''  " & _
             "else TSecondDepartment.JClassCode end,              " & _
             "JSecondDeptName=case TPurchaseStatus.JSecondDeptID when 0 then ''  " & _
             "else TSecondDepartment.JClassName end,              JHandleID=isnull(TPurchaseStatus.JHandleID,0),              " & _
             "JHandleCode=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpCode end,              " & _
             "JHandleName=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpName end,              " & _
             "JAreaID=isnull(TSupClient.JAreaID,0),              " & _
             "JAreaCode=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassCode end,              " & _
             "JAreaName=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassName end,              " & _
             "JSupClientClassID=isnull(TSupClient.JClassID,0),              " & _
             "JSupClientID=isnull(TPurchaseStatus.JSupClientID,0),              " & _
             "JSupClientCode=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientCode end,              " & _
             "JSupClientName=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientName end,              " & _
             "JClassID=isnull(TGoods.JClassID,0),            " & _
             " JGoodsID=isnull(TPurchaseStatus.JGoodsID,0),              " & _
             "JGoodsCode=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then ''  else TGoods.JGoodsCode end,              " & _
             "JGoodsName=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then ''  else TGoods.JGoodsName end,              " & _
             "JModel=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JModel end,              " & _
             "JUnit=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JUnit end,            " & _
             "JSupplierID=isnull(TGoods.JSupClientID,0),             " & _
             "JSupplierCode=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientCode end,              " & _
             "JSupplierName=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientName end,            " & _
             "JBrandID=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JBrandID end,             " & _
             "TPurchaseStatus.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''),              JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),TPurchaseStatus.JAuxAttID2,              " & _
             "JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),              " & _
             "JPurchaseQty=isnull(TPurchaseStatus.JGridQty,0),              " & _
             "JPurchaseAmt=isnull(TPurchaseStatus.JPurchaseAmt,0),              " & _
             "JTaxAmt=isnull(TPurchaseStatus.JTaxAmt,0),         " & _
             "JGridAmt=isnull(TPurchaseStatus.JGridAmt,0)                from                   " & _
             "(select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,                  " & _
             "TStockIOBill.JBillType,TStockIOBill.JGridType,TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID,                  " & _
             "TStockIOBill.JHandleID,TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID,                  " & _
             "JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),                  " & _
             "JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),                  " & _
             "JGridQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty                " & _
             "else TStockIOGridAux.JAuxQty end,                  " & _
             "JPurchaseAmt=case isnull(TStockIOGridAux.JGoodsID,0) when 0                 " & _
             "then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt                   " & _
             "else case TStockIOGrid.JGridQty when 0 then 0                 " & _
             "else round((TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)+                " & _
             "TStockIOGrid.JSharedFeeAmt)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2) end end,           " & _
             "JGridAmt=case isnull(TStockIOGridAux.JGoodsID,0) when 0                 " & _
             "then TStockIOGrid.JGridAmt+TStockIOGrid.JSharedFeeAmt                   " & _
             "else case TStockIOGrid.JGridQty when 0 then 0                 " & _
             "else round((TStockIOGrid.JGridAmt+                " & _
             "TStockIOGrid.JSharedFeeAmt)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2) end end,           " & _
             "JTaxAmt= case isnull(TStockIOGridAux.JGoodsID,0) when 0                 " & _
             "then round(TStockIOGrid.JGridAmt-TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)                   " & _
             "else case TStockIOGrid.JGridQty when 0 then 0                 " & _
             "else round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2)*TStockIOGrid.JTaxRate end end           " & _
             "from TStockIOBill                  " & _
             "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                  " & _
             "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID                   " & _
             "and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID                   " & _
             "where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109)                " & _
             "union all                   select TAdjBill.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,JGridType=0,                 " & _
             "TAdjBill.JDeptID,JSecondDeptID=0,TAdjBill.JHandleID,TAdjBill.JSupClientID,                  " & _
             "TAdjGrid.JGoodsID,JAuxAttID1=0,JAuxAttID2=0,JGridQty=0.0,TAdjGrid.JGridAmt as JPurchaseAmt,JGridAmt,JTaxAmt=0.0                  " & _
             "from TAdjBill     " & _
             "left outer join TAdjGrid on TAdjBill.JID=TAdjGrid.JBillID                  " & _
             "where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1404)                           " & _
             "as TPurchaseStatus                  " & _
             "left outer join TDepartment on TPurchaseStatus.JDeptID=TDepartment.JID                  " & _
             "left outer join TDepartment as TSecondDepartment on TPurchaseStatus.JSecondDeptID=TSecondDepartment.JID              " & _
             "left outer join TGoods on TPurchaseStatus.JGoodsID=TGoods.JID                              " & _
             "left outer join TSupClient on TPurchaseStatus.JSupClientID=TSupClient.JID            " & _
             "left outer join TSupClient  as TSupClient2 on TGoods.JSupClientID=TSupClient2.JID                   " & _
             "left outer join TEmployee on TPurchaseStatus.JHandleID=TEmployee.JID                        " & _
             "left outer join TBasicSort on TSupClient.JAreaID=TBasicSort.JID                  " & _
             "left outer join TGoodsAuxAtt as TGoodsAuxAtt1  on TPurchaseStatus.JAuxAttID1=TGoodsAuxAtt1.JID                  " & _
             "left outer join TGoodsAuxAtt as TGoodsAuxAtt2  on TPurchaseStatus.JAuxAttID2=TGoodsAuxAtt2.JID      " & _
           "  "
        PRunTransCmd(A)


        '采购自动重建存储过程
                'CCountColorSizeFor61103
        aFlag = PSelectDSWithTrans("sysobjects", " where name = 'CCountColorSizeFor61103'").Tables(0).Rows.Count > 0
        If aFlag = True Then
            A = " Drop proc CCountColorSizeFor61103"
            PRunTransCmd(A)
        End If
        A = " create proc CCountColorSizeFor61103   " & _
            "(   " & _
            "@iGroupID int =1,   " & _
            "@sCon varchar(1000)=' where JDeptID=1'   " & _
            ")   " & _
            "as   " & _
            "declare @AddFields varchar(5000)   " & _
            "set @AddFields=''   " & _
            "set nocount on   " & _
            "select * into #PurchaseStatus from    (    " & _
            "select            TPurchaseStatus.JID,              " & _
            "TPurchaseStatus.JBillDate,              " & _
            "TPurchaseStatus.JBillCode,               " & _
            "TPurchaseStatus.JBillType,              " & _
            "TPurchaseStatus.JGridType,              " & _
            "TPurchaseStatus.JDeptID,               " & _
            "JDeptCode=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassCode end,               " & _
            "JDeptName=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassName end,               " & _
            "TPurchaseStatus.JSecondDeptID,               " & _
            "JSecondDeptCode=case TPurchaseStatus.JSecondDeptID when 0 then ''  " & _
            "else TSecondDepartment.JClassCode end,               " & _
            "JSecondDeptName=case TPurchaseStatus.JSecondDeptID when 0 then ''  " & _
            "else TSecondDepartment.JClassName end,               " & _
            "JHandleID=isnull(TPurchaseStatus.JHandleID,0),               " & _
            "JHandleCode=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpCode end,               " & _
            "JHandleName=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpName end,               " & _
            "JAreaID=isnull(TSupClient.JAreaID,0),               " & _
            "JAreaCode=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassCode end,               " & _
            "JAreaName=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassName end,               " & _
            "JSupClientClassID=isnull(TSupClient.JClassID,0),               " & _
            "JSupClientID=isnull(TPurchaseStatus.JSupClientID,0),               " & _
            "JSupClientCode=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientCode end,               " & _
            "JSupClientName=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientName end,               " & _
            "JClassID=isnull(TGoods.JClassID,0),              " & _
            "JGoodsID=isnull(TPurchaseStatus.JGoodsID,0),               " & _
            "JGoodsCode=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then ''  else TGoods.JGoodsCode end,               " & _
            "JGoodsName=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then ''  else TGoods.JGoodsName end,               " & _
            "JModel=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JModel end,               " & _
            "JUnit=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JUnit end,             " & _
            "JSupplierID=isnull(TGoods.JSupClientID,0),              " & _
            "JSupplierCode=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientCode end,               " & _
            "JSupplierName=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientName end,             " & _
            "JBrandID=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JBrandID end,              " & _
            "TPurchaseStatus.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''),               JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),TPurchaseStatus.JAuxAttID2,               " & _
            "JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),               " & _
            "JPurchaseQty=isnull(TPurchaseStatus.JGridQty,0),               " & _
            "JPurchaseAmt=isnull(TPurchaseStatus.JPurchaseAmt,0),              " & _
            "JTaxAmt=isnull(TPurchaseStatus.JTaxAmt,0),         " & _
            "JGridAmt=isnull(TPurchaseStatus.JGridAmt,0),           " & _
            "JSeasonName=isnull(TClothingSeason.JClassName,'')                            from                    " & _
            "(select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,                   " & _
            "TStockIOBill.JBillType,TStockIOBill.JGridType,TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID,                   " & _
            "TStockIOBill.JHandleID,TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID,                   " & _
            "JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),                   " & _
            "JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),                   " & _
            "JGridQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty                 " & _
            "else TStockIOGridAux.JAuxQty end,                   " & _
            "JPurchaseAmt=case isnull(TStockIOGridAux.JGoodsID,0) when 0                  " & _
            "then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt                    " & _
            "else case TStockIOGrid.JGridQty when 0 then 0                  " & _
            "else round((TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)+                 TStockIOGrid.JSharedFeeAmt)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2) end end,                  " & _
            "JGridAmt=case isnull(TStockIOGridAux.JGoodsID,0) when 0                 " & _
            "then TStockIOGrid.JGridAmt+TStockIOGrid.JSharedFeeAmt  " & _
            " else case TStockIOGrid.JGridQty when 0 then 0  " & _
            "else round((TStockIOGrid.JGridAmt+                " & _
            "TStockIOGrid.JSharedFeeAmt)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2) end end,          " & _
            " JTaxAmt= case isnull(TStockIOGridAux.JGoodsID,0) when 0  " & _
            "then round(TStockIOGrid.JGridAmt-TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)                  " & _
            " else case TStockIOGrid.JGridQty when 0 then 0  " & _
            " else round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2)*TStockIOGrid.JTaxRate end end                   " & _
            "from TStockIOBill                   " & _
            "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                   " & _
            "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID                    " & _
            "and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID                    where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109)                 union all                    " & _
            "select TAdjBill.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,JGridType=0,                  " & _
            "TAdjBill.JDeptID,JSecondDeptID=0,TAdjBill.JHandleID,TAdjBill.JSupClientID,                   " & _
            "TAdjGrid.JGoodsID,JAuxAttID1=0,JAuxAttID2=0,JGridQty=0.0,TAdjGrid.JGridAmt as JPurchaseAmt,TAdjGrid.JGridAmt,JPurchaseTax=0.0                   " & _
            "from TAdjBill     left outer join TAdjGrid on TAdjBill.JID=TAdjGrid.JBillID                   " & _
            "where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1404)                           as TPurchaseStatus                   " & _
            "left outer join TDepartment on TPurchaseStatus.JDeptID=TDepartment.JID                   " & _
            "left outer join TDepartment as TSecondDepartment on TPurchaseStatus.JSecondDeptID=TSecondDepartment.JID               " & _
            "left outer join TGoods on TPurchaseStatus.JGoodsID=TGoods.JID                               " & _
            "left outer join TSupClient on TPurchaseStatus.JSupClientID=TSupClient.JID             " & _
            "left outer join TSupClient  as TSupClient2 on TGoods.JSupClientID=TSupClient2.JID                    " & _
            "left outer join TEmployee on TPurchaseStatus.JHandleID=TEmployee.JID                         " & _
            "left outer join TBasicSort on TSupClient.JAreaID=TBasicSort.JID                   " & _
            "left outer join TGoodsAuxAtt as TGoodsAuxAtt1  on TPurchaseStatus.JAuxAttID1=TGoodsAuxAtt1.JID                   " & _
            "left outer join TGoodsAuxAtt as TGoodsAuxAtt2  on TPurchaseStatus.JAuxAttID2=TGoodsAuxAtt2.JID              " & _
            "left outer join TClothingSeason  on TClothingSeason.JID=TGoods.JSeasonID      )as a   " & _
            "declare @JID varchar(60)    " & _
            "exec('Declare TSize_Cursor Cursor for                  " & _
            "select JAuxAttID2 from #PurchaseStatus       " & _
            "left outer join TGoodsAuxAtt                 " & _
            "on TGoodsAuxAtt.JID=#PurchaseStatus.JAuxAttID2          '+ @sCon +' and JAuxAttID2>0  group by JAuxAttID2,JAttOrderID         order by TGoodsAuxAtt.JAttOrderID ')    open TSize_Cursor   fetch  next From TSize_Cursor   into @JID   while @@fetch_status=0      begin           " & _
            "SET @AddFields=@AddFields + ',JPurchaseQty' + @JID +              '=sum(case when JAuxAttID2='+ @JID + ' then JPurchaseQty else 0 end)'           Fetch Next From TSize_Cursor into @JID          end       Close TSize_Cursor         Deallocate TSize_Cursor          if @iGroupID=1   exec('select JSupClientID ,JSupClientCode, JSupClientName ,    JGoodsID,JGoodsCode,    JGoodsName,JModel,JUnit,JAuxAttName1,sum(JPurchaseQty) as JPurchaseQty,sum(JPurchaseAmt) as JPurchaseAmt, sum(JTaxAmt) as JTaxAmt,sum(JGridAmt) as JGridAmt'    + @AddFields + ' from #PurchaseStatus  ' + @sCon +'    group by   JSupClientID, JSupClientCode, JSupClientName  ,    JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1')   else     if @iGroupID=2    exec('select JSeasonName,JGoodsID,JGoodsCode,    JGoodsName,JModel,JUnit,JAuxAttName1,sum(JPurchaseQty) as JPurchaseQty,sum(JPurchaseAmt) as JPurchaseAmt, sum(JTaxAmt) as JTaxAmt,sum(JGridAmt) as JGridAmt'    + @AddFields + ' from #PurchaseStatus  ' + @sCon +'    group by  JSeasonName ,JGoodsID,JGoodsCode,    JGoodsName,JModel,JUnit,JAuxAttName1')  "
        PRunTransCmd(A)

        'CColorSizeSaleStatus
        aFlag = PSelectDSWithTrans("sysobjects", " where name = 'CColorSizeSaleStatus'").Tables(0).Rows.Count > 0
        If aFlag = True Then
            A = " Drop proc CColorSizeSaleStatus"
            PRunTransCmd(A)
        End If
        A = " create PROCEDURE CColorSizeSaleStatus         (                 @iGroupID int =1,                 @sCon   varchar(1000)=' where JStockID=1'                )         AS" & vbTab & "         " & _
            "declare @AddSql varchar(5000)     SET @AddSql=''      SET NOCOUNT ON       " & _
            "select * into #VAuxSaleStatus from VAuxSaleStatus   " & _
            "declare @JID varchar(60)      " & _
            "exec('Declare TSize_Cursor Cursor for          " & _
            "select TGoodsAuxAtt.JID from (select JAuxAttID2 from #VAuxSaleStatus    " & _
            "'+ @sCon +' group by JAuxAttID2 ) as a,TGoodsAuxAtt   " & _
            "where a.JAuxAttID2>0 and a.JAuxAttID2=TGoodsAuxAtt.JID    " & _
            "and TGoodsAuxAtt.JFunctionID=30040 order by JAttOrderID')   " & _
            "Open TSize_Cursor       Fetch Next From TSize_Cursor into @JID     While @@Fetch_STATUS=0        begin         " & _
            "SET @AddSql=@AddSql + ',JQty_' + @JID +      '=sum(case when JAuxAttID2='+ @JID + ' then JSaleQty else 0 end)'   Fetch Next From TSize_Cursor into @JID      end      Close TSize_Cursor        " & _
            "Deallocate TSize_Cursor      " & _
            "if @iGroupID=1   exec('select JSupClientID=case when JSupClientID>0 then JSupClientID else JSecondDeptID end ,   " & _
            "JSupClientCode=case when JSupClientID>0 then JSupClientCode else JSecondDeptCode end,   " & _
            "JSupClientName=case when JSupClientID>0 then JSupClientName else JSecondDeptName end,   " & _
            "JGoodsID,JGoodsCode,   " & _
            "JGoodsName,JModel,JUnit,JAuxAttName1,sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt, sum(JSaleTax) as JTaxAmt,sum(JGridAmt) as JGridAmt'   + " & _
            "@AddSql + ' from #VAuxSaleStatus  ' + @sCon +'   group by  " & _
            "case when JSupClientID>0 then JSupClientID else JSecondDeptID end,   " & _
            "case when JSupClientID>0 then JSupClientCode else JSecondDeptCode end,   " & _
            "case when JSupClientID>0 then JSupClientName else JSecondDeptName end,   " & _
            "JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1')   else    if @iGroupID=2   exec('select JSeasonName,JGoodsID,JGoodsCode,   " & _
            "JGoodsName,JModel,JUnit,JAuxAttName1,sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt, sum(JSaleTax) as JTaxAmt,sum(JGridAmt) as JGridAmt'     " & _
            "+ @AddSql + ' from #VAuxSaleStatus  ' + @sCon +'    group by  JSeasonName,JGoodsID,JGoodsCode,   JGoodsName,JModel,JUnit,JAuxAttName1')   " & _
            "else    if @iGroupID=3   exec('select JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,   " & _
            "sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt, sum(JSaleTax) as JTaxAmt,sum(JGridAmt) as JGridAmt'     + @AddSql + ' from #VAuxSaleStatus  '" & _
             " + @sCon +'    group by  JGoodsID,JGoodsCode,   JGoodsName,JModel,JUnit,JAuxAttName1')  "
        PRunTransCmd(A)

    End Sub
End Class
