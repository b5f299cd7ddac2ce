''' <summary>
''' 凭证（1701；1720 为集团抵销分录）：表头 TAccBill（日期、凭证类别、凭证号、附单据数）与分录 TAccGrid，
''' 借贷平衡才经 AccData.PUpdateAccBill 保存。iRecJID 为 0 时新增，否则打开该凭证（由凭证浏览传入）。
''' </summary>
Public Class AccBill
    Inherits AccGridForm

    Public oAccBillBrowse As Object
    Private oBillDS As DataSet
    Private dtpDate As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 110}
    Private cmbClass As ComboBox
    Private txtCode As New TextBox With {.Width = 60}
    Private nudPages As New NumericUpDown With {.Width = 50}

    Public Sub New()
        MyBase.New()
        Text = "记账凭证"
        sButtons = New String() {"PAdding", "PDeleteLine", "PSave", "PClear", "PExcel", "PExit"}
    End Sub

    Private ReadOnly Property sBillTable() As String
        Get
            Return IIf(iFuncID = 1720, "TAccGroupBill", "TAccBill")
        End Get
    End Property

    Protected Overrides Sub PInit()
        If iFuncID = 0 Then iFuncID = iFunctionID
        If iFuncID = 1720 Then Text = "抵销分录"
        pnlPara.Controls.Add(New Label With {.Text = "日期", .AutoSize = True, .Padding = New Padding(0, 6, 0, 0)})
        pnlPara.Controls.Add(dtpDate)
        cmbClass = PAddCombo("凭证类别", "TAccBillClass", "", "JClassName")
        pnlPara.Controls.Add(New Label With {.Text = "凭证号", .AutoSize = True, .Padding = New Padding(0, 6, 0, 0)})
        pnlPara.Controls.Add(txtCode)
        pnlPara.Controls.Add(New Label With {.Text = "附单据", .AutoSize = True, .Padding = New Padding(0, 6, 0, 0)})
        pnlPara.Controls.Add(nudPages)
        AddHandler cmbClass.SelectionChangeCommitted, AddressOf PNewCode
    End Sub

    Protected Overrides Sub PLoadData()
        oBillDS = objClientData.PSelect(sBillTable, " where JID = " & iRecJID)
        sVTableName = Replace(sBillTable, "Bill", "Grid")
        sVSelectCondition = " where JBillID = " & iRecJID
        MyBase.PLoadData()
        If objDataSet Is Nothing OrElse oBillDS Is Nothing Then Exit Sub
        PHideCols("JBillID", "JUseID")
        PSetMap("JAccID", "VAccount", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode", "JAccName")
        If oBillDS.Tables(0).Rows.Count > 0 Then
            Dim oRow As DataRow = oBillDS.Tables(0).Rows(0)
            dtpDate.Value = oRow("JBillDate")
            cmbClass.SelectedValue = oRow("JBillType")
            txtCode.Text = oRow("JBillCode").ToString
            nudPages.Value = oRow("JClipPages")
        Else
            dtpDate.Value = Today
            PNewCode(Nothing, Nothing)
        End If
    End Sub

    Private Sub PNewCode(ByVal sender As Object, ByVal e As EventArgs)
        If iRecJID = 0 AndAlso cmbClass.SelectedValue IsNot Nothing Then
            txtCode.Text = oAccData.PGetAccBillCode(ClientPara.iDeptID, dtpDate.Value.Month, cmbClass.SelectedValue, dtpDate.Value.Year)
        End If
    End Sub

    Protected Overrides Function PSave() As Boolean
        If oBillDS Is Nothing OrElse cmbClass.SelectedValue Is Nothing Then Return False
        Dim dDebit, dCredit As Decimal
        For Each oGrid As DataRow In objDataSet.Tables(0).Select("", "", DataViewRowState.CurrentRows)
            dDebit += Val(oGrid("JDebitAmt").ToString)
            dCredit += Val(oGrid("JCreditAmt").ToString)
        Next
        If dDebit <> dCredit OrElse dDebit = 0 Then
            objMsg.PShowMsgFrom("提示", "借贷不平衡，不能保存！")
            Return False
        End If
        Dim oRow As DataRow
        If oBillDS.Tables(0).Rows.Count = 0 Then
            oRow = oBillDS.Tables(0).NewRow
            objSystemLogic.PClearRows(oRow, 0)
            oRow("JDeptID") = ClientPara.iDeptID
            oRow("JMakerID") = 0 ' 记账人：记账（AccData.PChargeAccount）写入，反记账清除
            oRow("JInputrID") = ClientPara.iUserID
            oRow("JChkrID") = 0
            oRow("JCashierID") = 0
            oRow("JUseID") = 0
            oRow("JAutoBillID") = 0
            oBillDS.Tables(0).Rows.Add(oRow)
        Else
            oRow = oBillDS.Tables(0).Rows(0)
        End If
        oRow("JBillDate") = dtpDate.Value.Date
        oRow("JBillType") = cmbClass.SelectedValue
        oRow("JBillCode") = CInt(Val(txtCode.Text))
        oRow("JClipPages") = CInt(nudPages.Value)
        If Not oAccData.PUpdateAccBill(oBillDS, objDataSet, iRecJID > 0) Then Return False
        If iRecJID = 0 Then iRecJID = oAccData.iVID
        If oAccBillBrowse IsNot Nothing Then oAccBillBrowse.PFlashListBox()
        objMsg.PMsgIDFromXml(60020)
        Return True
    End Function

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) = "PClear" Then
            iRecJID = 0
            PLoadData()
        Else
            MyBase.tlbUISupport_ButtonClick(sender, e)
        End If
    End Sub

    ' 由凭证浏览打开时未登记
    Protected Overrides Function PInstanceID() As Integer
        Return IIf(oAccBillBrowse Is Nothing, iFuncID, 0)
    End Function

