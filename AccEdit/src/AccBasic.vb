''' <summary>凭证类别（33520）：TAccBillClass。</summary>
Public Class AccBillClass
    Inherits AccGridForm

    Protected Overrides Sub PInit()
        Text = "凭证类别"
        sVTableName = "TAccBillClass"
    End Sub

    Protected Overrides Sub PSetCols()
        PSetTextMap("JNoPresenID", "0=无限制", "1=借方必有", "2=贷方必有")
    End Sub

End Class

''' <summary>摘要内容（31120）：TAccMemo。</summary>
Public Class AccMemoForm
    Inherits AccGridForm

    Protected Overrides Sub PInit()
        Text = "摘要内容"
        sVTableName = "TAccMemo"
    End Sub

End Class

''' <summary>
''' 单据转凭证对应科目（iFunctionID：306000 货品分类、307100 现金银行、306100 收支项目、301600 出入库类型、
''' 120701 零售收款方式；其余如固定资产 307200、待摊费用 307300、其他项目 217100 直接编辑 TAccForBillTrans）。
''' 对应视图列出本机构的项目及已设科目，保存时写入 TAccForBillTrans。
''' </summary>
Public Class AccForBillFrom
    Inherits AccGridForm

    Protected Overrides Sub PInit()
        Text = "单据转凭证对应科目设置"
        sButtons = New String() {"PSave", "PSeek", "PExcel", "PExit"}
        Select Case iFunctionID
            Case 306000 : sVTableName = "VAccForGoodsClass"
            Case 307100 : sVTableName = "VAccForBank"
            Case 306100 : sVTableName = "VAccForIncomeExpenses"
            Case 301600 : sVTableName = "VAccForInOutType"
            Case 120701 : sVTableName = "VAccForPosSettlement"
            Case Else
                sVTableName = "TAccForBillTrans"
                oNewValues("JFunctionID") = iFunctionID
                oNewValues("JDeptID") = ClientPara.iDeptID
                sButtons = New String() {"PAdding", "PDeleteLine", "PSave", "PSeek", "PExcel", "PExit"}
        End Select
        sVSelectCondition = " where JDeptID = " & ClientPara.iDeptID
        If sVTableName = "TAccForBillTrans" Then sVSelectCondition &= " and JFunctionID = " & iFunctionID
    End Sub

    Protected Overrides Sub PSetCols()
        For Each sCol As String In New String() {"JAccID", "JAccID2", "JAccID3", "JAccID4", "JAccID5", "JAccID6"}
            PSetMap(sCol, "VAccount", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode", "JAccName")
        Next
        PHideCols("JDeptID", "JFunctionID", "JItemID")
    End Sub

    Protected Overrides Function PSave() As Boolean
        If sVTableName = "TAccForBillTrans" Then Return MyBase.PSave()
        ' 视图中改过的行写入 TAccForBillTrans（按机构、功能号、项目找原有的行）
        Dim oTransDS As DataSet = objClientData.PSelect("TAccForBillTrans", " where JDeptID = " & ClientPara.iDeptID)
        If oTransDS Is Nothing Then Return False
        For Each oRow As DataRow In objDataSet.Tables(0).Select("", "", DataViewRowState.ModifiedCurrent)
            Dim oTrans() As DataRow = oTransDS.Tables(0).Select("JFunctionID = " & oRow("JFunctionID") & " and JItemID = " & oRow("JItemID"))
            Dim oNew As DataRow = IIf(oTrans.Length > 0, oTrans(0), Nothing)
            If oNew Is Nothing Then
                oNew = oTransDS.Tables(0).NewRow
                oNew("JDeptID") = ClientPara.iDeptID
                oNew("JFunctionID") = oRow("JFunctionID")
                oNew("JItemID") = oRow("JItemID")
                oNew("JItemName") = oRow("JItemName")
                oTransDS.Tables(0).Rows.Add(oNew)
            End If
            For Each oCol As DataColumn In objDataSet.Tables(0).Columns
                If oCol.ColumnName.StartsWith("JAccID") AndAlso oNew.Table.Columns.Contains(oCol.ColumnName) Then oNew(oCol.ColumnName) = oRow(oCol)
            Next
        Next
        If oTransDS.GetChanges Is Nothing OrElse Not objClientData.PUpdate(oTransDS) Then Return False
        objMsg.PMsgIDFromXml(60020)
        Return True
    End Function

End Class

''' <summary>
''' 会计科目编辑：配对的科目浏览 accbrowse（ClientShare.AccBrowse）以 iOperationID 35010 新增、35020 修改 iRecJID 打开。
''' </summary>
Public Class Account
    Inherits AccGridForm

    Public accbrowse As Object

    Public Sub New()
        MyBase.New()
        Text = "会计科目"
        sButtons = New String() {"PSave", "PExit"}
    End Sub

    Protected Overrides Sub PLoadData()
        sVTableName = "TAccount"
        If iOperationID = 35010 Then iRecJID = 0
        sVSelectCondition = " where JID = " & iRecJID
        MyBase.PLoadData()
        If objDataSet Is Nothing Then Exit Sub
        If iOperationID = 35010 Then
            oNewValues("JDeptID") = accbrowse.iDeptID
            PAddRow()
        End If
        PHideCols("JDeptID", "JAncestralID")
        PSetMap("JParentID", "TAccount", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode", "JAccName")
        PSetTextMap("JDCID", "1=借", "-1=贷")
        PSetTextMap("JClassID", "1=资产", "2=负债", "3=权益", "4=成本", "5=损益")
    End Sub

    Protected Overrides Function PSave() As Boolean
        If objDataSet IsNot Nothing AndAlso objDataSet.Tables(0).Rows.Count > 0 Then PSetParent(objDataSet.Tables(0).Rows(0))
        If Not MyBase.PSave() Then Return False
        Close()
        Return True
    End Function

    ' 未指定上级的科目取编码所示的上级：同机构（或公共）科目中编码为本科目编码前缀的最长者，顶层为 0
    Private Sub PSetParent(ByVal oRow As DataRow)
        If Val(oRow("JParentID").ToString) > 0 Then Exit Sub
        Dim sCode As String = oRow("JAccCode").ToString
        Dim iParentID As Integer = 0
        Dim iLen As Integer = 0
        Dim oAccDS As DataSet = objClientData.PSelectByFields("TAccount", "JID,JAccCode", " where JDeptID in (0," & Val(oRow("JDeptID").ToString) & ") and JID <> " & Val(oRow("JID").ToString))
        If oAccDS IsNot Nothing Then
            For Each oAcc As DataRow In oAccDS.Tables(0).Rows
                Dim sParent As String = oAcc("JAccCode").ToString
                If sParent <> "" AndAlso sParent.Length < sCode.Length AndAlso sParent.Length > iLen AndAlso sCode.StartsWith(sParent) Then
                    iParentID = oAcc("JID") : iLen = sParent.Length
                End If
            Next
        End If
        oRow("JParentID") = iParentID
    End Sub

    ' 由科目浏览打开，未登记
    Protected Overrides Function PInstanceID() As Integer
        Return 0
    End Function

End Class

''' <summary>期初金额（33510）：本机构当前期间的科目期初 TAccountAcc。</summary>
Public Class AccountAcc
    Inherits AccGridForm

    Protected Overrides Sub PInit()
        Text = "期初金额"
        sVTableName = "TAccountAcc"
        sVSelectCondition = " where JDeptID = " & ClientPara.iDeptID & " and JYear = " & ClientPara.iCurYear & " and JMonth = " & ClientPara.iCurMonth
        oNewValues("JDeptID") = ClientPara.iDeptID
        oNewValues("JYear") = ClientPara.iCurYear
        oNewValues("JMonth") = ClientPara.iCurMonth
    End Sub

    Protected Overrides Sub PSetCols()
        PSetMap("JAccID", "VAccount", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode", "JAccName")
    End Sub

End Class

''' <summary>公共参数设置（80120）：TFinancePara 的参数值。</summary>
Public Class FinancePara
    Inherits AccGridForm

    Protected Overrides Sub PInit()
        Text = "公共参数设置"
        sButtons = New String() {"PSave", "PExit"}
        sVTableName = "TFinancePara"
        sVSelectCondition = " order by JID"
    End Sub

    Protected Overrides Sub PSetCols()
        flgAcc.Cols("JParaText").AllowEditing = False
    End Sub

End Class

''' <summary>自动转账定义（30775）：TAutoAccBillDefine，同一 JCode 的各行组成一张转账凭证。</summary>
Public Class TransferDefine
    Inherits AccGridForm

    Protected Overrides Sub PInit()
        Text = "自动转账定义"
        sVTableName = "TAutoAccBillDefine"
        sVSelectCondition = " order by JCode, JID"
    End Sub

    Protected Overrides Sub PSetCols()
        PSetMap("JBillType", "TAccBillClass", "", "JClassName")
        PSetMap("JAccID", "VAccount", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode", "JAccName")
        PSetTextMap("JDCID", "1=借", "-1=贷")
    End Sub

End Class

''' <summary>
''' 多栏式明细账（61764）：上表定义 TAccMultiColBill，下表为当前账的栏目 TAccMultiColGrid（科目、显示名称、次序；
''' “加栏目”“删栏目”增删），保存经 PUpdate2 写回当前账及其栏目；“明细”以 PEventSeek 交主窗体打开该账簿。
''' </summary>
Public Class AccMultiCol
    Inherits AccGridForm

    Public Event PEventSeek(ByVal iRepJID As Integer)
    Private WithEvents flgCols As New C1FlexGrid With {.Dock = DockStyle.Bottom, .Height = 180}
    Private oColDS As DataSet
    ' 下表科目列的显示（编号与名称），每次装入时取一次
    Private oAccMap As Specialized.ListDictionary
    ' 下表栏目所属的上表行
    Private iColsRow As Integer = -1

    Protected Overrides Sub PInit()
        Text = "多栏式明细账"
        sButtons = New String() {"PAdding", "PDeleteLine", "PSave", "PAutoGen", "PClear", "PProduct", "PExcel", "PExit"}
        tbbPAutoGen.Text = "加栏目"
        tbbPClear.Text = "删栏目"
        pnlUIBrowse.Controls.Add(flgCols)
        sVTableName = "TAccMultiColBill"
        sVSelectCondition = " where JDeptID = " & ClientPara.iDeptID
        oNewValues("JDeptID") = ClientPara.iDeptID
    End Sub

    Protected Overrides Sub PSetCols()
        PSetMap("JAccID", "VAccount", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode", "JAccName")
        oAccMap = New Specialized.ListDictionary
        oAccMap.Add(0, "")
        Dim oDS As DataSet = objClientData.PSelect("VAccount", " where JDeptID in (0," & ClientPara.iDeptID & ") order by JAccCode")
        If oDS IsNot Nothing Then
            For Each oRow As DataRow In oDS.Tables(0).Rows
                oAccMap.Add(oRow("JID"), oRow("JAccCode") & " " & oRow("JAccName"))
            Next
        End If
        PLoadCols()
    End Sub

    ''' <summary>当前账的栏目（新账为空表，新栏目的 JBillID 由中间层记为保存后的账）。</summary>
    Private Sub PLoadCols()
        Dim oBill As DataRow = PCurrentRow()
        iColsRow = flgAcc.Row
        Dim iBillID As Integer = -1
        If oBill IsNot Nothing AndAlso oBill.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(oBill("JID")) Then iBillID = oBill("JID")
        oColDS = objClientData.PSelect("TAccMultiColGrid", " where JBillID = " & iBillID & " order by JOrderID")
        If oColDS Is Nothing Then Exit Sub
        flgCols.SetDataBinding(oColDS, oColDS.Tables(0).TableName)
        For Each sCol As String In New String() {"JID", "JBillID", "JDCID"}
            If flgCols.Cols.Contains(sCol) Then flgCols.Cols(sCol).Visible = False
        Next
        If flgCols.Cols.Contains("JAccID") Then flgCols.Cols("JAccID").DataMap = oAccMap
    End Sub

    Private Sub flgAcc_AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles flgAcc.AfterRowColChange
        If flgAcc.Row <> iColsRow Then PLoadCols()
    End Sub

    ''' <summary>加一个栏目（次序接在最后）。</summary>
    Private Sub PAddCol()
        If oColDS Is Nothing Then Exit Sub
        Dim oRow As DataRow = oColDS.Tables(0).NewRow
        objSystemLogic.PClearRows(oRow, 0)
        oRow("JBillID") = 0
        oRow("JDCID") = 1
        oRow("JOrderID") = oColDS.Tables(0).Select("", "", DataViewRowState.CurrentRows).Length + 1
        oColDS.Tables(0).Rows.Add(oRow)
    End Sub

    ''' <summary>保存当前账及其栏目（中间层 PUpdate2：账按单据写一行，栏目按 JBillID 写全部行）。</summary>
    Protected Overrides Function PSave() As Boolean
        Dim oBill As DataRow = PCurrentRow()
        If oBill Is Nothing OrElse oColDS Is Nothing Then Return MyBase.PSave()
        Dim oBillDS As DataSet = objDataSet.Clone
        oBillDS.Tables(0).ImportRow(oBill)
        Return objClientData.PUpdate2(oBillDS, oColDS)
    End Function

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        Select Case CStr(e.Button.Tag)
            Case "PProduct"
                RaiseEvent PEventSeek(iFunctionID)
            Case "PAdding"
                ' 新账成为当前行，下表为它的栏目
                MyBase.tlbUISupport_ButtonClick(sender, e)
                flgAcc.Row = flgAcc.Rows.Count - 1
                If flgAcc.Row <> iColsRow Then PLoadCols()
            Case "PAutoGen"
                PAddCol()
            Case "PClear"
                Dim i As Integer = flgCols.Row - flgCols.Rows.Fixed
                If oColDS IsNot Nothing AndAlso i >= 0 AndAlso i < oColDS.Tables(0).DefaultView.Count Then oColDS.Tables(0).DefaultView(i).Row.Delete()
            Case Else
                MyBase.tlbUISupport_ButtonClick(sender, e)
        End Select
    End Sub

End Class
