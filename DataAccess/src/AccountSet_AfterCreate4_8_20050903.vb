' Upgrades the database schema step by step: it creates the settlement, collection and
' order-auxiliary tables when absent, seeds their starting rows and related settings, then drops
' and recreates five views that read those tables. Each existence test goes through
' PSelectDSWithTrans against sysobjects and each statement through PRunTransCmd, so both helpers
' carry every piece of work here. Tables come before the views, because VPosSettlement,
' VPosCollectGather and VAuxRepairCarryOutStatus select from TPosSettlement, TPosCollectGrid,
' TPosCollectGridHist and TOrderGridAux. The array fields iArr1, iArr2, iArr3, sArr3, sArr4,
' sArr5, iArr6 and iArr7 act as shared argument buffers and are reassigned before each helper call
' that reads them.
Partial Public Class AccountSet

    ''' <summary>
    ''' The order matters: tables are created first, seed rows and settings follow, and the views
    ''' are built last, once every table they reference exists.
    ''' </summary>
    Private Sub PAfterCreate4_8_20050903()
        ' A sysobjects row with this name means the object already exists, so the CREATE is
        ' skipped and a rerun of this step does not fail on a duplicate table.
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'TPosSettlement'").Tables(0).Rows.Count <= 0 Then
            'Settlement
            Dim SCmdstr As String
            ' JID is an identity column, so inserts list only code and name. The unique constraint
            ' on JClassCode makes a second row with the same code fail.
            SCmdstr = "CREATE TABLE TPosSettlement(" & _
                    " JID int IDENTITY(1,1), " & _
                    " JClassCode varchar(30) not null unique, " & _
                    " JClassName varchar(30) not null, " & _
                    " PRIMARY KEY(JID))"
            Me.PRunTransCmd(SCmdstr)
            'End Settlement
        End If
        Dim SCmd As String
        ' The "if not exists" guard keeps reruns from hitting the unique JClassCode constraint.
        ' The positional values fill JClassCode and JClassName, and the server assigns JID.
        SCmd = "if not exists (select * from TPosSettlement where JClassCode='001') insert into TPosSettlement values('001','现金')"
        Me.PRunTransCmd(SCmd)
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'TPosCollectGrid'").Tables(0).Rows.Count <= 0 Then
            'TPosCollectGrid
            Dim sCmdstr As String
            sCmdstr = "CREATE TABLE TPosCollectGrid(" & _
                    " JID int IDENTITY(1,1), " & _
                    " JBillID int DEFAULT 0,  " & _
                    " JSettlementID int DEFAULT 0," & _
                    " JCollectAmt decimal(18,6) DEFAULT 0  PRIMARY KEY(JID)" & _
                    ")"
            Me.PRunTransCmd(sCmdstr)
            'End TPosCollectGrid
        End If
        ' The history table has the same columns in the same order as TPosCollectGrid, which lets
        ' VPosCollectGather combine them with UNION ALL column for column.
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'TPosCollectGridHist'").Tables(0).Rows.Count <= 0 Then
            'TPosCollectGridHist
            Dim sCmdstr As String
            sCmdstr = "CREATE TABLE TPosCollectGridHist(" & _
                    " JID int IDENTITY(1,1), " & _
                    " JBillID int DEFAULT 0,  " & _
                    " JSettlementID int DEFAULT 0," & _
                    " JCollectAmt decimal(18,6) DEFAULT 0  " & _
                    " PRIMARY KEY(JID)" & _
                    ")"
            Me.PRunTransCmd(sCmdstr)
            'End TPosCollectGridHist
        End If
        ' One row per bill, goods and pair of auxiliary attribute ids, holding a quantity and a
        ' checked quantity. VAuxRepairCarryOutStatus and VAuxDeptInSaleStatus2 sum these rows.
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'TOrderGridAux'").Tables(0).Rows.Count <= 0 Then
            'TOrderGridAux
            Dim sCmdstr As String
            sCmdstr = "CREATE TABLE TOrderGridAux( " & _
                    " JID int IDENTITY(1,1)," & _
                    " JBillID int DEFAULT 0, " & _
                    " JGoodsID int DEFAULT 0,  " & _
                    " JAuxAttID1 int DEFAULT 0, " & _
                    " JAuxAttID2 int DEFAULT 0, " & _
                    " JAuxQty decimal(18,6) DEFAULT 0, " & _
                    " JAuxChkrQty decimal(18,6) DEFAULT 0,  " & _
                    " PRIMARY KEY(JID)" & _
                    ")"
            Me.PRunTransCmd(sCmdstr)
            'End TOrderGridAux
        End If
        ' The seven arrays are read by position: element k of each belongs to the same entry.
        ' Entry 0, for example, combines 61904, 10, 'JSettlementName', 25 and 1. All seven arrays
        ' must keep the same length.
        Me.iArr1 = New Integer() {61904, 1301, 1301, 1302, 1302, 1303, 1303}
        Me.iArr2 = New Integer() {10, 43, 45, 43, 45, 43, 45}
        ' The string elements carry their own single quotes, so they are already SQL literals when
        ' spliced into statement text.
        Me.sArr3 = New String() {"'JSettlementName'", "'JClassName1'", "'JClassName2'", "'JClassName1'", "'JClassName2'", "'JClassName1'", "'JClassName2'"}
        Me.sArr4 = New String() {"'收款方式'", "'颜色'", "'尺码'", "'颜色'", "'尺码'", "'颜色'", "'尺码'"}
        Me.sArr5 = New String() {"''", "'颜色'", "'尺码'", "'颜色'", "'尺码'", "'颜色'", "'尺码'"}
        Me.iArr6 = New Integer() {25, 20, 8, 20, 8, 20, 8}
        Me.iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1}
        Me.PInsTBodyColValue(Me.iArr1, Me.iArr2, Me.sArr3, Me.sArr4, Me.sArr5, Me.iArr6, Me.iArr7)

        Dim iDs As DataSet
        Dim i As Integer
        Dim nStr As String

        ' Grouping by JMachineID returns one row per distinct machine, so each machine gets
        ' exactly one new parameter row below.
        iDs = Me.PSelectDSWithTrans("TPosPara", " JMachineID ", " Group By JMachineID")
        If Not iDs Is Nothing Then
            ' With no machines the batch would be empty, so nothing runs.
            If iDs.Tables(0).Rows.Count > 0 Then
                nStr = ""
                ' All inserts are joined into one command. Machines 1 and 3 give two Insert
                ' statements in a single batch, executed once.
                For i = 0 To iDs.Tables(0).Rows.Count - 1
                    ' The values are positional (machine id, 0, then the name literal), so they
                    ' depend on the column order of TPosPara.
                    nStr = nStr & " Insert into TPosPara Values (" & iDs.Tables(0).Rows(i).Item("JMachineID") & ",0,'抹零方式') "
                Next
                Me.PRunTransCmd(nStr)
            End If
        End If

        '页码
        nStr = "update TopBottom set JCustomName='第n页，共m页' where JSystemName='页码'"
        ' Only the row whose JSystemName matches gets the new custom text. If no row matches, the
        ' update changes nothing.
        Me.PRunTransCmd(nStr)

        ' Single-entry buffers. iArr1, iArr2 and iArr3 are overwritten here and again below, so
        ' each call sees only the values set just before it.
        Me.iArr1 = New Integer() {1}
        Me.iArr2 = New Integer() {31110}
        Me.iArr3 = New Integer() {35010}
        Me.PInsUserFuncValue(Me.iArr1, Me.iArr2, Me.iArr3)

        ' Two entries, one for 1 and one for 2, each paired with the same 31110 and 35010.
        Me.iArr1 = New Integer() {1, 2}
        Me.iArr2 = New Integer() {31110, 31110}
        Me.iArr3 = New Integer() {35010, 35010}
        Me.PInsUserGroupFuncValue(Me.iArr1, Me.iArr2, Me.iArr3)


        ' Views are dropped when present and always recreated, so each run replaces any earlier
        ' definition with the one below.
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'VPosSettlement'").Tables(0).Rows.Count > 0 Then
            nStr = " Drop View VPosSettlement"
            Me.PRunTransCmd(nStr)
        End If

        ' JIsUsed adds the references to a settlement in the current and history collection
        ' tables. For example, 0 + 2 gives 2, so the case yields 1, and only a total of 0 yields
        ' 0.
        nStr = "Create View VPosSettlement as " & _
        "select  TPosSettlement.JID, TPosSettlement.JClassCode,TPosSettlement.JClassName, " & _
        "JIsUsed=case (select count(*) from TPosCollectGrid Where TPosCollectGrid.JSettlementID =TPosSettlement.JID )+ " & _
        "(select count(*) from TPosCollectGridHist Where TPosCollectGridHist.JSettlementID =TPosSettlement.JID ) " & _
         "when 0 then 0 else 1 end  From TPosSettlement"
        Me.PRunTransCmd(nStr)

        If Me.PSelectDSWithTrans("sysobjects", " where name = 'VPosCollectGather'").Tables(0).Rows.Count > 0 Then
            nStr = " Drop View VPosCollectGather"
            Me.PRunTransCmd(nStr)
        End If

        ' UNION ALL keeps duplicate rows, so equal amounts from both tables are all listed. The
        ' left outer join keeps collection rows whose JSettlementID has no settlement, and their
        ' code and name come back null.
        nStr = "CREATE VIEW VPosCollectGather as " & _
        "select TPosCollectGather.JBillID,TPosCollectGather.JSettlementID,JSettlementCode=TPosSettlement.JClassCode, " & _
        "JSettlementName=TPosSettlement.JClassName,TPosCollectGather.JCollectAmt from " & _
        "  (select JBillID,JSettlementID,JCollectAmt from TPosCollectGrid " & _
        "union all select JBillID,JSettlementID,JCollectAmt from TPosCollectGridHist) as TPosCollectGather " & _
        "left outer join TPosSettlement on TPosSettlement.JID=TPosCollectGather.JSettlementID "
        Me.PRunTransCmd(nStr)

        If Me.PSelectDSWithTrans("sysobjects", " where name = 'VAuxRepairCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            nStr = " Drop View VAuxRepairCarryOutStatus"
            Me.PRunTransCmd(nStr)
        End If

        ' For each bill of type 1303 with JUseID >= 0, checked auxiliary quantities are summed per
        ' goods and attribute pair. Moved quantities from stock bills of type 1203 that point back
        ' through JUseID are matched against them. Lines whose two attributes are both zero are
        ' excluded on both sides. Balance is checked minus moved, floored at 0. With 10 checked
        ' and 4 moved, balance is 6 and status 0. With 12 moved, balance is 0 and status 1.
        nStr = "CREATE VIEW VAuxRepairCarryOutStatus as " & _
        "select JBillID=VOrderBill.JID,VOrderBill.JGoodsID,VOrderBill.JAuxAttID1, " & _
        "JClassCode1=isnull(TGoodsAuxAtt1.JClassCode,''),JClassName1=isnull(TGoodsAuxAtt1.JClassName,''), " & _
        "VOrderBill.JAuxAttID2,JClassCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JClassName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
        "JAuxQty=VOrderBill.JChkrQty,JCarryOutQty=isnull(VMoveOutBill.JGridQty,0), " & _
        "JBalanceQty=case when VOrderBill.JChkrQty>isnull(VMoveOutBill.JGridQty,0)  " & _
        "then VOrderBill.JChkrQty-isnull(VMoveOutBill.JGridQty,0) else 0 end, " & _
        "JCarryOutStatus=case when VOrderBill.JChkrQty>isnull(VMoveOutBill.JGridQty,0) " & _
        "then 0 else 1 end from " & _
        "(select TOrderBill.JID,TOrderBill.JBillType,TOrderGridAux.JGoodsID, " & _
        "JAuxAttID1=isnull(TOrderGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TOrderGridAux.JAuxAttID2,0), " & _
        "JChkrQty=sum(TOrderGridAux.JAuxChkrQty) from TOrderBill " & _
        "left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderBill.JID " & _
        "where TOrderBill.JBillType=1303 and TOrderBill.JUseID>=0 and (isnull(TOrderGridAux.JAuxAttID1,0)>0 " & _
        "or isnull(TOrderGridAux.JAuxAttID2,0)>0) group by TOrderBill.JID,TOrderBill.JBillType,TOrderGridAux.JGoodsID, " & _
        "TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2) as VOrderBill left outer join  " & _
        "(select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID, " & _
        "JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
        "JGridQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill " & _
        "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID  " & _
        "where TStockIOBill.JBillType=1203 and TStockIOBill.JUseBillType=1303 and TStockIOBill.JUseID>0 " & _
        "and (isnull(TStockIOGridAux.JAuxAttID1,0)>0 " & _
        "or isnull(TStockIOGridAux.JAuxAttID2,0)>0) group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID, " & _
        "TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) as VMoveOutBill " & _
        "on VMoveOutBill.JUseID=VOrderBill.JID " & _
        "and VMoveOutBill.JGoodsID=VOrderBill.JGoodsID and VMoveOutBill.JAuxAttID1=VOrderBill.JAuxAttID1 " & _
        "and VMoveOutBill.JAuxAttID2=VOrderBill.JAuxAttID2 " & _
        "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VOrderBill.JAuxAttID1 " & _
        "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VOrderBill.JAuxAttID2"
        Me.PRunTransCmd(nStr)

        If Me.PSelectDSWithTrans("sysobjects", " where name = 'VAuxDeptInSaleStatus2'").Tables(0).Rows.Count > 0 Then
            nStr = " Drop View VAuxDeptInSaleStatus2"
            Me.PRunTransCmd(nStr)
        End If

        ' Same shape as the previous view, with three differences: bills need JChkrID > 0, the
        ' matching stock bills are type 1206, and the join also requires JUseBillType to equal the
        ' bill's type. Here the attribute code and name are not wrapped in isnull, so unmatched
        ' attributes come back null.
        nStr = "CREATE VIEW VAuxDeptInSaleStatus2 as " & _
        "select JBillID=VClientRepairBill.JID,VClientRepairBill.JGoodsID," & _
        " VClientRepairBill.JAuxAttID1,JClassCode1=TGoodsAuxAtt1.JClassCode,JClassName1=TGoodsAuxAtt1.JClassName," & _
        " VClientRepairBill.JAuxAttID2,JClassCode2=TGoodsAuxAtt2.JClassCode,JClassName2=TGoodsAuxAtt2.JClassName," & _
        " JAuxQty=VClientRepairBill.JChkrQty,JCarryOutQty=isnull(VDeptInSaleBill.JGridQty,0.0)," & _
        " JBalanceQty=case when VClientRepairBill.JChkrQty>=0 then case when VClientRepairBill.JChkrQty>isnull(VDeptInSaleBill.JGridQty,0) " & _
        " then VClientRepairBill.JChkrQty-isnull(VDeptInSaleBill.JGridQty,0) else 0 end" & _
        " else case when VClientRepairBill.JChkrQty<isnull(VDeptInSaleBill.JGridQty,0) " & _
        " then VClientRepairBill.JChkrQty-isnull(VDeptInSaleBill.JGridQty,0) else 0 end end," & _
        " JCarryOutStatus=case when VClientRepairBill.JChkrQty>=0 then case when VClientRepairBill.JChkrQty>isnull(VDeptInSaleBill.JGridQty,0) then 0 else 1 end" & _
        " else  case when VClientRepairBill.JChkrQty<isnull(VDeptInSaleBill.JGridQty,0) then 0 else 1 end end" & _
        " from" & _
        " (select TRepairBill.JID,TRepairBill.JBillType,TRepairBill.JUseID,TRepairGridAux.JGoodsID," & _
        " JAuxAttID1=isnull(TRepairGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TRepairGridAux.JAuxAttID2,0)," & _
        " JGridQty=sum(TRepairGridAux.JAuxQty),JChkrQty=sum(TRepairGridAux.JAuxChkrQty)" & _
        " from TOrderBill as TRepairBill" & _
        " left outer join TOrderGridAux as TRepairGridAux on TRepairGridAux.JBillID=TRepairBill.JID " & _
        " where TRepairBill.JBillType=1303 and TRepairBill.JChkrID>0 and (isnull(TRepairGridAux.JAuxAttID1,0)>0" & _
        " or isnull(TRepairGridAux.JAuxAttID2,0)>0) group by TRepairBill.JID,TRepairBill.JBillType,TRepairBill.JUseID,TRepairGridAux.JGoodsID," & _
        " TRepairGridAux.JAuxAttID1,TRepairGridAux.JAuxAttID2) as VClientRepairBill" & _
        " left outer join " & _
        " (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID," & _
        " JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0)," & _
        " JGridQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill" & _
        " left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
        " where TStockIOBill.JBillType=1206 and TStockIOBill.JUseBillType=1303 and TStockIOBill.JUseID>0 " & _
        " and (isnull(TStockIOGridAux.JAuxAttID1,0)>0" & _
        " or isnull(TStockIOGridAux.JAuxAttID2,0)>0) group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID," & _
        " TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) as VDeptInSaleBill " & _
        " on VDeptInSaleBill.JUseID=VClientRepairBill.JID and VDeptInSaleBill.JUseBillType=VClientRepairBill.JBillType " & _
        " and VDeptInSaleBill.JGoodsID=VClientRepairBill.JGoodsID and VDeptInSaleBill.JAuxAttID1=VClientRepairBill.JAuxAttID1" & _
        " and VDeptInSaleBill.JAuxAttID2=VClientRepairBill.JAuxAttID2" & _
        " left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VClientRepairBill.JAuxAttID1" & _
        " left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VClientRepairBill.JAuxAttID2"
        Me.PRunTransCmd(nStr)

        If Me.PSelectDSWithTrans("sysobjects", " where name = 'VAuxInPurchByInSaleStatus'").Tables(0).Rows.Count > 0 Then
            nStr = " Drop View VAuxInPurchByInSaleStatus"
            Me.PRunTransCmd(nStr)
        End If

        ' The sale side is stock bills of type 1206, grouped per grid use, goods and attribute
        ' pair. They are matched against type 1106 bills whose JUseBillType is 1206, on use id,
        ' use type, grid use type and id, goods and both attributes. The balance and status use
        ' the same signed rule as VAuxDeptInSaleStatus2.
        nStr = "CREATE VIEW VAuxInPurchByInSaleStatus  as " & _
      "select JBillID=VInSaleBill.JID,VInSaleBill.JGoodsID,VInSaleBill.JAuxAttID1, " & _
      "JClassCode1=TGoodsAuxAtt1.JClassCode,JClassName1=TGoodsAuxAtt1.JClassName, " & _
      "VInSaleBill.JAuxAttID2,JClassCode2=TGoodsAuxAtt2.JClassCode,JClassName2=TGoodsAuxAtt2.JClassName, " & _
      "JAuxQty=VInSaleBill.JGridQty,JCarryOutQty=isnull(VInPurchBill.JGridQty,0),  " & _
      " JBalanceQty=case when VInSaleBill.JGridQty>=0 then case when VInSaleBill.JGridQty>isnull(VInPurchBill.JGridQty,0) " & _
      " then VInSaleBill.JGridQty-isnull(VInPurchBill.JGridQty,0) else 0 end else  " & _
      " case when VInSaleBill.JGridQty<isnull(VInPurchBill.JGridQty,0)   " & _
      " then VInSaleBill.JGridQty-isnull(VInPurchBill.JGridQty,0) else 0 end end,  " & _
      " JCarryOutStatus=case when VInSaleBill.JGridQty>=0 then  " & _
      " case when VInSaleBill.JGridQty>isnull(VInPurchBill.JGridQty,0) then 0 else 1 end else " & _
      " case when VInSaleBill.JGridQty<isnull(VInPurchBill.JGridQty,0) then 0 else 1 end end " & _
      "from (select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JUseID,  " & _
      " JGridUseBillType=TStockIOGrid.JUseBillType,JGridUseID=TStockIOGrid.JUseID,TStockIOGrid.JGoodsID, " & _
      "JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
      "JGridQty=case when isnull(TStockIOGridAux.JAuxAttID1,0)=0 " & _
      "and isnull(TStockIOGridAux.JAuxAttID2,0)=0  then sum(TStockIOGrid.JGridQty) " & _
      "else sum(TStockIOGridAux.JAuxQty) end " & _
      "from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
      " left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID  " & _
      "and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  where TStockIOBill.JBillType=1206 " & _
      "and TStockIOBill.JUseID>=0  and (isnull(TStockIOGridAux.JAuxAttID1,0)>0 " & _
      "or isnull(TStockIOGridAux.JAuxAttID2,0)>0) group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JUseID,  " & _
      " TStockIOGrid.JUseBillType,TStockIOGrid.JUseID,TStockIOGrid.JGoodsID, isnull(TStockIOGridAux.JAuxAttID1,0),isnull(TStockIOGridAux.JAuxAttID2,0))  " & _
      " as VInSaleBill left outer join   " & _
      " (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType, JGridUseBillType=TStockIOGrid.JUseBillType,JGridUseID=TStockIOGrid.JUseID,TStockIOGrid.JGoodsID,  " & _
      " JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), JGridQty=case when isnull(TStockIOGridAux.JAuxAttID1,0)=0 and isnull(TStockIOGridAux.JAuxAttID2,0)=0  " & _
      "then sum(TStockIOGrid.JGridQty) else sum(TStockIOGridAux.JAuxQty) end from TStockIOBill   " & _
      "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID  " & _
      "and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  where TStockIOBill.JBillType=1106 and TStockIOBill.JUseBillType=1206 " & _
      "and TStockIOBill.JUseID>=0 " & _
      "and (isnull(TStockIOGridAux.JAuxAttID1,0)>0 " & _
      "or isnull(TStockIOGridAux.JAuxAttID2,0)>0) group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,  " & _
      " TStockIOGrid.JUseBillType,TStockIOGrid.JUseID,TStockIOGrid.JGoodsID, isnull(TStockIOGridAux.JAuxAttID1,0),isnull(TStockIOGridAux.JAuxAttID2,0))  " & _
      " as VInPurchBill on VInPurchBill.JUseID=VInSaleBill.JID and VInPurchBill.JUseBillType=VInSaleBill.JBillType  " & _
      "and VInPurchBill.JGridUseBillType=VInSaleBill.JGridUseBillType  " & _
      " and VInPurchBill.JGridUseID=VInSaleBill.JGridUseID and VInPurchBill.JGoodsID=VInSaleBill.JGoodsID  and VInPurchBill.JAuxAttID1=VInSaleBill.JAuxAttID1 " & _
      "and VInPurchBill.JAuxAttID2=VInSaleBill.JAuxAttID2  left outer join " & _
      "(select JID,JBillType,JInClientID=JDeptID from TOrderBill where JBillType=1303  " & _
      "and JDeptID in (select JID from TDepartment where JDeptType = 20) " & _
      "and JSecondDeptID in (select JID from TDepartment where JDeptType between 1 and 19) " & _
      "and JUseID>=0)  " & _
      "as VRepairBill on VRepairBill.JID=VInSaleBill.JGridUseID and VRepairBill.JBillType=VInSaleBill.JGridUseBillType " & _
      "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VInSaleBill.JAuxAttID1 " & _
      "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VInSaleBill.JAuxAttID2"
        Me.PRunTransCmd(nStr)

    End Sub


End Class
