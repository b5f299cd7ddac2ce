Imports System.Reflection
Imports Xunit
Imports ClientDataManage

' BasicEdit's forms, through their own load and save code, against a new account set (001's AccountSet
' restores the template into the SQL Server stand-in) with the middle layer in-process. Needs PostgreSQL
' with role sa / password sa.
Public Class BasicEditTests
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""

    Shared Sub New()
        iCreate = TestServer.PCreateAccountSet("MELVARIX9912", sError)
        TestServer.PUseMiddleLayer(9912, 1)
    End Sub

    ' A message box (a refused save) would wait for a click: it is closed, so that the test fails instead.
    Private Shared Function PCloseMessages() As IDisposable
        Dim oTimer As New Windows.Forms.Timer With {.Interval = 3000}
        AddHandler oTimer.Tick, Sub()
                                    For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal).ToArray : f.Close() : Next
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function

    <Fact>
    Public Sub GoodsEnteredSavedAndReadBack()
        Assert.True(iCreate = 1, sError)
        Using PCloseMessages()
            Dim f As New BasicEdit.GoodsForm With {.iPoolGoodsID = 30900, .iOperationID = 35010}
            PRun(f, "PLoadRecord")
            Dim r = PData(f, "objDataSet").Rows(0)
            r("JGoodsCode") = "BE-01" : r("JGoodsName") = "测试货品" : r("JPointSalePrice") = 12.5D
            Assert.True(CBool(PRun(f, "PSave")))
            Dim t = PSelect("TGoods", " where JGoodsCode = 'BE-01'")
            Assert.Equal("测试货品", t.Rows(0)("JGoodsName"))
            ' Opened again from the goods list for modify (35020): the saved record, changed and saved again.
            f = New BasicEdit.GoodsForm With {.iOperationID = 35020, .iRecJID = CInt(t.Rows(0)("JID"))}
            PRun(f, "PLoadRecord")
            Assert.Equal(12.5D, CDec(PData(f, "objDataSet").Rows(0)("JPointSalePrice")))
            PData(f, "objDataSet").Rows(0)("JPointSalePrice") = 13.5D
            Assert.True(CBool(PRun(f, "PSave")))
            Assert.Equal(13.5D, CDec(PSelect("TGoods", " where JGoodsCode = 'BE-01'").Rows(0)("JPointSalePrice")))
        End Using
    End Sub

    <Fact>
    Public Sub PurchaseBillEnteredSavedAndReadBack()
        Assert.True(iCreate = 1, sError)
        Using PCloseMessages()
            Dim f As New BasicEdit.PurchSaleBillForm With {.iFunctionID = 1101, .iOperationID = 35010}
            PRun(f, "PLoadRecord")
            Dim sCode = CStr(PData(f, "objDataSet").Rows(0)("JBillCode"))
            Assert.EndsWith("-000001", sCode)
            Dim g = PData(f, "oGridDS")
            g.Rows.Add(g.NewRow)
            g.Rows(0)("JGoodsID") = 7 : g.Rows(0)("JGridQty") = 3D : g.Rows(0)("JGridPrice") = 2D : g.Rows(0)("JGridAmt") = 6D
            Assert.True(CBool(PRun(f, "PSave")))
            Dim h = PSelect("TStockIOBill", " where JBillType = 1101")
            Assert.Equal(sCode, h.Rows(0)("JBillCode"))
            Dim l = PSelect("TStockIOGrid", " where JBillID = " & CInt(h.Rows(0)("JID")))
            Assert.Equal(3D, CDec(l.Rows(0)("JGridQty")))
            ' The bill list of 1101 (110199) opens it again through UseBillEditClass's form.
            Dim oBill = BasicEdit.UseBillEditClass.PNewBillForm(1101)
            oBill.iOperationID = 35020 : oBill.iRecJID = CInt(h.Rows(0)("JID"))
            PRun(oBill, "PLoadRecord")
            Assert.Equal(6D, CDec(PData(oBill, "oGridDS").Rows(0)("JGridAmt")))
        End Using
    End Sub

    ' Departments (30100): a department added below 总部 in the grid is inserted; the middle layer saves one per call.
    <Fact>
    Public Sub DepartmentAddedInGridIsSaved()
        Assert.True(iCreate = 1, sError)
        Using PCloseMessages()
            Dim f As New BasicEdit.BasicSortForm With {.iFunctionID = 30100}
            PRun(f, "PLoadData")
            Dim t = PData(f, "objDataSet")
            t.Rows.Add(t.NewRow)
            t.Rows(t.Rows.Count - 1).ItemArray = t.Rows(0).ItemArray
            Dim r = t.Rows(t.Rows.Count - 1)
            r("JID") = DBNull.Value : r("JClassCode") = "0199" : r("JClassName") = "测试门店" : r("JParentID") = 1 : r("JDeptType") = 0
            Assert.True(CBool(PRun(f, "PSave")))
            Assert.Equal(1, PSelect("TDepartment", " where JClassName = '测试门店'").Rows.Count)
            ' A top-level department (type 0, no parent) is saved too: the search for its independent department ends.
            f = New BasicEdit.BasicSortForm With {.iFunctionID = 30100}
            PRun(f, "PLoadData")
            t = PData(f, "objDataSet")
            t.Rows.Add(t.NewRow)
            t.Rows(t.Rows.Count - 1).ItemArray = t.Rows(0).ItemArray
            r = t.Rows(t.Rows.Count - 1)
            r("JID") = DBNull.Value : r("JClassCode") = "0299" : r("JClassName") = "测试顶层部门" : r("JParentID") = 0 : r("JDeptType") = 0
            Dim oSave = Threading.Tasks.Task.Run(Function() CBool(PRun(f, "PSave")))
            Assert.True(oSave.Wait(60000), "the save did not return")
            Assert.True(oSave.Result)
            Assert.Equal(1, PSelect("TDepartment", " where JClassName = '测试顶层部门'").Rows.Count)
        End Using
    End Sub

    ' A supplier (30800) is listed by the suppliers' browse form only, not by the customers' (30700).
    <Fact>
    Public Sub SupplierListedAmongSuppliersOnly()
        Assert.True(iCreate = 1, sError)
        Using PCloseMessages()
            Dim f As New BasicEdit.SuppplyForm With {.iFunctionID = 30800, .iOperationID = 35010}
            PRun(f, "PLoadRecord")
            Dim r = PData(f, "objDataSet").Rows(0)
            r("JSupClientCode") = "S-01" : r("JSupClientName") = "测试供应商"
            Assert.True(CBool(PRun(f, "PSave")))
            For Each iFun In {30700, 30800}
                Dim b As New ClientShare.SupClientBrowseForm With {.iFunctionID = iFun}
                b.PFlashListBox()
                Assert.Equal(iFun = 30800, PData(b, "objDataSet").Select("JSupClientCode = 'S-01'").Length = 1)
            Next
        End Using
    End Sub

    ' The shift-clearing bill (opened without a function ID) is bill type 1509; a half-typed date doesn't throw, the whole one is
    ' taken, and the bill (its other date left empty) is saved and read back.
    <Fact>
    Public Sub ShiftClearingBillIs1509()
        Assert.True(iCreate = 1, sError)
        Using oTimer = PCloseMessages(), f As New BasicEdit.ClrShiftForm With {.iOperationID = 35010}
            f.Show()
            Assert.Equal(1509, CInt(PData(f, "objDataSet").Rows(0)("JBillType")))
            Dim txtDate = f.Controls.Find("txtJBillDate", True)(0)
            txtDate.Text = "19"
            txtDate.Text = "2026-12-01"
            Assert.True(f.ValidateChildren())
            Assert.Equal(#12/1/2026#, CDate(PData(f, "objDataSet").Rows(0)("JBillDate")))
            Assert.True(CBool(PRun(f, "PSave")))
            Assert.Equal(#12/1/2026#, CDate(PSelect("TShiftClrBill", " where JBillType = 1509").Rows(0)("JBillDate")))
        End Using
    End Sub

    ' 单据审核 (1000) as the administrator: the right the rights form offers for it (编辑) lets its 审核 button through.
    <Fact>
    Public Sub AdminMayCheckBills()
        Assert.True(iCreate = 1, sError)
        Dim iUser = ClientPara.iUserID
        ClientPara.iUserID = 1
        Try
            Using PCloseMessages()
                Dim f As New BasicEdit.ChkBillBrowseForm With {.iFunctionID = 1000}
                Assert.True(CBool(GetType(BasicEdit.ChkBillBrowseForm).GetMethod("PChkOperation", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {"PChkBill"})))
            End Using
        Finally
            ClientPara.iUserID = iUser
        End Try
    End Sub

    ' A sale entered in the open form: the head's total box shows the lines' amount before the bill is saved.
    <Fact>
    Public Sub BillTotalShownWhileLinesEntered()
        Assert.True(iCreate = 1, sError)
        Using oTimer = PCloseMessages(), f As New BasicEdit.PurchSaleBillForm With {.iFunctionID = 1201, .iOperationID = 35010}
            f.Show()
            Dim g = PData(f, "oGridDS")
            g.Rows.Add(g.NewRow)
            g.Rows(0)("JGoodsID") = 7 : g.Rows(0)("JGridQty") = 2D : g.Rows(0)("JGridPrice") = 33D
            Assert.Equal(66D, CDec(f.Controls.Find("txtJBillAmt", True)(0).Text))
        End Using
    End Sub

    ' A warehouse of department 01 entered in 仓库 (30200): a new sale takes it, and once saved the bill is among
    ' the department's stock lines (VGoodsIOSList takes the department from the warehouse).
    <Fact>
    Public Sub NewBillTakesTheDepartmentsWarehouse()
        Assert.True(iCreate = 1, sError)
        Dim iDept = ClientPara.iDeptID
        ClientPara.iDeptID = 1 ' logged in to department 01
        Try
            Using PCloseMessages()
                Dim s As New BasicEdit.BasicSortForm With {.iFunctionID = 30200}
                PRun(s, "PLoadData")
                Dim t = PData(s, "objDataSet")
                t.Rows.Add(t.NewRow)
                Dim r = t.Rows(t.Rows.Count - 1)
                r("JClassCode") = "01" : r("JClassName") = "总仓" : r("JDeptID") = 1
                Assert.True(CBool(PRun(s, "PSave")))
                Dim iStock = CInt(PSelect("TStock", " where JClassName = '总仓'").Rows(0)("JID"))
                Assert.True(PSaveGoods("BE-02", "仓库货品"))
                Dim f As New BasicEdit.PurchSaleBillForm With {.iFunctionID = 1201, .iOperationID = 35010}
                PRun(f, "PLoadRecord")
                Assert.Equal(iStock, CInt(PData(f, "objDataSet").Rows(0)("JStockID")))
                Dim sCode = CStr(PData(f, "objDataSet").Rows(0)("JBillCode"))
                Dim g = PData(f, "oGridDS")
                g.Rows.Add(g.NewRow)
                g.Rows(0)("JGoodsID") = PSelect("TGoods", " where JGoodsCode = 'BE-02'").Rows(0)("JID") : g.Rows(0)("JGridQty") = 1D : g.Rows(0)("JGridPrice") = 5D
                Assert.True(CBool(PRun(f, "PSave")))
                Assert.Equal(1, PSelect("VGoodsIOSList", " where JDeptID = 1 and JBillCode = '" & sCode & "'").Rows.Count)
            End Using
        Finally
            ClientPara.iDeptID = iDept
        End Try
    End Sub

    ' 收款单 (1502) from customer 901 against its sale of 60.00: the line takes the sale by its code, the head totals the
    ' line's 40.00, and VPayCollectGrid shows the sale's balance beside it (60.00 before, 20.00 after); an empty one is refused.
    <Fact>
    Public Sub ReceiptAgainstSaleSavedWithItsTotal()
        Assert.True(iCreate = 1, sError)
        Using oTimer = PCloseMessages()
            Dim s As New BasicEdit.PurchSaleBillForm With {.iFunctionID = 1201, .iOperationID = 35010}
            PRun(s, "PLoadRecord")
            PData(s, "objDataSet").Rows(0)("JSupClientID") = 901
            Dim sCode = CStr(PData(s, "objDataSet").Rows(0)("JBillCode"))
            Dim g = PData(s, "oGridDS")
            g.Rows.Add(g.NewRow)
            g.Rows(0)("JGoodsID") = 7 : g.Rows(0)("JGridQty") = 2D : g.Rows(0)("JGridPrice") = 30D
            Assert.True(CBool(PRun(s, "PSave")))
            Dim f As New BasicEdit.PayCollectBillForm With {.iFunctionID = 1502, .iOperationID = 35010}
            PRun(f, "PLoadRecord")
            Assert.False(CBool(PRun(f, "PSave")))
            PData(f, "objDataSet").Rows(0)("JSupClientID") = 901
            PPress(f, "PAdding")
            Dim l = PData(f, "oGridDS").Rows(0)
            l("JBillCode") = sCode : l("JCurClrAmt") = 40D
            Assert.True(CBool(PRun(f, "PSave")))
            Dim h = PSelect("TPayCollectBill", " where JBillType = 1502 and JSupClientID = 901").Rows(0)
            Assert.Equal({40D, 40D}, {CDec(h("JClrAmt")), CDec(h("JBillAmt"))})
            Dim v = PSelect("VPayCollectGrid", " where JBillID = " & CInt(h("JID"))).Rows(0)
            Assert.Equal(sCode, v("JBillCode"))
            Assert.Equal(60D, CDec(v("JBalanceAmt")))
            Assert.Equal(20D, CDec(PSelect("VPSClrBalance", " where JBillCode = '" & sCode & "'").Rows(0)("JClrBalance")))
        End Using
    End Sub

    ' 门店资料 (30903): two shops added at once, one with the parent and type the form gives it and one of type 2 under 总部;
    ' both are saved at once (no endless parent walk), with the branch's TDeptPara rows.
    <Fact>
    Public Sub TwoShopsSavedAtOnce()
        Assert.True(iCreate = 1, sError)
        Dim iDept = ClientPara.iDeptID
        ClientPara.iDeptID = 1
        Try
            Using PCloseMessages()
                Dim f As New BasicEdit.JalnoroShopEdit With {.iFunctionID = 30903}
                PRun(f, "PLoadData")
                PPress(f, "PAdding") : PPress(f, "PAdding")
                Dim t = PData(f, "objDataSet")
                Dim r1 = t.Rows(t.Rows.Count - 2), r2 = t.Rows(t.Rows.Count - 1)
                r1("JClassCode") = "0301" : r1("JClassName") = "一号门店"
                r2("JClassCode") = "0302" : r2("JClassName") = "二号门店" : r2("JParentID") = 1 : r2("JDeptType") = 2
                Assert.True(CBool(PRun(f, "PSave")))
                For Each sName In {"一号门店", "二号门店"}
                    Dim d = PSelect("TDepartment", " where JClassName = '" & sName & "'")
                    Assert.Equal(1, d.Rows.Count)
                    Assert.NotEmpty(PSelect("TDeptPara", " where JDeptID = " & CInt(d.Rows(0)("JID"))).Rows)
                Next
            End Using
        Finally
            ClientPara.iDeptID = iDept
        End Try
    End Sub

    ' A goods item entered in the goods form (30900) with this code (none if empty) and name: the form's save.
    Private Shared Function PSaveGoods(ByVal sCode As String, ByVal sName As String) As Boolean
        Dim f As New BasicEdit.GoodsForm With {.iPoolGoodsID = 30900, .iOperationID = 35010}
        PRun(f, "PLoadRecord")
        If sCode <> "" Then PData(f, "objDataSet").Rows(0)("JGoodsCode") = sCode
        PData(f, "objDataSet").Rows(0)("JGoodsName") = sName
        Return CBool(PRun(f, "PSave"))
    End Function

    ' A goods item with a name but no code is refused before it reaches the server (006's PUpdateChk, message 60018).
    <Fact>
    Public Sub GoodsWithoutCodeRefused()
        Assert.True(iCreate = 1, sError)
        Using PCloseMessages()
            Assert.False(PSaveGoods("", "无编码货品"))
            Assert.Equal(0, PSelect("TGoods", " where JGoodsName = '无编码货品'").Rows.Count)
        End Using
    End Sub

    ' Goods imported from Excel into a bill (006's PImportGoodsByExcel, 001's PSelectGoodsByImportExcel) with new goods
    ' added first: a new item that can't be added (its class cell blank) tells why, not only that its row matched nothing.
    <Fact>
    Public Sub ImportedGoodsThatCannotBeAddedSayWhy()
        Assert.True(iCreate = 1, sError)
        Dim oBill As New DataSet, oGrid As New DataSet, oImport As New DataSet, sRetErrCode = ""
        oBill.Tables.Add("TStockIOBill").Columns.Add("JBIllType", GetType(Integer)) : oBill.Tables(0).Rows.Add(1101)
        oGrid.Tables.Add("VStockIOGrid")
        Dim t = oImport.Tables.Add("Goods")
        For Each s In {"JGoodsCode", "JGoodsName", "JClassID"} : t.Columns.Add(s) : Next
        t.Rows.Add("IMP-01", "导入货品", DBNull.Value)
        CType(ClientShare.UISupportForm.objClientData, ClientData).PImportGoodsByExcel(oBill.Tables(0).Rows(0), oGrid, oImport, sRetErrCode, {"JGoodsCode"}, False, False, False, True, False)
        Assert.Contains("InvalidCastException", sRetErrCode)
    End Sub
End Class
