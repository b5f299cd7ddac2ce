Imports Xunit
Imports SystemShare

Public Class SystemShareTests

    <Fact>
    Public Sub UnitIDChecksum()
        Assert.True(sysFunction.PCheckkUnitID(1009956943))
        Assert.False(sysFunction.PCheckkUnitID(1009956843))
        Assert.False(sysFunction.PCheckkUnitID(999999999))
    End Sub

    <Fact>
    Public Sub MnemonicCodeReplacesChineseCharacters()
        Dim t As New DataTable
        t.Columns.Add("JChnChar") : t.Columns.Add("JMnemonicCode")
        t.Rows.Add("中", "Z") : t.Rows.Add("文", "W")
        Dim o As New MnemonicCode
        Assert.Equal("abZW字x", o.PGetMnemonicCode("ab中文字x", t, "JMnemonicCode"))
        Assert.Equal(" where JChnChar in ('中','文')", o.PGetChnCharCon("ab中文"))
        ' a batch (AccountSet's upgrade of TSupClient) goes on past a row whose name is null
        Dim b As New DataTable
        b.Columns.Add("JSupClientName") : b.Columns.Add("JMnemonicCode")
        b.Rows.Add(DBNull.Value) : b.Rows.Add("中文")
        o.PSetMnemonicCodeByBatch(b, "JSupClientName", t, "JMnemonicCode")
        Assert.Equal("ZW", b.Rows(1)("JMnemonicCode"))
    End Sub

    <Fact>
    Public Sub CompressedDataSetRoundTrip()
        Dim ds As New DataSet
        ds.Tables.Add("TGoods").Columns.Add("JName")
        ds.Tables(0).Rows.Add("货品A")
        Dim o As New SystemLogic
        Dim back As DataSet = o.DeCompressObject(o.CompressObject(ds))
        Assert.Equal("货品A", back.Tables("TGoods").Rows(0)("JName"))
        ' only a DataSet is built from the bytes
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() o.DeCompressObject(o.CompressObject(New Dictionary(Of String, Integer))))
    End Sub

    <Fact>
    Public Sub BZip2FileRoundTrip()
        Dim sDir = IO.Path.Combine(IO.Path.GetTempPath(), "ssbz2")
        IO.Directory.CreateDirectory(sDir)
        IO.File.WriteAllText(IO.Path.Combine(sDir, "a.txt"), "升级文件 upgrade")
        Dim o As New SystemLogic
        o.PZipFileToTagetPathBySharpZip(IO.Path.Combine(sDir, "a.bz2"), IO.Path.Combine(sDir, "a.txt"))
        o.PUnBZip2SharpZipFile(sDir, IO.File.OpenRead(IO.Path.Combine(sDir, "a.bz2")), "b.txt")
        Assert.Equal("升级文件 upgrade", IO.File.ReadAllText(IO.Path.Combine(sDir, "b.txt")))
    End Sub

    <Fact>
    Public Sub QtyAndVersionFormatting()
        Dim o As New SystemLogic
        Assert.Equal("1,234.50", Format(1234.5, o.PSetDecBit(2)))
        Assert.Equal(20110316, o.PRightStrToInt("2011.03.20110316"))
        Dim t As New DataTable
        t.Columns.Add("JID", GetType(Integer)) : t.Columns.Add("JUnit") : t.Columns.Add("JTransRate", GetType(Decimal))
        t.Rows.Add(0, "个", 1D) : t.Rows.Add(1, "箱", 12D)
        Assert.Equal("-2箱1个", o.PReurnMultiQty(-25D, t.Select(), "0"))
    End Sub

    <Fact>
    Public Sub FixedDepreciationRoundsRateTo8Places()
        Dim dRate, dValue As Decimal
        SystemLogic.PDeprecMethod(SystemLogic.DeprectionMethod.Fixed, 12000D, 0D, 12000D, 600D, 5D, 60D, 0D, 0D, 0D, dRate, dValue)
        Assert.Equal(1.583333D, dRate)
        Assert.Equal(189.99996D, dValue)
        SystemLogic.PDeprecMethod(SystemLogic.DeprectionMethod.Fixed, 12000D, 11500D, 500D, 600D, 5D, 60D, 59D, 0D, 0D, dRate, dValue)
        Assert.Equal(500D, dValue)
    End Sub

    <Fact>
    Public Sub MonthBoundsAndGrouping()
        Dim o As New SysRowColumn
        Assert.Equal("2012-02-01", o.PFirstDateInMonth(2012, 2, ""))
        Assert.Equal("2012-02-29", o.PLastDateInMonth(2012, 2, 1, ""))
        Dim t As New DataTable
        t.Columns.Add("JGoodsID", GetType(Integer)) : t.Columns.Add("JSaleQty", GetType(Decimal))
        t.Rows.Add(1, 2D) : t.Rows.Add(2, 5D) : t.Rows.Add(1, 3D)
        Dim r = o.PGroupByDataTable2(t, "JGoodsID", "JSaleQty").Tables(0)
        Assert.Equal(2, r.Rows.Count)
        Assert.Equal(5D, r.Select("JGoodsID = 1")(0)("JSaleQty"))
        Assert.Equal(10D, o.PSingleColumnSum(t, "JSaleQty"))
    End Sub

    <Fact>
    Public Sub SmsLogInAndSendGoThroughNativeDll()
        Dim o As New SendMessage, h As IntPtr
        Assert.Equal(60346, o.PMessage(o.PHttpLogin("127.0.0.1", 80, "", "pw", "", h)))
        Assert.Equal(0, o.PHttpLogin("127.0.0.1", 80, "shop", "pw", "", h))
        IO.File.Delete("JL_ISP_Sent.txt")
        Assert.Equal(0, o.PSendMsg(h, "10086", "13800000000", "goods arrived", ""))
        Assert.Contains("13800000000", IO.File.ReadAllText("JL_ISP_Sent.txt"))
        Assert.Equal(60349, o.PMessage(o.PSendMsg(h, "10086", "", "x", "")))
        IO.File.Delete("JL_ISP_Sent.txt")
    End Sub

End Class
