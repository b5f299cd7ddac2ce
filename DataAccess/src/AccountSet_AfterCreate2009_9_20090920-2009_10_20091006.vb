Imports System.Data.SqlClient
Imports System.Math
Imports System.Security.Cryptography
Partial Public Class AccountSet


    ''' <summary>
    ''' Each statement runs separately through PRunTransCmd, and later statements depend on earlier
    ''' ones. The updates follow their ALTERs, and the positional inserts follow the new column, so
    ''' the order must stay as it is. The ALTERs fail if the columns already exist, so this step
    ''' expects a schema without them.
    ''' </summary>
    Private Sub PAfterCreate2009_9_20090920()
        ' LSql holds one command text at a time. Each assignment below replaces the whole string
        ' before it goes to PRunTransCmd, so nothing from an earlier statement carries over.
        Dim LSql As String
        LSql = ""
        ' Adding a column with DEFAULT does not fill rows that already exist, so those rows hold
        ' NULL until the update below sets them to 0. The category points in both views treat NULL
        ' and 0 alike, as no points.
        LSql = "alter table tbasicsort add JClassIntegral decimal(18,6) DEFAULT 0 "
        ' JClassIntegral is the divisor for rule 3 points in both views that
        ' PAfterCreate2009_9_20090925 creates, which reach it through TBasicSort.JID =
        ' TGoods.JClassID. Those views reference the column, so it must exist before they are
        ' created.
        PRunTransCmd(LSql)

        ' The update has no WHERE clause, so it sets every row. Right after the ALTER each row
        ' holds NULL in this column, so no earlier value is lost.
        LSql = "update tbasicsort set JClassIntegral=0.0 "
        PRunTransCmd(LSql)


        ' The inserts below give six values without column names. They therefore rely on
        ' JFunctionID being the last column of TCustomFieldsName and on this ALTER having run
        ' first.
        LSql = "alter table TCustomFieldsName add JFunctionID int default 0 "
        ' The default of 0 applies only to inserts that leave the column out. The positional
        ' inserts below always give it a value.
        PRunTransCmd(LSql)

        ' This must run before the inserts below. It stamps every row that exists at this point
        ' with 30186, and running it later would overwrite the 1515, 1513 and 1514 given to the
        ' new rows.
        LSql = "update TCustomFieldsName set JFunctionID=30186  "
        PRunTransCmd(LSql)

        ' IDs 10 to 19 map JSubTract1Amt to JSubTract10Amt under function 1515. The next two
        ' batches repeat the same seven labels for IDs 20 to 29 under 1513 and IDs 30 to 39 under
        ' 1514. The IDs are literal, so this step is meant to run once.
        LSql = "insert into TCustomFieldsName values(10,'JSubTract1Amt','JSubTract1Amt','调价返利','调价返利',1515) " & _
        "insert into TCustomFieldsName values(11,'JSubTract2Amt','JSubTract2Amt','残次扣费','残次扣费',1515) " & _
        "insert into TCustomFieldsName values(12,'JSubTract3Amt','JSubTract3Amt','合同外返利','合同外返利',1515) " & _
        "insert into TCustomFieldsName values(13,'JSubTract4Amt','JSubTract4Amt','其他费用1','其他费用1',1515) " & _
        "insert into TCustomFieldsName values(14,'JSubTract5Amt','JSubTract5Amt','其他费用2','其他费用2',1515) " & _
        "insert into TCustomFieldsName values(15,'JSubTract6Amt','JSubTract6Amt','其他费用3','其他费用3',1515) " & _
        "insert into TCustomFieldsName values(16,'JSubTract7Amt','JSubTract7Amt','其他费用4','其他费用4',1515) " & _
        "insert into TCustomFieldsName values(17,'JSubTract8Amt','JSubTract8Amt','其他费用5','其他费用5',1515) " & _
        "insert into TCustomFieldsName values(18,'JSubTract9Amt','JSubTract9Amt','其他费用6','其他费用6',1515) " & _
        "insert into TCustomFieldsName values(19,'JSubTract10Amt','JSubTract10Amt','其他费用7','其他费用7',1515) "
        ' The ten INSERT statements go to PRunTransCmd as one command text, separated only by
        ' spaces, which T-SQL accepts as a batch. In each value list the second and third values
        ' are the same field name, and the fourth and fifth are the same label.
        PRunTransCmd(LSql)


        ' The field names continue from JSubTract11Amt to JSubTract20Amt, but the labels start
        ' again from the first one. IDs 10 and 20 therefore carry the same label but name
        ' different fields.
        LSql = "insert into TCustomFieldsName values(20,'JSubTract11Amt','JSubTract11Amt','调价返利','调价返利',1513) " & _
        "insert into TCustomFieldsName values(21,'JSubTract12Amt','JSubTract12Amt','残次扣费','残次扣费',1513) " & _
        "insert into TCustomFieldsName values(22,'JSubTract13Amt','JSubTract13Amt','合同外返利','合同外返利',1513) " & _
        "insert into TCustomFieldsName values(23,'JSubTract14Amt','JSubTract14Amt','其他费用1','其他费用1',1513) " & _
        "insert into TCustomFieldsName values(24,'JSubTract15Amt','JSubTract15Amt','其他费用2','其他费用2',1513) " & _
        "insert into TCustomFieldsName values(25,'JSubTract16Amt','JSubTract16Amt','其他费用3','其他费用3',1513) " & _
        "insert into TCustomFieldsName values(26,'JSubTract17Amt','JSubTract17Amt','其他费用4','其他费用4',1513) " & _
        "insert into TCustomFieldsName values(27,'JSubTract18Amt','JSubTract18Amt','其他费用5','其他费用5',1513) " & _
        "insert into TCustomFieldsName values(28,'JSubTract19Amt','JSubTract19Amt','其他费用6','其他费用6',1513) " & _
        "insert into TCustomFieldsName values(29,'JSubTract20Amt','JSubTract20Amt','其他费用7','其他费用7',1513) "
        ' Each function ID's ten rows form their own command text, sent in a separate call from
        ' the other two batches.
        PRunTransCmd(LSql)

        ' This batch names JSubTract21Amt to JSubTract30Amt. Across the three batches, each field
        ' name from JSubTract1Amt to JSubTract30Amt appears once, with ID = field number + 9 (for
        ' example, ID 30 is JSubTract21Amt).
        LSql = "insert into TCustomFieldsName values(30,'JSubTract21Amt','JSubTract21Amt','调价返利','调价返利',1514) " & _
        "insert into TCustomFieldsName values(31,'JSubTract22Amt','JSubTract22Amt','残次扣费','残次扣费',1514) " & _
        "insert into TCustomFieldsName values(32,'JSubTract23Amt','JSubTract23Amt','合同外返利','合同外返利',1514) " & _
        "insert into TCustomFieldsName values(33,'JSubTract24Amt','JSubTract24Amt','其他费用1','其他费用1',1514) " & _
        "insert into TCustomFieldsName values(34,'JSubTract25Amt','JSubTract25Amt','其他费用2','其他费用2',1514) " & _
        "insert into TCustomFieldsName values(35,'JSubTract26Amt','JSubTract26Amt','其他费用3','其他费用3',1514) " & _
        "insert into TCustomFieldsName values(36,'JSubTract27Amt','JSubTract27Amt','其他费用4','其他费用4',1514) " & _
        "insert into TCustomFieldsName values(37,'JSubTract28Amt','JSubTract28Amt','其他费用5','其他费用5',1514) " & _
        "insert into TCustomFieldsName values(38,'JSubTract29Amt','JSubTract29Amt','其他费用6','其他费用6',1514) " & _
        "insert into TCustomFieldsName values(39,'JSubTract30Amt','JSubTract30Amt','其他费用7','其他费用7',1514) "
        PRunTransCmd(LSql)

        ' Only JSubTract8Amt to JSubTract10Amt are added to TSettleBill here. They have no
        ' default, so a new settlement row gets NULL in them unless the inserting code sets a
        ' value.
        LSql = "alter table TSettleBill add JSubTract8Amt decimal(18,4) "
        ' These three column names match the field names given to IDs 17, 18 and 19 under function
        ' 1515.
        PRunTransCmd(LSql)

        LSql = "alter table TSettleBill add JSubTract9Amt decimal(18,4) "
        PRunTransCmd(LSql)


        LSql = "alter table TSettleBill add JSubTract10Amt decimal(18,4) "
        ' The update below names all three columns, so it fails unless each of these ALTERs has
        ' already run.
        PRunTransCmd(LSql)

        ' Gives existing settlement rows 0 instead of NULL, so additions and sums over these
        ' columns do not come out as NULL.
        LSql = "update TSettleBill set JSubTract8Amt=0,JSubTract9Amt=0,JSubTract10Amt=0 "
        ' No WHERE clause: every settlement row present now gets 0, and right after the ALTERs
        ' that replaces only NULLs. Rows inserted after this step are not touched by it.
        PRunTransCmd(LSql)

    End Sub


    ''' <summary>
    ''' Adds the layout rows, then rebuilds both points views. Only the view creation checks for an
    ''' existing object first; the inserts do not.
    ''' </summary>
    Private Sub PAfterCreate2009_9_20090925()
        Dim LSql As String
        ' This variable is reused for both view checks. It is reassigned before each If, so the
        ' second check never sees the first result.
        Dim lExistsView As Boolean
        LSql = ""
        ' These positional inserts cover layout 61407: two body columns, an A4 page setup, and
        ' three functions granted to user 1 and user group 1. The order of each value list must
        ' match its table's column order.
        LSql = "insert tbodycol values(61407,10,'JItemName','项目名称','',70,1,1,0) " & _
        "insert tbodycol values(61407,20,'JItemAmt','项目金额','',60,1,1,0) "
        ' Both body-column rows are sent as one batch. Layout ID 61407 ties them to the page setup
        ' row and the grants that follow, which use the same number.
        PRunTransCmd(LSql)
        LSql = "insert tpagesetup values(61407,'A4',0,150,150,200,200) "
        PRunTransCmd(LSql)
        ' Each of the function IDs 35050, 35060 and 35051 is granted with the same value list
        ' twice, once in tuserfunc and once in tusergroupfunc. A change to the list has to be made
        ' in both halves.
        LSql = "insert tuserfunc values(1,61407,35050) " & _
        " insert tuserfunc values(1,61407,35060) " & _
        " insert tuserfunc values(1,61407,35051) " & _
        " insert tusergroupfunc values(1,61407,35050) " & _
        " insert tusergroupfunc values(1,61407,35060) " & _
        " insert tusergroupfunc values(1,61407,35051)  "
        PRunTransCmd(LSql)
        ' CREATE VIEW fails when the name already exists, so any earlier view is dropped first.
        ' The lookup matches sysobjects by name only and runs inside the same transaction as the
        ' other statements.
        lExistsView = (PSelectDSWithTrans("sysobjects", " where name = 'VMemberCardIntegral'").Tables(0).Rows.Count > 0)
        If lExistsView = True Then
            LSql = " Drop VIEW VMemberCardIntegral"
            PRunTransCmd(LSql)
        End If
        ' The view stacks four UNION ALL branches, then sums them per card and renames JCustomID
        ' to JID. The first branch gives each card's stored quantities, with JCustomAmt plus
        ' JYearConsumeAmt. The second adds one row per bill with JCustomID > 0, and its JBillAmt
        ' always counts as spending. For class JIntegralID 1, a bill earns floor(JBillAmt / JAmt)
        ' * JIntegral from TIntegralInfo1 row 1, so 250 at JAmt 100 and JIntegral 2 earns
        ' floor(2.5) * 2 = 4. JAmt 0 gives 0, and a missing row gives NULL, which SUM skips.
        LSql = "  create  View VMemberCardIntegral                        as             " & _
        "SELECT JDeptID, JEmpCode, JEmpName, JCustomID AS JID, JMemParentID, JCardClassID,                     " & _
        "SUM(JCustomAmt) AS JCustomAmt, SUM(JCurrentInQty) AS JCurrentInQty,                     " & _
        "SUM(JCurrentOutQty) AS JCurrentOutQty, SUM(JEndQty) AS JEndQty, JStateID              " & _
        "FROM (                " & _
        "SELECT TMemberCard.JDeptID, JCustomID = TMemberCard.JID,                             " & _
        "TMemberCard.JMemParentID, TMemberCard.JCardClassID, JEmpCode,                             " & _
        "JEmpName, JCustomAmt=JCustomAmt+JYearConsumeAmt, JCurrentInQty, JCurrentOutQty, JEndQty,                             " & _
        "JStateID                      " & _
        "FROM TMemberCard LEFT OUTER JOIN                            " & _
        "TMemberCardClass ON                             " & _
        "TMemberCardClass.JID = TMemberCard.JCardClassID                      " & _
        "UNION ALL                     " & _
        "SELECT TMemberCard.JDeptID, TPosBill.JCustomID, TMemberCard.JMemParentID,                             " & _
        "TMemberCard.JCardClassID, TMemberCard.JEmpCode,                             " & _
        "TMemberCard.JEmpName, JCustomAmt = TPosBill.JBillAmt,                        " & _
        "JCurrentInQty = CASE TMemberCardClass.JIntegralID WHEN 1 THEN CASE TIntegralinfo1.JAmt                         " & _
        "WHEN 0 THEN 0.00000                         " & _
        "ELSE Convert(numeric(10,5), floor(TPosBill.JBillAmt / TIntegralinfo1.JAmt) * TIntegralinfo1.JIntegral)                         " & _
        "END                         " & _
        "ELSE 0.00000 END,                         " & _
        "JCurrentOutQty = 0.00000,                           " & _
        "JEndQty = CASE TMemberCardClass.JIntegralID WHEN 1 THEN CASE TIntegralinfo1.JAmt                             " & _
        "WHEN 0 THEN 0.00000                         " & _
        "ELSE Convert(numeric(10,5), floor(TPosBill.JBillAmt / TIntegralinfo1.JAmt) * TIntegralinfo1.JIntegral)                         " & _
        "END                        " & _
        "ELSE 0.00000 END,                         " & _
        "TMemberCard.JStateID                      " & _
        "FROM TPosBill LEFT OUTER JOIN                            " & _
        "TMemberCard ON TMemberCard.JID = TPosBill.JCustomID LEFT OUTER JOIN                            " & _
        "TMemberCardClass ON                             " & _
        "TMemberCardClass.JID = TMemberCard.JCardClassID LEFT OUTER JOIN                            " & _
        "TIntegralInfo1 ON TIntegralInfo1.JID = TMemberCardClass.JIntegralID                      " & _
        "WHERE JCustomID > 0                      " & _
        "UNION ALL                     " & _
        "SELECT TMemberCard.JDeptID, TPosBill.JCustomID, TMemberCard.JMemParentID,                             " & _
        "TMemberCard.JCardClassID, TMemberCard.JEmpCode,                             " & _
        "TMemberCard.JEmpName, JCustomAmt = 0.0,                             " & _
        "JCurrentInQty = CASE TGoods.JPosIntegral WHEN 0 THEN 0 ELSE CASE isnull(TPosGrid.JTransRate,                             " & _
        "0)                             " & _
        "WHEN 0 THEN TPosGrid.JGridQty * TGoods.JPosIntegral ELSE TPosGrid.JGridQty                             " & _
        "* TGoods.JPosIntegral * isnull(TPosGrid.JTransRate, 0) END END,                             " & _
        "JCurrentOutQty = 0,                             " & _
        "JEndQty = CASE TGoods.JPosIntegral WHEN 0 THEN 0 ELSE CASE isnull(TPosGrid.JTransRate,                             " & _
        "0)                             " & _
        "WHEN 0 THEN TPosGrid.JGridQty * TGoods.JPosIntegral ELSE TPosGrid.JGridQty                             " & _
        "* TGoods.JPosIntegral * isnull(TPosGrid.JTransRate, 0) END END,                             " & _
        "TMemberCard.JStateID                      " & _
        "FROM TPosGrid LEFT OUTER JOIN                            " & _
        "TPosBill ON TPosBill.JID = TPosGrid.JBillID LEFT OUTER JOIN                            " & _
        "TMemberCard ON TMemberCard.JID = TPosBill.JCustomID LEFT OUTER JOIN                            " & _
        "TMemberCardClass ON                             " & _
        "TMemberCardClass.JID = TMemberCard.JCardClassID LEFT OUTER JOIN                            " & _
        "TGoods ON TGoods.JID = TPosGrid.JGoodsID                    " & _
        "WHERE TPosBill.JCustomID > 0 AND TMemberCardClass.JIntegralID = 2                  " & _
        "UNION ALL                     " & _
        "SELECT TMemberCard.JDeptID, TPosBill.JCustomID, TMemberCard.JMemParentID,                             " & _
        "TMemberCard.JCardClassID, TMemberCard.JEmpCode,                             " & _
        "TMemberCard.JEmpName, JCustomAmt = 0.0,                        " & _
        "JCurrentInQty=case isnull(TBasicSort.JClassIntegral,0) when 0 then 0 else isnull(sum(TPosGrid.JGridAmt),0)/TBasicSort.JClassIntegral end,                       " & _
        "JCurrentOutQty = 0,                       " & _
        "JEndQty=case isnull(TBasicSort.JClassIntegral,0) when 0 then 0 else isnull(sum(TPosGrid.JGridAmt),0)/TBasicSort.JClassIntegral end,                       " & _
        "TMemberCard.JStateID                      " & _
        "FROM TPosGrid LEFT OUTER JOIN                            " & _
        "TPosBill ON TPosBill.JID = TPosGrid.JBillID LEFT OUTER JOIN                            " & _
        "TMemberCard ON TMemberCard.JID = TPosBill.JCustomID LEFT OUTER JOIN                            " & _
        "TMemberCardClass ON                             " & _
        "TMemberCardClass.JID = TMemberCard.JCardClassID LEFT OUTER JOIN                            " & _
        "TGoods ON TGoods.JID = TPosGrid.JGoodsID  left outer join                        " & _
        "TBasicSort on TBasicSort.JID=TGoods.JClassID                  " & _
        "WHERE TPosBill.JCustomID > 0 AND TMemberCardClass.JIntegralID = 3                  " & _
        "group by TMemberCard.JDeptID, TPosBill.JCustomID, TMemberCard.JMemParentID,                             " & _
        "TMemberCard.JCardClassID, TMemberCard.JEmpCode,                             " & _
        "TMemberCard.JEmpName, TMemberCard.JStateID, TGoods.JClassID,TBasicSort.JClassIntegral         " & _
        ")                     TMemberCardIntegral              " & _
        "GROUP BY JCustomID, JMemParentID, JCardClassID, JEmpCode, JEmpName, JDeptID,                     " & _
        "JStateID    "

        ' The third branch covers class JIntegralID 2. Each POS line earns JGridQty *
        ' JPosIntegral, times JTransRate when that is neither NULL nor 0, so 3 units at 2 points
        ' earn 6, or 3 at rate 0.5. The fourth covers JIntegralID 3. It sums line amounts per card
        ' and goods class and divides by JClassIntegral without rounding, so 120 + 90 at 50 earn
        ' 4.2, and 0 or NULL earns 0. These two branches set JCustomAmt to 0 because the second
        ' branch already counts each bill.
        PRunTransCmd(LSql)
        ' Uses the same drop-then-create guard as VMemberCardIntegral above.
        lExistsView = (PSelectDSWithTrans("sysobjects", " where name = 'VMemberCardIntegral1'").Tables(0).Rows.Count > 0)
        If lExistsView = True Then
            LSql = " Drop View VMemberCardIntegral1"
            PRunTransCmd(LSql)
        End If
        ' Gives the same totals as VMemberCardIntegral, except that rule 1 points come from each
        ' card's summed spending instead of from each bill. Two bills of 150, with JAmt 100 and
        ' JIntegral 1, earn 1 + 1 = 2 points in the per-bill view but floor(300 / 100) * 1 = 3
        ' here. A card with no matching TIntegralInfo1 row gets 0 through the isnull. Both views
        ' must change together when a points rule changes.
        LSql = " create  View VMemberCardIntegral1                      as     " & _
        "select                      " & _
        "JDeptID,JEmpCode,JEmpName,JCustomID as JID,JMemParentID,                     " & _
        "JCardClassID,JCustomAmt=sum(JCustomAmt),                      " & _
        "JCurrentInQty=sum(JCurrentInQty),JCurrentOutQty=sum(JCurrentOutQty),                     " & _
        "JEndQty=sum(JEndQty),JStateID                      " & _
        "from (                   " & vbTab & _
        "select TMemberCard.JDeptID,JCustomID=TMemberCard.JID,                     " & vbTab & _
        "TMemberCard.JMemParentID,TMemberCard.JCardClassID, JEmpCode,JEmpName,JCustomAmt=JCustomAmt+JYearConsumeAmt,               " & vbTab & _
        "JCurrentInQty,JCurrentOutQty,JEndQty,JStateID from TMemberCard                       " & vbTab & _
        "left outer join TMemberCardClass on TMemberCardClass.JID=TMemberCard.JCardClassID                    " & _
        "union all                       " & vbTab & _
        "select TmpPosBill.JDeptID,TmpPosBill.JCustomID,TmpPosBill.JMemParentID,                     " & vbTab & _
        "TmpPosBill.JCardClassID, TmpPosBill.JEmpCode,TmpPosBill.JEmpName,                     " & vbTab & _
        "TmpPosBill.JCustomAmt, JCurrentInQty=isnull(                    " & _
        "case TIntegralInfo1.JAmt                     " & vbTab & _
        "when 0 then 0.000                      " & _
        "else  convert(numeric(10,5), floor(TmpPosBill.JIntegralAmt/TIntegralinfo1.JAmt)*TIntegralinfo1.JIntegral) end,0.000),                    " & vbTab & _
        "JCurrentOutQty=0.0000, JEndQty=isnull(case TIntegralInfo1.JAmt when 0 then 0.000  else                     " & vbTab & _
        "convert(numeric(10,5), floor(TmpPosBill.JIntegralAmt/TIntegralinfo1.JAmt)*TIntegralinfo1.JIntegral )                   " & vbTab & _
        "end,0.0),JStateID from                      " & vbTab & _
        "(select TMemberCard.JDeptID,TPosBill.JCustomID,                     " & vbTab & _
        "TMemberCard.JMemParentID,TMemberCard.JCardClassID, TMemberCard.JEmpCode,                     " & vbTab & _
        "TMemberCard.JEmpName,TMemberCardClass.JIntegralID,JCustomAmt=sum(TPosBill.JBillAmt),                      " & vbTab & _
        "JIntegralAmt=sum(case TMemberCardClass.JIntegralID                     " & vbTab & _
        "when 1 then TPosBill.JBillAmt else 0.0 end),TMemberCard.JStateID                     " & vbTab & _
        "from TPosBill                       " & vbTab & _
        "left outer join TMemberCard on TMemberCard.JID=TPosBill.JCustomID                       " & vbTab & _
        "left outer join TMemberCardClass on TMemberCardClass.JID=TMemberCard.JCardClassID                      " & vbTab & _
        "where TPosBill.JCustomID>0                      " & vbTab & _
        "group by TPosBill.JCustomID,TMemberCard.JMemParentID,TMemberCard.JCardClassID,                     " & vbTab & _
        "TMemberCard.JEmpCode, TMemberCard.JEmpName,TMemberCardClass.JIntegralID,                     " & vbTab & _
        "TMemberCard.JDeptID,TMemberCard.JStateID) as TmpPosBill                      " & vbTab & _
        "left outer join TIntegralInfo1 on TIntegralInfo1.JID=TmpPosBill.JIntegralID                     " & _
        "union all                       " & vbTab & _
        "select TMemberCard.JDeptID,TPosBill.JCustomID,TMemberCard.JMemParentID,                     " & vbTab & _
        "TMemberCard.JCardClassID, TMemberCard.JEmpCode,TMemberCard.JEmpName,JCustomAmt=0.0,                      " & vbTab & _
        "JCurrentInQty=case  TGoods.JPosIntegral when 0 then 0 else                  " & vbTab & _
        "   case isnull(TPosGrid.JTransRate,0) when 0 then TPosGrid.JGridQty*TGoods.JPosIntegral else                 " & vbTab & _
        "   TPosGrid.JGridQty*TGoods.JPosIntegral*isnull(TPosGrid.JTransRate,0) end end,                       " & vbTab & _
        "JCurrentOutQty=0,                        " & _
        "JEndQty=case  TGoods.JPosIntegral when 0 then 0 else                  " & vbTab & _
        "   case isnull(TPosGrid.JTransRate,0) when 0 then TPosGrid.JGridQty*TGoods.JPosIntegral else                 " & vbTab & _
        "   TPosGrid.JGridQty*TGoods.JPosIntegral*isnull(TPosGrid.JTransRate,0) end end,                       " & _
        "TMemberCard.JStateID                    " & vbTab & _
        "from TPosGrid                          " & _
        "left outer join TPosBill on TPosBill.JID=TPosGrid.JBillID                       " & vbTab & _
        "left outer join TMemberCard on TMemberCard.JID=TPosBill.JCustomID                       " & vbTab & _
        "left outer join TMemberCardClass on TMemberCardClass.JID=TMemberCard.JCardClassID                       " & vbTab & _
        "left outer join TGoods on TGoods.JID=TPosGrid.JGoodsID                       " & vbTab & _
        "where TPosBill.JCustomID>0 and TMemberCardClass.JIntegralID=2            " & _
        "union all                       " & vbTab & _
        "select TMemberCard.JDeptID,TPosBill.JCustomID,TMemberCard.JMemParentID,                     " & vbTab & _
        "TMemberCard.JCardClassID, TMemberCard.JEmpCode,TMemberCard.JEmpName,JCustomAmt=0.0,                  " & _
        "JCurrentInQty=case isnull(TBasicSort.JClassIntegral,0)  when 0 then 0 else isnull(sum(TPosGrid.JGridAmt),0)/TBasicSort.JClassIntegral end,          " & vbTab & _
        "JCurrentOutQty=0,                   " & _
        "JEndQty=case isnull(TBasicSort.JClassIntegral,0)  when 0 then 0 else isnull(sum(TPosGrid.JGridAmt),0)/TBasicSort.JClassIntegral end,                " & _
        "TMemberCard.JStateID                    " & vbTab & _
        "from TPosGrid                           " & _
        "left outer join TPosBill on TPosBill.JID=TPosGrid.JBillID                       " & vbTab & _
        "left outer join TMemberCard on TMemberCard.JID=TPosBill.JCustomID                       " & vbTab & _
        "left outer join TMemberCardClass on TMemberCardClass.JID=TMemberCard.JCardClassID                       " & vbTab & _
        "left outer join TGoods on TGoods.JID=TPosGrid.JGoodsID                   " & _
        "left outer join  TBasicSort on TBasicSort.JID=TGoods.JClassID                     " & vbTab & _
        "where TPosBill.JCustomID>0 and TMemberCardClass.JIntegralID=3                 " & _
        "group by TMemberCard.JDeptID,TPosBill.JCustomID,TMemberCard.JMemParentID,                     " & vbTab & _
        "TMemberCard.JCardClassID, TMemberCard.JEmpCode,TMemberCard.JEmpName, TMemberCard.JStateID,                 " & _
        "TGoods.JClassID,TBasicSort.JClassIntegral          " & _
        ")  as TMemberCardIntegral " & _
        "group by JCustomID,JMemParentID,JCardClassID,                     " & _
        "JEmpCode,JEmpName,JDeptID,JStateID      "

        ' The vbTab pieces only add whitespace to the SQL text. In the second branch, JIntegralAmt
        ' sums only the bills of rule 1 cards, while JCustomAmt sums every bill. A rule 2 card
        ' therefore keeps its full spending but joins TIntegralInfo1 row 2 with JIntegralAmt 0,
        ' and earns 0 points from that branch. JIntegralID is a grouping key of the inner query,
        ' so each card yields one row there. Branches three and four match those of
        ' VMemberCardIntegral.
        PRunTransCmd(LSql)
    End Sub


    Private Sub PAfterCreate2009_9_20090930()
        Dim LSql As String
        LSql = ""

    End Sub

    Private Sub PAfterCreate2009_10_20091005()
        Dim LSql As String
        LSql = ""

    End Sub

    Private Sub PAfterCreate2009_10_20091006()
        Dim LSql As String
        LSql = ""

    End Sub

End Class
