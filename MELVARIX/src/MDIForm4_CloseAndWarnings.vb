' Runs the main window's navigation and lifetime. Double-clicks on the desktop list or the tree
' either drill into child menu rows from oDS or launch a function through PEventInterface. Loading
' fills the status bar, reads permissions, logs the login on a background thread and builds the
' menu lists. Closing asks for confirmation by start step, logs the logout and releases the data
' connection. A timer drives a background message worker, login warnings open their forms, trial
' mode disables some buttons, and PShowHider brings an open child window to the front.
Imports ClientShare
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports DevExpress.XtraBars
Imports SystemShare.ApplicationUnit
Imports System.Data.SqlClient
Imports System.Math
Imports ClientDataManage.ClientData
Imports SystemShare
Imports ClientShare.IMainWindowsAction
Imports System.ComponentModel
Imports System.Threading
Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports DevExpress.XtraEditors
Imports ClientShare.ClientApp
Imports BasicEdit.GeneralForm

Partial Public Class MDIForm4
    Inherits SystemShare.ImeForm

    Private Sub PDoubleClick()
        Dim oRows As DataRow()

        ' Finds rows whose JParentID equals the selected item's Tag. Each Tag holds a JID, so any
        ' rows found are that entry's children.
        oRows = oDS.Tables(0).Select("JParentID =" & lsvDeskTop.SelectedItems(0).Tag)
        ' With no child rows the entry is a leaf, and its Tag is passed on as a function ID.
        ' Otherwise the list is refilled with the children.
        If oRows.Length = 0 And lsvDeskTop.SelectedItems.Count > 0 Then
            PEventInterface(lsvDeskTop.SelectedItems(0).Tag)
        Else

            Dim JIndex As Integer = 0
            ' The Else branch is also reached when nothing is selected and no rows match, so the
            ' list is cleared only if there are children to show.
            If Not oRows.Length = 0 Then lsvDeskTop.Clear()
            For Each dr As DataRow In oRows
                lsvDeskTop.Items.Add(dr.Item("JClassName"))
                ' The list was just cleared, so JIndex is the new item's position. Storing the
                ' row's JID in its Tag lets the next double-click drill one level deeper.
                lsvDeskTop.Items(JIndex).Tag = dr.Item("JID")
                JIndex = JIndex + 1
            Next
        End If
    End Sub
    Private Sub TrvDoubleClick(ByVal trv As TreeNode)
        Dim oRows As DataRow()
        If trv.Tag Is Nothing Then Return
        ' A node with child rows does nothing here; only a leaf launches a function.
        oRows = oDS.Tables(0).Select("JParentID =" & trv.Tag)
        If oRows.Length = 0 Then
            ' These three captions launch the fixed IDs 80057, 80058 and 80059 instead of their
            ' Tag. PShowHider turns the same IDs into 30101, 1101 and 1201 when it looks for open
            ' windows.
            Select Case trv.Text
                Case "部门资料"
                    PEventInterface(80057)
                Case "直拨采购单"
                    PEventInterface(80058)
                Case "直拨销售单"
                    PEventInterface(80059)
                Case Else
                    PEventInterface(CInt(trv.Tag))
            End Select
        End If
    End Sub
    '菜单区域程序
    Private Sub barbtnReUser_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnReUser.ItemClick
        PReplaceInput(80001)
    End Sub

    Private Sub bbtnRePwd_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnRePwd.ItemClick
        PReplacePassWord(80002)
    End Sub

    Private Sub bbtnExit_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExit.ItemClick
        PExitSystem()
    End Sub

    Private Function PDispTitleNameByVer(ByVal iUserRegCode As Integer, ByVal sTitleName As String) As String
        Dim sTitle As String = Nothing
        ' The key joins the tens part of iVerID with the last digit of iUserRegCode. For example,
        ' iVerID 45 gives Int(4.5) = 4, and a code ending in 3 makes "43", the general-industry
        ' case. Any key not listed returns Nothing.
        Select Case CStr(Int(SystemShare.SystemPara.iVerID / 10)) & Strings.Right(iUserRegCode, 1)
            Case CStr(33), CStr(35), CStr(38) '电子行业
                sTitle = sTitleName & "电子行业"
            Case CStr(43), CStr(45), CStr(48) '通用行业
                sTitle = sTitleName & "通用行业"
            Case CStr(63), CStr(65), CStr(68) '服装鞋帽行业
                sTitle = sTitleName & "服装鞋帽行业"
            Case CStr(53), CStr(55), CStr(58) '食品行业
                sTitle = sTitleName & "食品及化妆品行业"
            Case CStr(73), CStr(75), CStr(78) '超市
                sTitle = sTitleName & "超市便利店行业"
            Case CStr(83), CStr(85), CStr(88) '饰品
                sTitle = sTitleName & "饰品及工艺品行业"
            Case CStr(93), CStr(95), CStr(98) '手机
                sTitle = sTitleName & "手机通讯行业"
        End Select
        Return sTitle
    End Function

    Private Sub MDIForm4_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Below step 100 the form closes without asking and without a logout entry. The connection
        ' is still released at the end.
        If ClientDataManage.ClientPara.iStartStep < 100 Then

        Else
            '非预期结束软件
            If ClientDataManage.ClientPara.iStartStep >= 150 _
            AndAlso Not objmsg.PMsgAskIDFromXmlBybtn2(60256) Then
                e.Cancel = True
            Else
                Try
                    ' Writes daily-book entry type 2; PWriteDaily writes type 1 at load. If this
                    ' call throws, the step is not reset and Application.Exit is skipped, but the
                    ' close still goes ahead.
                    objClientData.PWriteDailyBook(2, ClientDataManage.ClientPara.iDeptID, ClientDataManage.ClientPara.iUserID)
                    ' Application.Exit raises this Closing again: below step 100 it closes without asking
                    ClientDataManage.ClientPara.iStartStep = 0
                    Application.Exit()
                Catch ex As Exception

                End Try
            End If
        End If
        '结束数据连接
        If Not e.Cancel AndAlso Not objClientData Is Nothing Then objClientData.PDescUser()
    End Sub

    Private Sub PSetMDILoadValue()
        Dim objStatusForm As SystemShare.StatusForm = Nothing
        Try
            ' This local oDS hides the oDS used by PDoubleClick and TrvDoubleClick, so the query
            ' below does not replace their menu rows.
            Dim oDS As DataSet
            Dim sSql As String
            Dim iType As Integer
            Dim thread As System.Threading.Thread
            '显示处理
            Try
                objStatusForm = New SystemShare.StatusForm
                objStatusForm.Show("正在获取数据......", Nothing)
                Cursor.Current = Cursors.WaitCursor
                btiStatus.Caption = ClientPara.sStatus
                btiAccID.Caption = "账套号：" & CStr(ClientPara.iAccID)
                btiTime.Caption = "业务期间：" & CStr(ClientPara.iCurYear) & "年" & CStr(ClientPara.iCurMonth) & "月"
                btiDept.Caption = "机构：" & CStr(ClientPara.sDeptName)
                btiUserName.Caption = "操作员：" & CStr(ClientPara.sUserName)

                '查找直拨菜单权限是否有权限
                sSql = " Where (JUserID =" & ClientPara.iUserID & " and JFunctionID =80004 " & _
                              "and JOperationID =35010) " & _
                              "or (JUserID = " & ClientPara.iUserID & " and JFunctionID = 80005 " & _
                              "and JOperationID = 35010) Or (JUserID =" & ClientPara.iUserID & " and " & _
                              "JFunctionID =80006  and JOperationID =35010) order by JFunctionID"
                oToNextDS = objClientData.PSelect("TUserFunc", sSql)

                ' The login entry (type 1) is written on its own thread so loading continues.
                ' PWriteDaily is Shared and reads only ClientPara values.
                thread = New System.Threading.Thread(AddressOf PWriteDaily)
                thread.Start()

                oDS = objClientData.PSelect("VUserAndGroup", " Where JID =" & ClientPara.iUserID)
                If Not oDS Is Nothing Then
                    ' iType takes the user's parent group ID, or 6 when the group name is 店长组.
                    iType = CInt(oDS.Tables(0).Rows(0).Item("JParentGroupID"))
                    If oDS.Tables(0).Rows(0).Item("JGroupName") = "店长组" Then
                        iType = 6
                    End If
                End If

                ' PFindMenu fills the desktop, info and bill lists from roots 85007, 85032 and 0.
                ' The desktop list is then hidden in favour of the start panel.
                PAddLsvMenu()
                PFunctionID()
                PFindMenu(85007, lsvDeskTop)
                oStartLsvForm.pnlMemFacture.Visible = True
                lsvDeskTop.Visible = False
                PFindMenu(85032, lsvInfo)
                PFindMenu(0, lsvBill)
                PLblAddClickEvent()

            Catch err As Exception
                ' A load error is discarded, so loading stops at the failing step without any
                ' message.
                err.ToString()
            End Try
            '隐藏处理窗口
        Finally
            objStatusForm.Close()
            Cursor.Current = Cursors.Default

        End Try
    End Sub
    Public Shared Sub PWriteDaily()
        objClientData.PWriteDailyBook(1, ClientDataManage.ClientPara.iDeptID, ClientDataManage.ClientPara.iUserID)
    End Sub

    Private Sub tmeWarning_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmeWarning.Tick
        ' In trial mode the first tick stops the timer. Otherwise, once bStartChkMsg is set, each
        ' tick starts bsSendMsg only if it is not busy, so runs never overlap.
        If SystemPara.iNetTryID > 0 Then
            tmeWarning.Stop()
        Else
            If Not bStartChkMsg Then Return
            If Not bsSendMsg.IsBusy Then
                bsSendMsg.RunWorkerAsync()
            End If

        End If
    End Sub

    Private Sub PAutoWarningByCurUser()
        Dim oWarnDS As DataSet
        Dim oDr As DataRow
        Dim iIndex As Integer

        oWarnDS = objClientData.PSelectByFields("TWarningInform", "JFunctionID", " Where JUserID =" & ClientPara.iUserID)
        If oWarnDS Is Nothing Then Return
        If oWarnDS.Tables(0).Rows.Count = 0 Then Return
        ' iJPreDays comes from the first row only and is used for every warning below.
        iJPreDays = CInt(oWarnDS.Tables(0).Rows(0).Item("JPreDays"))

        For Each oDr In oWarnDS.Tables(0).Rows
            iIndex = Convert.ToInt32(oDr.Item("JFunctionID"))
            ' The employee form opens only when UISupportForm.GetInstance(31201) returns True. Its
            ' Name is the function ID, so PShowHider can find it later.
            If iIndex = 31201 Then
                If UISupportForm.GetInstance(31201) Then
                    Dim frmQuery31201 As New EmployeeBrowseForm
                    frmQuery31201.Name = 31201
                    frmQuery31201.iFunctionID = 31201
                    frmQuery31201.iChooseID = 1
                    frmQuery31201.DayForNotice = iJPreDays

                    PShowChildForm(frmQuery31201, 31201)
                End If

            ElseIf iIndex = 1302 Then
                ' The warning bill form is modal, so the loop waits until it is closed.
                Dim oWBillForm As New BasicEdit.WarningBillForm
                oWBillForm.Owner = Me
                If Not oWBillForm Is Nothing Then
                    oWBillForm.Activate()
                    oWBillForm.ShowDialog()
                    oWBillForm.Dispose()
                End If
            End If

        Next
    End Sub

    Private Sub PMainItemEnableFalseByNetTry(ByVal myBtnItem As BarButtonItem)
        If SystemPara.iNetTryID > 0 Then           '处于试用状态时，账套管理按钮无效
            ' While in trial mode these six button IDs are disabled; other buttons keep their
            ' state.
            Select Case myBtnItem.Id
                Case 80004, 20015, 80012, 80007, 80006, 80002
                    myBtnItem.Enabled = False
            End Select
        End If
    End Sub

    Private Function PShowHider(ByVal iFuncID As Integer) As Boolean
        ' Maps a function ID to the name its child window carries. The seven listed IDs get "99"
        ' appended as text, for example 20016 becomes 2001699.
        If iFuncID = 80057 Then
            iFuncID = 30101
        ElseIf iFuncID = 80058 Then
            iFuncID = 1101
        ElseIf iFuncID = 80059 Then
            iFuncID = 1201
        Else
            Select Case iFuncID
                Case 1000, 20016, 20017, 20018, _
                    20019, 31210, 31215
                    iFuncID = iFuncID & 99

            End Select
        End If

        ' Names are compared with the integer ID, and the first match is restored and activated.
        ' True tells the caller a window is already open; False means none matched.
        For i As Integer = 0 To MdiChildren.Length - 1
            If Me.MdiChildren(i).Name = iFuncID Then
                Me.MdiChildren(i).WindowState = FormWindowState.Normal '显示及放到最前面
                Me.MdiChildren(i).Activate()
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub POpenBillQueryConditionForm(ByVal iFunID As Integer)
        ' The same ID is set as both function and bill function. The dialog is modal and is
        ' disposed once it closes.
        Dim oQueryForm As New TSBillQueryConditionForm()
        oQueryForm.iFunctionID = iFunID
        oQueryForm.iBillFunctionID = iFunID
        oQueryForm.ShowDialog()
        oQueryForm.Dispose()
    End Sub
End Class
