Imports System
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic

Partial Public Class AccountSet

    ''' <summary>
    ''' Adds bill type 1216 by copying the layout, numbering and header/footer rows of bill 1205. It
    ''' then adds auxiliary-unit columns to the line tables and their column lists.
    ''' </summary>
    Private Sub PAfterCreate2008_0_20080718_1()
        ' Each step builds one SQL batch in strSQL and passes it to PRunTransCmd before the next
        ' step overwrites it, so the batches run strictly in the order written and later steps may
        ' rely on earlier ones.
        Dim strSQL As String = Nothing

        '增加变价调拨单
        ReDim iArr1(6), iArr2(6), iArr3(6)

        ' The three arrays are filled in step, so entry i of each belongs together and all three
        ' must keep the same length. Here there are seven entries, indices 0 to 6.
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1 : iArr1(3) = 1 : iArr1(4) = 1 : iArr1(5) = 1 : iArr1(6) = 1
        ' iArr1, iArr2 and iArr3 are declared outside this method. ReDim without Preserve throws
        ' away what they held and gives fresh arrays whose entries start at 0. Here every entry
        ' pairs the value 1 and the new bill 1216 with one of seven codes from iArr3.
        iArr2(0) = 1216 : iArr2(1) = 1216 : iArr2(2) = 1216 : iArr2(3) = 1216 : iArr2(4) = 1216 : iArr2(5) = 1216 : iArr2(6) = 1216
        iArr3(0) = 35010 : iArr3(1) = 35020 : iArr3(2) = 35030 : iArr3(3) = 35040 : iArr3(4) = 35050 : iArr3(5) = 35051 : iArr3(6) = 35060

        ' The group call that follows repeats these same seven codes, so a code added to or
        ' removed from this list has to be changed in both places to keep the two calls matching.
        Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' The group list repeats the same seven codes twice, once with 1 in iArr1 and once with 2,
        ' giving 14 entries.
        ReDim iArr1(13), iArr2(13), iArr3(13)
        ' Indices 0 to 6 carry 1 and indices 7 to 13 carry 2. iArr3 repeats the code order in both
        ' halves, so entry i and entry i+7 differ only in iArr1.
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1 : iArr1(3) = 1 : iArr1(4) = 1 : iArr1(5) = 1 : iArr1(6) = 1
        iArr1(7) = 2 : iArr1(8) = 2 : iArr1(9) = 2 : iArr1(10) = 2 : iArr1(11) = 2 : iArr1(12) = 2 : iArr1(13) = 2

        iArr2(0) = 1216 : iArr2(1) = 1216 : iArr2(2) = 1216 : iArr2(3) = 1216 : iArr2(4) = 1216 : iArr2(5) = 1216 : iArr2(6) = 1216
        iArr2(7) = 1216 : iArr2(8) = 1216 : iArr2(9) = 1216 : iArr2(10) = 1216 : iArr2(11) = 1216 : iArr2(12) = 1216 : iArr2(13) = 1216

        iArr3(0) = 35010 : iArr3(1) = 35020 : iArr3(2) = 35030 : iArr3(3) = 35040 : iArr3(4) = 35050 : iArr3(5) = 35051 : iArr3(6) = 35060
        iArr3(7) = 35010 : iArr3(8) = 35020 : iArr3(9) = 35030 : iArr3(10) = 35040 : iArr3(11) = 35050 : iArr3(12) = 35051 : iArr3(13) = 35060

        Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' Copies the column list of 1205 under 1216. It is skipped when 1216 already has any
        ' column row.
        strSQL = "if not exists(select * from TBodyCol where JFunctionID=1216) " & _
                 "insert into TBodyCol select 1216,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth, " & _
                 "JIsPrint,JIsDisp,JTextAlignID from TBodyCol where JFunctionID=1205"
        ' If 1205 has no column rows, nothing is inserted and the guard stays open, so a later run
        ' copies whatever 1205 has by then.
        Me.PRunTransCmd(strSQL)

        ' The insert gives no column list, so the four values must match TBillInfo's column order
        ' and count. Because the guard checks JID only, a rerun leaves an existing 1216 row
        ' untouched even if its name differs.
        strSQL = "if not exists(select * from TBillInfo where JID=1216) " & _
                                "insert into TBillInfo values(1216,'变价调拨单','MC',0)"
        Me.PRunTransCmd(strSQL)

        ' Numbering rows are copied per department from 1205, with the third value set to 0
        ' instead of copied.
        strSQL = "if not exists(select * from TBillNumber where JBillInfoID=1216) " & _
                 "insert into TBillNumber select JDeptID,1216,0,JMonthNO from TBillNumber where JBillInfoID=1205"
        ' The guard is per bill, not per department. Once any department has a 1216 row,
        ' departments that gain a 1205 row later are not given a 1216 one by this step.
        Me.PRunTransCmd(strSQL)

        strSQL = "if not exists(select * from TopBottom where JFunctionID=1216) " & _
                 "insert into TopBottom select 1216,JNameNumber,JSystemName,JCustomName,JxLocation,JyLocation, " & _
                 "JIsMove,JIsPrint,JFieldName from TopBottom where JFunctionID=1205"
        ' The TopBottom rows for 1216 start as exact copies of 1205's, title included. The rename
        ' step that follows depends on that.
        Me.PRunTransCmd(strSQL)

        ' The header rows copied from 1205 still carry 1205's title. This renames them, so it must
        ' follow the copy above. It is skipped once a 1216 row already has the new title.
        strSQL = "if not exists(select * from TopBottom Where JFunctionID = 1216 and JSystemName='变价调拨单') " & _
                 "update TopBottom set JSystemName='变价调拨单',JCustomName='变价调拨单' where JFunctionID = 1216 and JSystemName='本地转仓单'"
        ' Only rows whose JSystemName is the 1205 title are renamed. Other copied header and
        ' footer rows keep 1205's names and captions.
        Me.PRunTransCmd(strSQL)

        strSQL = "if not exists(select * from TBottomMemo where JFunctionID=1216) " & _
                 "insert into TBottomMemo select 1216,JNameNumber,JText,JxLocation,JyLocation,JWidth,JIsMove,JIsPrint " & _
                 "from TBottomMemo where JFunctionID=1205"
        ' Every TBottomMemo row of 1205 is copied with its text and position kept, and nothing
        ' later in this method edits them for 1216.
        Me.PRunTransCmd(strSQL)

        strSQL = "if not exists(select * from TBodyLocation where JFunctionID=1216) " & _
                 "insert into TBodyLocation  select 1216,JxBodyLocation,JyBodyLocation,JRows,JRowHeight,JPrintEmptyRow, " & _
                 "JPrintRectangle, JFormatID, JPrintCapital, JSubTotalText, JTotalText, JFormatID2 from TBodyLocation " & _
                 "where jfunctionid=1205"
        ' Each TBodyLocation row of 1205 is copied with all its print settings, so 1216 lays out
        ' and prints its lines the way 1205 does.
        Me.PRunTransCmd(strSQL)

        '调拨单明细收发单
        ReDim iArr1(5), iArr2(5), iArr3(5)
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1 : iArr1(3) = 1 : iArr1(4) = 1 : iArr1(5) = 1
        ' 61825 and 61826 each get three entries. Their codes 35050, 35051 and 35060 are the last
        ' three of the seven given to 1216.
        iArr2(0) = 61825 : iArr2(1) = 61825 : iArr2(2) = 61825 : iArr2(3) = 61826 : iArr2(4) = 61826 : iArr2(5) = 61826

        iArr3(0) = 35050 : iArr3(1) = 35051 : iArr3(2) = 35060
        iArr3(3) = 35050 : iArr3(4) = 35051 : iArr3(5) = 35060

        Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' There are twelve entries: indices 0 to 5 carry 1 and indices 6 to 11 carry 2. Within
        ' each half, iArr2 gives three entries to 61825 and then three to 61826, lined up with the
        ' repeated iArr3 code triples.
        ReDim iArr1(11), iArr2(11), iArr3(11)
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1 : iArr1(3) = 1 : iArr1(4) = 1 : iArr1(5) = 1
        iArr1(6) = 2 : iArr1(7) = 2 : iArr1(8) = 2 : iArr1(9) = 2 : iArr1(10) = 2 : iArr1(11) = 2

        iArr2(0) = 61825 : iArr2(1) = 61825 : iArr2(2) = 61825 : iArr2(3) = 61826 : iArr2(4) = 61826 : iArr2(5) = 61826
        iArr2(6) = 61825 : iArr2(7) = 61825 : iArr2(8) = 61825 : iArr2(9) = 61826 : iArr2(10) = 61826 : iArr2(11) = 61826

        iArr3(0) = 35050 : iArr3(1) = 35051 : iArr3(2) = 35060
        iArr3(3) = 35050 : iArr3(4) = 35051 : iArr3(5) = 35060
        iArr3(6) = 35050 : iArr3(7) = 35051 : iArr3(8) = 35060
        iArr3(9) = 35050 : iArr3(10) = 35051 : iArr3(11) = 35060

        Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' The whole block is skipped if 61825 has any column row, so a partial set is never
        ' completed here. Only 61825 gets the auxiliary-unit columns 41 and 51; 61826 below does
        ' not.
        strSQL = "if not exists(select * from tbodycol where JFunctionID=61825) begin " & _
                   "insert into tbodycol values(61825,10,'JGoodsCode','货品编码','货品编码',25,1,1,1) " & _
                   "insert into tbodycol values(61825,20,'JGoodsName','货品名称',''," & "	40,1,1,0) " & _
                   "insert into tbodycol values(61825,30,'JModel','规格','',	20,1,1,0) " & _
                   "insert into tbodycol values(61825,40,'JUnit','单位','',15,1,1,0) " & _
                   "insert into tbodycol values(61825,41,'JMultiUnit','辅助单位','',15,1,1,0) " & _
                   "insert into tbodycol values(61825,50,'JGridQty','数量','',20,1,1,0) " & _
                    "insert into TBodyCol values(61825,51,'JAuxStockText','辅助数量','',20,1,0,0) " & _
                   "insert into tbodycol values(61825,55,'JMoveInPrice','调入均价','',25,1,1,0) " & _
                   "insert into tbodycol values(61825,60,'JGridAmt','调入金额','',25,1,1,0) " & _
                   "insert into tbodycol values(61825,65,'JMoveInPrice','调出均价','',20,1,1,0) " & _
                   "insert into tbodycol values(61825,70,'JOutGridAmt','调出金额','',20,1,1,0) " & _
                   "insert into tbodycol values(61825,80,'JDeferenceAmt','调拨差额','',20,1,1,0) end "
        ' The values are read by TBodyCol's column order, which the 1216 copy also selects in. On
        ' that reading the last three numbers are JIsPrint, JIsDisp and JTextAlignID. Column 51
        ' has 0 for JIsDisp where the others have 1, and only column 10 has 1 for JTextAlignID.
        ' JNameNumber sets the order, so 41 falls after 40 and 51 after 50.
        Me.PRunTransCmd(strSQL)

        ' This batch is guarded on its own, so 61826 gets its ten columns even when 61825 already
        ' has rows, and the reverse.
        strSQL = "if not exists(select * from tbodycol where JFunctionID=61826) begin " & _
                    " insert into tbodycol values(61826,10,'JGoodsCode','货品编码','货品编码',25,1,1,1) " & _
                   "insert into tbodycol values(61826,20,'JGoodsName','货品名称','',	40,1,1,0) " & _
                   "insert into tbodycol values(61826,30,'JModel','规格','',	20,1,1,0) " & _
                   "insert into tbodycol values(61826,40,'JUnit','单位','',15,1,1,0) " & _
                   "insert into tbodycol values(61826,50,'JGridQty','数量','',20,1,1,0) " & _
                   "insert into tbodycol values(61826,55,'JMoveInPrice','调入均价','',25,1,1,0) " & _
                   "insert into tbodycol values(61826,60,'JGridAmt','调入金额','',25,1,1,0) " & _
                   "insert into tbodycol values(61826,65,'JMoveInPrice','调出均价','',20,1,1,0) " & _
                   "insert into tbodycol values(61826,70,'JOutGridAmt','调出金额','',20,1,1,0) " & _
                   "insert into tbodycol values(61826,80,'JDeferenceAmt','调拨差额','',20,1,1,0) end  "

        Me.PRunTransCmd(strSQL)

        strSQL = "insert into tpagesetup values(61825,'A4',0,150,150,200,200) " & _
                "insert into tpagesetup values(61826,'A4',0,150,150,200,200) "
        ' No existence check precedes these inserts, so each call adds another A4 row for 61825
        ' and for 61826. The 61919 row near the end is checked first.
        Me.PRunTransCmd(strSQL)

        ' In SQL Server, adding a nullable column with a default leaves existing rows NULL, so the
        ' update that follows fills them. It is sent as a separate command because a batch that
        ' adds a column cannot also reference it.
        strSQL = "alter table TStockIOGrid add JMultiUnitID int default 0 " & _
                 "alter table TStockIOGrid add JMultiUnitText  varchar(100) default '' " & _
                 "alter table TStockIOGrid add JTransRate decimal(18,6) default 0 "
        ' The three ALTERs can share one batch because none of them reads a new column. If a
        ' column already exists, SQL Server rejects that ALTER.
        Me.PRunTransCmd(strSQL)

        strSQL = "update TStockIOGrid set JMultiUnitID=0,JMultiUnitText='',JTransRate=0 "
        ' The update has no WHERE clause, so it rewrites every row of TStockIOGrid. This call and
        ' the TOrderGrid one pass 240 as a second argument, while the TAdjGrid update does not.
        Me.PRunTransCmd(strSQL, 240)

        ' Same pattern as TStockIOGrid: add the columns here, then fill existing rows in the next
        ' command.
        strSQL = "alter table TOrderGrid add JMultiUnitID int default 0 " & _
                 "alter table TOrderGrid add JMultiUnitText  varchar(100) default '' " & _
                 "alter table TOrderGrid add JTransRate decimal(18,6) default 0 "
        Me.PRunTransCmd(strSQL)

        strSQL = "update TOrderGrid set JMultiUnitID=0,JMultiUnitText='',JTransRate=0 "
        Me.PRunTransCmd(strSQL, 240)

        ' Same pattern: the update below fills rows that existed before the columns were added.
        strSQL = "alter table TAdjGrid add JMultiUnitID int default 0 " & _
               "alter table TAdjGrid add JMultiUnitText  varchar(100) default '' " & _
               "alter table TAdjGrid add JTransRate decimal(18,6) default 0 "
        Me.PRunTransCmd(strSQL)

        strSQL = "update TAdjGrid set JMultiUnitID=0,JMultiUnitText='',JTransRate=0 "
        ' As for the other two tables, every row ends up with 0, empty text and 0. So for all rows
        ' that existed before, the view's JMultiUnitID>0 test is false and their quantities and
        ' prices pass through unchanged.
        Me.PRunTransCmd(strSQL)

        ' Functions 1301 to 1304 take the new column at 42; all others take it at 43.
        strSQL = "insert into tbodycol values(1101,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1299,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1201,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1199,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1106,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1206,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1109,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1209,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1102,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1202,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1103,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1203,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1104,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1204,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1205,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1108,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1208,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1301,42,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1302,42,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1303,42,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1304,42,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1310,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1402,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1404,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1405,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) " & _
            "insert into tbodycol values(1406,43,'JMultiUnitText','辅助数量','辅助数量',25,0,1,1) "

        ' No guard precedes these inserts, so each call inserts all 26 rows. Read as JIsPrint,
        ' JIsDisp and JTextAlignID, the last three values show the column without printing it.
        ' 1205 gets its row only here, after 1205's column list was already copied to 1216, so
        ' 1216 does not gain this column through that copy.
        Me.PRunTransCmd(strSQL)

        '增加辅助单位
        strSQL = "if not exists(select * from tbodycol where JFunctionID=61805 and JNameNumber=41) begin " & _
                 " insert into TBodyCol values(61805,41,'JMultiUnit','辅助单位','',25,1,1,0) " & _
                 "insert into TBodyCol values(61805,51,'JAuxStockText','辅助数量','',20,1,0,0) end " & _
                 " "
        ' 61805 gets 41 and 51 without the renumbering applied to the functions below.
        Me.PRunTransCmd(strSQL)

        ' Multiplies the existing numbers by ten, so 4 becomes 40 and 5 becomes 50, and the
        ' inserted 41 and 51 fall just after them. This must run before the insert, or the new
        ' rows would be multiplied too.
        strSQL = "update TBodyCol set JNameNumber=JNameNumber*10 where JFunctionID=61103 "
        ' The multiply runs on every call with no check. After one pass, 4 is 40 and the inserted
        ' 41 follows it. A second pass would make them 400 and 410, and the 41 check would then
        ' let the insert run again. Each database should therefore go through this step once.
        Me.PRunTransCmd(strSQL)

        ' The check looks only for number 41. Both rows sit inside begin...end, so this batch adds
        ' 41 and 51 together or not at all.
        strSQL = "if not exists(select * from tbodycol where JFunctionID=61103 and JNameNumber=41) begin " & _
                 " insert into TBodyCol values(61103,41,'JMultiUnit','辅助单位','',25,1,1,0) " & _
                 "insert into TBodyCol values(61103,51,'JAuxStockText','辅助数量','',20,1,0,0) end " & _
                 " "
        Me.PRunTransCmd(strSQL)

        strSQL = "update TBodyCol set JNameNumber=JNameNumber*10 where JFunctionID=61105 "
        ' The same multiply-then-insert pair as for 61103 now repeats for 61105, 61204, 61211,
        ' 61813 and 61814. In each pair the multiply must stay first.
        Me.PRunTransCmd(strSQL)

        strSQL = "if not exists(select * from tbodycol where JFunctionID=61105 and JNameNumber=41) begin " & _
                 " insert into TBodyCol values(61105,41,'JMultiUnit','辅助单位','',25,1,1,0) " & _
                 "insert into TBodyCol values(61105,51,'JAuxStockText','辅助数量','',20,1,0,0) end " & _
                 " "
        Me.PRunTransCmd(strSQL)

        strSQL = "update TBodyCol set JNameNumber=JNameNumber*10 where JFunctionID=61204 "
        Me.PRunTransCmd(strSQL)

        strSQL = "if not exists(select * from tbodycol where JFunctionID=61204 and JNameNumber=41) begin " & _
                 " insert into TBodyCol values(61204,41,'JMultiUnit','辅助单位','',25,1,1,0) " & _
                 "insert into TBodyCol values(61204,51,'JAuxStockText','辅助数量','',20,1,0,0) end " & _
                 " "
        Me.PRunTransCmd(strSQL)

        strSQL = "update TBodyCol set JNameNumber=JNameNumber*10 where JFunctionID=61211 "
        Me.PRunTransCmd(strSQL)

        strSQL = "if not exists(select * from tbodycol where JFunctionID=61211 and JNameNumber=41) begin " & _
                 " insert into TBodyCol values(61211,41,'JMultiUnit','辅助单位','',25,1,1,0) " & _
                 "insert into TBodyCol values(61211,51,'JAuxStockText','辅助数量','',20,1,0,0) end " & _
                 " "
        Me.PRunTransCmd(strSQL)

        strSQL = "update TBodyCol set JNameNumber=JNameNumber*10 where JFunctionID=61813 "
        Me.PRunTransCmd(strSQL)

        strSQL = "if not exists(select * from tbodycol where JFunctionID=61813 and JNameNumber=41) begin " & _
                 " insert into TBodyCol values(61813,41,'JMultiUnit','辅助单位','',25,1,1,0) " & _
                 "insert into TBodyCol values(61813,51,'JAuxStockText','辅助数量','',20,1,0,0) end " & _
                 " "
        Me.PRunTransCmd(strSQL)

        strSQL = "update TBodyCol set JNameNumber=JNameNumber*10 where JFunctionID=61814 "
        Me.PRunTransCmd(strSQL)

        strSQL = "if not exists(select * from tbodycol where JFunctionID=61814 and JNameNumber=41) begin " & _
                 " insert into TBodyCol values(61814,41,'JMultiUnit','辅助单位','',25,1,1,0) " & _
                 "insert into TBodyCol values(61814,51,'JAuxStockText','辅助数量','',20,1,0,0) end " & _
                 " "
        ' After this, each of 61103, 61105, 61204, 61211, 61813 and 61814 has its earlier columns
        ' at multiples of ten, with 41 and 51 placed between them.
        Me.PRunTransCmd(strSQL)

        ReDim iArr1(2), iArr2(2), iArr3(2)
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1
        ' 61919 is paired with the same three codes, 35050, 35051 and 35060, that 61825 and 61826
        ' received.
        iArr2(0) = 61919 : iArr2(1) = 61919 : iArr2(2) = 61919
        iArr3(0) = 35050 : iArr3(1) = 35051 : iArr3(2) = 35060
        Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

        ReDim iArr1(5), iArr2(5), iArr3(5)
        ' There are six entries for 61919: three carry 1 and three carry 2, each with the same
        ' code triple.
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1 : iArr1(3) = 2 : iArr1(4) = 2 : iArr1(5) = 2
        iArr2(0) = 61919 : iArr2(1) = 61919 : iArr2(2) = 61919 : iArr2(3) = 61919 : iArr2(4) = 61919 : iArr2(5) = 61919
        iArr3(0) = 35050 : iArr3(1) = 35051 : iArr3(2) = 35060 : iArr3(3) = 35050 : iArr3(4) = 35051 : iArr3(5) = 35060
        Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' No JNameNumber 30 is inserted, so numbering runs 10, 20 and then 40 through 120. The
        ' statements are joined with no space between the closing parenthesis and the next insert,
        ' which T-SQL still parses as separate statements. Only row 100 has 0 in the JIsPrint
        ' position.
        strSQL = "if not exists(select * from tbodycol where jfunctionid=61919) begin " & _
                 "insert into tbodycol values(61919,10,'JBillDate','日期','',25,1,1,0)" & _
                 "insert into tbodycol values(61919,20,'JBillCode','单据编号','',40,1,1,0)" & _
                 "insert into tbodycol values(61919,40,'JSecondDeptName','领用机构','',40,1,1,0)" & _
                 "insert into tbodycol values(61919,50,'JInOutTypeName','出入库类型','',25,1,1,0)" & _
                 "insert into tbodycol values(61919,60,'JOutMethodName','发放类型'	,'',25,1,1,0)" & _
                 "insert into tbodycol values(61919,70,'JCardCode','会员卡号','',40,1,1,0)" & _
                 "insert into tbodycol values(61919,80,'JHandleName','领用人','',25,1,1,0)" & _
                 "insert into tbodycol values(61919,90,'JInputrName','制单人','',25,1,1,0)" & _
                 "insert into tbodycol values(61919,100,'JChkrName','审核人','',25,0,1,0)" & _
                 "insert into tbodycol values(61919,110,'JUseState','状态','',25,1,1,0)" & _
                 "insert into tbodycol values(61919,120,'JMemo','备注','',40,1,1,0) end "

        Me.PRunTransCmd(strSQL)
        ' The guard is on jreportid, the first column of TPageSetUp. That is the same column the
        ' unguarded 61825 and 61826 rows fill with their function IDs.
        strSQL = "if not exists(select * from TPageSetUp where jreportid=61919) insert into TPageSetUp values(61919,'A4',0,150,150,200,200)"
        Me.PRunTransCmd(strSQL)

    End Sub

    ''' <summary>
    ''' Rebuilds VCurCostPrice. CREATE VIEW must be the only statement in its batch, so the drop and
    ''' the create are sent as separate commands. The view reads JMultiUnitID and JTransRate from
    ''' TStockIOGrid and TAdjGrid, so the columns added in PAfterCreate2008_0_20080718_1 must
    ''' already exist.
    ''' </summary>
    Private Sub PAfterCreate2008_0_20080718_2()
        ' The view works one accounting month at a time. TSystemPara rows 41006 and 41007 give the
        ' year and month, and each source row is kept when year*100+month equals that pair, so
        ' months compare as single numbers and month 12 of one year sorts below month 1 of the
        ' next. The sources are the month's TStockAcc opening rows, the listed TStockIOBill types,
        ' construction bills 1110 and 1210, and TAdjBill 1404 with JInventType 1, whose lines add
        ' amount with quantity 0.
        Dim strSQL As String
        '创建视图VCurCostPrice
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'VCurCostPrice'").Tables(0).Rows.Count > 0 Then
            ' The lookup matches on name only, so any sysobjects entry called VCurCostPrice leads
            ' to this drop.
            strSQL = " Drop View VCurCostPrice"
            ' In the view's TStockIOBill part, bill 1216 books cost under JSecondDeptID. Type 1401
            ' adds its amount with quantity 0. Types 1101 and 1299 count only for departments
            ' whose TDeptPara 7007 value is 0. JPurchSaleMethod 4002 and 5002 are left out. A line
            ' with JMultiUnitID>0 counts JGridQty*JTransRate, so 3 at a rate of 12 counts as 36.
            ' Its amount is net of tax plus shared fee: 110 at JTaxRate 0.1 with no fee gives 100.
            Me.PRunTransCmd(strSQL)
        End If
        ' TmpDeptGoods is a cross join of TGoods with VDeptRelation, so every goods gets a row for
        ' every department pair, even goods with no movement.
        strSQL = "Create  VIEW VCurCostPrice  as " & _
        "select  JYear=isnull(TmpIndieDeptCost.JYear,(select JPara from TSystemPara where JID=41006)), " & _
        " JMonth=isnull(TmpIndieDeptCost.JMonth,(select JPara from TSystemPara where JID=41007)), " & _
        " TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID, " & _
        " JCostPrice=case when TmpIndieDeptCost.JCostPrice is null  " & _
        " then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice) " & _
        " when TmpIndieDeptCost.JCostPrice=0 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)  " & _
        " else TmpIndieDeptCost.JCostPrice end " & _
        " from  " & _
            " 	(select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID, " & _
            "	JGoodsID=TGoods.JID,TGoods.JRefCostPrice " & _
            " 	from TGoods,VDeptRelation) " & _
            " 	as TmpDeptGoods " & _
        " 	left outer join  " & _
            " 	(select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID, " & _
            " 	JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0 " & _
            " 	else sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty) end " & _
            " 	from " & _
                     " 		(select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt " & _
                     " 		from TStockAcc where JYear*100+JMonth =(select JPara from TSystemPara " & _
                     " 		where JID=41006)*100 +(select JPara from TSystemPara where JID=41007) " & _
                     " 		union all " & _
                     " 		select JYear=year(TStockIOBill.JBillDate),JMonth=month(TStockIOBill.JBillDate), " & _
                     " 		JDeptID =case TStockIOBill.JBillType when 1216 then JSecondDeptID else TStockIOBill.JDeptID end, " & _
                     "      TStockIOGrid.JGoodsID, JCostQty=case TStockIOBill.JBillType " & _
                     " 		when 1401 then 0 else TStockIOGrid.JGridQty end, " & _
                     " 		JCostAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt " & _
                     " 		from TStockIOBill " & _
                     " 		left outer join " & _
                     " 			(select JID, JBillID, JGoodsID, " & _
                     " 			JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt, " & _
                     " 			JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  , " & _
                     " 			JOldPrice, JCostPrice, JTaxRate, " & _
                     " 			JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten, " & _
                     " 			JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice, " & _
                     " 			JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid) " & _
                     " 		as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                     " 		where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1216)  " & _
                     " 		or (TStockIOBill.JBillType in (1101,1299) " & _
                     " 		and TStockIOBill.JDeptID in " & _
                     " (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
                     " 		and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                     " 		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007) " & _
                     " 		and TStockIOBill.JPurchSaleMethod not in (4002,5002)             " & _
                     " union all                 " & _
                     " select JYear=year(TConstructionBill.JBillDate), " & _
            "		JMonth=month(TConstructionBill.JBillDate), TConstructionBill.JDeptID,TConstructionBill.JGoodsID, " & _
            " 		JCostQty=TConstructionBill.JStrucQty,JCostAmt=TConstructionBill.JBillAmt " & _
            " 		from TConstructionBill where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110)  " & _
            " 		and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate) " & _
            " 		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007) " & _
            " 	    union all " & _
            " 		select JYear=year(TConstructionBill.JBillDate),JMonth=month(TConstructionBill.JBillDate), " & _
            " 		TStock.JDeptID,TConstructionGrid.JGoodsID, JCostQty=TConstructionGrid.JGridQty," & _
            " 		JCostAmt=TConstructionGrid.JGridAmt " & _
            " 		from TConstructionGrid " & _
            " 		left outer join TConstructionBill on TConstructionBill.JID=TConstructionGrid.JBillID " & _
            " 		left outer join TStock on TStock.JID=TConstructionGrid.JStockID where TConstructionBill.JUseID>=0 " & _
            " 		and TConstructionBill.JBillType in (1210)  " & _
            " 		and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate) " & _
            " 		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007) " & _
            " 	    union all " & _
            " 		select JYear=year(TAdjBill.JBillDate),JMonth=month(TAdjBill.JBillDate), " & _
            " 		TAdjBill.JDeptID,TAdjGrid.JGoodsID,JCostQty=0.0,JCostAmt=TAdjGrid.JGridAmt " & _
            " 		from TAdjBill " & _
            " 		left outer join " & _
            " 			(select JID, JBillID, JGoodsID, JSaleQty, " & _
            " 			JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt, " & _
            " 			JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end , " & _
            " 			JOldPrice, JUseID, JOrderID,JMultiUnitID, JMultiUnitText, JTransRate 	" & _
            "		from TAdjGrid) 	" & _
            "		as TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID                 " & _
            " where TAdjBill.JUseID>=0 " & _
            " 		and TAdjBill.JBillType = 1404 and TAdjBill.JInventType=1 and year(TAdjBill.JBillDate)*100+month(TAdjBill.JBillDate) " & _
            " 		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)) " & _
            " 	as VSeleRecord " & _
            " 	left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID " & _
            " 	group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID) " & _
            " 	as TmpIndieDeptCost " & _
        " on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID " & _
        " and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID " & _
        " left outer join  " & _
        " 	(select JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID, " & _
        "	JStockPrice=round(avg(JStockPrice),4)  from TStockAcc " & _
        " 	left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAcc.JDeptID " & _
        " 	group by JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID) " & _
        " as TStockAcc  " & _
        " on TStockAcc.JYear=TmpIndieDeptCost.JYear and TStockAcc.JMonth=TmpIndieDeptCost.JMonth " & _
        " and TStockAcc.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TStockAcc.JGoodsID=TmpDeptGoods.JGoodsID "
        ' JCostPrice for each independent department and goods is sum(JCostAmt)/sum(JCostQty) over
        ' the month's records. An opening 10 for 100 plus a receipt of 5 for 100 gives 200/15,
        ' about 13.33. A zero total quantity yields 0 and a missing group yields null. Both fall
        ' back to that month's rounded average JStockPrice from TStockAcc, then to
        ' TGoods.JRefCostPrice. When the group is missing, its JYear is null, so the TStockAcc
        ' join cannot match and JRefCostPrice is used directly.
        Me.PRunTransCmd(strSQL)
    End Sub


End Class
