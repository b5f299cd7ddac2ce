''' <summary>
''' 单据（或一条基础资料记录）的编辑窗体：表头 sVTableName 的一行以字段列表显示在 pnlHead，
''' 明细 sGridTableName 显示在表格 flgGrid（按 JBillID 关联表头 JID）。
''' iOperationID 35010 为新增（新单按 TBillInfo.JCode + 部门 + 年月 + 流水号取单号），35020 按 iRecJID（或 iJVID）读出修改。
''' 保存：有单号、明细的单据经 PUpdateBill，无单号的表头加明细经 PUpdate2，只有表头的单据经 PUpdateOnlyBill，
''' 基础资料（bBill = False）经 PUpdate。
''' 每次显示都重新读出，所以浏览窗体可以用 ShowDialog 反复打开同一个实例。
''' </summary>
Public Class BillEditForm
    Inherits UISupportForm

#Region " 调用者设置的变量 "
    Public bStandard As Boolean
    Public bMemSys As Boolean
    Public bReadOnly As Boolean
    Public iChooseID As Integer
    Public iChooseType As Integer
    Public iRecJID As Integer
    Public iJVID As Integer
    Public iSeleID As Integer
    Public iFunID As Integer
    Public iPurchSaleMethod As Integer
    Public iSendFunctionID As Integer
