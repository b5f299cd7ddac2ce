Imports System.Reflection
Imports Xunit
Imports ClientDataManage
Imports TortaNo

' 016 TortaNo: the POS form's own code that runs without a server (the bill grid, the keypad, the sequence number).
Public Class TortaNoTests

    Private Shared Function Run(o As Object, sName As String, ParamArray args As Object()) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(o, args)
    End Function

    Private Shared Function Member(o As Object, sName As String) As Object
        Return o.GetType().GetProperty(sName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o)
    End Function

    ' The POS basic data the bill grid needs: staff, payment methods, the till's stocks (1 goods, 48 service).
    Private Shared Function PosData() As DataSet
        Dim ds As New DataSet
        Dim t = ds.Tables.Add("TEmployee") : t.Columns.Add("JID", GetType(Integer)) : t.Columns.Add("JEmpName") : t.Rows.Add(7, "张三")
        t = ds.Tables.Add("TPosSettlement") : t.Columns.Add("JID", GetType(Integer)) : t.Columns.Add("JClassName") : t.Columns.Add("JMarkID", GetType(Integer))
        t.Rows.Add(1, "现金", 1) : t.Rows.Add(2, "储值卡", 0)
        t = ds.Tables.Add("TPosPara") : t.Columns.Add("JParaOrderID", GetType(Integer)) : t.Columns.Add("JPara", GetType(Integer))
        t.Rows.Add(1, 1) : t.Rows.Add(48, 2)
        Return ds
    End Function

    Private Shared Function BillForm() As frmPosInterfaceForm
        ClientPara.oPosDataDS = PosData()
        Dim f As New frmPosInterfaceForm
        Run(f, "PInitializeDSBillGrid")
        Run(f, "PBindFlexGrid")
        Return f
    End Function

    <Fact>
    Public Sub GoodsAndServiceSwitchTheBillGrid()
        Using f = BillForm()
            Dim grid = CType(Member(f, "FlgBill"), C1.Win.C1FlexGrid.C1FlexGrid)
            Run(f, "rdbGoods_Click", Nothing, EventArgs.Empty)
            Assert.Equal("产品编号", grid.Cols("JGoodsCode").Caption)
            Assert.Equal("数量：", CType(Member(f, "lblQty"), Label).Text)
            Run(f, "rdbService_Click", Nothing, EventArgs.Empty)
            Assert.Equal("项目编号", grid.Cols("JGoodsCode").Caption)
            Assert.Equal("次数", grid.Cols("JGridQty").Caption)
            Assert.True(grid.Cols("JHandleID").AllowEditing)
            Assert.False(grid.Cols("JGoodsName").AllowEditing)
        End Using
    End Sub

    <Fact>
    Public Sub OnlyRowsWithGoodsCanBeEdited()
        Using f = BillForm()
            Dim grid = CType(Member(f, "FlgBill"), C1.Win.C1FlexGrid.C1FlexGrid)
            Dim t = f.oDSGrid.Tables(f.sVPosGridTableName)
            Dim r = t.NewRow : r("JGoodsCode") = "001" : r("JGridQty") = 1 : t.Rows.Add(r)
            Dim col = grid.Cols("JHandleID").Index
            Dim eGoods As New C1.Win.C1FlexGrid.RowColEventArgs(1, col), eEmpty As New C1.Win.C1FlexGrid.RowColEventArgs(2, col)
            Run(f, "FlgBill_BeforeEdit", grid, eGoods)
            Run(f, "FlgBill_BeforeEdit", grid, eEmpty)
            Run(f, "FlgBill_BeforeEdit", Nothing, Nothing) ' as Load calls it
            Assert.False(eGoods.Cancel)
            Assert.True(eEmpty.Cancel)
        End Using
    End Sub

    <Fact>
    Public Sub SequenceFollowsTheTillsLastBill()
        Using f As New frmPosInterfaceForm
            ClientPara.oPosDataDS = New DataSet
            Run(f, "PLoginInitialize")
            Assert.Equal("1", f.sSequenceCode)
            Dim t = ClientPara.oPosDataDS.Tables.Add("TLastBill") : t.Columns.Add("JSequenceID", GetType(Integer)) : t.Rows.Add(41)
            Run(f, "PLoginInitialize")
            Assert.Equal("42", f.sSequenceCode)
        End Using
    End Sub

    <Fact>
    Public Sub KeypadTypesIntoTheInputBox()
        Using k As New Calcu, box As New TextBox
            k.oTarget = box
            For Each s In {"1", "2", ".", "5", "←"} : k.PKey(s) : Next
            Assert.Equal("12.", box.Text)
            k.PKey("C")
            Assert.Equal("", box.Text)
        End Using
    End Sub

End Class
