Imports System.Runtime.Remoting.Messaging
Imports Xunit
Imports ClientDataManage
Imports SystemShare
Imports UserManage

' CFixInfo.xml (006), the function tree, as 007's rights form reads it for each client kind: MELVARIX's
' user management (80105) builds the tree from the file; CALDETRO's (80115) has a fixed tree matched by caption.
<Collection("AStationPara.dat")>
Public Class CFixInfoTests

    ' The middle layer: PSelect of the rights table answers an empty one.
    Private Class FakeServer
        Inherits System.Runtime.Remoting.Proxies.RealProxy
        Sub New()
            MyBase.New(GetType(ITransBasic))
        End Sub
        Public Overrides Function Invoke(m As IMessage) As IMessage
            Dim ds As New DataSet, t = ds.Tables.Add()
            For Each s In {"JUserGroupID", "JFunctionID", "JOperationID"} : t.Columns.Add(s, GetType(Integer)) : Next
            Return New ReturnMessage(ds, Nothing, 0, Nothing, CType(m, IMethodCallMessage))
        End Function
    End Class

    Private Shared Function PLeaves(ByVal n As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return n.Cast(Of TreeNode).SelectMany(Function(x) If(x.Nodes.Count = 0, {x}, PLeaves(x.Nodes)))
    End Function

    <Fact>
    Public Sub RightsTreeOfEachClientOffersOperations()
        Dim oOld = BasicClientData.objTransBasic
        AboutSoftWare.iUserRegCode = "1000012965"
        ClientShare.UISupportForm.objClientData = New ClientData
        UIUser.objClientData = ClientShare.UISupportForm.objClientData
        BasicClientData.objTransBasic = CType(New FakeServer().GetTransparentProxy, ITransBasic)
        Try
            For Each iSend In {80105, 80115}
                Using f As New UserGroupFunctionForm With {.iFunctionID = 80101, .iRecUserOrGroupID = 2, .iSendFuncID = iSend}
                    f.Show()
                    Dim tv = CType(f.Controls.Find("trvItems", True)(0), TreeView), chl = CType(f.Controls.Find("chlJOperationID", True)(0), CheckedListBox)
                    ' every function with rights of its own (the menus 85xxx and browse lists xxxx99 have none) lists operations
                    Dim aBare = PLeaves(tv.Nodes).Where(Function(n)
                                                            tv.SelectedNode = n
                                                            Return chl.Items.Count = 0 AndAlso (iSend = 80115 OrElse CInt(n.Tag) < 85000)
                                                        End Function).Select(Function(n) n.Text)
                    Assert.Empty(aBare)
                    Assert.Contains(If(iSend = 80105, "采购", "凭证"), tv.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                    If iSend = 80115 Then
                        ' a ticked caption gives the function ID that CALDETRO checks (总账 61752, 反结账 80117)
                        For Each n In PLeaves(tv.Nodes).Where(Function(x) x.Text = "总账" Or x.Text = "反结账") : n.Checked = True : Next
                        Dim t = CType(GetType(UIUser).GetField("listDataSet", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), DataSet).Tables(0)
                        Assert.Equal({61752, 80117}, t.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("JFunctionID"))).Distinct.OrderBy(Function(x) x))
                    End If
                End Using
            Next
        Finally
            BasicClientData.objTransBasic = oOld
        End Try
    End Sub
End Class
