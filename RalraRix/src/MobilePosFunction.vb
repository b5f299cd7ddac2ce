''' <summary>
''' Edits which mobile POS functions are switched on for one account. On load, every
''' TMobilePOSFunction row fetched with iAccountID goes into oDSMPosFunc, and each row ticks its
''' checkbox by JFunctionID minus 2000. On confirm, the first checkbox in each panel of grbPOSPower
''' is written back into that same dataset, which is then passed to PUpdateDS. oDSMPosFunc is the
''' state shared by both directions, so it must be filled before PSetControlValue or
''' PGetControlValue runs. A ticked box is kept as a row with JChkID 1, and an unticked box as no
''' row at all.
''' </summary>
Public Class MobilePosFunction
    Inherits UISer

    ''' <summary>
    ''' Read only in PGetUserFunc during Load, so it must be set before the form is shown to affect
    ''' which rows are fetched.
    ''' </summary>
    Public iAccountID As Integer
    Public oDSMPosFunc As DataSet

    ''' <summary>
    ''' PGetUserFunc must run first because PSetControlValue reads oDSMPosFunc. Any exception from
    ''' either step shows its message and closes the form, so a failed load never leaves it open
    ''' half-filled.
    ''' </summary>
    Private Sub MobilePosColName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            PGetUserFunc()
            PSetControlValue()
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Close()
        End Try
    End Sub

    Private Sub PGetUserFunc()
        ' The select has no WHERE clause of its own; iAccountID is the only per-account argument
        ' handed to PRunSelectCmd.
        oDSMPosFunc = oServerData.PRunSelectCmd("select * from TMobilePOSFunction", iAccountID)
        oDSMPosFunc.Tables(0).TableName = "TMobilePOSFunction"
    End Sub
    Private Sub chkAllSel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllSel.CheckedChanged
        If chkAllSel.Checked Then
            PAllSel(True)
            ' The caption flips so that it names the action the next click will take.
            chkAllSel.Text = "全消"
        Else
            PAllSel(False)
            chkAllSel.Text = "全选"
        End If
    End Sub
    Private Sub PAllSel(ByVal bChecked As Boolean)
        Dim Ctrl As Control
        ' Only panels that are direct children of grbPOSPower are visited. The exact type test
        ' also skips any control derived from Panel.
        For Each GCtrl As Control In grbPOSPower.Controls
            If GCtrl.GetType Is GetType(Panel) Then
                For Each Ctrl In GCtrl.Controls
                    If Ctrl.GetType Is GetType(CheckBox) Then
                        CType(Ctrl, CheckBox).Checked = bChecked
                        ' Only the first checkbox in each panel is touched, so each panel is
                        ' expected to hold one function checkbox.
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub


    Private Sub btnPSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSure.Click
        PGetControlValue()
        ' The form closes only when PUpdateDS returns zero or more; on a negative result it stays
        ' open with the edited dataset still in memory.
        If oServerData.PUpdateDS(oDSMPosFunc) >= 0 Then
            PMsgIDFromXml(60020)
            Me.Close()
        End If
    End Sub

    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        Me.Close()
    End Sub
    Private Sub PGetControlValue()
        Dim Ctrl As Control
        For Each GCtrl As Control In grbPOSPower.Controls
            If GCtrl.GetType Is GetType(Panel) Then
                ' This is the same walk as PAllSel, so the checkboxes saved here are exactly those
                ' that "select all" toggles.
                For Each Ctrl In GCtrl.Controls
                    If Ctrl.GetType Is GetType(CheckBox) Then
                        PGetChkBoxValue(CType(Ctrl, CheckBox))
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub PSetControlValue()
        Dim TmpRow As DataRow
        For Each TmpRow In oDSMPosFunc.Tables(0).Rows
            ' For example, JFunctionID 2005 gives 5, which sets chkJBarCode. IDs outside 2002 to
            ' 2020 match no case and are ignored, and a function with no row leaves its checkbox
            ' at the designer default.
            Select Case (Convert.ToInt32(TmpRow("JFunctionID")) - 2000) '对应的POS权限
                Case 2
                    ' The cast turns a stored 1 into True. A DBNull JChkID throws here, and the
                    ' Try in Load catches it.
                    chkJGoodsCode.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 3
                    chkJModel.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 4
                    chkJUnit.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 5
                    chkJBarCode.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 6
                    chkJPosIntegral.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 7
                    chkJPlace.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 8
                    chkJMemo.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 9
                    chkJPointSalePrice.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 10
                    chkJSale3Price.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 11
                    chkJWholesalePrice.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 12
                    chkJRefCostPrice.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 13
                    chkJMinInPrice.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 14
                    chkJClrPrice.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 15
                    chkJTaxRate.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 16
                    chkJMaxInPrice.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 17
                    chkJRetailDiscRate.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 18
                    chkJTaxPointSalePrice.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 19
                    chkJTaxWholesalePrice.Checked = CType(TmpRow("JChkID"), Boolean)
                Case 20
                    chkJStockQty.Checked = CType(TmpRow("JChkID"), Boolean)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' This name-to-ID map must stay in step with PSetControlValue. A new checkbox needs a case in
    ''' both. An unlisted name leaves PosFunctionID at 0.
    ''' </summary>
    Private Sub PGetChkBoxValue(ByVal myChkBox As CheckBox)
        '2002	 编号
        '2003	 规格
        '2004	 单位
        '2005	 条形码
        '2006	 单位积分
        '2007	 产地
        '2008	 备注
        '2009	 零售价
        '2010	 会员价
        '2011	 批发价
        '2012	 成本价
        '2013	 最低进价
        '2014	 结算价
        '2015	 税率
        '2016	 最高进价
        '2017	 最低折扣率
        '2018	 含税零售价
        '2019	 含税批发价
        Dim PosFunctionID As Integer
        Select Case myChkBox.Name
            Case "chkJGoodsCode" '编号
                PosFunctionID = 2002
            Case "chkJModel" '规格
                PosFunctionID = 2003
            Case "chkJUnit" '单位
                PosFunctionID = 2004
            Case "chkJBarCode" '条形码
                PosFunctionID = 2005
            Case "chkJPosIntegral" '单位积分
                PosFunctionID = 2006
            Case "chkJPlace" '产地
                PosFunctionID = 2007
            Case "chkJMemo" '备注
                PosFunctionID = 2008
            Case "chkJPointSalePrice" '零售价
                PosFunctionID = 2009
            Case "chkJSale3Price" '会员价
                PosFunctionID = 2010
            Case "chkJWholesalePrice" '批发价
                PosFunctionID = 2011
            Case "chkJRefCostPrice"
                PosFunctionID = 2012
            Case "chkJMinInPrice"
                PosFunctionID = 2013
            Case "chkJClrPrice"
                PosFunctionID = 2014
            Case "chkJTaxRate"
                PosFunctionID = 2015
            Case "chkJMaxInPrice"
                PosFunctionID = 2016
            Case "chkJRetailDiscRate"
                PosFunctionID = 2017
            Case "chkJTaxPointSalePrice"
                PosFunctionID = 2018
            Case "chkJTaxWholesalePrice"
                PosFunctionID = 2019
            Case "chkJStockQty"
                PosFunctionID = 2020
        End Select
        Dim oFindRows As DataRow()
        ' The filter is built as text, for example "JFunctionID =2005". If the name was unmatched,
        ' it looks for ID 0.
        oFindRows = oDSMPosFunc.Tables(0).Select("JFunctionID =" & PosFunctionID)
        ' Saving is asymmetric: ticking marks only the first matching row with 1 or adds a row,
        ' while unticking removes every matching row rather than storing 0.
        If myChkBox.Checked Then
            If oFindRows.Length > 0 Then
                oFindRows(0)("JChkID") = 1
            Else
                ' The new row gets its function ID and JChkID here and is saved by the later
                ' PUpdateDS call in btnPSure_Click.
                objRow = oSystemLogic.PInsertRows(oDSMPosFunc)
                objRow("JFunctionID") = PosFunctionID
                objRow("JChkID") = 1
            End If
        Else
            ' With no existing row there is nothing to remove, because an absent row already reads
            ' as unticked on the next load.
            If oFindRows.Length > 0 Then '存在删除
                oSystemLogic.PSetArrayRowToDel(oFindRows)
            End If
        End If
    End Sub
End Class
