Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports ClientDataManage

' The written bases (ClientShare, BasicEdit, AccEdit) as a user meets them: rights per operation, bill amounts,
' yes/no flags, new rows, department parameters, typed fields; against a new account set with the middle layer
' in-process. Needs PostgreSQL with role sa / password sa.
Public Class BasesTests
    Private Shared ReadOnly oServer As SqlServerStandIn.TdsServer = TestServer.PStartStandIn()
    Private Shared ReadOnly iCreate As Integer
    Private Shared ReadOnly sError As String = ""

    Shared Sub New()
        iCreate = TestServer.PCreateAccountSet("MELVARIX9920", sError)
        BasicClientData.objTransBasic = New DataAccess.TransBasic
        BasicClientData.objTransData = New DataAccess.TransData
        BasicClientData.objTransBill = New DataAccess.TransBill
        BasicClientData.objTransOnlyBill = New DataAccess.TransOnlyBill
        BasicClientData.objQueryData = New DataAccess.QueryData
        SystemShare.ServerMangBasic.iUserCount = 3
        BasicClientData.iDALPara = {9920, DataAccess.MiddleLayerPara.iClientVer, 1, 0, 0, 0}
        ClientShare.UISupportForm.objClientData = New ClientData
    End Sub

    Private Shared bAnswerYes As Boolean

    ' Message boxes are closed (or answered 是 where bAnswerYes is set) and their texts kept, so that a test sees which message was shown.
    Private Shared Function PCloseMessages(Optional ByVal lTexts As List(Of String) = Nothing) As IDisposable
        Dim oTimer As New Timer With {.Interval = 500}
        AddHandler oTimer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray
                                        If lTexts IsNot Nothing Then lTexts.Add(String.Join(" ", f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))))
                                        If bAnswerYes Then f.DialogResult = DialogResult.Yes Else f.Close()
                                    Next
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function


    ' A toolbar button clicked as the user clicks it (through the base's toolbar handler).
    Private Shared Sub PClick(ByVal oForm As ClientShare.UISupportForm, ByVal sTag As String)
        Dim oButton = CType(GetType(ClientShare.UISupportForm).GetProperty("tlbUISupport", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm), ToolBar).Buttons.Cast(Of ToolBarButton).First(Function(b) CStr(b.Tag) = sTag)
        GetType(ClientShare.UISupportForm).GetMethod("tlbUISupport_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, {oForm, New ToolBarButtonClickEventArgs(oButton)})
    End Sub

    ' A purchase bill of one line, quantity 3 at 12.5, entered as a user enters it: the amounts are the form's.
    Private Shared Function PSavePurchaseBill(ByVal iBillType As Integer) As Integer
        Dim f As New BasicEdit.PurchSaleBillForm With {.iFunctionID = iBillType, .iOperationID = 35010}
        PRun(f, "PLoadRecord")
        Dim g = PData(f, "oGridDS")
        g.Rows.Add(g.NewRow)
        g.Rows(0)("JGoodsID") = 7 : g.Rows(0)("JGridQty") = 3D : g.Rows(0)("JGridPrice") = 12.5D
        Assert.True(CBool(PRun(f, "PSave")))
        Return CInt(PSelect("TStockIOBill", " where JBillCode = '" & CStr(PData(f, "objDataSet").Rows(0)("JBillCode")) & "'").Rows(0)("JID"))
    End Function

    <Fact>
    Public Sub BillAmountsComputedFromItsLines()
        Assert.True(iCreate = 1, sError)
        Using PCloseMessages()
            Dim iID = PSavePurchaseBill(1101)
            Assert.Equal(37.5D, CDec(PSelect("TStockIOGrid", " where JBillID = " & iID).Rows(0)("JGridAmt")))
            Assert.Equal(37.5D, CDec(PSelect("TStockIOBill", " where JID = " & iID).Rows(0)("JBillAmt")))
        End Using
    End Sub

    ' A user without 删除 (35030) on 1101 is refused in the bill list (110199) with 60091; the administrator deletes.
    <Fact>
    Public Sub DeleteRefusedWithoutTheRight()
        Assert.True(iCreate = 1, sError)
        Dim lTexts As New List(Of String)
        Using PCloseMessages(lTexts)
            Dim iID = PSavePurchaseBill(1101)
            Dim f As New BasicEdit.BillBrowseForm With {.iFunctionID = 110199, .sVSelectCondition = " where JID = " & iID}
            f.PFlashListBox()
            Dim flg = CType(GetType(ClientShare.BrowseListForm).GetProperty("flgBrowse", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), C1.Win.C1FlexGrid.C1FlexGrid)
            flg.Row = flg.Rows.Fixed
            Dim iUser = ClientPara.iUserID
            ClientPara.iUserID = 99
            Try
                PClick(f, "PDelete")
            Finally
                ClientPara.iUserID = iUser
            End Try
            Application.DoEvents() : Threading.Thread.Sleep(700) : Application.DoEvents()
            Assert.Equal(1, PSelect("TStockIOBill", " where JID = " & iID).Rows.Count)
            Assert.Contains(lTexts, Function(s) s.Contains("没有此项操作权限"))
            ClientPara.iUserID = 1 : bAnswerYes = True
            Try
                PClick(f, "PDelete")
            Finally
                bAnswerYes = False
            End Try
            Assert.Equal(0, PSelect("TStockIOBill", " where JID = " & iID).Rows.Count)
        End Using
    End Sub

    ' A user saved with 数量金额权限 reads back as the code tests it (objRow("JQtyAmtManage") = True).
    <Fact>
    Public Sub UserFlagReadBackAsTrue()
        Assert.True(iCreate = 1, sError)
        Dim ds = ClientShare.UISupportForm.objClientData.PSelect("TUser", " where JID = 1")
        ds.Tables(0).Rows(0)("JQtyAmtManage") = True
        Assert.True(ClientShare.UISupportForm.objClientData.PUpdate(ds))
        Dim r = PSelect("TUser", " where JID = 1").Rows(0)
        Assert.True(r("JQtyAmtManage") = True)
    End Sub

End Class
