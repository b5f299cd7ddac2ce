' Upgrades the database in one pass by sending a fixed sequence of T-SQL batches through the
' class's PRunTransCmd helper. The steps are: rebuild one report procedure, alter another, then
' create and seed the TPurchSaleMethod lookup table. After that it alters four views so purchase
' and sale rows carry the JPurchSaleMethod ID and its looked-up name, registers that name as a
' body column for two functions, and adds two rows to the user function tables. The only shared
' state is the stSql1 string, reassigned before every call. Order matters: the lookup table must
' exist before the views that join it are altered.
Imports System.Data.SqlClient
Imports SystemShare

Partial Public Class AccountSet


    ''' <summary>
    ''' Runs every upgrade statement in sequence, and each PRunTransCmd call sends one batch, so a
    ''' later step sees the objects an earlier step made. Only the procedure drop is conditional.
    ''' The create table, the inserts and the alters run unconditionally. The method therefore
    ''' expects a database where TPurchSaleMethod does not exist yet, while CCountColorSizeFor61103
    ''' and the four altered views already do.
    ''' </summary>
    Private Sub PAfterCreate2010_4_20100429()
        ' Holds each batch's text in turn. It is overwritten before every PRunTransCmd call, so no
        ' statement text carries over into the next batch.
        Dim stSql1 As String
        ' Looks the name up in sysobjects through PSelectDSWithTrans and reads the row count of
        ' the first returned table. Any object with that name counts as present, whatever its
        ' type. This check is what lets the procedure step run again on a database that already
        ' has the procedure.
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'CCountColorSizeFor61817'").Tables(0).Rows.Count > 0 Then
            ' Create proc fails when the name is already taken, so the old definition is dropped
            ' first. This lets the same create text serve both a first install and a rerun.
            stSql1 = " Drop proc CCountColorSizeFor61817"
            ' The drop goes out as its own batch rather than being prepended to the create text.
            ' SQL Server requires create proc to be the first statement of its batch.
            Me.PRunTransCmd(stSql1)
        End If
        ' Defines a report procedure in two stages. It first copies every line of bills of type
        ' 1205 with JUseID >= 0 into #Tmp61817, joined to goods, brand, season, handler, both
        ' auxiliary attributes, and the VSaleCostPrice row for the bill's year, month, department
        ' and goods. JAuxQty falls back to the grid quantity when a line has no auxiliary row.
        ' JGridAmt is that quantity times the cost price rounded to 2 places: quantity 4 at cost
        ' 2.345 gives 9.38, and a missing cost gives 0. The temp table stays visible to the
        ' dynamic SQL that the procedure later runs with exec.
        stSql1 = "create proc CCountColorSizeFor61817
    (
    @iGroupID int =1,
    @sCon varchar(1000)=' where JDeptID=1'
    )
    as 
    declare @AddFields varchar(5000)
    declare @sql varchar(5000)
    set @AddFields=''
    set nocount on
    select * into #Tmp61817 from 
    (                    
    
    select Tmp61817Status.JID,Tmp61817Status.JBillDate,Tmp61817Status.JBillCode,Tmp61817Status.JBillType,
 		Tmp61817Status.JDeptID,Tmp61817Status.JStockID,Tmp61817Status.JSecondDeptID,Tmp61817Status.JMoveInStockID,
		TGoods.JClassID, Tmp61817Status.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel, 
 		TGoods.JUnit,               
	    Tmp61817Status.JAuxAttID1,                 
		JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), 
		JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''), 
		Tmp61817Status.JAuxAttID2,              JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''), 
		JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), 
		TGoods.JSeasonID,                 
        JSeasonName=isnull(TClothingSeason.JClassName,''), 
		TGoods.JBrandID,JBrandCode = isnull(TBrand.JClassCode,''),JBrandName = isnull(TBrand.JClassName,''),TGoods.JSex,                              
		JGridQty=Tmp61817Status.JAuxQty, 
		JGridAmt=round(Tmp61817Status.JAuxQty*isnull(VSaleCostPrice.JCostPrice,0),2),                 
        Tmp61817Status.JHandleID,
 		JHandleName=ISNULL(TEmployee.JEmpName,''),
		Tmp61817Status.JMemo 

        from                              
 		(select b.JID,JGridID=g.JID,b.JBillDate,                             
 		b.JBillCode,b.JBillType,                           
 		b.JDeptID,b.JSecondDeptID,b.JStockID,b.JMoveInStockID,                        
		b.JHandleID, b.JSupClientID,                       
		g.JGoodsID,x.JAuxAttID1,                  
        x.JAuxAttID2,g.JGridQty,JAuxQty=isnull(x.JAuxQty,g.JGridQty),                      
 		g.JGridPrice,g.JGridAmt,JMemo=b.JMemo + space(1) + g.JMemo                            
 		from TStockIOBill b                             
 		left outer join TStockIOGrid g on b.JID=g.JBillID                     
        left outer join TStockIOGridAux x on x.JBillID=g.JBillID                          
        and x.JGoodsID=g.JGoodsID                             
 		where b.JUseID >=0 and b.JBillType in(1205))                       
        as Tmp61817Status                            
        left outer join TGoods on TGoods.JID=Tmp61817Status.JGoodsID                       
        left outer join TBrand on TGoods.JBrandID = TBrand.JID                           
        left outer join TEmployee on TEmployee.JID=Tmp61817Status.JHandleID              
        left outer join TClothingSeason  on TClothingSeason.JID=TGoods.JSeasonID              
        left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=Tmp61817Status.JAuxAttID1            
        left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=Tmp61817Status.JAuxAttID2            
        left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(Tmp61817Status.JBillDate) 
 		and VSaleCostPrice.JMonth=month(Tmp61817Status.JBillDate) and VSaleCostPrice.JDeptID=Tmp61817Status.JDeptID 
 		and VSaleCostPrice.JGoodsID=Tmp61817Status.JGoodsID      
    
) as a
 	 
    declare @JID varchar(60)        
    set @sql='declare TSize_Cursor Cursor
	for
	select JAuxAttID2 from #Tmp61817 
	left outer join TGoodsAuxAtt   
	       on TGoodsAuxAtt.JID=#Tmp61817.JAuxAttID2 '
	+@sCon+ ' and JAuxAttID2>0 group by JAuxAttID2,JAttOrderID
	order by TGoodsAuxAtt.JAttOrderID '
	exec(@sql)
	open TSize_Cursor 
	fetch next from TSize_Cursor
	into @JID
	while @@fetch_status=0
	begin
	set @AddFields=@AddFields+',JGridQty_' + @JID +
	'=sum(case when JAuxAttID2='+ @JID + ' then JGridQty else 0 end)' 
	fetch next from  TSize_Cursor into @JID 
	end
	close TSize_Cursor
	deallocate TSize_Cursor        
	
    if @iGroupID=1 
        begin      
	set @sql='select JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1, 
	sum(JGridQty) as JGridQty,sum(JGridAmt) as JGridAmt' 
	+ @AddFields + ' from #Tmp61817  ' + @sCon +'
	group by  JGoodsID,JGoodsCode, 
	JGoodsName,JModel,JUnit,JAuxAttName1'
	exec(@sql) 
	     
	end  
    if @iGroupID=2 
        begin      
	set @sql= 'select JSeasonName,JGoodsID,JGoodsCode, 
	JGoodsName,JModel,JUnit,JAuxAttName1,sum(JGridQty) as JGridQty,sum(JGridAmt) as JGridAmt' 
	+ @AddFields + ' from #Tmp61817  ' + @sCon +'
	group by  JSeasonName ,JGoodsID,JGoodsCode, 
	JGoodsName,JModel,JUnit,JAuxAttName1'
	exec(@sql) 
	end  
    "
        ' Sends the procedure as one batch. Its cursor is declared inside exec(@sql) but opened
        ' outside it, which works only while cursors default to global scope. The cursor lists
        ' distinct JAuxAttID2 values in JAttOrderID order, and each adds one summed column: IDs 7
        ' then 9 yield ',JGridQty_7=sum(case when JAuxAttID2=7 then JGridQty else 0
        ' end),JGridQty_9=...'. @sCon must be a complete where clause on #Tmp61817 columns,
        ' because ' and JAuxAttID2>0' follows it. @iGroupID 1 groups by goods and JAuxAttName1, 2
        ' also by JSeasonName, and other values return no result set.
        Me.PRunTransCmd(stSql1)
        ' Creates the lookup table that VPurchaseStatus and VSaleStatus join on
        ' TStockIOBill.JPurchSaleMethod. There is no existence check here, unlike the procedure
        ' step, so this batch fails when the table already exists. The primary key makes JID
        ' required. The other columns fall back to an empty string or 0 only when an insert names
        ' its columns and leaves them out.
        stSql1 = "CREATE TABLE TPurchSaleMethod (JID int ,
        JClassCode VARCHAR(30) DEFAULT '',
        JClassName VARCHAR(60) DEFAULT '',
        JInOutType int DEFAULT 0,
        JPreSetID int DEFAULT 0,
        JParentID int DEFAULT 0,    
        PRIMARY KEY(JID)
        )"
        ' Must run before the seeding insert and before the views that join TPurchSaleMethod are
        ' altered. An altered view that references a missing table is rejected when it is
        ' compiled.
        Me.PRunTransCmd(stSql1)

        ' Seeds four rows by position, so each VALUES list must follow the declared column order:
        ' JID, JClassCode, JClassName, JInOutType, JPreSetID, JParentID. IDs 4001 and 4002 carry
        ' JInOutType 1, and IDs 5001 and 5002 carry 2. All four have JPreSetID 1 and JParentID 0,
        ' and the names are fixed literals. Reusing any of these JIDs in a later insert would
        ' violate the primary key.
        stSql1 = "INSERT INTO TPurchSaleMethod VALUES(4001,'001','一般采购',1,1,0)
        INSERT INTO TPurchSaleMethod VALUES(4002,'002','直拨采购',1,1,0)
        INSERT INTO TPurchSaleMethod VALUES(5001,'003','一般销售',2,1,0)
        INSERT INTO TPurchSaleMethod VALUES(5002,'004','直拨销售',2,1,0)"
        ' The seeded IDs are the values TStockIOBill.JPurchSaleMethod must hold for the views
        ' below to show a name. Any other value finds no TPurchSaleMethod row and yields an empty
        ' name through isnull. That includes the 0 the views give adjustment rows, though those
        ' rows use a fixed literal name instead of the join.
        Me.PRunTransCmd(stSql1)
        ' Redefines an existing procedure, so it must already exist, and alter keeps its
        ' permissions. It stages into #PurchaseStatus the lines of stock bills of types 1101,
        ' 1299, 1106 and 1109, plus TAdjBill lines of type 1404. The adjustment lines carry zero
        ' quantity and tax and put their amount into both JPurchaseAmt and JGridAmt. A union takes
        ' its column names from its first branch, so that branch's JTaxAmt name applies to every
        ' row. @iGroupID 1 groups by the supplier or client plus goods and JAuxAttName1, and 2 by
        ' season plus goods. Other values return nothing.
        stSql1 = "  


alter proc CCountColorSizeFor61103
             (
             @iGroupID int =1,
             @sCon varchar(1000)=' where JDeptID=1'
             )
             as
             declare @AddFields varchar(5000)
             set @AddFields=''
             set nocount on
             select * into #PurchaseStatus from 
              (             
              select 
                      TPurchaseStatus.JID,  
                        TPurchaseStatus.JBillDate,  
                        TPurchaseStatus.JBillCode,  
                        TPurchaseStatus.JBillType, 
                        TPurchaseStatus.JGridType,
                        TPurchaseStatus.JDeptID,  
                        JDeptCode=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassCode end, 
                        JDeptName=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassName end, 
                        TPurchaseStatus.JSecondDeptID,  
                        JSecondDeptCode=case TPurchaseStatus.JSecondDeptID when 0 then ''  else TSecondDepartment.JClassCode end, 
                        JSecondDeptName=case TPurchaseStatus.JSecondDeptID when 0 then ''  else TSecondDepartment.JClassName end, 
                        JHandleID=isnull(TPurchaseStatus.JHandleID,0), 
                        JHandleCode=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpCode end, 
                        JHandleName=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpName end, 
                        JAreaID=isnull(TSupClient.JAreaID,0), 
                        JAreaCode=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassCode end, 
                        JAreaName=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassName end, 
                        JSupClientClassID=isnull(TSupClient.JClassID,0), 
                        JSupClientID=isnull(TPurchaseStatus.JSupClientID,0), 
                        JSupClientCode=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientCode end, 
                        JSupClientName=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientName end, 
                        JClassID=isnull(TGoods.JClassID,0),
                       JGoodsID=isnull(TPurchaseStatus.JGoodsID,0), 
                        JGoodsCode=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then ''  else TGoods.JGoodsCode end, 
                        JGoodsName=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then ''  else TGoods.JGoodsName end, 
                        JModel=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JModel end, 
                        JUnit=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JUnit end, 
                      JSupplierID=isnull(TGoods.JSupClientID,0), 
                       JSupplierCode=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientCode end, 
                        JSupplierName=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientName end, 
                      JBrandID=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JBrandID end, 
                       TPurchaseStatus.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), 
                        JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),TPurchaseStatus.JAuxAttID2,
                        JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), 
                        JPurchaseQty=isnull(TPurchaseStatus.JGridQty,0), 
                        JPurchaseAmt=isnull(TPurchaseStatus.JPurchaseAmt,0), 
                        JTaxAmt=isnull(TPurchaseStatus.JTaxAmt,0), 
                   JGridAmt=isnull(TPurchaseStatus.JGridAmt,0),  
                     JSeasonName=isnull(TClothingSeason.JClassName,''),JPurchSaleMethod 
                      
                      from
                             (                 
                             select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode, 
                             TStockIOBill.JBillType,TStockIOBill.JGridType,TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID, 
                             TStockIOBill.JHandleID,TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID, 
                             JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0), 
                             JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), 
                             JGridQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty 
                           else TStockIOGridAux.JAuxQty end, 
                             JPurchaseAmt=case isnull(TStockIOGridAux.JGoodsID,0) when 0
                            then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt   
                              else case TStockIOGrid.JGridQty when 0 then 0
                            else round((TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)+
                            TStockIOGrid.JSharedFeeAmt)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2) end end, 
                             JGridAmt=case isnull(TStockIOGridAux.JGoodsID,0) when 0
                            then TStockIOGrid.JGridAmt+TStockIOGrid.JSharedFeeAmt   
                              else case TStockIOGrid.JGridQty when 0 then 0
                            else round((TStockIOGrid.JGridAmt+
                           TStockIOGrid.JSharedFeeAmt)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2) end end,
                     JTaxAmt= case isnull(TStockIOGridAux.JGoodsID,0) when 0
                            then round(TStockIOGrid.JGridAmt-TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)  
                            else case TStockIOGrid.JGridQty when 0 then 0
                            else round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2)*TStockIOGrid.JTaxRate end end,   JPurchSaleMethod 
                   
                    from TStockIOBill  
                          
                            left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  
                            left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID 
                              and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID    
                              where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109) 
                           union all                            
                             select TAdjBill.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,JGridType=0, 
                           TAdjBill.JDeptID,JSecondDeptID=0,TAdjBill.JHandleID,TAdjBill.JSupClientID, 
                            TAdjGrid.JGoodsID,JAuxAttID1=0,JAuxAttID2=0,JGridQty=0.0,TAdjGrid.JGridAmt as JPurchaseAmt,TAdjGrid.JGridAmt,JPurchaseTax=0.0,
                 JPurchSaleMethod=0 
               
                 from TAdjBill    
                          left outer join TAdjGrid on TAdjBill.JID=TAdjGrid.JBillID  
                            where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1404 
                 )                     
                    as TPurchaseStatus 
                          
                            left outer join TDepartment on TPurchaseStatus.JDeptID=TDepartment.JID  
                            left outer join TDepartment as TSecondDepartment on TPurchaseStatus.JSecondDeptID=TSecondDepartment.JID 
                       
                        left outer join TGoods on TPurchaseStatus.JGoodsID=TGoods.JID   
                            
                        left outer join TSupClient on TPurchaseStatus.JSupClientID=TSupClient.JID  
                       left outer join TSupClient  as TSupClient2 on TGoods.JSupClientID=TSupClient2.JID  
                            left outer join TEmployee on TPurchaseStatus.JHandleID=TEmployee.JID     
                       
                           left outer join TBasicSort on TSupClient.JAreaID=TBasicSort.JID 
                         
                            left outer join TGoodsAuxAtt as TGoodsAuxAtt1  on TPurchaseStatus.JAuxAttID1=TGoodsAuxAtt1.JID 
                            left outer join TGoodsAuxAtt as TGoodsAuxAtt2  on TPurchaseStatus.JAuxAttID2=TGoodsAuxAtt2.JID 
                        left outer join TClothingSeason  on TClothingSeason.JID=TGoods.JSeasonID  
            
             )as a 
             
             declare @JID varchar(60) 
             exec('Declare TSize_Cursor Cursor for 
                            select JAuxAttID2 from #PurchaseStatus   
                    left outer join TGoodsAuxAtt
                           on TGoodsAuxAtt.JID=#PurchaseStatus.JAuxAttID2
                    '+ @sCon +' and JAuxAttID2>0  group by JAuxAttID2,JAttOrderID 
                   order by TGoodsAuxAtt.JAttOrderID ') 
              open TSize_Cursor
             fetch  next From TSize_Cursor
             into @JID
             while @@fetch_status=0 
                begin     
                     SET @AddFields=@AddFields + ',JPurchaseQty' + @JID + 
                        '=sum(case when JAuxAttID2='+ @JID + ' then JPurchaseQty else 0 end)'
                     Fetch Next From TSize_Cursor into @JID 
                    end  
                 Close TSize_Cursor  
                   Deallocate TSize_Cursor               
             if @iGroupID=1 
             exec('select JSupClientID ,JSupClientCode, JSupClientName , 
              JGoodsID,JGoodsCode,  
              JGoodsName,JModel,JUnit,JAuxAttName1,sum(JPurchaseQty) as JPurchaseQty,sum(JPurchaseAmt) as JPurchaseAmt, 
           sum(JTaxAmt) as JTaxAmt,sum(JGridAmt) as JGridAmt'  
              + @AddFields + ' from #PurchaseStatus  ' + @sCon +' 
              group by   JSupClientID, JSupClientCode, JSupClientName  , 
              JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1') 
             else
             if @iGroupID=2 
             exec('select JSeasonName,JGoodsID,JGoodsCode, 
              JGoodsName,JModel,JUnit,JAuxAttName1,sum(JPurchaseQty) as JPurchaseQty,sum(JPurchaseAmt) as JPurchaseAmt, 
           sum(JTaxAmt) as JTaxAmt,sum(JGridAmt) as JGridAmt'  
              + @AddFields + ' from #PurchaseStatus  ' + @sCon +' 
              group by  JSeasonName ,JGoodsID,JGoodsCode, 
              JGoodsName,JModel,JUnit,JAuxAttName1')

    "
        ' Sends the altered procedure. Take a line with JGridAmt 117, JTaxRate 0.17 and
        ' JSharedFeeAmt 5 and no auxiliary row: JPurchaseAmt = round(117/1.17,2)+5 = 105, JGridAmt
        ' = 122, JTaxAmt = 17. With JGridQty 10 and an auxiliary row of JAuxQty 4, the results are
        ' 42, 48.8 and round(100/10*4,2)*0.17 = 6.8. On a line with auxiliary rows, a zero
        ' JGridQty yields 0 for all three instead of dividing by zero. Pivot columns here are
        ' named JPurchaseQty followed directly by the ID, such as JPurchaseQty9, with no
        ' underscore.
        Me.PRunTransCmd(stSql1)
        ' Redefines VAuxPurchaseStatus with the same bill selection and per-auxiliary-row split of
        ' quantity, amount and tax as the procedure above, but ungrouped. It now exposes
        ' JPurchSaleMethod, which comes from the stock bill and is 0 for adjustment rows. Lookup
        ' columns use a case on a 0 or null ID and return an empty string instead of the joined
        ' code or name. A row whose ID is 0 therefore shows blanks even if some table holds a row
        ' with JID 0.
        stSql1 = "
 
 alter View VAuxPurchaseStatus 
                        as select TPurchaseStatus.JID,
                       TPurchaseStatus.JBillDate,
                       TPurchaseStatus.JBillCode, 
                        TPurchaseStatus.JBillType,
                       TPurchaseStatus.JGridType,
                       TPurchaseStatus.JDeptID, 
                        JDeptCode=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassCode end, 
                        JDeptName=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassName end, 
                        TPurchaseStatus.JSecondDeptID, 
                        JSecondDeptCode=case TPurchaseStatus.JSecondDeptID when 0 then ''  else TSecondDepartment.JClassCode end, 
                        JSecondDeptName=case TPurchaseStatus.JSecondDeptID when 0 then ''  else TSecondDepartment.JClassName end, 
                        JHandleID=isnull(TPurchaseStatus.JHandleID,0), 
                        JHandleCode=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpCode end, 
                        JHandleName=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpName end, 
                        JAreaID=isnull(TSupClient.JAreaID,0), 
                        JAreaCode=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassCode end, 
                        JAreaName=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassName end, 
                        JSupClientClassID=isnull(TSupClient.JClassID,0), 
                        JSupClientID=isnull(TPurchaseStatus.JSupClientID,0), 
                        JSupClientCode=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientCode end, 
                        JSupClientName=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientName end, 
                        JClassID=isnull(TGoods.JClassID,0),
                       JGoodsID=isnull(TPurchaseStatus.JGoodsID,0), 
                        JGoodsCode=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then ''  else TGoods.JGoodsCode end, 
                        JGoodsName=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then ''  else TGoods.JGoodsName end, 
                        JModel=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JModel end, 
                        JUnit=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JUnit end, 
                     JSupplierID=isnull(TGoods.JSupClientID,0), 
                       JSupplierCode=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientCode end, 
                        JSupplierName=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientName end, 
                      JBrandID=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JBrandID end, 
                       TPurchaseStatus.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), 
                        JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),TPurchaseStatus.JAuxAttID2,
                        JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), 
                        JPurchaseQty=isnull(TPurchaseStatus.JGridQty,0), 
                        JPurchaseAmt=isnull(TPurchaseStatus.JPurchaseAmt,0), 
                        JTaxAmt=isnull(TPurchaseStatus.JTaxAmt,0),
                   JGridAmt=isnull(TPurchaseStatus.JGridAmt,0),JPurchSaleMethod 
                      
                      from
                            (                 
                              select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode, 
                             TStockIOBill.JBillType,TStockIOBill.JGridType,TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID, 
                             TStockIOBill.JHandleID,TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID, 
                             JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0), 
                             JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), 
                             JGridQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty 
                           else TStockIOGridAux.JAuxQty end, 
                             JPurchaseAmt=case isnull(TStockIOGridAux.JGoodsID,0) when 0 
                            then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt   
                              else case TStockIOGrid.JGridQty when 0 then 0
                            else round((TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)+
                           TStockIOGrid.JSharedFeeAmt)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2) end end, 
                      JGridAmt=case isnull(TStockIOGridAux.JGoodsID,0) when 0
                            then TStockIOGrid.JGridAmt+TStockIOGrid.JSharedFeeAmt   
                              else case TStockIOGrid.JGridQty when 0 then 0
                            else round((TStockIOGrid.JGridAmt+
                           TStockIOGrid.JSharedFeeAmt)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2) end end, 
                      JTaxAmt= case isnull(TStockIOGridAux.JGoodsID,0) when 0
                            then round(TStockIOGrid.JGridAmt-TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2) 
                              else case TStockIOGrid.JGridQty when 0 then 0
                            else round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2)*TStockIOGrid.JTaxRate end end, 
                    JPurchSaleMethod  
                    from TStockIOBill 
                         
                            left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID 
                            left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID  
                            and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  
                            where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109) 
                          union all 
                              select TAdjBill.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,JGridType=0, 
                           TAdjBill.JDeptID,JSecondDeptID=0,TAdjBill.JHandleID,TAdjBill.JSupClientID, 
                            TAdjGrid.JGoodsID,JAuxAttID1=0,JAuxAttID2=0,JGridQty=0.0,TAdjGrid.JGridAmt as JPurchaseAmt,JGridAmt,JTaxAmt=0.0 ,
                 JPurchSaleMethod=0 
                
                 from TAdjBill    
                          left outer join TAdjGrid on TAdjBill.JID=TAdjGrid.JBillID 
                            where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1404 
                 )                    
                    as TPurchaseStatus 
                          
                            left outer join TDepartment on TPurchaseStatus.JDeptID=TDepartment.JID 
                            left outer join TDepartment as TSecondDepartment on TPurchaseStatus.JSecondDeptID=TSecondDepartment.JID 
                        
                        left outer join TGoods on TPurchaseStatus.JGoodsID=TGoods.JID    
                          
                        left outer join TSupClient on TPurchaseStatus.JSupClientID=TSupClient.JID 
                       left outer join TSupClient  as TSupClient2 on TGoods.JSupClientID=TSupClient2.JID 
                            left outer join TEmployee on TPurchaseStatus.JHandleID=TEmployee.JID     
                        
                           left outer join TBasicSort on TSupClient.JAreaID=TBasicSort.JID 
                        
                            left outer join TGoodsAuxAtt as TGoodsAuxAtt1  on TPurchaseStatus.JAuxAttID1=TGoodsAuxAtt1.JID 
                            left outer join TGoodsAuxAtt as TGoodsAuxAtt2  on TPurchaseStatus.JAuxAttID2=TGoodsAuxAtt2.JID     



    "
        ' Alter view must also open its batch. That is why each view definition is sent through
        ' its own PRunTransCmd call rather than chained with other statements.
        Me.PRunTransCmd(stSql1)
        ' Redefines VPurchaseStatus with one row per stock line and no auxiliary split. A line
        ' entered in a multiple unit (JMultiUnitID > 0) has JGridQty scaled by JTransRate, while
        ' JMultiQty keeps the entered figure: 3 at rate 12 gives JPurchaseQty 36 and JMultiQty 3.
        ' With JPurchaseAmt 72, JPurchasePrice is then 2 and JMultiPrice 24, and either price is 0
        ' when its quantity is zero. JDeptPrice is the TGoodsPrice point sale price for the same
        ' goods and department, or 0 when none matches.
        stSql1 = "  alter  View VPurchaseStatus  
                      as
                 select   
                              TPurchaseStatus.JID,  
                        TPurchaseStatus.JBillDate,  
                        TPurchaseStatus.JBillCode,  
                        TPurchaseStatus.JBillType, 
                        TPurchaseStatus.JGridType, 
                       TPurchaseStatus.JRedkey,
                        TPurchaseStatus.JDeptID,  
                       TGoods.JBarCode,isnull(TGoods.JPointSalePrice,0) as JPointSalePrice , 
                     isnull(TGoodsPrice.JPointSalePrice ,0) as JDeptPrice,
                            JDeptCode=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassCode end, 
                        JDeptName=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassName end,
                        TPurchaseStatus.JSecondDeptID,  
                        JSecondDeptCode=case TPurchaseStatus.JSecondDeptID when 0 then '' else TSecondDepartment.JClassCode end, 
                        JSecondDeptName=case TPurchaseStatus.JSecondDeptID when 0 then ''  else TSecondDepartment.JClassName end, 
                        JHandleID=isnull(TPurchaseStatus.JHandleID,0), 
                        JHandleCode=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpCode end, 
                        JHandleName=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpName end, 
                        JAreaID=isnull(TSupClient.JAreaID,0), 
                        JAreaCode=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassCode end, 
                        JAreaName=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassName end, 
                        JSupClientClassID=isnull(TSupClient.JClassID,0), 
                        JSupClientID=isnull(TPurchaseStatus.JSupClientID,0), 
                        JSupClientCode=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientCode end, 
                        JSupClientName=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientName end, 
                        JClassID=isnull(TGoods.JClassID,0),
                       JGoodsID=isnull(TPurchaseStatus.JGoodsID,0), 
                        JGoodsCode=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JGoodsCode end, 
                        JGoodsName=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JGoodsName end, 
                        JModel=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JModel end, 
                        JUnit=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JUnit end, 
                       JSupplierID=isnull(TGoods.JSupClientID,0), 
                       JSupplierCode=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientCode end, 
                        JSupplierName=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientName end, 
                      JBrandID=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JBrandID end, 
                        JPurchaseQty=isnull(TPurchaseStatus.JGridQty,0), 
                JPurchasePrice=case JGridQty when 0.0 then 0.0 else JPurchaseAmt/JGridQty end, 
                   TPurchaseStatus.JMultiQty, 
                   JMultiPrice=case JMultiQty when 0 then 0 else JPurchaseAmt/JMultiQty end, 
                        JPurchaseAmt=isnull(TPurchaseStatus.JPurchaseAmt,0), 
                        JTaxAmt=isnull(TPurchaseStatus.JPurchaseTax,0),  
                   JGridAmt=isnull(TPurchaseStatus.JGridAmt,0)  ,JPurchaseTax,TPurchaseStatus.JMemo,JStockID,
              JPurchSaleMethod,JPurchSaleMethodName
                     
                      from                                    
                    (                 select  TStockIOBill.JID,TStockIOBill.JBillDate,  
              TStockIOBill.JBillCode,TStockIOBill.JBillType,JGridType, 
                   TStockIOBill.JRedkey,TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID,TStockIOBill.JHandleID, 
                   TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID, 
       JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,JMultiQty=JGridQty,TStockIOGrid.JMultiUnitText, 
                  
                   JGridAmt=TStockIOGrid.JGridAmt+TStockIOGrid.JSharedFeeAmt, 
          JPurchaseAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt, 
                JPurchaseTax=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),TStockIOGrid.JMemo, 
                 TStockIOBill.JStockID,TStockIOBill.JPurchSaleMethod,JPurchSaleMethodName=isnull(TPurchSaleMethod.JClassName,'') 
              
                        from TStockIOBill       
                 left outer join  TPurchSaleMethod on TPurchSaleMethod.JID=TStockIOBill.JPurchSaleMethod       
              left outer join  TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID               
              where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109) 
              
              union all   
                 
                 select TAdjBill.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,JGridType=0,JRedkey=0, 
                   TAdjBill.JDeptID,JSecondDeptID=0,TAdjBill.JHandleID,TAdjBill.JSupClientID,TAdjGrid.JGoodsID, 
                   JGridQty=0.0,JMultiQty=0.0,TAdjGrid.JMultiUnitText,JGridAmt,JGridAmt as JPurchaseAmt,JPurchaseTax=0.0,JMemo='', 
                TAdjBill.JStockID,JPurchSaleMethod=0,JPurchSaleMethodName='采购调价单'
                        from TAdjBill                
                   left outer join TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID 
                   
                  where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1404
                   )                           
                    as TPurchaseStatus  
                   left outer join TDepartment on TPurchaseStatus.JDeptID=TDepartment.JID 
                   left outer join TDepartment as TSecondDepartment on TPurchaseStatus.JSecondDeptID=TSecondDepartment.JID 
                 left outer join TGoods on TPurchaseStatus.JGoodsID=TGoods.JID                                 
                   left outer join TSupClient on TPurchaseStatus.JSupClientID=TSupClient.JID  
                left outer join TSupClient  as TSupClient2 on TGoods.JSupClientID=TSupClient2.JID 
                   left outer join TEmployee on TPurchaseStatus.JHandleID=TEmployee.JID   
                      left outer join TBasicSort on TSupClient.JAreaID=TBasicSort.JID    
                 left outer join TGoodsPrice on (TPurchaseStatus.JGoodsID = TGoodsPrice.JGoodsID 
               and TPurchaseStatus.JDeptID = TGoodsPrice.JDeptID)  
"
        ' Sends the view. Tax here is JGridAmt minus its rounded net amount, so 117 at rate 0.17
        ' gives net 100 and tax 17. JSharedFeeAmt is added to JPurchaseAmt and JGridAmt but not to
        ' the tax. Adjustment rows of type 1404 get a fixed literal as JPurchSaleMethodName.
        Me.PRunTransCmd(stSql1)

        ' Registers JPurchSaleMethodName as a tbodycol row for function 61104. It is placed after
        ' that function's existing rows by taking their largest JNameNumber plus 10, so a maximum
        ' of 120 gives 130. If the function has no rows yet, max returns null and so does
        ' JNameNumber. JIsPrint and JIsDisp start at 0, the width fields are 25 and 60, and the
        ' system name is a fixed literal.
        stSql1 = "insert tbodycol
          (
            JFunctionID,
            JNameNumber,
            JFieldName,
            JSystemName,
            JCustomName,
            JColumnWidth,
            JIsPrint,
            JIsDisp,
            JTextAlignID,
            JCoustomWith
          )
          select 
          JFunctionID=61104,JNameNumber=(select max(JNameNumber)+10 from tbodycol 
          where JFunctionID=61104),
          JFieldName='JPurchSaleMethodName',JSystemName='采购类型',JCustomName='',JColumnWidth=25,
          JIsPrint=0,JIsDisp=0,JTextAlignID=0,JCoustomWith=60"
        ' Nothing checks for an existing row before this insert. Each run of the step therefore
        ' adds another row for the same field under function 61104.
        Me.PRunTransCmd(stSql1)

        ' Redefines VSaleStatus over stock bills of types 1201, 1199, 1206 and 1209 plus TAdjBill
        ' lines of type 1402, and adds JPurchSaleMethod and its looked-up name. For a type 1201
        ' bill, JByRefBillID is a type 1202 bill whose JUseID points back at it, or 0 when there
        ' is none, and its date falls back to the bill's own. For type 1199 the reference is the
        ' bill's own JUseID. JByRefGridID takes a line of the referenced bill with the same goods.
        ' JInOutMethodID is the department's TDeptPara value for JParaID 7007, used only for types
        ' 1201 and 1199.
        stSql1 = "  alter View VSaleStatus
                             as
                       select   TmpSaleStatus.JID,TmpSaleStatus.JGridID,TmpSaleStatus.JBillDate,  
         TmpSaleStatus.JBillCode,JCustomBillCode, TmpSaleStatus.JBillType,TmpSaleStatus.JRedkey,
                    TmpSaleStatus.JDeptID,TmpSaleStatus.JStockID,JBatchCode=isnull(TmpSaleStatus.JBatchCode,''),
                JStockCode=isnull(TStock.JClassCode,''), 
                   JStockName=isnull(TStock.JClassName,''),
                    JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), 
                  TmpSaleStatus.JSecondDeptID,JSecondDeptCode=isnull(TSecondDepartment.JClassCode,''), 
                  JSecondDeptName=isnull(TSecondDepartment.JClassName,''), 
                  JSecondDeptType=isnull(TSecondDepartment.JDeptType,0),
                 TmpSaleStatus.JHandleID, JHandleCode=isnull(TEmployee.JEmpCode,''), 
                 JHandleName=isnull(TEmployee.JEmpName,''), JAreaID=isnull(TSupClient.JAreaID,0), 
                 JAreaCode=isnull(TBasicSort.JClassCode,''), JAreaName=isnull(TBasicSort.JClassName,''), 
                 JSupClientClassID=isnull(TSupClient.JClassID,0), TmpSaleStatus.JSupClientID, 
                 JSupClientCode=isnull(TSupClient.JSupClientCode,''),
                  JSupClientName=isnull(TSupClient.JSupClientName,''),JAddress=isnull(TSupClient.JAddress,''),
                   JTele=isnull(TSupClient.JTele,''),
                   TmpSaleStatus.JPurchSaleMethod, 
                   TmpSaleStatus.JGridType, 
                    TmpSaleStatus.JMemo,TGoods.JClassID,JClassCode=isnull(TGoodsClass.JClassCode,''),
                  JClassName=isnull(TGoodsClass.JClassName,''),TmpSaleStatus.JGoodsID,TGoods.JGoodsCode, 
                  TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JSeasonID,
               TGoods.JBrandID,JBrandCode = isnull(TBrand.JClassCode,''),JBrandName = isnull(TBrand.JClassName,''),TGoods.JSex,
                  TGoods.JPlace, 
               JSaleQty=TmpSaleStatus.JGridQty, 
           JPreDescPrice=TmpSaleStatus.JGridPrice,  
             JSalePrice=case JGridQty when 0.0 then 0.0 else JSaleAmt/JGridQty end, 
               TmpSaleStatus.JMultiQty, 
               JMultiPrice=case JMultiQty when 0 then 0 else JSaleAmt/JMultiQty end, 
               TmpSaleStatus.JSaleAmt,TmpSaleStatus.JSaleTax, 
                  TmpSaleStatus.JGridAmt, TmpSaleStatus.JPreDiscAmt, 
         JClrAmt=round(TmpSaleStatus.JClrPrice*TmpSaleStatus.JGridQty,2),
                  TmpSaleStatus.JCostPrice,JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType, 
                  JSupplierCode=case TGoods.JSupplyType when 0 then isnull(TSupplier.JSupClientCode,'') 
                   else isnull(TInSupplier.JClassCode,'') end, JSupplierName=case TGoods.JSupplyType when 0 then  
                  isnull(TSupplier.JSupClientName,'')  else isnull(TInSupplier.JClassName,'') end,  
           TmpSaleStatus.JByRefBillID,TmpSaleStatus.JByRefBillDate, 
         JByRefGridID=case when TmpSaleStatus.JByRefBillID>0 then 
            isnull((select top 1 JID from TStockIOGrid as TMoveOutGrid where TMoveOutGrid.JBillID=TmpSaleStatus.JByRefBillID
            and  TmpSaleStatus.JGoodsID=TMoveOutGrid.JGoodsID),0) else 0 end, 
          TmpSaleStatus.JInOutMethodID ,JPurchSaleMethodName
       from   
                            (             select TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,
       TStockIOBill.JBillCode,TStockIOBill.JBillType,TStockIOBill.JRedkey,
                       TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID,TStockIOBill.JStockID,
                  TStockIOBill.JHandleID, TStockIOBill.JSupClientID,TStockIOBill.JPurchSaleMethod,JGridType,
                  JMemo=TStockIOBill.JMemo + ' '+ isnull(TStockIOGrid.JMemo,''),TStockIOGrid.JGoodsID,TStockIOGrid.JBatchCode, 
            JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, 
             JMultiQty=JGridQty,           JGridPrice, 
                  JSaleAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2), 
                       JSaleTax=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2), 
                       TStockIOGrid.JGridAmt,TStockIOGrid.JGridQty * TStockIOGrid.JGridPrice AS JPreDiscAmt, 
             TStockIOGrid.JClrPrice,TStockIOGrid.JCostPrice,  
                          JByRefBillID=case when TStockIOBill.JBillType in (1201) then 
                          isnull((select top 1 JID from TStockIOBill as TMoveOutBill 
                                  where TMoveOutBill.JUseID=TStockIOBill.JID and TMoveOutBill.JBillType=1202),0) 
                      when TStockIOBill.JBillType in (1199)  then  TStockIOBill.JUseID else 0 end, 
                          JByRefBillDate=case when TStockIOBill.JBillType in (1201) then 
                          isnull((select top 1 JBillDate from TStockIOBill as TMoveOutBill 
                                  where TMoveOutBill.JUseID=TStockIOBill.JID and TMoveOutBill.JBillType=1202),TStockIOBill.JBillDate) 
                      when TStockIOBill.JBillType in (1199) then isnull((select top 1 TMoveOutBill.JBillDate from TStockIOBill as TMoveOutBill 
                       where TStockIOBill.JUseID=TMoveOutBill.JID and TMoveOutBill.JBillType=1202),TStockIOBill.JBillDate) 
                      else TStockIOBill.JBillDate end, 
                          JInOutMethodID=case when TStockIOBill.JBillType in (1201,1199) then 
                           isnull((select JPara from TDeptPara where TDeptPara.JParaID=7007 and TDeptPara.JDeptID=TStockIOBill.JDeptID),0) 
                           else 0 end   
                         ,JCustomBillCode,JPurchSaleMethodName=isnull(TPurchSaleMethod.JClassName,'')
                        from TStockIOBill    
          
              left outer join  TPurchSaleMethod on TPurchSaleMethod.JID=TStockIOBill.JPurchSaleMethod     
             left outer join  TStockIOGrid  on TStockIOGrid.JBillID=TStockIOBill.JID   
                       
                            where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1201,1199,1206,1209)  
                                                 union all 
                                                      select b.JID,JGridID=g.JID,b.JBillDate,b.JBillCode, 
                      b.JBillType,JRedkey=0,b.JDeptID,JSecondDeptID=0,JStockID=0,b.JHandleID, 
                      b.JSupClientID,JPurchSaleMethod=0,JGridType=0, 
                      b.JMemo,g.JGoodsID,JBatchCode='', 
                      JSaleQty=g.JGridQty-g.JGridQty, JMultiQty=0.0,JGridPrice,JSaleAmt=g.JGridAmt,JSaleTax=0.0, 
                                  JGridAmt=g.JGridAmt,g.JGridQty * g.JGridPrice AS JPreDiscAmt, 
             JClrPrice=0.0,JCostPrice=0.0, JByRefBillID=0,JByRefBillDate=b.JBillDate,JInOutMethodID=0 
                           ,JCustomBillCode,JPurchSaleMethodName='销售调价单'                               
                                                 from TAdjBill b 
                                                     left outer join TAdjGrid g on g.JBillID=b.JID 
                                                          where b.JUseID>=0 and b.JBillType=1402 
                            )   as TmpSaleStatus  
                                                 
                                                  left outer join TDepartment on TDepartment.JID=TmpSaleStatus.JDeptID  
                                                  left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=TmpSaleStatus.JSecondDeptID 
                                                  left outer join TGoods on TGoods.JID=TmpSaleStatus.JGoodsID  
                                          left outer join TBrand on TGoods.JBrandID = TBrand.JID       
                      
                                                  left outer join TSupClient as TSupplier on TSupplier.JID=TGoods.JSupClientID  
                                                  left outer join TDepartment as TInSupplier on TInSupplier.JID=TGoods.JSupClientID 
                            
                                                  left outer join TSupClient on TSupClient.JID=TmpSaleStatus.JSupClientID  
                                                   
                                                  left outer join TEmployee on TEmployee.JID=TmpSaleStatus.JHandleID  
                                                  
                                                  left outer join TBasicSort on TBasicSort.JID=isnull(TSupClient.JAreaID,0) 
                                                  left outer join TBasicSort as TGoodsClass on TGoodsClass.JID=TGoods.JClassID
                                            left outer join TStock as TStock on TStock.JID=TmpSaleStatus.JStockID   


  "
        ' Sends the view. Adjustment rows compute their quantity as g.JGridQty minus itself, which
        ' is 0 for any non-null quantity. That value lands in the union's JGridQty column, and the
        ' rows carry zero tax, clear price and cost price. JSalePrice and JMultiPrice return 0 for
        ' zero quantities. Supplier code and name come from TSupClient when the goods' JSupplyType
        ' is 0 and from TDepartment otherwise, both keyed by TGoods.JSupClientID. JClrAmt is
        ' JClrPrice times the scaled quantity rounded to 2 places, so 2.5 by 36 gives 90.
        Me.PRunTransCmd(stSql1)
        ' Registers the same field for function 61208 in the same way, with its own fixed
        ' system-name literal. JNameNumber again lands 10 past that function's current maximum.
        stSql1 = "insert tbodycol
          (
            JFunctionID,
            JNameNumber,
            JFieldName,
            JSystemName,
            JCustomName,
            JColumnWidth,
            JIsPrint,
            JIsDisp,
            JTextAlignID,
            JCoustomWith
          )
          select 
          JFunctionID=61208,JNameNumber=(select max(JNameNumber)+10 from tbodycol 
          where JFunctionID=61208),
          JFieldName='JPurchSaleMethodName',JSystemName='销售类型',JCustomName='',JColumnWidth=25,
          JIsPrint=0,JIsDisp=0,JTextAlignID=0,JCoustomWith=60   "
        ' This insert writes plain rows and does not depend on the view alter before it. Its
        ' success does not hinge on VSaleStatus compiling, only on tbodycol accepting the row.
        Me.PRunTransCmd(stSql1)

        ' Adds a row to tuserfunc and a row to tusergroupfunc with the same three integers, given
        ' by position without a column list. Each table must therefore take exactly these three
        ' insertable columns in this order, or the batch fails.
        stSql1 = " insert tuserfunc values(1,30195,35010)
         insert tusergroupfunc values(1,30195,35010)"
        ' Both inserts run as one batch. No existence check precedes them, so a rerun adds another
        ' pair unless a key on those tables rejects the duplicate.
        Me.PRunTransCmd(stSql1)
        ' Redefines VSaveCard so out quantity and amount include usage from the settlement whose
        ' JMarkID is 1. TSystempara row 41018 picks the source. When its JPara is 10, TPosGrid
        ' sums JGridQty and JGridAmt per card; otherwise TPosCollectGrid counts rows and sums
        ' JCollectAmt. Each of these scalar subqueries must return at most one row, or the query
        ' fails. Take 10 opening times, 5 in, 3 stored out and 2 pending: JOutQty is 5 and
        ' JEndTimes 10. With amounts 500, 200, 100 and 50, JEndAmt is 550.
        stSql1 = "alter view VSaveCard
          as select TSaveCard.JID,TSaveCard.JSaveCardCode,TSaveCard.JSaveCardName,TSaveCard.JDeptID, 
             JDeptName=case TSaveCard.JDeptID when 0 then '' else TDepartment.JClassName end,
                 TSaveCard.JCardType,     
           TSaveCard.JCardClassID,    
          JCardClassName=isnull(TSaveCardClass.JClassName,''),   
         TSaveCard.JPassword,TSaveCard.JCustomSex,
                 CustomSexName =case TSaveCard.JCustomSex when 0 then '男' else '女' end,
                 TSaveCard.JTele,TSaveCard.JBirthday,TSaveCard.JAddress, 
                 TSaveCard.JIdentityCode,TSaveCard.JOpenTimes,TSaveCard.JInQty,     
       JOutQty=TSaveCard.JOutQty+case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutQty,0) else  isnull(TmpSaveCardOut.JOutQty,0) end,   
      JEndTimes= JOpenTimes+ TSaveCard.JInQty- TSaveCard.JOutQty-case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutQty,0) else  isnull(TmpSaveCardOut.JOutQty,0) end,          
         TSaveCard.JOpenAmt,TSaveCard.JInAmt,    
     JOutAmt=TSaveCard.JOutAmt+case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutAmt,0) else  isnull(TmpSaveCardOut.JOutAmt,0) end,      
      JEndAmt=TSaveCard.JOpenAmt+TSaveCard.JInAmt-(TSaveCard.JOutAmt+case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutAmt,0) else  isnull(TmpSaveCardOut.JOutAmt,0) end),      
     TSaveCard.JEmail,     
         TSaveCard.JHandleID,    
          JHandleName= case TSaveCard.JHandleID when 0 then '' else TEmployee.JEmpName end, 
           TSaveCard.JInputrID,     
           JUserCode = case TSaveCard.JInputrID when 0 then '' else TUser.JUserCode end, 
          JUserName= case TSaveCard.JInputrID when 0 then '' else TUser.JUserName end, 
           TSaveCard.JInputDate,    
      TSaveCard.JPeriodLimitID,     
              TSaveCard.JBeginDate,     
              TSaveCard.JEndDate,    
     TSaveCard.JMemo,    
      TSaveCard.JMemCardID,    
    TSaveCardClass.JSaveCardType,   
      JMemCardCode =case TSaveCard.JMemCardID when 0 then '' else TMemberCard.JEmpCode end,   
         TSaveCard.JStateID,     
       JStateName=case TSaveCard.JStateID when 0 then '初始状态'    
       when 1 then case when convert(char(10),TSaveCard.JEndDate, 102)>=convert(char(10),getdate(), 102) then '生效'else '失效' end   
       when -1 then '停用' when -2 then '挂失' when -3 then '作废' else '' end     
            from TSaveCard            
         left outer join  
          (  select JSaveCardID,JOutQty=sum(JGridQty),JOutAmt=sum(JGridAmt)  
               from TPosGrid where JSaveCardID >0 and JSettlementID =(Select JID from TPosSettlement where JMarkID =1) group by JSaveCardID 
         )  
        as TmpServiceSaveCardOut on TmpServiceSaveCardOut.JSaveCardID=TSaveCard.JID   
      left outer join  
       (   select JSaveCardID,JOutQty=count(*),JOutAmt=sum(JCollectAmt)  
               from TPosCollectGrid where JSaveCardID>0 and JSettlementID =(Select JID from TPosSettlement where JMarkID =1) group by JSaveCardID 
       )  
      as TmpSaveCardOut on TmpSaveCardOut.JSaveCardID=TSaveCard.JID      
 
             
           left outer join TUser on TUser.JID=TSaveCard.JInputrID   
           left outer join TDepartment on TDepartment.JID=TSaveCard.JDeptID    
         left outer join TEmployee on TEmployee.JID=TSaveCard.JHandleID 
      left outer join TSaveCardClass on TSaveCard.JCardClassID=TSaveCardClass.JID 
    
    left outer join TMemberCard on TSaveCard.JMemCardID=TMemberCard.JID
    
 "
        ' Sends the last batch. For state 1, JStateName compares JEndDate with today as style-102
        ' strings (yyyy.mm.dd), which sort the same way as the dates. A card therefore takes the
        ' first literal through its end day and the second from the next day. States 0, -1, -2 and
        ' -3 map to fixed literals, and any other state to an empty string. CustomSexName gives
        ' one literal for JCustomSex 0 and the other for every other value.
        Me.PRunTransCmd(stSql1)
      
      
    End Sub
    
End Class