End Class

''' <summary>
''' 凭证浏览（iFuncID 1701/1720）：本机构当期的凭证。操作号 35040 审核、35045 出纳签字（再按一次取消），
''' 35060 只查询；单据按钮或双击打开配对的凭证窗体 oAccBillEdit，删除经 AccData.PDeleteAccBill。
''' </summary>
Public Class AccBillBrowse
    Inherits AccGridForm

    Public oAccBillEdit As Object

    Public Sub New()
        MyBase.New()
        Text = "凭证查询"
        flgAcc.AllowEditing = False
    End Sub

    Protected Overrides Sub PInit()
        sVTableName = IIf(iFuncID = 1720, "TAccGroupBill", "VAccBill")
        sVSelectCondition = " where JDeptID = " & ClientPara.iDeptID & " and JBillDate >= '" & ClientPara.iCurYear & "-" & ClientPara.iCurMonth & "-1' order by JBillDate, JBillCode"
        Select Case iOperationID
            Case 35040
                Text = "凭证审核"
                tbbPChkBill.Text = "审核"
            Case 35045
                Text = "出纳签字"
                tbbPChkBill.Text = "签字"
        End Select
        sButtons = New String() {"PBill", "PDelete", "PSeek", "PExcel", "PExit"}
        If iOperationID <> 35060 Then sButtons = New String() {"PBill", "PChkBill", "PDelete", "PSeek", "PExcel", "PExit"}
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) = "PDelete" Then
            If PCurrentRow() IsNot Nothing AndAlso oAccData.PDeleteAccBill(PCurrentRow("JID")) Then PLoadData()
        Else
            MyBase.tlbUISupport_ButtonClick(sender, e)
        End If
    End Sub

    Protected Overrides Sub PRun(ByVal sTag As String)
        Dim oRow As DataRow = PCurrentRow()
        If oRow Is Nothing Then Exit Sub
        If sTag = "PBill" Then
            oAccBillEdit.iFuncID = iFuncID
            oAccBillEdit.iRecJID = oRow("JID")
            If oAccBillEdit.Created Then oAccBillEdit.PFlashListBox()
            oAccBillEdit.ShowDialog(Me)
            Exit Sub
        End If
        ' 审核、签字写入当前操作员，已有则取消
        Dim sField As String = IIf(iOperationID = 35045, "JCashierID", "JChkrID")
        Dim oBillDS As DataSet = objClientData.PSelect(Replace(sVTableName, "VAccBill", "TAccBill"), " where JID = " & oRow("JID"))
        If oBillDS Is Nothing OrElse oBillDS.Tables(0).Rows.Count = 0 Then Exit Sub
        oBillDS.Tables(0).Rows(0)(sField) = IIf(oBillDS.Tables(0).Rows(0)(sField) > 0, 0, ClientPara.iUserID)
        If objClientData.PUpdate(oBillDS) Then PLoadData()
    End Sub

    Private Sub flgAcc_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles flgAcc.DoubleClick
        PRun("PBill")
    End Sub

End Class

''' <summary>凭证打印（1701，35050）：当期凭证的分录清单，预览、打印表格。</summary>
Public Class AccSeekForm
    Inherits AccGridForm

    Public Sub New()
        MyBase.New()
        Text = "凭证打印"
        flgAcc.AllowEditing = False
        sButtons = New String() {"PPreview", "PPrint", "PSeek", "PExcel", "PExit"}
    End Sub

    Protected Overrides Sub PInit()
        sVTableName = "VAccGrid"
        sVSelectCondition = " where JBillID in (select JID from TAccBill where JDeptID = " & ClientPara.iDeptID & " and JBillDate >= '" & ClientPara.iCurYear & "-" & ClientPara.iCurMonth & "-1') order by JBillID"
    End Sub

    Protected Overrides Sub PRun(ByVal sTag As String)
        flgAcc.PrintParameters.PrintDocument.Print()
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) = "PPreview" Then
            flgAcc.PrintParameters.PrintPreviewDialog.ShowDialog(Me)
        Else
            MyBase.tlbUISupport_ButtonClick(sender, e)
        End If
    End Sub

End Class
