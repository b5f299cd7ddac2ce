' Upgrades the database schema for a partial AccountSet. PAfterCreate5_6_20060530 first adds a
' JOrderID integer column to seven grid tables and fills it from JID. It then indexes each of
' those tables on (JBillID, JOrderID) and drops and recreates four views. Every statement goes
' through PRunTransCmd, and view existence is read through PSelectDSWithTrans. The order matters:
' each column must exist before its update and index, and two of the views select JOrderID.
Imports System.Data.SqlClient
Imports System.Data.SqlDBType
Partial Public Class AccountSet

#Region "5.7.12.25"
    ''' <summary>
    ''' Each table uses the same three steps: add the column, copy JID into it, then index it. Each
    ''' step is a separate command, because SQL Server compiles a whole batch first and would reject
    ''' an UPDATE naming a column added in that same batch.
    ''' </summary>
    Private Sub PAfterCreate5_6_20060530()
        Dim SQL As String
        ' The outer IF skips tables that are not in sysobjects. The inner IF looks up the table's
        ' id and checks syscolumns for the column, so running this again does not try to add
        ' JOrderID twice.
        SQL = "if exists (Select * From sysobjects where name ='TStockIOGrid')  " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOrderID' " & _
            "and id = (Select id From sysobjects  " & _
            " where name ='TStockIOGrid')) ALTER TABLE TStockIOGrid ADD JOrderID int default 0 "
        PRunTransCmd(SQL)
        ' SQL Server leaves existing rows NULL when it adds a nullable column with a default, so
        ' this update gives every current row a value: its own JID. The update runs on every call,
        ' so any JOrderID already stored is reset to JID.
        SQL = "update TStockIOGrid set JOrderID =JID "
        PRunTransCmd(SQL)

        SQL = "if exists (Select * From sysobjects where name ='TAdjGrid')  " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOrderID' " & _
            "and id = (Select id From sysobjects  " & _
            " where name ='TAdjGrid')) ALTER TABLE TAdjGrid ADD JOrderID int default 0 "
        PRunTransCmd(SQL)
        SQL = "update TAdjGrid set JOrderID =JID "
        PRunTransCmd(SQL)

        SQL = "if exists (Select * From sysobjects where name ='TInventTableGrid')  " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOrderID' " & _
            "and id = (Select id From sysobjects  " & _
            " where name ='TInventTableGrid')) ALTER TABLE TInventTableGrid ADD JOrderID int default 0 "
        PRunTransCmd(SQL)
        SQL = "update TInventTableGrid set JOrderID =JID "
        PRunTransCmd(SQL)

        SQL = "if exists (Select * From sysobjects where name ='TConstructionGrid')  " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOrderID' " & _
            "and id = (Select id From sysobjects  " & _
            " where name ='TConstructionGrid')) ALTER TABLE TConstructionGrid ADD JOrderID int default 0 "
        PRunTransCmd(SQL)
        SQL = "update TConstructionGrid set JOrderID =JID "
        PRunTransCmd(SQL)

        SQL = "if exists (Select * From sysobjects where name ='TOrderGrid')  " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOrderID' " & _
            "and id = (Select id From sysobjects  " & _
            " where name ='TOrderGrid')) ALTER TABLE TOrderGrid ADD JOrderID int default 0 "
        PRunTransCmd(SQL)
        SQL = "update TOrderGrid set JOrderID =JID "
        PRunTransCmd(SQL)

        ' VInOneAccGrid, created at the end of this method, selects TInOneAccGrid.JOrderID, so
        ' this column must be in place first.
        SQL = "if exists (Select * From sysobjects where name ='TInOneAccGrid')  " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOrderID' " & _
            "and id = (Select id From sysobjects  " & _
            " where name ='TInOneAccGrid')) ALTER TABLE TInOneAccGrid ADD JOrderID int default 0 "
        PRunTransCmd(SQL)
        SQL = "update TInOneAccGrid set JOrderID =JID "
        PRunTransCmd(SQL)

        ' VIncomeExpensesGrid, recreated below, also selects JOrderID from this table.
        SQL = "if exists (Select * From sysobjects where name ='TIncomeExpensesGrid')  " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOrderID' " & _
            "and id = (Select id From sysobjects  " & _
            " where name ='TIncomeExpensesGrid')) ALTER TABLE TIncomeExpensesGrid ADD JOrderID int default 0 "
        PRunTransCmd(SQL)
        SQL = "update TIncomeExpensesGrid set JOrderID =JID "
        PRunTransCmd(SQL)

        ' Each index is found by name in sysindexes, so a rerun skips indexes that already exist.
        ' With JBillID as the leading key, lookups by bill alone can also use the index.
        SQL = "if not exists (select * from sysindexes where name = 'TStockIOGrid_JBillOrderID') Create Index TStockIOGrid_JBillOrderID on TStockIOGrid (JBillID,JOrderID)"
        PRunTransCmd(SQL)
        SQL = "if not exists (select * from sysindexes where name = 'TAdjGrid_JBillOrderID') Create Index TAdjGrid_JBillOrderID on TAdjGrid (JBillID,JOrderID)"
        PRunTransCmd(SQL)
        SQL = "if not exists (select * from sysindexes where name = 'TInventTableGrid_JBillOrderID') Create Index TInventTableGrid_JBillOrderID on TInventTableGrid (JBillID,JOrderID)"
        PRunTransCmd(SQL)
        SQL = "if not exists (select * from sysindexes where name = 'TConstructionGrid_JBillOrderID') Create Index TConstructionGrid_JBillOrderID on TConstructionGrid (JBillID,JOrderID)"
        PRunTransCmd(SQL)
        SQL = "if not exists (select * from sysindexes where name = 'TOrderGrid_JBillOrderID') Create Index TOrderGrid_JBillOrderID on TOrderGrid (JBillID,JOrderID)"
        PRunTransCmd(SQL)
        SQL = "if not exists (select * from sysindexes where name = 'TInOneAccGrid_JBillOrderID') Create Index TInOneAccGrid_JBillOrderID on TInOneAccGrid (JBillID,JOrderID)"
        PRunTransCmd(SQL)
        SQL = "if not exists (select * from sysindexes where name = 'TIncomeExpensesGrid_JBillOrderID') Create Index TIncomeExpensesGrid_JBillOrderID on TIncomeExpensesGrid (JBillID,JOrderID)"
        PRunTransCmd(SQL)

        ' HaveTran holds whether a view of that name is listed in sysobjects. The view is dropped
        ' before it is recreated, since CREATE VIEW fails when the name is taken and must start
        ' its own batch.
        Dim HaveTran As Boolean
        HaveTran = PSelectDSWithTrans("sysobjects", " where name = 'VPSClrBalanceGoods'").Tables(0).Rows.Count > 0
        If HaveTran Then
            SQL = " Drop View VPSClrBalanceGoods"
            PRunTransCmd(SQL)
        End If
        ' Reports, per stock bill and goods, how much has been cleared and what remains. The inner
        ' query sums stock grid quantity and amount by bill, bill type and goods, only for the
        ' listed bill types; grid rows with no bill fail that WHERE test. Clearing rows are summed
        ' by source id, source type and goods, with the discount counted in the cleared amount.
        ' Example: grid qty 10, amt 100; cleared qty 4, amt 35 and discount 5 gives JClredAmt 40,
        ' JBalanceQty 6 and JBalanceAmt 60. A line with no clearing gets 0 from isnull, so its
        ' balance is the full grid value.
        SQL = "create view VPSClrBalanceGoods  as    select TmpStockIOBill.JID,TmpStockIOBill.JBillType,TmpStockIOBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,  " & _
            " TGoods.JModel,TGoods.JUnit,TmpStockIOBill.JGridQty,TmpStockIOBill.JGridAmt,  " & _
            " JClredQty=isnull(TPayCollectGoodsGrid.JCurClrQty,0.0),  " & _
            " JClredAmt=isnull(TPayCollectGoodsGrid.JCurClrAmt,0.0),  " & _
            " JBalanceQty=TmpStockIOBill.JGridQty-isnull(TPayCollectGoodsGrid.JCurClrQty,0.0),  " & _
            " JBalanceAmt=TmpStockIOBill.JGridAmt-isnull(TPayCollectGoodsGrid.JCurClrAmt,0.0)  " & _
            " from  (select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOGrid.JGoodsID, JGridQty=sum(TStockIOGrid.JGridQty),JGridAmt=sum(TStockIOGrid.JGridAmt) from TStockIOGrid  " & _
            " left outer join TStockIOBill on TStockIOBill.JID =TStockIOGrid.JBillID  " & _
            " where TStockIOBill.JBillType in (1101,1299,1201,1199,1106,1206) group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOGrid.JGoodsID) as TmpStockIOBill left outer join  " & _
            "  (select JPurSaleUseID,JPurSaleUseType,JGoodsID,JCurClrQty=sum(JCurClrQty),JCurClrAmt=sum(JCurClrAmt+JCurDiscAmt) " & _
            " from TPayCollectGoodsGrid group by JGoodsID,JPurSaleUseID,JPurSaleUseType)   " & _
            " as TPayCollectGoodsGrid   " & _
            " on TPayCollectGoodsGrid.JPurSaleUseID=TmpStockIOBill.JID and TPayCollectGoodsGrid.JPurSaleUseType=TmpStockIOBill.JBillType  " & _
            " and TPayCollectGoodsGrid.JGoodsID=TmpStockIOBill.JGoodsID  " & _
            " left outer join TGoods on TGoods.JID =TmpStockIOBill.JGoodsID  " & _
            " "
        PRunTransCmd(SQL)
        HaveTran = PSelectDSWithTrans("sysobjects", " where name = 'VPayCollectGoodsGrid'").Tables(0).Rows.Count > 0
        If HaveTran Then
            SQL = " Drop View VPayCollectGoodsGrid"
            PRunTransCmd(SQL)
        End If
        ' Shows each clearing line with its goods details and the source bill's stock totals for
        ' that goods. The stock grid is summed first by bill and goods, so two grid lines of qty 3
        ' and 2 become one JGridQty of 5, and each clearing line yields a single row. The join
        ' matches JPurSaleUseID to JBillID and the goods, but not the bill type.
        SQL = "Create View VPayCollectGoodsGrid  as select  " & _
                     "TPayCollectGoodsGrid.JID,  " & _
                     "TPayCollectGoodsGrid.JBillID,  " & _
                     "TPayCollectGoodsGrid.JGoodsID,  " & _
                     "TPayCollectGoodsGrid.JPurSaleUseID,  " & _
                     "TPayCollectGoodsGrid.JPurSaleUseType,  " & _
                     "TPayCollectGoodsGrid.JCurClrQty,    " & _
                     "TPayCollectGoodsGrid.JCurClrAmt,  " & _
                     "TPayCollectGoodsGrid.JCurDiscAmt,   " & _
                     "TPayCollectGoodsGrid.JClredAmt,   " & _
                     "TPayCollectGoodsGrid.JClredQty,  " & _
                     "TGoods.JGoodsName,   " & _
                     "TGoods.JModel,   " & _
                     "TGoods.JUnit,   " & _
                     "TmpStockIOGrid.JGridQty,   " & _
                     "TmpStockIOGrid.JGridAmt   " & _
                "From TPayCollectGoodsGrid    " & _
                    "LEFT OUTER JOIN  (select JBillID,JGoodsID,JGridQty=sum(JGridQty),JGridAmt=sum(JGridAmt) from TStockIOGrid  group by JBillID,JGoodsID) as TmpStockIOGrid on TmpStockIOGrid.JBillID = TPayCollectGoodsGrid.JPurSaleUseID    " & _
                    "and TmpStockIOGrid.JGoodsID = TPayCollectGoodsGrid.JGoodsID   " & _
                    "LEFT OUTER JOIN TGoods on TGoods.JID = TPayCollectGoodsGrid.JGoodsID "
        PRunTransCmd(SQL)

        HaveTran = PSelectDSWithTrans("sysobjects", " where name = 'VIncomeExpensesGrid'").Tables(0).Rows.Count > 0
        If HaveTran Then
            SQL = " Drop View VIncomeExpensesGrid"
            PRunTransCmd(SQL)
        End If
        ' Adds class code and name from TIncomeExpenses to each income and expense grid row. When
        ' no class matches JClassID, the left join leaves these columns NULL.
        SQL = "CREATE VIEW VIncomeExpensesGrid   " & _
                "as select  " & _
                 " TIncomeExpensesGrid.JID, " & _
                 " TIncomeExpensesGrid.JBillID, " & _
                 " TIncomeExpensesGrid.JOrderID, " & _
                 " TIncomeExpensesGrid.JClassID, " & _
                 " TIncomeExpenses.JClassCode, " & _
                 " TIncomeExpenses.JClassName, " & _
                 " TIncomeExpensesGrid.JGridAmt, " & _
                 " TIncomeExpensesGrid.JUseID, " & _
                 " TIncomeExpensesGrid.JMemo   " & _
                "from TIncomeExpensesGrid   " & _
                    "left outer join TIncomeExpenses on TIncomeExpensesGrid.JClassID=TIncomeExpenses.JID "
        PRunTransCmd(SQL)

        HaveTran = PSelectDSWithTrans("sysobjects", " where name = 'VInOneAccGrid'").Tables(0).Rows.Count > 0
        If HaveTran Then
            SQL = " Drop View VInOneAccGrid"
            PRunTransCmd(SQL)
        End If
        ' An account or expense id of 0 yields an empty code and name. A nonzero id with no
        ' matching row still comes back NULL from the left join. Example: JInOneAccID 0 gives
        ' JAccCode '', while JInOneAccID 9 with no TInOneAccount row gives NULL.
        SQL = "CREATE VIEW VInOneAccGrid    " & _
                "as select   " & _
                    " TInOneAccGrid.JID,  " & _
                    " TInOneAccGrid.JBillID,  " & _
                    " TInOneAccGrid.JOrderID,  " & _
                    " TInOneAccGrid.JInOneAccID,  " & _
                    " TInOneAccGrid.JExpensesID,  " & _
                    " TInOneAccGrid.JBalanceAmt,  " & _
                    " TInOneAccGrid.JGridAmt,  " & _
                    " TInOneAccGrid.JUseID,  " & _
                    " JAccCode=case TInOneAccGrid.JInOneAccID when 0 then '' else TInOneAccount.JAccCode end, " & _
                    " JAccName=case TInOneAccGrid.JInOneAccID when 0 then '' else TInOneAccount.JAccName end, " & _
                    " JClassCode=case TInOneAccGrid.JExpensesID when 0 then '' else TIncomeExpenses.JClassCode end, " & _
                    " JClassName=case TInOneAccGrid.JExpensesID when 0 then '' else TIncomeExpenses.JClassName end   " & _
                    "from TInOneAccGrid  " & _
                    " left outer join TInOneAccount on TInOneAccGrid.JInOneAccID=TInOneAccount.JID  " & _
                    " left outer join TIncomeExpenses on TInOneAccGrid.JExpensesID=TIncomeExpenses.JID "
        PRunTransCmd(SQL)
    End Sub
#End Region

#Region "5.7.13.6"
    ''' <summary>
    ''' Contains no statements, so calling it leaves the database unchanged.
    ''' </summary>
    Private Sub PAfterCreate5_6_20060606()

    End Sub
#End Region
End Class
