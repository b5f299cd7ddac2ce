' Runs two database upgrade steps as private routines of the partial class. The first gives every
' machine already listed in TPosPara a block of extra parameter rows. It then seeds report column
' layouts, a page setup and function rights for users and user groups. The second adds and
' backfills a JBirthday column on TMemberCard, creates TWarningInform when absent and seeds more
' rights. Seeding goes through the PIns helpers, which take parallel arrays where index k of every
' array describes one row; the arrays are not locals, so each block sets the arrays it passes
' right before its call.
Partial Public Class AccountSet

    Private Sub PAfterCreate5_5_20060418()
        Dim dsPosPara As DataSet
        Dim i As Integer
        Dim sSql As String
        Dim drTemp As DataRow

        '1、给每个收银机生成电子称参数
        dsPosPara = PSelectDSWithTrans("TPosPara", " JMachineID ", " Group By JMachineID")
        If dsPosPara IsNot Nothing Then
            If dsPosPara.Tables(0).Rows.Count > 0 Then
                For Each drTemp In dsPosPara.Tables(0).Rows
                    sSql = ""
                    ' Builds one batch of 32 statements, for parameter numbers 19 through 50. The
                    ' insert has no column list, so the values must match TPosPara's column order:
                    ' machine ID, 0, empty string, then the number.
                    For i = 19 To 50
                        sSql = sSql & " Insert into TPosPara Values (" _
                                & drTemp("JMachineID") & ",0,''," _
                                & i & ")"
                    Next
                    ' Runs one batch per machine. Running this routine a second time adds a second
                    ' copy of each row.
                    Call PRunTransCmd(sSql)
                Next
            End If
        End If

        '销售订单
        iArr1 = {61311, 61311, 61311, 61311, 61311, 61311, _
                 61311, 61311, 61311, 61311, 61311, 61311}
        iArr2 = {1, 5, 10, 15, 20, 25, _
                 30, 35, 40, 45, 50, 55}
        sArr3 = {"'JBillDate'", "'JBillCode'", "'JDeptName'", "'JSecondDeptName'", "'JGoodsCode'", "'JGoodsName'", _
                 "'JModel'", "'JUnit'", "'JGridQty'", "'JCarryOutQty'", "'JBalanceQty'", "'JCarryOutStatus'"}
        sArr4 = {"'开单日期'", "'单据编号'", "'销售机构'", "'客户'", "'货品编码'", "'货品名称'", _
                 "'规格'", "'单位'", "'销售数量'", "'完成数量'", "'未完成数量'", "'执行情况'"}
        sArr5 = {"''", "''", "''", "''", "''", "''", _
                 "''", "''", "''", "''", "''", "''"}
        iArr6 = {25, 30, 25, 25, 25, 40, _
                 20, 15, 20, 20, 20, 20}
        iArr7 = {1, 1, 1, 1, 1, 1, _
                 1, 1, 1, 1, 1, 1}
        iArr8 = {1, 1, 1, 1, 1, 1, _
                 1, 1, 1, 1, 1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        '销售订单执行情况统计、销售开单统计
        iArr1 = {61305, 61306}
        iArr2 = {60, 65}
        sArr3 = {"'JBalanceQty'", "'JBalanceQty'"}
        sArr4 = {"'未完成数量'", "'未完成数量'"}
        sArr5 = {"''", "''"}
        iArr6 = {20, 25}
        iArr7 = {1, 1}
        iArr8 = {1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)


        '表主
        iArr1 = {61311}
        sArr2 = {"'A4'"}
        iArr2 = {0}
        iArr3 = {150}
        iArr4 = {150}
        iArr5 = {200}
        iArr6 = {200}
        PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)

        '一般用户权限：采购订单\采购入库\采购订单执行情况统计
        iArr1 = {1, 1, 1}
        iArr2 = {61311, 61311, 61311}
        iArr3 = {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        '管理用户权限：采购订单\采购入库\采购订单执行情况统计
        iArr1 = {1, 1, 1, 2, 2, 2}
        iArr2 = {61311, 61311, 61311, 61311, 61311, 61311}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

    End Sub

    Private Sub PAfterCreate5_5_20060422()
        Dim sSql As String

        ' The existence checks let this run again without error: the column is added only when the
        ' table exists and lacks JBirthday.
        sSql = "if exists (Select * From sysobjects where name ='TMemberCard') " _
                & "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JBirthday' and id = (Select id From sysobjects where name ='TMemberCard')) " _
                & "ALTER TABLE TMemberCard ADD JBirthday smalldatetime "
        Call PRunTransCmd(sSql)

        ' Only member cards with no birthday get this date; cards that already had a birthday keep
        ' it.
        sSql = "if exists (Select * From sysobjects where name ='TMemberCard') " _
                & "update TMemberCard set JBirthday ='1990-01-01' where JBirthday is null"
        Call PRunTransCmd(sSql)


        ' Creates the table only if no object with that name is listed in sysobjects. The unique
        ' constraint allows at most one row for each pair of function and user.
        If PSelectDSWithTrans("sysobjects", " where name = 'TWarningInform'").Tables(0).Rows.Count <= 0 Then
            sSql = "CREATE TABLE TWarningInform( " _
                    & " JID int IDENTITY(1,1) ,  " _
                    & " JFunctionID int DEFAULT 0, " _
                    & " JUserID int DEFAULT 0,  " _
                    & " PRIMARY KEY(JID), " _
                    & "Constraint Warning_FuncUserID  " _
                    & " unique  (JFunctionID,JUserID))"
            Call PRunTransCmd(sSql)
        End If


        '一般用户权限：采购订单\采购入库\采购订单执行情况统计
        iArr1 = {1, _
                 1, _
                 1, _
                 1, _
                 1, _
                 1, _
                 1}
        iArr2 = {80112, _
                 30761, _
                 30761, _
                 30761, _
                 30761, _
                 30761, _
                 30761}
        iArr3 = {35010, _
                 35010, _
                 35020, _
                 35030, _
                 35050, _
                 35051, _
                 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' The same seven pairs appear twice, once with first value 1 and once with 2, giving 14
        ' rows.
        iArr1 = {1, _
                 1, _
                 1, _
                 1, _
                 1, _
                 1, _
                 1, _
                 2, _
                 2, _
                 2, _
                 2, _
                 2, _
                 2, _
                 2}
        iArr2 = {80112, _
                 30761, _
                 30761, _
                 30761, _
                 30761, _
                 30761, _
                 30761, _
                 80112, _
                 30761, _
                 30761, _
                 30761, _
                 30761, _
                 30761, _
                 30761}
        iArr3 = {35010, _
                 35010, _
                 35020, _
                 35030, _
                 35050, _
                 35051, _
                 35060, _
                 35010, _
                 35010, _
                 35020, _
                 35030, _
                 35050, _
                 35051, _
                 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

    End Sub
End Class
