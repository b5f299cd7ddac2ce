' Lets a user set whole-order and single-item discount rates for each leaf goods category, one
' cashier at a time. On load it fills the cashier combo with a blank first entry, reads the leaf
' categories, and binds the grid to the view's columns with no cashier chosen. Picking a cashier
' saves the previous cashier's rows if every rate is valid, then loads the new cashier's rows and
' adds default rows for any category they lack. objDataSet, sVTableName and iCurOperaterID are
' shared by all these steps. The toolbar save checks that rates are between 0 and 1 before
' updating, and closes the form on success.
Imports ClientShare
Imports SystemShare
Public Class OperaterClassDiscForm
    Inherits UISupportForm

    '操作员数据集
    Dim oOperaterDS As DataSet
    '当前操作员ID
    Dim iCurOperaterID As Integer
    '代码数据集
    Dim oGoodClassDS As DataSet
    '记录
    Dim oRow As DataRow

    ''' <summary>
    ''' Order matters: sVTableName must be set before any query or binding, and oGoodClassDS must be
    ''' loaded before a real cashier is picked, because PnewGoodClass reads it.
    ''' </summary>
    Private Sub OperaterClassDiscForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '表单初始化
        sVTableName = "VPosOperGoodsDisc"
        PBindOperater()
        ' Index 0 is the blank entry, so the selection handler only clears the grid here and loads
        ' no cashier.
        cmbOperaterName.SelectedIndex = 0
        PGetGoodClassDS()
        ' The -1 filter matches the blank entry's JID and gives the grid the view's columns before
        ' any cashier is chosen.
        objDataSet = objClientData.PSelect(sVTableName, " where JInputrID =-1")
        PBindFlexGrid()
    End Sub

    ''' <summary>
    ''' Display text joins name and code, so a user named Name with code C01 shows as "Name [C01]".
    ''' </summary>
    Private Sub PBindOperater()
        '新建收银员数据集
        oOperaterDS = objClientData.PSelectByOrderFields("VUserAndGroup", " JID, JUserName + ' [' + JUserCode + ']' as JUserName", _
                                                            " where JIdentityID in (6,7)", _
                                                            "order by JID ")
        '操作员新建行
        Dim oRow As DataRow
        ' The blank row goes in at position 0 with JID -1, and the selection handler treats index
        ' 0 as "no cashier".
        oRow = oOperaterDS.Tables(0).NewRow()
        oRow.Item("JID") = -1
        oRow.Item("JUserName") = ""
        oOperaterDS.Tables(0).Rows.InsertAt(oRow, 0)

        '绑定操作员
        cmbOperaterName.DataSource = oOperaterDS.Tables(0)
        cmbOperaterName.ValueMember = "JID"
        cmbOperaterName.DisplayMember = "JUserName"
    End Sub

    ''' <summary>
    ''' Takes only categories with function 30600 that are not the JParentID of another such
    ''' category, so only leaves are read, ordered by code.
    ''' </summary>
    Private Sub PGetGoodClassDS()
        '获取商品分类数据集
        oGoodClassDS = objClientData.PSelectByOrderFields("TBasicsort", " JClassCode, JID, JClassName ", _
                                                                            " where JFunctionID = 30600 And ( JID not in (Select JParentID from TBasicSort where JFunctionID=30600) )", _
                                                                            " order by JClassCode")

    End Sub

    ''' <summary>
    ''' Filters on iCurOperaterID, so it must be set before this is called.
    ''' </summary>
    Private Sub PGetobjDataSet()
        '获取收款员商品分类操作数据集
        objDataSet = objClientData.PSelect(sVTableName, " where JInputrID = " & iCurOperaterID.ToString)
    End Sub

    ''' <summary>
    ''' PSetFlexGridCol finds columns by name, so it must run after the binding.
    ''' </summary>
    Private Sub PBindFlexGrid()
        '打印Flexgrid数据源绑定
        flgOperaterClassDisc.SetDataBinding(objDataSet, sVTableName)
        '设置Flexgrid列可见性
        PSetFlexGridCol()
    End Sub

    Private Sub cmboperatername_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOperaterName.SelectedIndexChanged
        '选择不同的人员影响收款权限
        If cmbOperaterName.SelectedIndex = 0 Then
            ' objDataSet can still be Nothing when this fires during load, before the first query.
            If objDataSet IsNot Nothing Then
                objDataSet.Tables(0).Clear()
                PBindFlexGrid()
            End If
        Else
            ' The previous cashier's rows are saved, with no message, when all rates are in range,
            ' before objDataSet is replaced for the new cashier.
            If objDataSet IsNot Nothing Then
                If objDataSet.Tables(0).Rows.Count > 0 Then
                    ' A rate of 1.2 or -0.1 matches and blocks the save, while 0, 0.85 or 1 pass.
                    ' When a rate is out of range, the edits are lost once objDataSet is replaced
                    ' below, and only the first bad row is named.
                    Dim drError() As DataRow = objDataSet.Tables(0).Select("JWholeDiscRate <0 or JWholeDiscRate >1 or JSingleDiscRate <0 or JSingleDiscRate >1")
                    If drError.Length > 0 Then
                        MsgBox(drError(0)("JClassCode") & "  " & drError(0)("JClassName") & "  折扣率超出范围，未保存！")
                    Else
                        PSaveobjDataSet(False)
                    End If
                End If
            End If

            '获取收银员当前ID
            iCurOperaterID = CInt(cmbOperaterName.SelectedValue)

            '获取全部商品分类表集
            PGetobjDataSet()

            '添加新分类
            PnewGoodClass()

            '打印Flexgrid数据源绑定
            PBindFlexGrid()
        End If

    End Sub

    ''' <summary>
    ''' Adds a row for each leaf category the cashier lacks, matched on JClassID. For example, with
    ''' existing rows for classes 5 and 9 and leaves 5, 9 and 12, only 12 is added. New rows stay
    ''' pending until a later save.
    ''' </summary>
    Private Sub PnewGoodClass()
        'objDataSet
        Dim dr As DataRow
        Dim drNew As DataRow
        For Each dr In oGoodClassDS.Tables(0).Rows
            ' The filter is built by string concatenation, so JID must be numeric for the
            ' expression to parse.
            Dim drCur() As DataRow = objDataSet.Tables(0).Select("JClassID =" & dr("JID"))
            If drCur.Length = 0 Then
                drNew = objDataSet.Tables(0).NewRow
                drNew.Item("JInputrID") = iCurOperaterID
                drNew.Item("JClassID") = dr("JID")
                drNew.Item("JClassName") = dr("JClassName")
                drNew.Item("JClassCode") = dr("JClassCode")
                ' A default rate of 1 sits at the top of the accepted 0–1 range.
                drNew.Item("JWholeDiscRate") = 1
                drNew.Item("JSingleDiscRate") = 1
                '默认选择时不选择
                drNew.Item("JChooseID") = 0
                objDataSet.Tables(0).Rows.Add(drNew)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Hides the key and cashier columns and makes code and name read-only, so only the two rates
    ''' and JChooseID can be edited. Columns not listed keep the grid's defaults.
    ''' </summary>
    Private Sub PSetFlexGridCol()
        For Each dc As DataColumn In objDataSet.Tables(0).Columns
            Select Case dc.ColumnName
                Case "JID"
                    flgOperaterClassDisc.Cols("JID").Visible = False
                Case "JInputrID"
                    flgOperaterClassDisc.Cols("JInputrID").Visible = False
                Case "JInputrName"
                    flgOperaterClassDisc.Cols("JInputrName").Visible = False
                Case "JClassID"
                    flgOperaterClassDisc.Cols("JClassID").Visible = False
                Case "JClassCode"

                    flgOperaterClassDisc.Cols("JClassCode").Caption = "分类编码"
                    flgOperaterClassDisc.Cols("JClassCode").Width = 100
                    flgOperaterClassDisc.Cols("JClassCode").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    flgOperaterClassDisc.Cols("JClassCode").AllowEditing = False


                Case "JClassName"
                    flgOperaterClassDisc.Cols("JClassName").Caption = "分类名称"
                    flgOperaterClassDisc.Cols("JClassName").Width = 150
                    flgOperaterClassDisc.Cols("JClassName").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    flgOperaterClassDisc.Cols("JClassName").AllowEditing = False

                Case "JWholeDiscRate"
                    flgOperaterClassDisc.Cols("JWholeDiscRate").Caption = "整单折扣率"
                    flgOperaterClassDisc.Cols("JWholeDiscRate").Width = 100
                    flgOperaterClassDisc.Cols("JWholeDiscRate").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

                Case "JSingleDiscRate"
                    flgOperaterClassDisc.Cols("JSingleDiscRate").Caption = "单品折扣率"
                    flgOperaterClassDisc.Cols("JSingleDiscRate").Width = 100
                    flgOperaterClassDisc.Cols("JSingleDiscRate").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

                Case "JChooseID"
                    flgOperaterClassDisc.Cols("JChooseID").Caption = "选择"
                    flgOperaterClassDisc.Cols("JChooseID").Width = 75
                    flgOperaterClassDisc.Cols("JChooseID").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

                Case Else

            End Select
        Next


    End Sub

    ''' <summary>
    ''' bWarnSuccees only decides whether message 60020 appears on success; a failed update shows
    ''' nothing here.
    ''' </summary>
    Private Sub PSaveobjDataSet(ByVal bWarnSuccees As Boolean)
        '是否有修改内容
        If objDataSet Is Nothing Then
            Exit Sub
        End If

        If objClientData.PUpdate(objDataSet) Then
            If bWarnSuccees Then
                objMsg.PMsgIDFromXml(CStr(60020))
            End If
        End If


    End Sub


    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        Dim drError() As DataRow
        tlbUISupport.Focus()

        Select Case e.Button.Tag.ToString
            Case "PSave"  '保存
                '检验数据
                drError = objDataSet.Tables(0).Select("JWholeDiscRate <0 or JWholeDiscRate >1 or JSingleDiscRate <0 or JSingleDiscRate >1")
                If drError.Length > 0 Then
                    MsgBox(drError(0)("JClassCode") & "  " & drError(0)("JClassName") & "  折扣率超出范围，请修正！")
                    Exit Sub
                End If


                ' The form closes only when the update succeeds.
                If objClientData.PUpdate(objDataSet) Then
                    objMsg.PMsgIDFromXml(CStr(60020))
                    Me.Close()
                End If

            Case "PExcel"  '输出到Excel
                ' Dim ctlCount(2) makes three empty elements, and they are passed as they are.
                Dim ctlCount(2) As Control
                oPrint = New Print
                oPrint.PLoadToExcel(flgOperaterClassDisc, ctlCount, Text)

            Case "PExit"  '退出
                Me.Close()

        End Select

    End Sub

    ''' <summary>
    ''' Every close, including from save or exit, removes the instance registered under iFunctionID.
    ''' </summary>
    Private Sub GoodsClassDiscForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        '删除子窗体实例
        UISupportForm.DelInstance(iFunctionID)
    End Sub

End Class