#End Region

    Public sGridTableName As String = ""
    ' False：基础资料记录，不取单号，经 PUpdate 保存
    Protected bBill As Boolean = True
    Protected oGridDS As DataSet
    ' 新记录的固定字段值（不显示）
    Protected oNewValues As New Hashtable
    Protected WithEvents pnlHead As New FlowLayoutPanel
    Protected WithEvents flgGrid As New C1FlexGrid

    Public Sub New()
        MyBase.New()
        pnlHead.Dock = DockStyle.Top
        pnlHead.AutoScroll = True
        pnlHead.Height = 110
        flgGrid.Dock = DockStyle.Fill
        Controls.Add(pnlHead)
        Controls.SetChildIndex(pnlHead, 0)
        Controls.Add(flgGrid)
        Controls.SetChildIndex(flgGrid, 0)
        BasicGridForm.PShowButtons(tlbUISupport, "PSave", "PClear", "PAdding", "PDeleteLine", "PExcel", "PExit")
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then PLoadRecord()
    End Sub

    ''' <summary>读出（或新建）表头与明细并显示。</summary>
    Protected Overridable Sub PLoadRecord()
        ' 浏览窗体传来的是浏览功能号（如 130199）
        If iFunctionID > 9999 AndAlso iFunctionID Mod 100 = 99 Then iFunctionID \= 100
        If iJVID > 0 Then iRecJID = iJVID
        Dim iID As Integer = IIf(iOperationID = 35020, iRecJID, 0)
        objDataSet = objClientData.PSelect(sVTableName, " where JID = " & iID)
        If objDataSet Is Nothing Then Exit Sub
        If iID = 0 Then
            Dim oRow As DataRow = objDataSet.Tables(0).NewRow
            Dim oValues As New Hashtable
            oValues("JBillType") = iFunctionID
            oValues("JBillDate") = Today
            oValues("JDeptID") = ClientPara.iDeptID
            oValues("JInputrID") = ClientPara.iUserID
            If bBill AndAlso oRow.Table.Columns.Contains("JBillCode") Then oValues("JBillCode") = PNewBillCode(Today, ClientPara.iDeptID)
            If iPurchSaleMethod > 0 Then oValues("JPurchSaleMethod") = iPurchSaleMethod
            If bBill AndAlso oRow.Table.Columns.Contains("JStockID") Then oValues("JStockID") = PDeptStockID(ClientPara.iDeptID)
            For Each sKey As String In oNewValues.Keys
                oValues(sKey) = oNewValues(sKey)
            Next
            BasicGridForm.PFillNewRow(oRow, oValues)
            objDataSet.Tables(0).Rows.Add(oRow)
        End If
        PBindHead(objDataSet.Tables(0))
        flgGrid.Visible = sGridTableName <> ""
        pnlHead.Dock = IIf(sGridTableName <> "", DockStyle.Top, DockStyle.Fill)
        If sGridTableName <> "" Then
            oGridDS = objClientData.PSelect(sGridTableName, " where JBillID = " & iID)
            If oGridDS Is Nothing Then Exit Sub
            flgGrid.SetDataBinding(oGridDS, oGridDS.Tables(0).TableName)
            AddHandler oGridDS.Tables(0).ColumnChanged, AddressOf PGridColumnChanged
            For Each sCol As String In New String() {"JID", "JBillID"}
                If flgGrid.Cols.Contains(sCol) Then flgGrid.Cols(sCol).Visible = False
            Next
        End If
        tbbPSave.Visible = Not bReadOnly
        tbbPAdding.Visible = sGridTableName <> "" AndAlso Not bReadOnly
        tbbPDeleteLine.Visible = tbbPAdding.Visible
    End Sub

    ''' <summary>标题与表头、明细表名。</summary>
    Protected Sub PSetTables(ByVal sTitle As String, ByVal sHeadTable As String, ByVal sGridTable As String)
        Text = sTitle
        sVTableName = sHeadTable
        sGridTableName = sGridTable
    End Sub

    ''' <summary>表头每个字段一个标签加文本框，绑定到表的第一行。</summary>
    Private Sub PBindHead(ByVal oTable As DataTable)
        pnlHead.SuspendLayout()
        pnlHead.Controls.Clear()
        For Each oCol As DataColumn In oTable.Columns
            If oCol.ColumnName = "JID" OrElse oNewValues.ContainsKey(oCol.ColumnName) Then Continue For
            ' 二进制字段（如 JExcelInfo）不能以文本框编辑，不显示
            If oCol.DataType Is GetType(Byte()) Then Continue For
            Dim lblField As New Label With {.Text = oCol.Caption, .Width = 100, .TextAlign = ContentAlignment.MiddleRight}
            Dim txtField As New TextBox With {.Width = 140, .Name = "txt" & oCol.ColumnName}
            txtField.ReadOnly = bReadOnly OrElse oCol.ColumnName = "JBillCode" OrElse oCol.ColumnName = "JBillType"
            ' 非字符字段（数值、日期）在离开（校验）时才写回：打了一半的值转换不了；转换不了的值提示 60125 并留在该字段
            Dim bTyped As Boolean = oCol.DataType IsNot GetType(String)
            If bTyped Then AddHandler txtField.Validating, AddressOf PCheckTyped
            Dim oBinding As New Binding("Text", oTable, oCol.ColumnName, True, IIf(bTyped, DataSourceUpdateMode.OnValidation, DataSourceUpdateMode.OnPropertyChanged), "")
            If oCol.DataType Is GetType(String) Then oBinding.DataSourceNullValue = ""
            If bTyped Then AddHandler oBinding.Parse, AddressOf PParseTyped
            ' 空的日期框写回 DBNull（Mono 的绑定把空文本转换为 0001-01-01）
            If oCol.DataType Is GetType(Date) Then AddHandler oBinding.Parse, Sub(s As Object, e As ConvertEventArgs) If "".Equals(e.Value) Then e.Value = DBNull.Value
            txtField.DataBindings.Add(oBinding)
            ' Tab 键按显示顺序走过各字段
            Dim pnlField As New Panel With {.Size = New Size(250, 24), .TabIndex = pnlHead.Controls.Count}
            lblField.TabStop = False
            txtField.Left = 104
            pnlField.Controls.Add(lblField)
            pnlField.Controls.Add(txtField)
            pnlHead.Controls.Add(pnlField)
        Next
        pnlHead.ResumeLayout()
    End Sub

    ''' <summary>数值、日期字段的文本转换不了字段类型时提示 60125（数据类型不能转换），焦点留在该字段。</summary>
    Private Sub PCheckTyped(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim txtField As TextBox = sender
        If PConvertible(txtField.Text, txtField.DataBindings(0)) Then Exit Sub
        objMsg.PMsgIDFromXml(60125)
        e.Cancel = True
        ' 消息框关闭后焦点回到该字段（Mono 在消息框关闭后把焦点交给要去的控件）
        BeginInvoke(New MethodInvoker(Sub() txtField.Focus()))
    End Sub

    ' 转换不了的文本不写回（字段保持原值），不抛出异常
    Private Sub PParseTyped(ByVal sender As Object, ByVal e As ConvertEventArgs)
        Dim oBinding As Binding = sender
        If Not PConvertible(CStr(e.Value), oBinding) Then e.Value = objDataSet.Tables(0).Rows(0)(oBinding.BindingMemberInfo.BindingField)
    End Sub

    Private Function PConvertible(ByVal sText As String, ByVal oBinding As Binding) As Boolean
        If sText = "" Then Return True
        Try
            Convert.ChangeType(sText, objDataSet.Tables(0).Columns(oBinding.BindingMemberInfo.BindingField).DataType)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>新单号：TBillInfo.JCode + 3 位部门 + 年月（yyMM）+ "-" + 6 位流水（TBillNumber.JBillLastNO + 1）。</summary>
    Protected Function PNewBillCode(ByVal dDate As Date, ByVal iDeptID As Integer) As String
        Dim sCode As String = ""
        Dim iNO As Integer = 0
        Dim oDS As DataSet = objClientData.PSelectByFields("TBillInfo", "JCode", " where JID = " & iFunctionID)
        If oDS IsNot Nothing AndAlso oDS.Tables(0).Rows.Count > 0 Then sCode = oDS.Tables(0).Rows(0)("JCode").ToString
        oDS = objClientData.PSelectByFields("TBillNumber", "JBillLastNO", " where JDeptID = " & iDeptID & " and JBillInfoID = " & iFunctionID & _
                                            " and JMonthNO = " & dDate.Month & " and JYear = " & dDate.Year)
        If oDS IsNot Nothing AndAlso oDS.Tables(0).Rows.Count > 0 Then iNO = CInt(oDS.Tables(0).Rows(0)(0))
        Return sCode & Format(iDeptID, "000") & Format(dDate, "yyMM") & "-" & Format(iNO + 1, "000000")
    End Function

    ''' <summary>部门的默认仓库（TStock.JDefault），没有标为默认的取部门的第一个仓库；部门没有仓库时为 0。</summary>
    Protected Function PDeptStockID(ByVal iDeptID As Integer) As Integer
        Dim oDS As DataSet = objClientData.PSelect("TStock", " where JDeptID = " & iDeptID & " order by JID")
        If oDS Is Nothing OrElse oDS.Tables(0).Rows.Count = 0 Then Return 0
        Dim oDefault() As DataRow = oDS.Tables(0).Select("JDefault = True")
        Return CInt(IIf(oDefault.Length > 0, oDefault, oDS.Tables(0).Select())(0)("JID"))
    End Function

    ''' <summary>录入数量、单价时按中间层的规则算出金额 JGridAmt = 数量 × 单价（价格小数位），单据金额 JBillAmt 为明细金额之和。</summary>
    Private Sub PGridColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        If e.Column.ColumnName <> "JGridQty" AndAlso e.Column.ColumnName <> "JGridPrice" Then Exit Sub
        PCalcAmt(e.Row)
        PCalcBillAmt()
    End Sub

    Private Sub PCalcAmt(ByVal oRow As DataRow)
        If oRow.RowState = DataRowState.Deleted OrElse Not oRow.Table.Columns.Contains("JGridAmt") Then Exit Sub
        If Not oRow.Table.Columns.Contains("JGridQty") OrElse Not oRow.Table.Columns.Contains("JGridPrice") Then Exit Sub
        If IsDBNull(oRow("JGridQty")) OrElse IsDBNull(oRow("JGridPrice")) Then Exit Sub
        oRow("JGridAmt") = Format(oRow("JGridQty") * oRow("JGridPrice"), ClientPara.sPriceDecBit)
    End Sub

    Private Sub PCalcBillAmt()
        If oGridDS Is Nothing OrElse objDataSet Is Nothing OrElse objDataSet.Tables(0).Rows.Count = 0 Then Exit Sub
        If Not objDataSet.Tables(0).Columns.Contains("JBillAmt") OrElse Not oGridDS.Tables(0).Columns.Contains("JGridAmt") Then Exit Sub
        objDataSet.Tables(0).Rows(0)("JBillAmt") = objSystemLogic.PSum(oGridDS.Tables(0).DefaultView, "JGridAmt")
        ' 表头的金额框重新读出（写入行的值不会通知到绑定的框）
        For Each txtAmt As Control In pnlHead.Controls.Find("txtJBillAmt", True)
            txtAmt.DataBindings(0).ReadValue()
        Next
    End Sub

    ''' <summary>保存表头与明细。</summary>
    Protected Overridable Function PSave() As Boolean
        If Not ValidateChildren() Then Return False
        If oGridDS IsNot Nothing AndAlso sGridTableName <> "" Then
            For Each oRow As DataRow In oGridDS.Tables(0).Rows
                PCalcAmt(oRow)
            Next
            PCalcBillAmt()
        End If
        BindingContext(objDataSet.Tables(0)).EndCurrentEdit()
        Dim bSaved As Boolean
        If Not bBill Then
            bSaved = objClientData.PUpdate(objDataSet)
        ElseIf sGridTableName = "" Then
            bSaved = objClientData.PUpdateOnlyBill(objDataSet)
        ElseIf objDataSet.Tables(0).Columns.Contains("JBillCode") Then
            bSaved = objClientData.PUpdateBill(objDataSet, oGridDS, False, iOperationID)
        Else
            bSaved = objClientData.PUpdate2(objDataSet, oGridDS)
        End If
        Return bSaved
    End Function

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        Select Case CStr(e.Button.Tag)
            Case "PSave"
                If objDataSet Is Nothing OrElse Not PSave() Then Exit Sub
                objMsg.PMsgIDFromXml(60020)
                If Modal Then
                    Close()
                Else
                    PClearToNew()
                End If
            Case "PClear"
                PClearToNew()
            Case "PAdding"
                If oGridDS Is Nothing OrElse sGridTableName = "" Then Exit Sub
                Dim oRow As DataRow = oGridDS.Tables(0).NewRow
                BasicGridForm.PFillNewRow(oRow, New Hashtable)
                oGridDS.Tables(0).Rows.Add(oRow)
            Case "PDeleteLine"
                Dim oRow As DataRow = BasicGridForm.PCurrentRow(flgGrid)
                If oRow IsNot Nothing Then oRow.Delete()
                PCalcBillAmt()
            Case Else
                MyBase.tlbUISupport_ButtonClick(sender, e)
        End Select
    End Sub

    ''' <summary>清成一张新单。</summary>
    Protected Sub PClearToNew()
        iOperationID = 35010
        iRecJID = 0
        iJVID = 0
        PLoadRecord()
    End Sub

    ' 增行属于正在录入的单据；保存按打开时的操作（35010 新增、35020 修改）检查权限
    Protected Overrides Function PChkOperation(ByVal sTag As String) As Boolean
        If sTag = "PAdding" Then Return True
        If sTag = "PSave" Then Return MyBase.PChkOperation(IIf(iOperationID = 35020, "PModify", "PAdding"))
        Return MyBase.PChkOperation(sTag)
    End Function

    Private Sub BillEditForm_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        If IsNumeric(Name) Then DelInstance(CInt(Name))
    End Sub

End Class

''' <summary>基础资料的一条记录（货品、往来单位、职员……）：不取单号，经 PUpdate 保存。</summary>
Public Class RecordEditForm
    Inherits BillEditForm

    Public Sub New()
        MyBase.New()
        bBill = False
        BasicGridForm.PShowButtons(tlbUISupport, "PSave", "PClear", "PExit")
    End Sub

End Class
