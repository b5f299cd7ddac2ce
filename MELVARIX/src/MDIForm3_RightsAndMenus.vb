' Builds the per-user desktop shortcut lists and provides a few main-window actions.
' PGetShowDesktopPopedom picks a list of candidate function IDs from three things: the last digit
' of the registration code, the industry digit and the shortcut type. PPopedomControl1 then
' narrows that list to the IDs the user passes in oPopedomForm, leaving the result in
' iCurrentArray and the comma string sCurrentArray. PLoadReportDS and PFindTopMenuDS read the
' user's saved TCustomDesksTop rows, limited to that string. Display names are looked up in oDS.
' The settings dialogs reload a list after a save, and one admin-only routine deletes bill data
' from the current month on.
Imports UserManage
Imports SystemShare.GlobalFun
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Partial Public Class MDIForm3
    Inherits SystemShare.ImeForm
#Region "私有函数"
    '   删除 本月以后数据库数据
    Private Sub PDeleteNowMonth()
        ' Only user ID 1 may run this, and only after answering the prompt with the confirming
        ' button; any other user just gets a message. The batch removes rows dated in the current
        ' year from the current month onward. For example, with iCurMonth 9 it removes months 9 to
        ' 12. Later years are left alone because the year must match exactly.
        Dim sSQL As String
        Dim sNowMonth As String
        Dim sNextMonth As String
        Try
            If ClientDataManage.ClientPara.iUserID = 1 Then
                If objmsg.PMsgAskIDFromXmlBybtn2(60620) = False Then
                    Return
                End If
                ' These two subqueries return the in-range bill IDs from the live and history bill
                ' tables. They are embedded as text, so each delete statement evaluates them
                ' again.
                sNowMonth = "select JID from TPosBill where year(JBillDate)=" & ClientDataManage.ClientPara.iCurYear & "  and  month(JBillDate)>= " & ClientDataManage.ClientPara.iCurMonth
                sNextMonth = " select JBillID from TPosBillHist where year(JBillDate)= " & ClientDataManage.ClientPara.iCurYear & " and month(JBillDate)>=" & ClientDataManage.ClientPara.iCurMonth
                ' Grid rows are deleted before their bills because the subqueries find the bill
                ' IDs through the bill tables. Deleting the bills first would leave nothing for
                ' the grid deletes to match. All six statements go to the server in one command.
                sSQL = " delete from TPosGrid where JBillID in " & _
                             "  ( " & sNowMonth & " )  " & _
                             "delete from TPosCollectGrid where JBillID in " & _
                             "  ( " & sNowMonth & " )  " & _
                             "delete  from TPosBill where year(JBillDate)=  " & ClientDataManage.ClientPara.iCurYear & " and  month(JBillDate)>=" & ClientDataManage.ClientPara.iCurMonth & _
                             " delete from TPosCollectGridHist where JBillID in " & _
                             " ( " & sNextMonth & " )  " & _
                             "delete from TPosGridHist where JBillID in " & _
                             " ( " & sNextMonth & " )  " & _
                             "delete from TPosBillHist where year(JBillDate)=  " & ClientDataManage.ClientPara.iCurYear & " and  month(JBillDate)>=" & ClientDataManage.ClientPara.iCurMonth
                objClientData.PRunSelectCmdNoReturn(sSQL)
                ' Reached only when the batch ran without an exception; any failure jumps to the
                ' catch, which shows a different message.
                Call objmsg.PMsgIDFromXml(60023)
            Else
                Call objmsg.PMsgIDFromXml(60621)
            End If

        Catch ex As Exception
            objmsg.PMsgIDFromXml(60025)
        End Try
    End Sub

    ''' <summary>
    ''' Fills lsvReport with the user's chosen report shortcuts (custom type 3) in their saved
    ''' JOrderID order. When no function passes the rights filter, sCurrentArray is empty, the query
    ''' is skipped and the list is not cleared.
    ''' </summary>
    Private Sub PLoadReportDS()
        Dim iLoop As Integer = 0
        PGetShowDesktopPopedom(3)
        oDeskTopReportDS = New DataSet
        If sCurrentArray = "" Then
        Else
            ' The JClassName column here is only an empty placeholder; the real names come from
            ' oDS below. The closing parenthesis of the IN list is carried at the start of the
            ' ordering argument.
            oDeskTopReportDS = objClientData.PSelectByOrderFields("TCustomDesksTop", _
        "convert(varchar,'') as JClassName,JFunctionID,JOrderID", _
          " where JUserID =" & ClientDataManage.ClientPara.iUserID & _
        "and JCustomType = 3 and JFunctionID in (" & sCurrentArray, ") order by JOrderID")

            lsvReport.Items.Clear()
            ' A missing result and a result with no saved rows both leave the just-cleared list
            ' empty.
            If oDeskTopReportDS Is Nothing Then
                Exit Sub
            End If
            If oDeskTopReportDS.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If

            For Each oFirstRow As DataRow In oDeskTopReportDS.Tables(0).Rows
                Dim oRS() As DataRow
                ' The code takes oRS(0), the first oDS row whose JID matches the saved function
                ' ID.
                oRS = oDS.Tables(0).Select("JID=" & oFirstRow("JFunctionID"))

                Dim oLsn As New ListViewItem
                oLsn.Text = oRS(0)("JClassName")
                oLsn.Tag = oRS(0)("JID")
                ' Every report shortcut gets the same icon, whereas the menu shortcuts pick an
                ' icon per function ID.
                oLsn.ImageIndex = 17
                lsvReport.Items.Add(oLsn)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Keeps, in order, only the IDs in iCurrentArray that the user has rights to. It grows
    ''' increArray by one element per hit and joins the kept IDs into sCurrentArray. For example,
    ''' candidates {1301, 1101, 1299} where 1101 fails give iCurrentArray {1301, 1299} and
    ''' sCurrentArray "1301,1299". A candidate ID that appears twice is kept twice, which an SQL IN
    ''' list tolerates.
    ''' </summary>
    Private Sub PPopedomControl1()
        Dim increArray() As Integer
        Dim iLoop As Integer
        increArray = Nothing
        ' Reset to Nothing so the first hit starts the string without a leading comma. With no
        ' hits it stays Nothing, which VB treats as equal to "" in the callers' emptiness checks.
        sCurrentArray = Nothing
        For iLoop = 0 To iCurrentArray.Length - 1

            If oPopedomForm.PPassByPopedom(iCurrentArray(iLoop)) Then
                If increArray Is Nothing Then
                    ReDim Preserve increArray(0)
                Else
                    ReDim Preserve increArray(0 To increArray.Length)
                End If
                increArray(increArray.Length - 1) = iCurrentArray(iLoop)
                If sCurrentArray Is Nothing Then
                    sCurrentArray = iCurrentArray(iLoop)
                Else
                    sCurrentArray = sCurrentArray & "," & iCurrentArray(iLoop)
                End If

            End If
        Next
        ' With no permitted IDs, iCurrentArray becomes a one-element array holding 0 rather than
        ' Nothing.
        If increArray Is Nothing Then
            ReDim Preserve increArray(0)
        End If
        iCurrentArray = increArray
    End Sub
    '得到有权限的自定义显示名称
    Private Sub PGetShowDesktopPopedom(ByVal iThisCustomType As Integer)


        ' Candidate function IDs for desktop type 1 (toolbar menu) when the version digit is 3.
        Dim AllArray() As Integer = New Integer() {1301, 1101, 1299, 1404, 1501, 1302, 1201, 1199, _
                                                   1402, 1502, 1205, 1102, 1202, 1104, 1204, 1110, _
                                                   1210, 1401, 1403, 1407, 1303, 1203, 1103, 1503, _
                                                   1504, 1505, 1506, 1601, 20001, 1901, _
                                                   1408, 31202, 85045, 31204, 30061, 1509, _
                                                   1114, 1214, 1513, 1514, 1108, _
                                                   1109, 1405, 1208, 1209, 1406, 31201, 61901, 1217, 1218, 1219}
        ' One specific registration code gets a shorter type 1 list, which replaces the default
        ' before the version check below.
        If SystemShare.AboutSoftWare.iUserRegCode = 1009956943 Then
            AllArray = New Integer() {1301, 1101, 1299, 1404, 1501, 1302, 1201, 1199, _
                                                       1402, 1502, 1205, 1102, 1202, 1104, 1204, 1110, _
                                                       1210, 1401, 1403, 1407, _
                                                       1503, 1504, 1505, 1506, 1601, 20001, 1901, 1217, 1218, 1219}
        End If
        ' The type 1 list for version digits 5 and 8. It adds further IDs such as 1304, 20017 and
        ' 1312, which have their own icon cases in PLoadMenuDS.
        Dim AllArrayedu() As Integer = New Integer() {1301, 1101, 1299, 1404, 1501, 1302, 1201, 1199, _
                                                   1402, 1502, 1205, 1102, 1202, 1104, 1204, 1110, _
                                                   1210, 1401, 1403, 1407, 1303, 1203, 1103, 1503, _
                                                   1504, 1505, 1506, 1601, 20001, 1901, _
                                                   1304, 1307, 1310, 1311, 1309, 1106, 1206, 1507, 1508, 1408, 31202, 85045, 31204, 30061, _
                                                   1509, _
                                                   1114, 1214, 1513, 1514, 1108, _
                                                   1109, 1405, 1208, 1209, 1406, 31201, 61901, 1217, 1218, 1219, 20017, 1312}
        ' The four type 2 (data settings) lists differ only in the extra IDs 30011/30031 and
        ' 30130/30135 placed before 30601.
        Dim CHILCustomType2Array() As Integer = New Integer() {30100, 31200, 30200, 30900, 30700, _
                                                               30800, 30710, 30300, 30610, 31201, _
                                                               30601}
        Dim CHILCustomType2ArrayEdu() As Integer = New Integer() {30100, 31200, 30200, 30900, 30700, _
                                                               30800, 30710, 30300, 30610, 31201, 30011, 30031, _
                                                                30601}
        Dim CHILCustomType2ArrayEdu2() As Integer = New Integer() {30100, 31200, 30200, 30900, 30700, _
                                                               30800, 30710, 30300, 30610, 31201, 30130, 30135, _
                                                                30601}
        Dim CHILCustomType2ArrayEdu3() As Integer = New Integer() {30100, 31200, 30200, 30900, 30700, _
                                                               30800, 30710, 30300, 30610, 31201, 30011, 30031, 30130, 30135, _
                                                                30601}
        Dim CHILCustomType3Array() As Integer = New Integer() {61507, 61601, 61506, _
                                            61103, 61104, 61503, 61501, 61517, 61516, 61208, 61206, 61504, 61502, 61805, _
                                            61803, 61801, 61902, 61903, 61908, 61982, _
                                                                 61904, 61910, 61914, _
                                            61701, 61702, 61228}
        ' The type 3 list for version digits 5 and 8; 61519 and 61211 each appear twice in it.
        Dim CHILCustomType3ArrayYY() As Integer = New Integer() {61507, 61601, 61506, _
                                            61103, 61104, 61503, 61501, 61517, 61519, 61516, 61211, 61208, 61206, 61504, 61502, 61805, _
                                             61821, 61803, 61801, 61902, 61903, 61908, 61982, _
                                                                 61904, 61910, 61914, _
                                             61701, 61702, 61518, 61519, 61211, 61228}

        ' Dividing by 10 and applying Int takes the tens digit of the version ID. For example, 63
        ' gives Int(6.3) = 6, which selects the type 2 lists that contain 30011/30031.
        iIndustryID = Int(SystemShare.SystemPara.iVerID / 10)
        ' The last decimal digit of the registration code decides which set of lists is used: 3
        ' selects the first set, 5 or 8 the extended set. For any other digit or custom type no
        ' list is assigned, and iCurrentArray keeps what the previous call left.
        iVersionID = Microsoft.VisualBasic.Right(SystemShare.AboutSoftWare.iUserRegCode, 1)
        If iVersionID = 3 Then
            If iThisCustomType = 1 Then
                iCurrentArray = AllArray
            ElseIf iThisCustomType = 2 Then
                If iIndustryID = 6 Then
                    iCurrentArray = CHILCustomType2ArrayEdu
                Else
                    iCurrentArray = CHILCustomType2Array
                End If


            ElseIf iThisCustomType = 3 Then
                iCurrentArray = CHILCustomType3Array
            End If
        ElseIf iVersionID = 5 Or iVersionID = 8 Then
            If iThisCustomType = 1 Then
                iCurrentArray = AllArrayedu
            ElseIf iThisCustomType = 2 Then
                If iIndustryID = 6 Then
                    iCurrentArray = CHILCustomType2ArrayEdu3
                Else
                    iCurrentArray = CHILCustomType2ArrayEdu2
                End If
            ElseIf iThisCustomType = 3 Then
                iCurrentArray = CHILCustomType3ArrayYY
            End If
        Else

        End If

        ' The rights filter runs after every selection, so callers read sCurrentArray and
        ' iCurrentArray only in their filtered form.
        PPopedomControl1()
    End Sub

