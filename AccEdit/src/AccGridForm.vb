''' <summary>
''' 账务窗体的基类：表格 flgAcc 列出 sVTableName 中符合 sVSelectCondition 的记录，可直接编辑；上方 pnlPara
''' 放条件（PAddCombo）。新增加一行（取 oNewValues 中的固定值），删行，保存经 objClientData.PUpdate 写回，
''' 查询重新取数，输出、退出同 UISupportForm；生成、审核、单据按钮交子类的 PRun 做本窗体的业务。
''' 每次显示时重新取数（配对的编辑窗体以 ShowDialog 反复打开）；关闭时注销主窗体登记的实例。
''' </summary>
Public Class AccGridForm
    Inherits UIBrowseForm

    Public iFuncID As Integer
    Public iChooseID As Integer
    Public iRecJID As Integer
    Protected WithEvents flgAcc As New C1FlexGrid
    Protected pnlPara As New FlowLayoutPanel
    ' 新增行的固定字段值（列不显示）
    Protected oNewValues As New Hashtable
    Protected sButtons() As String = {"PAdding", "PDeleteLine", "PSave", "PSeek", "PExcel", "PExit"}
    Private bInit As Boolean
    Private Shared oAccDataShared As AccData

    Public Sub New()
        MyBase.New()
        Name = Me.GetType.Name
        flgAcc.Dock = DockStyle.Fill
        pnlPara.Dock = DockStyle.Top
        pnlPara.AutoSize = True
        pnlUIBrowse.Controls.Add(flgAcc)
        pnlUIBrowse.Controls.Add(pnlPara)
    End Sub

    Protected Shared ReadOnly Property oAccData() As AccData
        Get
            If oAccDataShared Is Nothing Then oAccDataShared = New AccData
            Return oAccDataShared
        End Get
    End Property

    Private Sub AccGridForm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        If Not bInit Then
            bInit = True
            PInit()
            For Each oButton As ToolBarButton In tlbUISupport.Buttons
                oButton.Visible = Array.IndexOf(sButtons, CStr(oButton.Tag)) >= 0
            Next
        End If
        PLoadData()
    End Sub

    ''' <summary>第一次显示前：定表名、条件、下拉条件（此时 iFunctionID 等已由调用者设好）。</summary>
    Protected Overridable Sub PInit()
    End Sub

    ''' <summary>按 sVTableName、sVSelectCondition 取数并显示。</summary>
    Protected Overridable Sub PLoadData()
        If sVTableName = "" Then Exit Sub
        objDataSet = objClientData.PSelect(sVTableName, sVSelectCondition)
        If objDataSet Is Nothing Then Exit Sub
        flgAcc.SetDataBinding(objDataSet, objDataSet.Tables(0).TableName)
        PHideCols("JID")
        ' 列标题：本功能在 TBodyCol 中登记的自定义名称
        Dim oColDS As DataSet = objClientData.PSelect("TBodyCol", " where JFunctionID = " & IIf(iFuncID > 0, iFuncID, iFunctionID))
        If oColDS IsNot Nothing Then
            For Each oRow As DataRow In oColDS.Tables(0).Rows
                If flgAcc.Cols.Contains(oRow("JFieldName")) Then flgAcc.Cols(oRow("JFieldName")).Caption = oRow("JCustomName")
            Next
        End If
        For Each sKey As String In oNewValues.Keys
            PHideCols(sKey)
        Next
        PSetCols()
    End Sub

    ''' <summary>取数后设表格各列（名称映射、隐藏、只读）。</summary>
    Protected Overridable Sub PSetCols()
    End Sub

    ''' <summary>重新取数（配对的编辑窗体保存后调用）。</summary>
    Public Sub PFlashListBox()
        PLoadData()
    End Sub

    Protected Sub PHideCols(ByVal ParamArray sCols() As String)
        For Each sCol As String In sCols
            If flgAcc.Cols.Contains(sCol) Then flgAcc.Cols(sCol).Visible = False
        Next
    End Sub

    ''' <summary>加一个带标题的下拉框，列出 sTable 的记录（值为 JID，显示 sText）。</summary>
    Protected Function PAddCombo(ByVal sCaption As String, ByVal sTable As String, ByVal sCondition As String, ByVal sText As String) As ComboBox
        Dim oCmb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 180}
        pnlPara.Controls.Add(New Label With {.Text = sCaption, .AutoSize = True, .Padding = New Padding(0, 6, 0, 0)})
        pnlPara.Controls.Add(oCmb)
        Dim oDS As DataSet = objClientData.PSelect(sTable, sCondition)
        If oDS Is Nothing Then Return oCmb
        oCmb.DisplayMember = sText
        oCmb.ValueMember = "JID"
        oCmb.DataSource = oDS.Tables(0)
        Return oCmb
    End Function

    ''' <summary>表格的 ID 列以 sTable 中的名称显示、下拉选择。</summary>
    Protected Sub PSetMap(ByVal sCol As String, ByVal sTable As String, ByVal sCondition As String, ByVal sText As String)
        If Not flgAcc.Cols.Contains(sCol) Then Exit Sub
        Dim oMap As New Specialized.ListDictionary
        oMap.Add(0, "")
        Dim oDS As DataSet = objClientData.PSelect(sTable, sCondition)
        If oDS IsNot Nothing Then
            For Each oRow As DataRow In oDS.Tables(0).Rows
                If Not oMap.Contains(oRow("JID")) Then oMap.Add(oRow("JID"), oRow(sText))
            Next
        End If
        flgAcc.Cols(sCol).DataMap = oMap
    End Sub

    ''' <summary>表格的代码列以固定文字显示，sItems 形如 "1=借", "-1=贷"。</summary>
    Protected Sub PSetTextMap(ByVal sCol As String, ByVal ParamArray sItems() As String)
        If Not flgAcc.Cols.Contains(sCol) Then Exit Sub
        Dim oMap As New Specialized.ListDictionary
        For Each sItem As String In sItems
            oMap.Add(CInt(sItem.Split("="c)(0)), sItem.Split("="c)(1))
        Next
        flgAcc.Cols(sCol).DataMap = oMap
    End Sub

    ''' <summary>表格当前行的数据行，没有时为 Nothing。</summary>
    Protected Function PCurrentRow() As DataRow
        If objDataSet Is Nothing OrElse flgAcc.Row < flgAcc.Rows.Fixed Then Return Nothing
        Dim oView As DataView = objDataSet.Tables(0).DefaultView
        If flgAcc.Row - flgAcc.Rows.Fixed >= oView.Count Then Return Nothing
        Return oView(flgAcc.Row - flgAcc.Rows.Fixed).Row
    End Function

    ''' <summary>表格中全部记录的 JID，以逗号分隔。</summary>
    Protected Function PAllIDs() As String
        Dim sIDs As String = ""
        For Each oRow As DataRow In objDataSet.Tables(0).Rows
            sIDs &= IIf(sIDs = "", "", ",") & oRow("JID").ToString
        Next
        Return sIDs
    End Function

    Protected Overridable Sub PAddRow()
        If objDataSet Is Nothing Then Exit Sub
        Dim oRow As DataRow = objDataSet.Tables(0).NewRow
        objSystemLogic.PClearRows(oRow, 0)
        For Each sKey As String In oNewValues.Keys
            If oRow.Table.Columns.Contains(sKey) Then oRow(sKey) = oNewValues(sKey)
        Next
        objDataSet.Tables(0).Rows.Add(oRow)
    End Sub

    ''' <summary>保存：默认经 PUpdateAll 写回 objDataSet。</summary>
    Protected Overridable Function PSave() As Boolean
        If objDataSet Is Nothing OrElse objDataSet.GetChanges Is Nothing Then Return False
        If Not PUpdateAll(objDataSet) Then Return False
        objMsg.PMsgIDFromXml(60020)
        Return True
    End Function

    ' 中间层（TransBasic.PGetUpdateType）按表名定写法：这些表以 T 名送出只写第一行，以 V 名送出则按表号写全部行
    Private Shared ReadOnly sVNameTables() As String = {"TAccBillClass", "TAutoAccBillDefine", "TUnitBankDaily", "TBankStatement", "TCheckBill", _
        "TFixAsset", "TFixAssetChangeBill", "TFixAssetDecrease", "TDepreciation"}

    ''' <summary>经 PUpdate 写回 oDS 的全部改动；上列各表的改动以 V 名送出。</summary>
    Protected Function PUpdateAll(ByVal oDS As DataSet) As Boolean
        Dim sTable As String = oDS.Tables(0).TableName
        If Array.IndexOf(sVNameTables, sTable) < 0 Then Return objClientData.PUpdate(oDS)
        Dim oUpDS As DataSet = oDS.GetChanges
        If oUpDS Is Nothing Then Return True
        oUpDS.Tables(0).TableName = "V" & Mid(sTable, 2)
        Return objClientData.PUpdate(oUpDS)
    End Function

    ''' <summary>本窗体的业务（生成、审核、单据按钮）。</summary>
    Protected Overridable Sub PRun(ByVal sTag As String)
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        Select Case CStr(e.Button.Tag)
            Case "PAdding"
                PAddRow()
            Case "PDeleteLine", "PDelete"
                If PCurrentRow() IsNot Nothing Then PCurrentRow.Delete()
            Case "PSave"
                If PSave() Then PLoadData()
            Case "PSeek"
                PLoadData()
            Case "PAutoGen", "PChkBill", "PBill", "PPrint"
                PRun(CStr(e.Button.Tag))
            Case Else
                MyBase.tlbUISupport_ButtonClick(sender, e)
        End Select
    End Sub

    ''' <summary>主窗体以功能号（或功能号接操作号）为窗体名登记实例（模态打开的也是）；未改名的窗体按 iFunctionID 登记。</summary>
    Private Sub AccGridForm_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        DelInstance(PInstanceID())
    End Sub

    Protected Overridable Function PInstanceID() As Integer
        Return IIf(IsNumeric(Name), Val(Name), iFunctionID)
    End Function

End Class
