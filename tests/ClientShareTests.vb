Imports Xunit
Imports ClientShare

Public Class ClientShareTests

    ' 银行日记账：期初行、逐行余额、合计行、按日小计（TSReportOutputForm 的做法）
    <Fact>
    Public Sub LedgerBalanceTotalAndDailySubtotals()
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("VBankIO")
        t.Columns.Add("JBillDate", GetType(Date)) : t.Columns.Add("JMemo")
        t.Columns.Add("JDebAmt", GetType(Decimal)) : t.Columns.Add("JCreAmt", GetType(Decimal)) : t.Columns.Add("JBalanceAmt", GetType(Decimal))
        t.Rows.Add(DBNull.Value, "期初余额", DBNull.Value, DBNull.Value, 100D)
        t.Rows.Add(#1/5/2024 9:00:00 AM#, "a", 10D, 0D, DBNull.Value)
        t.Rows.Add(#1/5/2024 3:00:00 PM#, "b", 0D, 4D, DBNull.Value)
        t.Rows.Add(#1/6/2024#, "c", 5D, 0D, DBNull.Value)
        Dim o As New RowColumn
        o.PGetBalanceAmtColumn(ds, "JDebAmt", "JCreAmt", "JBalanceAmt")
        Assert.Equal(111D, CDec(t.Rows(3)("JBalanceAmt")))
        o.PColumnSum(ds, "JMemo", "0.00", "0.00")
        Assert.Equal("合计", t.Rows(4)("JMemo"))
        Assert.Equal(15D, CDec(t.Rows(4)("JDebAmt")))
        ds = o.PInsertRowByDate(ds, "JBillDate", "JMemo", 1)
        o.PSubSumByDate(ds, "JBillDate", "JDebAmt", "0.00", "0.00", 1)
        Dim r As DataRowCollection = ds.Tables(0).Rows
        Assert.Equal(New String() {"期初余额", "a", "b", "小计", "c", "小计", "合计"}, r.Cast(Of DataRow).Select(Function(x) CStr(x("JMemo"))).ToArray)
        Assert.Equal(10D, CDec(r(3)("JDebAmt")))
        Assert.Equal(5D, CDec(r(5)("JDebAmt")))
        Assert.Equal(15D, CDec(r(6)("JDebAmt")))
    End Sub

    <Fact>
    Public Sub GroupBySumsAndWeightedAverage()
        Dim t As New DataTable("T")
        t.Columns.Add("JBillDate") : t.Columns.Add("JGridAmt", GetType(Decimal)) : t.Columns.Add("JTaxRate", GetType(Decimal))
        t.Rows.Add("d1", 100D, 0.17D) : t.Rows.Add("d1", 300D, 0.13D) : t.Rows.Add("d2", 50D, 0.17D)
        Dim g As DataTable = New RowColumn().PGroupByDataTable2(t, "JBillDate", "JGridAmt", "", "JGridAmt", "JTaxRate")
        Assert.Equal(2, g.Rows.Count)
        Assert.Equal(400D, CDec(g.Rows(0)("JGridAmt")))
        Assert.Equal(0.14D, CDec(g.Rows(0)("JTaxRate")))
        Assert.Equal(1, New RowColumn().PGroupByDataTable1(t, "JBillDate", "JGridAmt").Select("JBillDate = 'd2'").Length)
    End Sub

    <Fact>
    Public Sub TreeIdsByLevel()
        Dim t As New DataTable
        t.Columns.Add("JID", GetType(Integer)) : t.Columns.Add("JParentID", GetType(Integer)) : t.Columns.Add("JClassName")
        t.Rows.Add(1, 0, "资产") : t.Rows.Add(2, 1, "现金") : t.Rows.Add(3, 2, "人民币") : t.Rows.Add(4, 0, "负债")
        Dim o As New TreeRelation
        Assert.Equal("1,2,3", o.PTreeID(t, 1, 0))
        Assert.Equal("1,2", o.PTreeID(t, 1, 2))
        Assert.Equal("2,3", o.PGetAccIDbyLevel(t, 1, 2, 3))
        Assert.Equal("0", o.PTreeID(t.Clone, 0, 0))
        Dim tree As DataTable = o.PTreeTable(t, "JClassName", 0)
        Assert.Equal("人民币", tree.Select("JClassID = 3")(0)("JClassName3"))
    End Sub

    <Fact>
    Public Sub ChineseDates()
        Dim d As New CNDate(#2/10/2024#)
        Assert.Equal("2024年2月10日", d.GetDate)
        Assert.Equal("星期六", d.GetWeek)
        Assert.Equal("甲辰年正月初一", d.GetCNDate)
        Assert.Equal("癸卯年闰二月初一", New CNDate(#3/22/2023#).GetCNDate)
        Assert.Equal("2024-02-29", New DateFormat().PLastDateInMonth(2024, 2, ""))
    End Sub

    <Fact>
    Public Sub SubstantialRowValues()
        Dim o As New DataAnalyse
        Assert.True(o.PIsSubstantial(12))
        Assert.True(o.PIsSubstantial(#1/1/2024#))
        Assert.False(o.PIsSubstantial(DBNull.Value))
        Assert.False(o.PIsSubstantial(-1000))
        Assert.False(o.PIsSubstantial(" "))
    End Sub

End Class
