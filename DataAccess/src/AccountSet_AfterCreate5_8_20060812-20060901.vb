' Applies schema and data upgrades to an account set after it is created. Database changes run
' through PSelectDSWithTrans and PRunTransCmd. Most steps check the current state first, so
' running them again skips work or only refills null values. The steps add a lookup table and a
' goods column, grant a function right to users in groups 6 and 7, add display columns, and add a
' backup path to an XML config.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Data.OleDb

Partial Public Class AccountSet

#Region "创建后部分"

#Region "开发部分"
#End Region

    Private Sub PAfterCreate5_8_20060812()
        Dim sSql As String
        Dim dsTmp As DataSet

        'TAuxRelationManual
        dsTmp = PSelectDSWithTrans("sysobjects", " where name = 'TAuxRelationManual'")

        ' The table is created only when sysobjects has no object with that name. Its constraints
        ' reject a second code for the same goods and attribute pair, and also reject reuse of one
        ' code.
        If dsTmp.Tables(0).Rows.Count <= 0 Then
            sSql = "CREATE TABLE TAuxRelationManual" & _
                    "( JID int IDENTITY(1,1)," & _
                    " JGoodsID int default 0, JAuxAttID1 int default 0, JAuxAttID2 int default 0, JAuxCode varchar(30) default ''," & _
                    " PRIMARY KEY(JID), Constraint GoodsAuxAttID unique(JGoodsID,JAuxAttID1,JAuxAttID2), Constraint AuxCode unique(JAuxCode)) "
            PRunTransCmd(sSql)
        End If
        ' The outer check skips the alter when TGoods is absent. The inner check stops a rerun
        ' from adding the column twice.
        sSql = "if exists (Select * From sysobjects where name ='TGoods')  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JUseAuxID' and id = (Select id From sysobjects  " & _
                 " where name ='TGoods')) ALTER TABLE TGoods ADD JUseAuxID int default 0 "
        PRunTransCmd(sSql)

        ' ALTER TABLE ADD with a default does not fill existing rows, so this sets goods rows that
        ' are still null to 0. It runs every time, and leaves values already set.
        sSql = "update TGoods set JUseAuxID =0 where JUseAuxID is null "
        PRunTransCmd(sSql)

    End Sub

    Private Sub PAfterCreate5_8_20060821()
        Dim sSql As String
        Dim dsTmp As DataSet
        Dim i As Integer
        Dim drTmp As DataRow
        ' sArr holds one function ID, so each user gets one guarded insert per ID.
        Dim sArr As String() = New String() {20013}
        Dim sSqlInsert As String

        dsTmp = PSelectDSWithTrans("TUser", " JID ", " where JUserGroupID in (Select JID from TUserGroup Where JParentGroupID in (6,7))")
        '按分组查出所有属于分销或代销的用户,咱设为已拥有权限
        If dsTmp Is Nothing Then
            Return
        End If

        If dsTmp.Tables(0).Rows.Count > 0 Then
            sSqlInsert = ""
            For Each drTmp In dsTmp.Tables(0).Rows
                For i = 0 To sArr.Length - 1
                    ' All statements are joined into one batch. The not-exists guard prevents
                    ' duplicate rights when the step reruns.
                    sSqlInsert &= " if not exists (Select * from TUserFunc Where JUserID =" & drTmp("JID") & " and JFunctionID =" & sArr(i) & ") Insert into TUserFunc Values(" & drTmp("JID") & "," & sArr(i) & ",1) "
                Next
            Next
            '添加到权限表中
            PRunTransCmd(sSqlInsert)
        End If
    End Sub

    Private Sub PAfterCreate5_8_20060828()
        PInsTDeptParaValue(7019, 0)
        ' The arrays are parallel: index 0 describes JRefCostPrice and index 1 describes
        ' JPointSalePrice. String items carry their own SQL quotes.
        iArr1 = New Integer() {1101, 1101}
        iArr2 = New Integer() {102, 103}
        sArr3 = New String() {"'JRefCostPrice'", "'JPointSalePrice'"}
        sArr4 = New String() {"'参考成本'", "'零售价'"}
        sArr5 = New String() {"'参考成本'", "'零售价'"}
        iArr6 = New Integer() {20, 20}
        iArr7 = New Integer() {0, 0}
        iArr8 = New Integer() {0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
    End Sub

    '添加费用单在同步时采取默认的备份文件地址
    Private Sub PAfterCreate5_8_20060901()
        Dim dsTmp As DataSet
        dsTmp = oTransXml.PReadXml("SAdminCon.xml")
        ' Row 0 must exist. An existing path is kept, and the file is rewritten either way.
        If Not dsTmp.Tables(0).Columns.Contains("JBackUpPath") Then
            dsTmp.Tables(0).Columns.Add("JBackUpPath", Type.GetType("System.String"))
            dsTmp.Tables(0).Rows(0).Item("JBackUpPath") = ""
        End If

        oTransXml.PWriteXml("SAdminCon.xml", dsTmp)
    End Sub
#End Region

End Class
