' Seeds an accounting database with default rows. It reads with PSelectDSWithTrans and writes
' either by building a T-SQL batch string sent in one PRunTransCmd call, or by editing a DataSet
' in memory and passing it back to PUpDateTableByTrans with the same table name and column list.
' PPreSetAccount only returns its batch and leaves running it to the caller. The methods share no
' state beyond these helpers and objSystemLogic. PSetPOSParaOrderID numbers only the TPosPara rows
' that exist when it runs, so rows added later by PInsPosPara stay unnumbered until it runs again.
Imports System.Data
Partial Public Class AccountSet

    '-----------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------
    Private Sub PInsTBottomMemo(ByVal iBillID As Integer)
        ' The batch starts as Nothing; VB string concatenation treats Nothing as an empty string,
        ' so the first pass needs no special case.
        Dim sSQL As String = Nothing
        Dim I As Integer

        ' Builds ten guarded statements, one for each JNameNumber from 1 to 10. For iBillID = 3,
        ' the batch checks and inserts (3,1) through (3,10). On a second call every IF NOT EXISTS
        ' test finds its row, so nothing is duplicated and existing memo text is left untouched.
        For I = 1 To 10
            ' The INSERT gives no column list, so the values are matched to TBottomMemo columns by
            ' position: bill ID, number, empty text, then five zeros. Any change to the table's
            ' columns must be reflected here. Statements are joined only by trailing spaces, which
            ' is enough for a T-SQL batch.
            sSQL = sSQL & "If Not Exists " & _
                "(SELECT * FROM TBottomMemo WHERE JFunctionID = " & iBillID & _
                " and JNameNumber = " & I & ") INSERT INTO TBottomMemo VALUES (" & _
                iBillID & "," & I & ",'',0,0,0,0,0)  "
        Next

        ' All ten checks and inserts go to the server as one command instead of ten round trips.
        PRunTransCmd(sSQL)
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------
    Private Sub PInsPosPara(ByVal iJPara As Integer, ByVal sJParaTxt As String)

        ' GROUP BY JMachineID gives one row per machine already in TPosPara. The machine list
        ' therefore comes from existing parameter rows, and a machine with no rows at all gets
        ' nothing.
        Dim dsE As DataSet = PSelectDSWithTrans("TPosPara", " JMachineID ", " Group By JMachineID")
        Dim I As Integer
        Dim sBillSql As String

        ' If the read returns no DataSet, the method stops without writing anything.
        If dsE Is Nothing Then Exit Sub

        ' With no machines there is no SQL to send, so PRunTransCmd is skipped entirely.
        If dsE.Tables(0).Rows.Count > 0 Then
            sBillSql = ""
            For I = 0 To dsE.Tables(0).Rows.Count - 1
                ' Each statement adds one row per machine, with no existence check. Calling twice
                ' with the same iJPara adds a second copy for every machine. Only the text is
                ' quoted; doubling its single quotes keeps the literal closed, so a text of a'b is
                ' written as 'a''b'. JMachineID and iJPara are placed unquoted, so they must be
                ' numeric.
                sBillSql = sBillSql & " Insert into TPosPara Values (" & _
                    dsE.Tables(0).Rows(I).Item("JMachineID") & "," & _
                    iJPara & _
                     ",'" & _
                    Replace(sJParaTxt, "'", "''") & _
                    "') "

            Next
            ' The inserts for all machines go in a single batch.
            PRunTransCmd(sBillSql)
        End If

    End Sub
    '-----------------------------------------------------------------------------------------------------------------------
    Private Sub PSetPOSParaOrderID()

        Dim dr As DataRow
        Dim iParaOrderID As Integer
        Dim sParaText As String
        Dim SWord As String

        ' Loads every TPosPara row so that JParaOrderID can be set in memory. The same table and "
        ' * " column list are later passed to PUpDateTableByTrans to write the changes back.
        Dim DSE As DataSet = PSelectDSWithTrans("TPosPara", " * ", "")
        For Each dr In DSE.Tables(0).Rows
            sParaText = dr.Item("JParaText").ToString

            ' Recognised parameter texts get fixed positions by exact match: 1 to 6, 12, and 14 to
            ' 18. The gaps are filled by the prefix branch below, so together the two branches use
            ' each ID from 1 to 18 exactly once.
            If sParaText = "默认仓库" Then
                dr.Item("JParaOrderID") = 1
            ElseIf sParaText = "是否打票" Then
                dr.Item("JParaOrderID") = 2
            ElseIf sParaText = "是否钱箱" Then
                dr.Item("JParaOrderID") = 3
            ElseIf sParaText = "是否顾显" Then
                dr.Item("JParaOrderID") = 4
            ElseIf sParaText = "小票格式" Then
                dr.Item("JParaOrderID") = 5
            ElseIf sParaText = "所属机构" Then
                dr.Item("JParaOrderID") = 6
            ElseIf sParaText = "小票练习" Then
                dr.Item("JParaOrderID") = 12
            ElseIf sParaText = "抹零方式" Then
                dr.Item("JParaOrderID") = 14
            ElseIf sParaText = "下载货品库存" Then
                dr.Item("JParaOrderID") = 15
            ElseIf sParaText = "打折方式" Then
                dr.Item("JParaOrderID") = 16
            ElseIf sParaText = "使用特殊单价" Then
                dr.Item("JParaOrderID") = 17
            ElseIf sParaText = "打印方式" Then
                dr.Item("JParaOrderID") = 18
            Else
                ' Any other text is classified by its first two characters, so "c1" followed by
                ' anything gets 7 and "m3…" gets 11. Mid returns whatever is available for texts
                ' shorter than two characters. Rows matching neither branch keep their current
                ' JParaOrderID.
                SWord = Mid(dr.Item("JParaText"), 1, 2)

                If SWord = "c1" Then
                    dr.Item("JParaOrderID") = 7
                ElseIf SWord = "c2" Then
                    dr.Item("JParaOrderID") = 8
                ElseIf SWord = "m1" Then
                    dr.Item("JParaOrderID") = 9
                ElseIf SWord = "m2" Then
                    dr.Item("JParaOrderID") = 10
                ElseIf SWord = "m3" Then
                    dr.Item("JParaOrderID") = 11
                ElseIf SWord = "w1" Then
                    dr.Item("JParaOrderID") = 13
                End If
            End If
        Next

        ' Rows sharing a text, such as the per-machine copies added by PInsPosPara, all receive
        ' the same order ID.
        PUpDateTableByTrans(DSE, "TPosPara", " * ", "")

    End Sub
    '-----------------------------------------------------------------------------------------------------------------------
    Private Sub PInsDeptAccBillNum()
        '系统初已经检查
        If PSelectDSWithTrans("sysobjects", " where name='TAccBillNumber'").Tables(0).Rows.Count = 0 Then Exit Sub


        ' Holds each department and bill-class pair that already has numbering rows. GROUP BY
        ' reduces its twelve monthly rows to one row per pair for the Select lookup below.
        Dim dsBillNum As DataSet = PSelectDSWithTrans("TAccBillNumber", "JDeptID,JBillInfoID", " Group By JDeptID,JBillInfoID")
        Dim rN As DataRow

        ' Every bill class is combined with every qualifying department, so adding a class or a
        ' department with JDeptType > 0 creates new pairs on the next run.
        Dim dsBill As DataSet = PSelectDSWithTrans("TAccBillClass", "JID", "")
        Dim rBill As DataRow

        Dim dsDept As DataSet = PSelectDSWithTrans("TDepartment", "JID", " Where JDeptType >0")
        Dim rDept As DataRow

        ' TOP 0 returns no rows but gives the table's schema. The new rows are built in this empty
        ' table and later saved through the same column list.
        Dim dsInsBillNum As DataSet = PSelectDSWithTrans("TAccBillNumber", "top 0 * ", "")
        Dim Rs() As DataRow
        Dim iJMonthNO As Integer

        ' For example, with 2 departments and 3 bill classes of which one pair already exists, 5
        ' pairs are missing, and 5 × 12 = 60 rows are queued.
        For Each rDept In dsDept.Tables(0).Rows
            For Each rBill In dsBill.Tables(0).Rows
                ' The filter is built by concatenating the IDs unquoted, which assumes JID holds
                ' numbers.
                Rs = dsBillNum.Tables(0).Select("JDeptID =" & rDept.Item("JID") & " and JBillInfoID =" & rBill.Item("JID"))
                If Rs.Length = 0 Then
                    ' Also checks the rows already queued in this run. If a department or
                    ' bill-class ID appears twice in its source, the same twelve months are then
                    ' not queued a second time.
                    Rs = dsInsBillNum.Tables(0).Select("JDeptID =" & rDept.Item("JID") & " and JBillInfoID =" & rBill.Item("JID"))
                    If Rs.Length = 0 Then
                        ' Every new pair gets one row per month, 1 to 12, with the last number
                        ' starting at 0.
                        For iJMonthNO = 1 To 12
                            rN = objSystemLogic.PInsertRows(dsInsBillNum)
                            rN.Item("JDeptID") = rDept.Item("JID")
                            rN.Item("JBillInfoID") = rBill.Item("JID")
                            rN.Item("JBillLastNO") = 0
                            rN.Item("JMonthNO") = iJMonthNO
                        Next
                    End If
                End If
            Next
        Next

        ' Saves only when something was queued. A database where every pair already exists causes
        ' no write.
        If dsInsBillNum.Tables(0).Rows.Count > 0 Then

            PUpDateTableByTrans(dsInsBillNum, "TAccBillNumber", "  * ", "")

        End If

    End Sub
    '-----------------------------------------------------------------------------------------------------------------------
    Private Function PPreSetAccount() As String

        ' Returns one batch of plain INSERTs with no existence checks, so running it twice
        ' duplicates every account. JClassID always equals the first digit of JAccCode: 1101 is
        ' class 1, and 2101 is class 2. JDCID is -1 for every class 2 and class 3 row. In class 1
        ' it is -1 only for 1102, 1132, 1281 and 1502. In class 5 it is -1 from 5101 to 5301 and 1
        ' from 5401 onward.
        Return "insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1001','现金',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1002','银行存款',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1009','其他货币资金',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1101','短期投资',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1102','短期投资跌价准备',-1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1111','应收票据',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1121','应收股利',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1122','应收利息',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1131','应收账款',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1132','坏账准备',-1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1141','预付账款',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1161','应收补贴款',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1191','其他应收款',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1201','在途物资',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1211','原材料',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1221','包装物',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1231','低值易耗品',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1241','库存商品',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1251','委托加工物资',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1261','委托代销商品',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1271','受托代销商品',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1281','存货跌价准备',-1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1291','分期收款发出商品',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1301','待摊费用',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1401','长期股权投资',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1411','长期债权投资',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1501','固定资产',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1502','累计折旧',-1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1506','在建工程',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1601','固定资产清理',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1701','无形资产',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1702','递延资产',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1801','长期待摊费用',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('1901','待处理财产损溢',1,1)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2101','短期借款',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2111','应付票据',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2121','应付账款',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2131','预收账款',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2141','代销商品款',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2151','应付工资',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2153','应付福利费',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2161','应付股利',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2171','应交税金',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2172','其他应交款',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2181','其他应付款',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2191','预提费用',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2201','长期借款',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2211','应付债券',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2221','长期应付款',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2231','递延税款',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('2241','住房周转金',-1,2)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('3101','股本',-1,3)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('3111','资本公积',-1,3)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('3121','盈余公积',-1,3)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('3131','本年利润',-1,3)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('3141','利润分配',-1,3)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('4101','生产成本',1,4)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('4105','制造费用',1,4)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5101','主营业务收入',-1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5102','其他业务收入',-1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5201','投资收益',-1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5203','补贴收入',-1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5301','营业外收入',-1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5401','主营业务成本',1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5402','主营业务税金及附加',1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5405','其他业务支出',1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5502','营业费用',1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5503','管理费用',1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5504','财务费用',1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5601','营业外支出',1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5701','所得税',1,5)" _
                & " insert into TPreSetAccount(JAccCode,JAccName,JDCID,JClassID) values('5801','以前年度损益调整',1,5) "


    End Function
    '-----------------------------------------------------------------------------------------------------------------------
    Private Sub PInsTUserReportGridValue1()
        ' Writes the opening cells of grid layout JBillID 1 as two plain INSERT batches with no
        ' existence checks, so a repeat call duplicates the cells.
        Dim sSQL As String

        ' Cells are addressed by JRowID and JColID. Rows 2 and 4 hold the title and a heading, and
        ' row 5 holds the column headers. From row 6 on, columns 2 to 5 form the left half and
        ' columns 6 to 9 the right half. Columns 3 and 7 carry line numbers as text: 1, 2… on the
        ' left and 43, 44… on the right.
        sSQL = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,2,5,'','       资产负债表','',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,4,2,'','编制单位：','',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,5,2,'','          资        产','C21212',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,5,3,'','行次','C21112',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,5,4,'','     年初数','C21112',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,5,5,'','     期末数','C21112',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,5,6,'','        负债和股东权益','C21112',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,5,7,'','行次','C21112',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,5,8,'','     年初数','C21112',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,5,9,'','     期末数','C21122',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,6,2,'','流动资产：','C11212',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,6,3,'','1','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,6,4,'','','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,6,5,'','','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,6,6,'','流动负债：','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,6,7,'','43','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,6,8,'','','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,6,9,'','','C11122',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,7,2,'','　　货币资金','C11212',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,7,3,'','2','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,7,4,'','=PNC(1001,1,@Y)+PNC(1002,1,@Y)+PNC(1009,1,@Y)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,7,5,'','=PQM(1001,1,@Y,@M,0)+PQM(1002,1,@Y,@M,0)+PQM(1009,1,@Y,@M,0)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,7,6,'','　　短期借款','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,7,7,'','44','C11111',0,0,0) "
        ' The first batch ends at row 7, column 7. The next batch resumes at row 7, column 8, so
        ' the two batches must keep this order to complete the row.
        PRunTransCmd(sSQL)

        ' Columns 4 and 8 use PNC and columns 5 and 9 use PQM, with @Y and @M left in the stored
        ' text for later substitution. Each account code and sign argument matches the JCode and
        ' JDCID pair inserted by PPreSetAccount. For example, =PNC(1101,1,@Y)-PNC(1102,-1,@Y)
        ' subtracts account 1102 (JDCID -1) from 1101 (JDCID 1).
        sSQL = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,7,8,'','=PNC(2101,-1,@Y)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,7,9,'','=PQM(2101,-1,@Y,@M,0)','C11122',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,8,2,'','　　短期投资','C11212',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,8,3,'','3','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,8,4,'','=PNC(1101,1,@Y)-PNC(1102,-1,@Y)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,8,5,'','=PQM(1101,1,@Y,@M,0)-PQM(1102,-1,@Y,@M,0)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,8,6,'','　　应付票据','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,8,7,'','45','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,8,8,'','=PNC(2111,-1,@Y)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,8,9,'','=PQM(2111,-1,@Y,@M,0)','C11122',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,9,2,'','　　应收票据','C11212',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,9,3,'','4','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,9,4,'','=PNC(1111,1,@Y)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,9,5,'','=PQM(1111,1,@Y,@M,0)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,9,6,'','　　应付账款','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,9,7,'','46','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,9,8,'','=PNC(2121,-1,@Y)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,9,9,'','=PQM(2121,-1,@Y,@M,0)','C11122',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,10,2,'','　　应收股利','C11212',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,10,3,'','5','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,10,4,'','=PNC(1121,1,@Y)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,10,5,'','=PQM(1121,1,@Y,@M,0)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,10,6,'','　　预收账款','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,10,7,'','47','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,10,8,'','=PNC(2131,-1,@Y)','C11111',0,0,0) " _
                & "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID)  values (1,10,9,'','=PQM(2131,-1,@Y,@M,0)','C11122',0,0,0) "

        ' Only rows up to 10 are written here. Column 9 uses style names ending in 22, while
        ' columns 3 to 8 use ones ending in 11.
        PRunTransCmd(sSQL)

    End Sub
End Class
