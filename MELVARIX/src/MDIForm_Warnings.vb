Imports SystemShare
Imports ClientShare
Imports ClientDataManage
Imports DevExpress.XtraBars

Partial Public Class MDIForm
    Inherits SystemShare.ImeForm

    ''' <summary>
    ''' 按功能表（oMenuParaDT）把 oParentItem 之下有权限的功能逐层加进菜单：有下级的做 BarSubItem，
    ''' 叶子做 BarButtonItem（Id 为功能号），单击经 oBtnItem_ItemClick 到 PEventInterface。
    ''' </summary>
    Private Sub PAddItems(ByVal oParentItem As BarSubItem)
        For Each drCurrent As DataRow In oMenuParaDT.Select("JParentID = " & oParentItem.Id, "JOrderID")
            Dim iJID As Integer = CType(drCurrent.Item("JID"), Integer)
            If oPopedomForm.PPassByPopedom(iJID) Then
                If oMenuParaDT.Select("JParentID = " & iJID).Length > 0 Then
                    oSubSubItem = New BarSubItem
                    oSubSubItem.Caption = drCurrent.Item("JClassName")
                    oSubSubItem.Id = iJID
                    oParentItem.AddItem(oSubSubItem)
                    PAddItems(oSubSubItem)
                Else
                    oBtnItem = New BarButtonItem
                    oBtnItem.Caption = drCurrent.Item("JClassName")
                    oBtnItem.Id = iJID
                    oParentItem.AddItem(oBtnItem)
                    AddHandler oBtnItem.ItemClick, AddressOf oBtnItem_ItemClick
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Brings forward the open child window whose Name equals the mapped function ID and returns
    ''' True; returns False when none matches.
    ''' </summary>
    Private Function PShowHider(ByVal iFuncID As Integer) As Boolean
        Select Case iFuncID
            Case 80057      '仓库查询
                iFuncID = 30101
            Case 80058      '查客户
                iFuncID = 1101
            Case 80059      '查供应商
                iFuncID = 1201
            Case 1000, 20016, 20017, 20018, 20019, 31210, 31215      '快捷管理
                iFuncID = iFuncID & 99
        End Select
        For i As Integer = 0 To Me.MdiChildren.Length - 1
            If Me.MdiChildren(i).Name = CStr(iFuncID) Then
                Me.MdiChildren(i).WindowState = FormWindowState.Normal
                Me.MdiChildren(i).Activate()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Shows one modal dialog per warning row configured for the current user, in row order.
    ''' </summary>
    Private Sub PAutoWarningByCurUser()
        Dim datDataSet As DataSet = objClientData.PSelectByFields("TWarningInform", "JFunctionID", " Where JUserID =" & ClientDataManage.ClientPara.iUserID)
        If datDataSet Is Nothing OrElse datDataSet.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each datRow As DataRow In datDataSet.Tables(0).Rows
            Dim iFunctionID As Integer = Convert.ToInt32(datRow("JFunctionID"))
            If iFunctionID = 31201 Then
                If UISupportForm.GetInstance(31201) Then
                    Dim frmFrom As New ClientShare.EmployeeBrowseForm
                    frmFrom.Name = 31201
                    frmFrom.iFunctionID = 31201
                    frmFrom.iChooseID = 1
                    frmFrom.ShowDialog()
                End If
            ElseIf iFunctionID = 1302 Then
                Dim frmBillFrom As New BasicEdit.WarningBillForm
                frmBillFrom.ShowDialog()
            End If
        Next
    End Sub

    Private Sub PSalePromotion(ByVal iFunctionID As Integer)
        If UISupportForm.GetInstance(iFunctionID) Then
            Dim ofrmUnion As New BasicEdit.SalePromotionBill
            ofrmUnion.Name = iFunctionID
            ofrmUnion.iOperationID = CommonMethod.EnumOprNo.iQuery
            ofrmUnion.iFunctionID = iFunctionID
            ofrmUnion.MdiParent = Me
            ofrmUnion.Show()
        End If
    End Sub

    Private Sub POpenBillQueryConditionForm(ByVal iFunID As Integer)
        Dim frmFrom As New ClientShare.TSBillQueryConditionForm
        frmFrom.iFunctionID = iFunID
        frmFrom.iBillFunctionID = iFunID
        frmFrom.ShowDialog()
    End Sub

End Class