#End Region

#Region "快捷方式"


    ''' <summary>
    ''' Toggles full screen. When both Bar2 and Bar3 are hidden, the window counts as full screen,
    ''' so this branch shows the panels and bars again; otherwise it hides them. dopMsg is set to
    ''' auto-hide in both branches. The caption names the action the next click will perform.
    ''' </summary>
    Private Sub bbtnFull_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnFull.ItemClick
        If Bar3.Visible = False And Bar2.Visible = False Then
            dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            pctInfoAndReport.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            dopFunction.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            pnlLinkLabel.Visible = True
            bStatus.Visible = True
            Bar3.Visible = True
            Bar2.Visible = True
            bbtnFull.Caption = "全屏"
        Else
            dopFunction.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            pctInfoAndReport.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            bStatus.Visible = False
            Bar3.Visible = False
            Bar2.Visible = False
            pnlLinkLabel.Visible = False
            bbtnFull.Caption = "还原"
        End If
    End Sub

#End Region

#Region "报表设置"


    Private Sub MeuSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeuSet.Click
        Call PSetReport()
    End Sub
    ''' <summary>
    ''' Opens the visibility dialog modally for report shortcuts (type 3), passing it this form and
    ''' the rights object. This form's own iCustomType is set to the same value as the dialog's.
    ''' </summary>
    Private Sub PSetReport()
        Dim objSetting As New BasicEdit.SetDeskTopVisibleForm
        objSetting.iUserID = ClientDataManage.ClientPara.iUserID
        iCustomType = 3
        objSetting.iCustomType = 3
        objSetting.oMDIForm3 = Me
        objSetting.oPopedomForm = oPopedomForm
        objSetting.Text = "报表设置"
        objSetting.iVersionID = Microsoft.VisualBasic.Right(SystemShare.AboutSoftWare.iUserRegCode, 1)
        objSetting.ShowDialog()
        ' Checked after the modal dialog closes. A positive iSaved triggers a reload and is then
        ' reset to 0, so a later opening closed without saving does not reload again.
        If iSaved > 0 Then
            Call PLoadReportDS()
            iSaved = 0
        End If
    End Sub

#End Region

#Region "资料设置"
    Private Sub munLoadSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles munLoadSet.Click
        Call PInfo()
    End Sub
    ''' <summary>
    ''' Follows the same pattern as PSetReport, here for data shortcuts (type 2), and reloads
    ''' through PLoadDataDS after a save.
    ''' </summary>
    Private Sub PInfo()
        Dim objSetting As New BasicEdit.SetDeskTopVisibleForm
        objSetting.iUserID = ClientDataManage.ClientPara.iUserID
        iCustomType = 2
        objSetting.iCustomType = 2
        objSetting.oMDIForm3 = Me
        objSetting.oPopedomForm = oPopedomForm
        objSetting.Text = "资料设置"
        objSetting.iVersionID = Microsoft.VisualBasic.Right(SystemShare.AboutSoftWare.iUserRegCode, 1)
        objSetting.ShowDialog()
        If iSaved > 0 Then
            Call PLoadDataDS()
            iSaved = 0
        End If
    End Sub

#End Region


#Region "工具栏菜单"

    ''' <summary>
    ''' Loads the user's toolbar menu selections (type 1) into oDeskTopMenuDS, which PLoadMenuDS
    ''' then reads. With no permitted IDs the query is skipped and oDeskTopMenuDS keeps its previous
    ''' content.
    ''' </summary>
    Private Sub PFindTopMenuDS()
        PGetShowDesktopPopedom(1)
        If sCurrentArray = "" Then
        Else
            oDeskTopMenuDS = objClientData.PSelectByOrderFields("TCustomDesksTop", _
"convert(varchar,'') as JClassName,JFunctionID,JOrderID", _
  " where JUserID =" & ClientDataManage.ClientPara.iUserID & _
"and JCustomType = 1 and JFunctionID in (" & sCurrentArray, ") order by JOrderID")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds lsvDeskTop from the rows PShowLsvMun returns for iFunID out of oDeskTopMenuDS, so
    ''' PFindTopMenuDS has to run first. Each row's function ID is looked up in oDS, and every
    ''' matching row becomes an item tagged with its JID.
    ''' </summary>
    Private Sub PLoadMenuDS(ByVal iFunID As Integer)
        Dim iLoop As Integer = 0
        Dim oMenuDS As DataSet
        Dim oRS() As DataRow
        Try
            oMenuDS = PShowLsvMun(iFunID, oDeskTopMenuDS)
            ' The list is cleared only after PShowLsvMun has returned. Any later exception is
            ' swallowed silently, so the list can end up partly filled.
            lsvDeskTop.Items.Clear()
            If Not oMenuDS Is Nothing Then
                If oMenuDS.Tables.Count > 0 Then
                    For Each oRow As DataRow In oMenuDS.Tables(0).Rows
                        oRS = oDS.Tables(0).Select("JID=" & oRow("JFunctionID"))
                        For Each oRow1 As DataRow In oRS
                            Dim oLsn As New ListViewItem
                            oLsn.Text = oRow1("JClassName")
                            oLsn.Tag = oRow1("JID")
                            ' The icon is chosen per function ID, and IDs not listed keep the
                            ' ListViewItem's default image index. Several IDs share an icon: 1299
                            ' and 1304 both use 2, 1311 and 1312 use 1, and 1407 and 20017 use 16.
                            Select Case System.Convert.ToInt32(oRow1("JID"))
                                Case 1301
                                    oLsn.ImageIndex = 0
                                Case 1101
                                    oLsn.ImageIndex = 3
                                Case 1299
                                    oLsn.ImageIndex = 2
                                Case 1404
                                    oLsn.ImageIndex = 4
                                Case 1311
                                    oLsn.ImageIndex = 1
                                Case 1302
                                    oLsn.ImageIndex = 7
                                Case 1201
                                    oLsn.ImageIndex = 25
                                Case 1199
                                    oLsn.ImageIndex = 6
                                Case 1402
                                    oLsn.ImageIndex = 10
                                Case 1309
                                    oLsn.ImageIndex = 8
                                Case 1307
                                    oLsn.ImageIndex = 5
                                Case 1310
                                    oLsn.ImageIndex = 9
                                Case 1205
                                    oLsn.ImageIndex = 26
                                Case 1102
                                    oLsn.ImageIndex = 17
                                Case 1202
                                    oLsn.ImageIndex = 15
                                Case 1104
                                    oLsn.ImageIndex = 13
                                Case 1204
                                    oLsn.ImageIndex = 12
                                Case 1110
                                    oLsn.ImageIndex = 14
                                Case 1210
                                    oLsn.ImageIndex = 11
                                Case 1401
                                    oLsn.ImageIndex = 19
                                Case 1403
                                    oLsn.ImageIndex = 18
                                Case 1407
                                    oLsn.ImageIndex = 16
                                Case 1408
                                    oLsn.ImageIndex = 51
                                Case 1217, 1218, 1219
                                    oLsn.ImageIndex = 59
                                Case 1303
                                    oLsn.ImageIndex = 22
                                Case 1304
                                    oLsn.ImageIndex = 2
                                Case 1203
                                    oLsn.ImageIndex = 34
                                Case 1103
                                    oLsn.ImageIndex = 33
                                Case 1106
                                    oLsn.ImageIndex = 36
                                Case 1206
                                    oLsn.ImageIndex = 35
                                Case 1508
                                    oLsn.ImageIndex = 52
                                Case 1507
                                    oLsn.ImageIndex = 53
                                Case 1504
                                    oLsn.ImageIndex = 43
                                Case 1503
                                    oLsn.ImageIndex = 44
                                Case 1506
                                    oLsn.ImageIndex = 47
                                Case 1505
                                    oLsn.ImageIndex = 45
                                Case 1601
                                    oLsn.ImageIndex = 46
                                Case 1901
                                    oLsn.ImageIndex = 21
                                Case 20001
                                    oLsn.ImageIndex = 20
                                Case 31202
                                    oLsn.ImageIndex = 49
                                Case 85045
                                    oLsn.ImageIndex = 54
                                Case 31204
                                    oLsn.ImageIndex = 55
                                Case 30061
                                    oLsn.ImageIndex = 50
                                Case 1509
                                    oLsn.ImageIndex = 56
                                Case 31201
                                    oLsn.ImageIndex = 57
                                Case 61901
                                    oLsn.ImageIndex = 58
                                Case 1502
                                    oLsn.ImageIndex = 40
                                Case 1501
                                    oLsn.ImageIndex = 39
                                Case 1114
                                    oLsn.ImageIndex = 37
                                Case 1214
                                    oLsn.ImageIndex = 41
                                Case 1513
                                    oLsn.ImageIndex = 38
                                Case 1514
                                    oLsn.ImageIndex = 42
                                Case 1108
                                    oLsn.ImageIndex = 28
                                Case 1109
                                    oLsn.ImageIndex = 27
                                Case 1405
                                    oLsn.ImageIndex = 32
                                Case 1208
                                    oLsn.ImageIndex = 29
                                Case 1209
                                    oLsn.ImageIndex = 30
                                Case 1406
                                    oLsn.ImageIndex = 31
                                Case 20017
                                    oLsn.ImageIndex = 16
                                Case 1312
                                    oLsn.ImageIndex = 1
                            End Select
                            lsvDeskTop.Items.Add(oLsn)
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


#End Region



End Class
