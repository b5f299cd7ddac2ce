''' <summary>
''' A permissions editor for point-of-sale functions, working on one user's or one user group's rows
''' in a function table, each row pairing a JFunctionID with a JOperationID. On load, PGetUserFunc
''' fills objDataSet with the rows for a fixed list of function IDs, and PSetControlVale turns each
''' row into a checkbox, combo box or text value. On confirm, PGetControlVale walks the panels and
''' calls PGetChkBoxValue or PGetCmbBoxValue for each one, which add, change or mark rows for
''' deletion in that same objDataSet. PJDiscRate then writes the numeric text fields, and
''' objClientData.PUpdate saves everything together. The text fields are kept between 0 and 100 by
''' PJgdueInputInt, and a stored value above 100 means the "no limit" combo choice.
''' </summary>
Public Class POSFunctionForm
    Inherits UIUser

    ''' <summary>
    ''' Holds a user ID or a group ID: when sTableName is "TUserGroupFunc" it is written to
    ''' JUserGroupID, otherwise to JUserID, both in the load filter and in every inserted row.
    ''' </summary>
    Public iUserID As Integer '用户ID
    Public sUserName As String  '用户名
    ''' <summary>
    ''' Passed straight to PSelect as the table to read; the exact value "TUserGroupFunc" switches
    ''' every filter and insert to the group key column.
    ''' </summary>
    Public sTableName As String '用户关联表名
    ''' <summary>
    ''' Set on GotFocus so that txtJDiscRate_Leave can skip validation when the text was not edited.
    ''' </summary>
    Private sOldDiscRate As String '售卡折扣

    '初始化窗体
    Private Sub POSFunction_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '获取操作员已有权限
        PGetUserFunc()
        '设置控件初始值
        PSetControlVale()
        lblUserNamTxt.Text = sUserName
        ' Runs after PSetControlVale, so stored values are applied to the full control layout
        ' before PSetPanel hides panels and removes a combo option.
        If SystemShare.SystemPara.iVerID = 10 Then
            PSetPanel()
        End If
    End Sub

    '设置面板
    Private Sub PSetPanel()
        ' Hides twelve panels, then moves some of the remaining panels into the freed places,
        ' relabels the card checkboxes and drops one single-goods discount choice.
        pnlQueryStock.Visible = False
        Panel6.Visible = False
        pnlOutPutQuery.Visible = False
        Panel1.Visible = False
        pnlDownLoadEC.Visible = False
        pnlCashierReport.Visible = False
        pnlSalerReport.Visible = False
        pnlRetailListBrowse.Visible = False
        pnlRetailReport.Visible = False
        pnlUploadless.Visible = False
        pnlModifyPrice.Visible = False
        pnlUploadbill.Visible = False
        ' The order matters: Panel7 and pnlGoodsRealize take the old places of pnlCashierPw and
        ' pnlExchange before those two move, and pnlCashierPw takes pnlToAcc's place before
        ' pnlToAcc is given a fixed point.
        Panel7.Location = pnlCashierPw.Location
        pnlSale.Location = pnlGoodsRealize.Location
        pnlCashierPw.Location = pnlToAcc.Location
        pnlGoodsRealize.Location = pnlExchange.Location
        chkCardOutPut.Text = "卡发放"
        chkCardFull.Text = "卡充值"
        chkCardMaintenance.Text = "卡维护"
        chkReplaceCard.Text = "换卡"
        pnlExchange.Location = New Point(15, 102)
        pnlCardFullQuery.Location = New Point(15, 180)
        pnlSingleGoodsDisc.Location = New Point(15, 265)
        pnlJDiscRate.Location = New Point(10, 293)
        pnlCollectCount.Location = New Point(326, 24)
        pnlToAcc.Location = New Point(326, 50)
        '删除多余的下拉项
        cmbSingleGoodsDisc.Items.RemoveAt(2)
    End Sub

    '获取已有权限
    Private Sub PGetUserFunc()
        ' Only the WHERE clause is built here; PSelect does the query and its result replaces
        ' objDataSet, which every later method reads and edits.
        sVTableName = sTableName
        ' The group list and the user list load the same function IDs.
        If sTableName = "TUserGroupFunc" Then
            ' Rows with JOperationID 35050 or 35051 are filtered out, so they never reach the
            ' controls and are never touched on save.
            sVSelectCondition = " Where JFunctionID in (1901,20002,20003,20006,20007,20008,20009,20010,20011, " & _
            "20012,20013,20014,61804,61805,20024,20025,20026,30680,30690,30761,31203,30625,61904,61910,61901,61911,61909,20027,20028,1903,30333,30334,61902,20030,20035,30672,20055,61914,30335,30336)" & _
            " and (JOperationID  not in (35050,35051)) and JusergroupID =" & iUserID
        Else
            sVSelectCondition = " Where JFunctionID in (1901,20002,20003,20006,20007,20008,20009,20010,20011, " & _
            "20012,20013,20014,61804,61805,20024,20025,20026,30680,30690,30761,31203,30625,61904,61910,61901,61911,61909,20027,20028,1903,30333,30334,61902,20030,20035,30672,20055,61914,30335,30336)" & _
            " and (JOperationID  not in (35050,35051)) and JUserID =" & iUserID
        End If
        objDataSet = objClientData.PSelect(sVTableName, sVSelectCondition)
    End Sub

    '根据获取的已有权限显示控件
    Private Sub PSetControlVale()
        ' The combos start at index 0 and the lowest-rate panels start hidden, so any function
        ' with no row shows as not granted.
        cmbModifyPrice.SelectedIndex = 0
        cmbWholeBillDisc.SelectedIndex = 0
        cmbSingleGoodsDisc.SelectedIndex = 0
        pnlWholeLowest.Visible = False
        pnlSingleLowest.Visible = False
        ' Each row sets only the control for its own function ID; rows are independent, except for
        ' 1901, where two rows with different operation IDs can each tick a different checkbox.
        For Each objDRow As DataRow In objDataSet.Tables(0).Rows
            Select Case Convert.ToInt32(objDRow("JFunctionID"))
                Case 20030
                    ' The numeric JOperationID converts to Boolean, so any nonzero value ticks the
                    ' box; PGetChkBoxValue saves these functions with operation ID 1.
                    chkModifyQty.Checked = objDRow("JOperationID")
                Case 20002
                    chkReturnRecord.Checked = objDRow("JOperationID")
                Case 20003
                    ' The stored operation ID is the combo index itself, as PGetCmbBoxValue saves
                    ' it; a value of 2 restores index 2.
                    cmbModifyPrice.SelectedIndex = CInt(objDRow("JOperationID"))
                Case 20006
                    ' A value above 100 is the 101 marker that PGetCmbBoxValue writes for index 2;
                    ' otherwise the value is the rate itself.
                    If objDRow("JOperationID") > 100 Then
                        cmbSingleGoodsDisc.SelectedIndex = 2
                    Else
                        cmbSingleGoodsDisc.SelectedIndex = 1
                        pnlSingleLowest.Visible = True
                        txtSingleGoodsDisc.Text = objDRow("JOperationID")
                        txtSingleGoodsDisc.Enabled = True
                    End If
                Case 20007
                    If objDRow("JOperationID") > 100 Then
                        cmbWholeBillDisc.SelectedIndex = 2
                    Else
                        cmbWholeBillDisc.SelectedIndex = 1
                        pnlWholeBillDisc.Visible = True
                        txtWholeBillDisc.Text = objDRow("JOperationID")
                        txtWholeBillDisc.Enabled = True
                    End If
                Case 20008
                    chkOpenCashBox.Checked = objDRow("JOperationID")
                Case 20009
                    chkTimeLimite.Checked = objDRow("JOperationID")
                Case 20010
                    chkUseSpecialPrice.Checked = objDRow("JOperationID")
                Case 20011
                    chkMinusQty.Checked = objDRow("JOperationID")
                Case 20012
                    chkReprint.Checked = objDRow("JOperationID")
                Case 20013
                    chkInsert.Checked = objDRow("JOperationID")
                Case 20014
                    chkPresent.Checked = objDRow("JOperationID")
                Case 61805
                    ' Unlike most cases, this one also clears the box when the operation ID
                    ' differs from 35060.
                    If objDRow("JOperationID") = 35060 Then
                        chkQueryStock.Checked = True
                    Else
                        chkQueryStock.Checked = False
                    End If
                Case 20024
                    chkFillBill.Checked = objDRow("JOperationID")
                Case 20025
                    chkDownLoadEC.Checked = objDRow("JOperationID")
                Case 20026
                    chkToAcc.Checked = objDRow("JOperationID")
                Case 31203
                    If objDRow("JOperationID") = 35010 Then
                        chkExchange.Checked = True
                    End If
                Case 30625
                    If objDRow("JOperationID") = 35010 Then
                        chkGoodsRealize.Checked = True
                    End If
                Case 61904
                    If objDRow("JOperationID") = 35060 Then
                        chkCashierReport.Checked = True
                    End If
                Case 61910
                    If objDRow("JOperationID") = 35060 Then
                        chkSalerReport.Checked = True
                    End If
                Case 61901
                    If objDRow("JOperationID") = 35060 Then
                        chkRetailListBrowse.Checked = True
                    End If
                Case 61911
                    If objDRow("JOperationID") = 35060 Then
                        chkRetailReport.Checked = True
                    End If
                Case 61909
                    If objDRow("JOperationID") = 35060 Then
                        chkUploadless.Checked = True
                    End If
                Case 30680
                    If objDRow("JOperationID") = 35010 Then
                        chkCardOutPut.Checked = True
                    End If
                Case 30690
                    If objDRow("JOperationID") = 35010 Then
                        chkCardMaintenance.Checked = True
                    End If
                Case 1901
                    ' Function 1901 drives two checkboxes: operation 35010 ticks chkCardFull and
                    ' 35060 ticks chkCardFullQuery, so a user can hold both as separate rows.
                    If objDRow("JOperationID") = 35010 Then
                        chkCardFull.Checked = True
                    End If
                    If objDRow("JOperationID") = 35060 Then
                        chkCardFullQuery.Checked = True
                    End If
                Case 30761
                    If objDRow("JOperationID") = 35060 Then
                        chkOutPutQuery.Checked = True
                    End If
                Case 20027
                    ' A stored value above 100 is shown as 100, which keeps the field inside the
                    ' range that PJgdueInputInt accepts; 150 becomes 100.
                    If objDRow("JOperationID") > 100 Then
                        txtJDiscRate.Text = 100
                    Else
                        txtJDiscRate.Text = objDRow("JOperationID")
                    End If
                Case 20028
                    If objDRow("JOperationID") > 100 Then
                        txtInPutCardValue.Text = 100
                    Else
                        txtInPutCardValue.Text = objDRow("JOperationID")
                    End If
                Case 1903
                    If objDRow("JOperationID") = 35010 Then
                        chkReplaceCard.Checked = True
                    End If
                Case 30333
                    If objDRow("JOperationID") = 35010 Then
                        chkModifyPw.Checked = True
                    End If
                Case 30334
                    If objDRow("JOperationID") = 35010 Then
                        chkCashierPw.Checked = True
                    End If
                Case 61902
                    If objDRow("JOperationID") = 35060 Then
                        chkSale.Checked = True
                    End If
                Case 20055
                    chkUploadbill.Checked = objDRow("JOperationID")
                Case 61914
                    If objDRow("JOperationID") = 35060 Then
                        chkCollectCount.Checked = objDRow("JOperationID")
                    End If
                Case 30335
                    chkModifyAmt.Checked = objDRow("JOperationID")
                Case 30336
                    txtMinimumDisc.Text = objDRow("JOperationID")
                    ' If the 30335 row comes later in the loop, chkModifyAmt_CheckedChanged
                    ' enables the field at that point, so the end state follows chkModifyAmt
                    ' whatever the row order.
                    txtMinimumDisc.Enabled = IIf(chkModifyAmt.Checked, True, False)
                Case 20035
                    chkOriginalIntegral.Checked = objDRow("JOperationID")
                Case 30672
                    If objDRow("JOperationID") = 35010 Then
                        chkNewMemberCard.Checked = True
                    End If
                Case 61804
                    If objDRow("JOperationID") = 35060 Then
                        chkDispatcher.Checked = True
                    Else
                        chkDispatcher.Checked = False
                    End If
            End Select
        Next
    End Sub

    '获取复选框值
    Private Sub PGetChkBoxValue(ByVal myChkBox As CheckBox)
        ' iFunID stays 0 when the checkbox name matches no case.
        Dim iFunID As Integer
        Dim iOperID As Integer
        Dim objDRows() As DataRow

        ' Maps the checkbox name to its function ID; chkCardFull and chkCardFullQuery share 1901
        ' and are told apart below.
        Select Case myChkBox.Name
            Case "chkReturnRecord"
                iFunID = 20002
            Case "chkOpenCashBox"
                iFunID = 20008
            Case "chkTimeLimite"
                iFunID = 20009
            Case "chkQueryStock"
                iFunID = 61805
            Case "chkModifyPrice"
                iFunID = 20003
            Case "chkUseSpecialPrice"
                iFunID = 20010
            Case "chkMinusQty"
                iFunID = 20011
            Case "chkReprint"
                iFunID = 20012
            Case "chkInsert"
                iFunID = 20013
            Case "chkPresent"
                iFunID = 20014
            Case "chkFillBill"
                iFunID = 20024
            Case "chkDownLoadEC"
                iFunID = 20025
            Case "chkToAcc"
                iFunID = 20026
            Case "chkExchange"
                iFunID = 31203
            Case "chkGoodsRealize"
                iFunID = 30625
            Case "chkCashierReport"
                iFunID = 61904
            Case "chkSalerReport"
                iFunID = 61910
            Case "chkRetailListBrowse"
                iFunID = 61901
            Case "chkRetailReport"
                iFunID = 61911
            Case "chkUploadless"
                iFunID = 61909
            Case "chkCardOutPut"
                iFunID = 30680
            Case "chkCardMaintenance"
                iFunID = 30690
            Case "chkCardFull", "chkCardFullQuery"
                iFunID = 1901
            Case "chkOutPutQuery"
                iFunID = 30761
            Case "chkReplaceCard"
                iFunID = 1903
            Case "chkModifyPw"
                iFunID = 30333
            Case "chkCashierPw"
                iFunID = 30334
            Case "chkSale"
                iFunID = 61902
            Case "chkModifyQty"
                iFunID = 20030
            Case "chkUploadbill"
                iFunID = 20055
            Case "chkCollectCount"
                iFunID = 61914
            Case "chkModifyAmt"
                iFunID = 30335
            Case "chkOriginalIntegral"
                iFunID = 20035
            Case "chkNewMemberCard"
                iFunID = 30672
            Case "chkDispatcher"
                iFunID = 61804
        End Select

        ' Picks the operation ID to store and finds any existing row. Functions stored with a
        ' fixed code are matched on both columns; all others are matched on function ID alone.
        Select Case iFunID
            Case 61804, 61805, 61904, 61910, 61901, 61911, 61909, 30761, 61902, 61914
                iOperID = 35060
                objDRows = objDataSet.Tables(0).Select( _
                "JFunctionID =" & iFunID & "and JOperationID = " & iOperID)
            Case 31203, 30625, 30672, 30680, 30690, 1903, 30333, 30334
                iOperID = 35010
                objDRows = objDataSet.Tables(0).Select( _
                "JFunctionID =" & iFunID & "and JOperationID = " & iOperID)
            ' With comparison evaluated before And, this reads 1901 And (name test): True is -1,
            ' so the value is 1901 and matches; False gives 0 and does not. chkCardFull therefore
            ' hits this case and chkCardFullQuery hits the next one.
            Case 1901 And myChkBox.Name = "chkCardFull"
                iOperID = 35010
                objDRows = objDataSet.Tables(0).Select( _
                "JFunctionID =" & iFunID & "and JOperationID = " & iOperID)
            Case 1901 And myChkBox.Name = "chkCardFullQuery"
                iOperID = 35060
                objDRows = objDataSet.Tables(0).Select( _
                "JFunctionID =" & iFunID & "and JOperationID = " & iOperID)
            ' Plain on/off functions are stored with operation ID 1, which PSetControlVale reads
            ' back as Checked = True.
            Case Else
                iOperID = 1
                objDRows = objDataSet.Tables(0).Select( _
                "JFunctionID =" & iFunID)
        End Select

        If myChkBox.Checked Then
            ' An existing matching row is updated in place, so repeated saves never add a
            ' duplicate for the same function and operation.
            If objDRows.Length > 0 Then
                objDRows(0)("JOperationID") = iOperID
            Else
                ' A new row gets the group or user key according to sTableName, matching the
                ' filter PGetUserFunc used.
                If sTableName = "TUserGroupFunc" Then
                    objRow = objSystemLogic.PInsertRows(objDataSet)
                    objRow("JUserGroupID") = iUserID
                    objRow("JFunctionID") = iFunID
                    objRow("JOperationID") = iOperID
                Else
                    objRow = objSystemLogic.PInsertRows(objDataSet)
                    objRow("JUserID") = iUserID
                    objRow("JFunctionID") = iFunID
                    objRow("JOperationID") = iOperID
                End If
            End If
        Else
            ' Unticking marks every matched row for deletion; PUpdate applies the deletion on
            ' save.
            If objDRows.Length > 0 Then
                objSystemLogic.PSetArrayRowToDel(objDRows)
            End If
        End If
    End Sub

    '获取下拉列表值
    Private Sub PGetCmbBoxValue(ByVal myCmbBox As ComboBox)

        Dim iFunID As Integer
        Dim iOperID As Integer
        Dim objDRows() As DataRow

        Select Case myCmbBox.Name
            Case "cmbModifyPrice"
                iFunID = 20003
                ' Index 0 means no right, so the row is deleted; any higher index is stored as the
                ' JOperationID value.
                If cmbModifyPrice.SelectedIndex > 0 Then
                    objDRows = objDataSet.Tables(0).Select("JFunctionID =" & iFunID)
                    If objDRows.Length > 0 Then
                        iOperID = iFunID
                        objDRows(0)("JOperationID") = cmbModifyPrice.SelectedIndex
                    Else
                        objRow = objSystemLogic.PInsertRows(objDataSet)
                        If sTableName = "TUserGroupFunc" Then
                            objRow("JUserGroupID") = iUserID
                            objRow("JFunctionID") = iFunID
                        Else
                            objRow("JUserID") = iUserID
                            objRow("JFunctionID") = iFunID
                        End If
                        iOperID = iFunID
                        objRow("JOperationID") = cmbModifyPrice.SelectedIndex
                    End If
                Else
                    objDRows = objDataSet.Tables(0).Select("JFunctionID =" & iFunID)
                    If objDRows.Length > 0 Then
                        ' Only the first matching row is deleted here, by DataRow.Delete directly,
                        ' while the other combos go through PSetArrayRowToDel.
                        objDRows(0).Delete()
                    End If
                End If
            Case "cmbWholeBillDisc"
                iFunID = 20007
                objDRows = objDataSet.Tables(0).Select("JFunctionID =" & iFunID)
                ' Index 0 removes the row, index 1 stores the typed rate, and index 2 stores 101,
                ' which PSetControlVale reads as "above 100" and maps back to index 2.
                Select Case cmbWholeBillDisc.SelectedIndex
                    Case 0
                        If objDRows.Length > 0 Then
                            objSystemLogic.PSetArrayRowToDel(objDRows)
                        End If
                    Case 1
                        ' The text converts implicitly to Integer; txtWholeBillDisc_Leave has
                        ' already forced it to a whole number from 0 to 100, or to "100".
                        iOperID = txtWholeBillDisc.Text
                        If objDRows.Length > 0 Then
                            objDRows(0)("JOperationID") = iOperID
                        Else
                            objRow = objSystemLogic.PInsertRows(objDataSet)
                            If sTableName = "TUserGroupFunc" Then
                                objRow("JUserGroupID") = iUserID
                                objRow("JFunctionID") = iFunID
                                objRow("JOperationID") = iOperID
                            Else
                                objRow("JUserID") = iUserID
                                objRow("JFunctionID") = iFunID
                                objRow("JOperationID") = iOperID
                            End If
                        End If
                    Case 2
                        iOperID = 101
                        If objDRows.Length > 0 Then
                            objDRows(0)("JOperationID") = iOperID
                        Else
                            objRow = objSystemLogic.PInsertRows(objDataSet)
                            If sTableName = "TUserGroupFunc" Then
                                objRow("JUserGroupID") = iUserID
                                objRow("JFunctionID") = iFunID
                                objRow("JOperationID") = iOperID
                            Else
                                objRow("JUserID") = iUserID
                                objRow("JFunctionID") = iFunID
                                objRow("JOperationID") = iOperID
                            End If
                        End If
                End Select
            Case "cmbSingleGoodsDisc"
                iFunID = 20006
                objDRows = objDataSet.Tables(0).Select("JFunctionID =" & iFunID)
                ' Follows the same three-way scheme as the whole-bill combo, using function 20006
                ' and txtSingleGoodsDisc.
                Select Case cmbSingleGoodsDisc.SelectedIndex
                    Case 0
                        If objDRows.Length > 0 Then
                            objSystemLogic.PSetArrayRowToDel(objDRows)
                        End If
                    Case 1
                        iOperID = txtSingleGoodsDisc.Text
                        If objDRows.Length > 0 Then
                            objDRows(0)("JOperationID") = iOperID
                        Else
                            objRow = objSystemLogic.PInsertRows(objDataSet)
                            If sTableName = "TUserGroupFunc" Then
                                objRow("JUserGroupID") = iUserID
                                objRow("JFunctionID") = iFunID
                                objRow("JOperationID") = iOperID
                            Else
                                objRow("JUserID") = iUserID
                                objRow("JFunctionID") = iFunID
                                objRow("JOperationID") = iOperID
                            End If
                        End If
                    Case 2
                        iOperID = 101
                        If objDRows.Length > 0 Then
                            objDRows(0)("JOperationID") = iOperID
                        Else
                            objRow = objSystemLogic.PInsertRows(objDataSet)
                            If sTableName = "TUserGroupFunc" Then
                                objRow("JUserGroupID") = iUserID
                                objRow("JFunctionID") = iFunID
                                objRow("JOperationID") = iOperID
                            Else
                                objRow("JUserID") = iUserID
                                objRow("JFunctionID") = iFunID
                                objRow("JOperationID") = iOperID
                            End If
                        End If
                End Select
        End Select
    End Sub

    '查找已选择的操作
    Private Sub PGetControlVale()

        Dim myControl As Control

        ' Only Panel children of grbPOSPower are visited, and within each panel only the first
        ' CheckBox or ComboBox in the Controls order is saved, because of the Exit For; any later
        ' control in that panel is skipped.
        For Each myPanel As Control In Me.grbPOSPower.Controls
            If myPanel.GetType Is GetType(Panel) Then
                For Each myControl In myPanel.Controls
                    If myControl.GetType Is GetType(CheckBox) Then
                        PGetChkBoxValue(myControl)
                        Exit For
                    ElseIf myControl.GetType Is GetType(ComboBox) Then
                        PGetCmbBoxValue(myControl)
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    '确定按钮处理
    Private Sub btnPSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSure.Click
        ' Rows for the checkboxes and combos are updated first; the three text fields are written
        ' afterwards with PJDiscRate.
        PGetControlVale()
        PJDiscRate(20027, Trim(txtJDiscRate.Text))
        ' txtInPutCardValue is validated here as well, because the form has no Leave handler for
        ' it.
        PJgdueInputInt(txtInPutCardValue)
        PJDiscRate(20028, Trim(txtInPutCardValue.Text))
        ' 30336 is written only while chkModifyAmt is ticked; when it is unticked, any existing
        ' 30336 row is left as it was.
        If chkModifyAmt.Checked = True Then
            PJDiscRate(30336, Trim(txtMinimumDisc.Text))
        End If

        ' All pending adds, edits and deletions in objDataSet are saved in one call; if PUpdate
        ' returns False, the form stays open with the edits kept.
        If objClientData.PUpdate(objDataSet) Then
            objMsg.PMsgIDFromXml(60020)
            Me.Close()
        End If

    End Sub

    '对打折率的处理
    Private Sub PJDiscRate(ByVal iFunID As Integer, ByVal sText As String)
        ' Upserts one row for the function and stores the text as the JOperationID, so the rate is
        ' written exactly as typed.
        Dim objDRows() As DataRow = objDataSet.Tables(0).Select("JFunctionID =" & iFunID)
        If objDRows.Length > 0 Then
            objDRows(0)("JOperationID") = sText
        Else
            objRow = objSystemLogic.PInsertRows(objDataSet)
            If sTableName = "TUserGroupFunc" Then
                objRow("JUserGroupID") = iUserID
                objRow("JFunctionID") = iFunID
                objRow("JOperationID") = sText
            Else
                objRow("JUserID") = iUserID
                objRow("JFunctionID") = iFunID
                objRow("JOperationID") = sText
            End If
        End If
    End Sub

    '取消按钮处理
    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        Me.Close()
    End Sub

    'textbox的离开事件
    Private Sub txtSingleGoodsDisc_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtSingleGoodsDisc.Leave
        PJgdueInputInt(txtSingleGoodsDisc)
    End Sub
    Private Sub txtWholeBillDisc_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtWholeBillDisc.Leave
        PJgdueInputInt(txtWholeBillDisc)
    End Sub

    '对textbox输入的内容进行判断处理
    Private Sub PJgdueInputInt(ByVal txtControl As TextBox)
        Dim iTemp As Integer
        Dim sTemp As String = txtControl.Text
        Try
            ' Convert.ToInt32 throws on empty, non-numeric or out-of-Int32 text, which sends the
            ' input to the Catch branch.
            Convert.ToInt32(sTemp)
            iTemp = sTemp
            ' Values outside 0–100 are reset to 100: "150" and "-5" both become "100", while "85"
            ' is kept.
            If iTemp < 0 Or iTemp > 100 Then
                objMsg.PMsgIDFromXml(60234)
                txtControl.Text = "100"
            End If
        Catch ex As Exception
            ' Any text that is not a whole number, such as "abc" or an empty field, also falls
            ' back to "100".
            objMsg.PMsgIDFromXml(60035)
            txtControl.Text = "100"
        End Try
    End Sub

    '整单打折率下拉列表值发生变化
    Private Sub cmbWholeBillDisc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbWholeBillDisc.SelectedIndexChanged

        ' Only index 1 needs a rate: it shows the panel and resets the rate to 100, while "none"
        ' and "no limit" hide it.
        Select Case cmbWholeBillDisc.SelectedIndex
            Case 0, 2
                pnlWholeLowest.Visible = False
            Case 1
                pnlWholeLowest.Visible = True
                txtWholeBillDisc.Text = 100
        End Select
    End Sub

    '单品打折率下拉列表值发生变化
    Private Sub cmbSingleGoodsDisc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSingleGoodsDisc.SelectedIndexChanged

        ' Same rule for the single-goods combo; PSetControlVale relies on this reset to 100 before
        ' it writes the stored rate.
        Select Case cmbSingleGoodsDisc.SelectedIndex
            Case 0, 2
                pnlSingleLowest.Visible = False
            Case 1
                pnlSingleLowest.Visible = True
                txtSingleGoodsDisc.Text = 100
        End Select
    End Sub

    '售卡折扣计算
    Private Sub txtJDiscRate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJDiscRate.Leave
        ' Validation runs only when the text changed since GotFocus, so moving focus through the
        ' field without editing does not reset it.
        If Not sOldDiscRate = Trim(txtJDiscRate.Text) Then
            PJgdueInputInt(txtJDiscRate)
        End If
    End Sub

    '取售卡钱箱打折数值
    Private Sub txtJDiscRate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJDiscRate.GotFocus
        sOldDiscRate = Trim(txtJDiscRate.Text)
    End Sub

    '全选全消
    Private Sub chkAllSel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllSel.CheckedChanged
        ' The checkbox label switches between "全消" and "全选" to show what the next click will do.
        If chkAllSel.Checked = True Then
            PAllSel(True)
            chkAllSel.Text = "全消"
        Else
            PAllSel(False)
            chkAllSel.Text = "全选"
        End If
    End Sub

    '全选设置
    Private Sub PAllSel(ByVal bChecked As Boolean)

        Dim myControl As Control

        ' Uses the same panel walk as PGetControlVale, so exactly the checkboxes that will be
        ' saved are set; combo boxes and text fields are not touched.
        For Each myPanel As Control In Me.grbPOSPower.Controls
            If myPanel.GetType Is GetType(Panel) Then
                For Each myControl In myPanel.Controls
                    If myControl.GetType Is GetType(CheckBox) Then
                        CType(myControl, CheckBox).Checked = bChecked
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub chkModifyAmt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkModifyAmt.CheckedChanged
        ' Keeps the minimum-discount field editable only while chkModifyAmt is ticked; this also
        ' fires when PSetControlVale or PAllSel changes the box.
        If chkModifyAmt.Checked Then
            txtMinimumDisc.Enabled = True
        Else
            txtMinimumDisc.Enabled = False
        End If
    End Sub

    Private Sub txtMinimumDisc_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinimumDisc.Leave
        ' Forces the value to a whole number from 0 to 100 before btnPSure_Click may store it
        ' under 30336.
        PJgdueInputInt(txtMinimumDisc)
    End Sub

End Class
