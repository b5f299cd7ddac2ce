''' <summary>
''' Runs one dialog in five modes chosen by iOperationID: account-set backup (0), restore from a .TS
''' file (1), and clearing of financial (2), distribution (3) or retail-bill (4) data. Load relabels
''' and resizes controls for the mode and binds the account combo to oListDS. Choosing an account
''' sets sTargetDBName, and the browse button builds sFilePathName and sSourceDBName from the chosen
''' path. The OK handler reads SAdminCon.xml and calls oServerData. Backup runs on a worker thread
''' while the UI thread polls the shared _threaddoing flag; restore and clearing run synchronously,
''' and every path that doesn't return early closes the form.
''' </summary>
Public Class BackupAccountForm
    Inherits UISer

    ''' <summary>
    ''' 选择的文件存放的路径+文件名
    ''' </summary>
    Private sFilePathName As String
    ''' <summary>
    ''' sSourceDBName is the chosen file's name without its folder and its ".TS" ending;
    ''' sTargetDBName is the JDBName of the account set selected in the combo.
    ''' </summary>
    Private sSourceDBName, sTargetDBName As String
    ''' <summary>
    ''' Must be filled before Load, because Load binds Tables(0) straight away; the handlers read
    ''' its JAccountSetName, JDBName and JAccountSetID columns.
    ''' </summary>
    Public oListDS As DataSet
    Private _threaddone As Boolean
    ''' <summary>
    ''' Shared between the UI thread and the backup worker: set just before the thread starts and
    ''' cleared by PThreadBackup when the backup call returns.
    ''' </summary>
    Private _threaddoing As Boolean

    ''' <summary>
    ''' 加载窗口
    ''' </summary>       
    Private Sub BackupAccount_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Modes 0 and 1 keep the path controls and shrink the form; modes 2 to 4 hide them and
        ' show the clear options. Only mode 3 shows the delete-goods box, and only mode 4 shows
        ' the department and date panels.
        Select Case iOperationID
            Case 0
                Me.Text = "数据备份"
                PSetCtrlSize()
            Case 1
                Me.lblSeleAccSet.Text = "恢复账套："
                Me.Text = "数据恢复"
                Me.grbBackup.Text = "数据恢复"
                Me.lblPath.Text = "恢复路径："
                PSetCtrlSize()
            Case 2
                Me.lblSeleAccSet.Text = "清除账套："
                Me.Text = "财务数据清除"
                Me.grbBackup.Text = "财务数据清除"
                PClearDataCtrlValue()
            Case 3
                Me.lblSeleAccSet.Text = "清除账套："
                Me.Text = "分销数据清除"
                Me.grbBackup.Text = "分销数据清除"
                PClearDataCtrlValue()
                Me.chkDelGoods.Visible = True
            Case 4
                Me.lblSeleAccSet.Text = "选择账套："
                Me.Text = "零售单据清除"
                Me.grbBackup.Text = "零售单据清除"
                Me.pnlJDeptID.Visible = True
                Me.pnlClearDate.Visible = True
                PClearDataCtrlValue()
        End Select

        ' The selection handler indexes this same table by SelectedIndex, so the combo's order and
        ' the table's row order must match.
        Me.cmbSeleAccSet.DataSource = oListDS.Tables(0)
        Me.cmbSeleAccSet.DisplayMember = "JAccountSetName"

    End Sub

    ''' <summary>
    ''' 关闭窗体
    ''' </summary>
    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 确定，开始备份账套
    ''' </summary>       
    Private Sub btnPSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSure.Click

        '-----加入账套密码-------
        Dim iReturnID As Integer
        Dim dsAdmin As DataSet
        Dim drAdmin As DataRow

        Dim strPassNumber As String
        Dim formStatus As SystemShare.StatusForm
        Dim thread As Threading.Thread
        ' The DoEvents loop below keeps processing clicks while a backup runs, so a second click
        ' on OK returns here instead of starting another backup.
        If _threaddoing Then Exit Sub
        '2010.02.08新加代码
        If Not (iOperationID = 3 Or iOperationID = 2 Or iOperationID = 4) Then
            ' Backup and restore both need a path picked with the browse button. Changing the
            ' account clears it, so the user must browse again after switching.
            If sFilePathName = "" Then
                PMsgIDFromXml(60060)
                Exit Sub
            End If
        End If


        If iOperationID = 0 Then    '账套备份

            dsAdmin = New DataSet
            dsAdmin.ReadXml(Application.StartupPath & "\SAdminCon.xml", XmlReadMode.ReadSchema)

            drAdmin = dsAdmin.Tables(0).Rows(0)
            ' Saves the chosen folder as the next default browse folder; the file is only written
            ' back after the backup thread has finished.
            drAdmin("JBackUpPath") = Me.fbdPath.SelectedPath & "\"
            '=================================
            '多线程


            strPassNumber = SystemShare.sysFunction.PGetPassNumber(drAdmin("JBackupPassword"))


            formStatus = New SystemShare.StatusForm()
            formStatus.Show("正在备份账套，请稍候…", Nothing)

            Cursor.Current = Cursors.WaitCursor
            thread = New Threading.Thread(AddressOf PThreadBackup)
            _threaddoing = True
            _threaddone = False
            ' The thread start takes a single argument, so the values are packed into an array in
            ' the order PThreadBackup unpacks them: target DB, file path, True, password.
            thread.Start(New Object() {sTargetDBName, sFilePathName, True, strPassNumber})

            '=================================
            ' Wait until the backup thread is finished, whilst keeping Windows alive
            Do While _threaddoing     ' until backup thread is finished

                ' Polls every 100 ms and pumps messages so the form and status window keep
                ' repainting; this handler does not return until the worker clears _threaddoing.
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()

            Loop

            If Not formStatus Is Nothing Then
                formStatus.Close()
                formStatus.Dispose()
            End If

            Cursor.Current = Cursors.Default

            dsAdmin.WriteXml(Application.StartupPath & "\SAdminCon.xml", XmlWriteMode.WriteSchema)

        ElseIf iOperationID = 1 Then '账套恢复

            If PMsgAskIDFromXmlBybtn2(60331) Then

                Dim sSuperPass As String = ""
                Dim da As DataSet = New DataSet()
                da.ReadXml(Application.StartupPath & "\SAdminCon.xml", XmlReadMode.ReadSchema)
                sSuperPass = SystemShare.sysFunction.PGetPassNumber(da.Tables(0).Rows(0)("JBackupPassword"))

                ' Only a positive return counts as success. Otherwise SAccUnitSet.xml is left
                ' unchanged, though the form still closes.
                iReturnID = oServerData.PReStoreDataBase(sTargetDBName, sSourceDBName, sFilePathName, Application.StartupPath, sSuperPass)
                If iReturnID > 0 Then

                    ' A set restored from the demo set gets JStateID reset to 0 in SAccUnitSet.xml
                    ' for the target database.
                    If sSourceDBName = "示范账套" Then
                        Dim dsAcc As DataSet
                        dsAcc = oServerData.PReadXML("SAccUnitSet.xml")
                        If Not dsAcc Is Nothing Then
                            ' Selects the SAccUnitSet row whose JDBName matches the restored
                            ' target database.
                            Dim drset() As DataRow = dsAcc.Tables(0).Select("JDBName = '" & sTargetDBName & "'")
                            drset(0)("JStateID") = 0
                            oServerData.PWriteXML("SAccUnitSet.xml", dsAcc)
                        End If

                    End If

                End If
            Else
                ' Answering no returns without closing, so another file or account can still be
                ' chosen.
                Exit Sub
            End If

        ElseIf iOperationID = 3 Or iOperationID = 2 Or iOperationID = 4 Then '清除数据
            ' The account-set number is the integer after "MELVARIX", the first eight characters of
            ' the database name. Zero or less skips clearing and just closes the form.
            Dim iAccountSetNum As Integer = sTargetDBName.Substring(8)

            If iAccountSetNum > 0 Then

                dsAdmin = New DataSet
                dsAdmin.ReadXml(Application.StartupPath & "\SAdminCon.xml", XmlReadMode.ReadSchema)

                drAdmin = dsAdmin.Tables(0).Rows(0)

                Dim bCanClear As Boolean = True
                If iOperationID = 4 Then
                    ' Any row left in tposbill blocks the retail clear, in both clear-all and
                    ' date-range modes.
                    Dim dsTemp As DataSet = oServerData.PRunSelectCmd("select top 1 jid from tposbill", iAccountSetNum)
                    If dsTemp.Tables(0).Rows.Count > 0 Then bCanClear = False
                End If

                If Not bCanClear Then
                    MsgBox("要执行该操作必需先到客户机执行零售日结！", MsgBoxStyle.Information, "提示")
                    Exit Sub
                End If

                '清除所有数据
                If rdbClearAll.Checked Then

                    ' For retail clearing, the selected department ID goes in the third argument,
                    ' where 0 is the "all" row added by the selection handler; other modes pass 0.
                    ' The empty strings mean no date range.
                    If iOperationID = 4 Then '零售单据
                        oServerData.PClearDBData(iAccountSetNum, iOperationID, cmbJDeptID.SelectedValue, _
                                                drAdmin("JBackUpPath"), Me.chkDelGoods.Checked, "", "")
                    Else
                        oServerData.PClearDBData(iAccountSetNum, iOperationID, 0, _
                                                drAdmin("JBackUpPath"), Me.chkDelGoods.Checked, "", "")
                    End If

                Else
                    If iOperationID = 4 Then '零售单据
                        Dim iEndYearMon, iBeginYearMon As Integer
                        ' Months are encoded as year*100+month so they compare as integers; for
                        ' example, March 2024 becomes 202403. The day of the month is ignored.
                        iEndYearMon = (Me.dtpEnd.Value.Year * 100) + Me.dtpEnd.Value.Month
                        iBeginYearMon = (Me.dtpBegin.Value.Year * 100) + Me.dtpBegin.Value.Month

                        If iEndYearMon < iBeginYearMon Then
                            MsgBox("结束日期不能在开始日期之前。", MsgBoxStyle.Information, "提示")
                            Exit Sub
                        End If

                        Dim dsPara As DataSet
                        dsPara = oServerData.PSelectIntoDSByAcc("TSystemPara", " WHERE JID IN (41006, 41007) ", iAccountSetNum)
                        ' The current business period is built from the two TSystemPara rows,
                        ' taking Rows(0) as the year and Rows(1) as the month; JPara values 2024
                        ' and 5 give 202405.
                        Dim iYearMonCur As Integer = dsPara.Tables(0).Rows(0).Item("JPara") * 100 + dsPara.Tables(0).Rows(1).Item("JPara")

                        'YYYYMM>=当前业务年月时，不能清除
                        'YYYYMM非当期的所有数据，包括YYYYMM
                        If ((Me.dtpBegin.Value.Year * 100) + Me.dtpBegin.Value.Month) >= iYearMonCur Or ((Me.dtpEnd.Value.Year * 100) + Me.dtpEnd.Value.Month) >= iYearMonCur Then
                            ' Both ends must fall strictly before the current period. With 202405,
                            ' a range of 202401 to 202404 passes, while any end at 202405 or later
                            ' is refused.
                            MsgBox("只能清除当前业务期间 [" & CStr(iYearMonCur) & "] 之前的零售单据数据。", MsgBoxStyle.Information, "提示")
                            Exit Sub
                        End If

                        oServerData.PClearDBData(iAccountSetNum, iOperationID, Me.cmbJDeptID.SelectedValue, _
                                                drAdmin("JBackUpPath"), Me.chkDelGoods.Checked, Me.dtpBegin.Value.Year * 100 + Me.dtpBegin.Value.Month, _
                                                Me.dtpEnd.Value.Year * 100 + Me.dtpEnd.Value.Month)
                    Else
                        ' For modes 2 and 3, the cutoff year-month from the up-down controls goes
                        ' in the third argument as YYYYMM.
                        oServerData.PClearDBData(iAccountSetNum, iOperationID, Me.nudYear.Value * 100 + Me.nudMonth.Value, _
                                                  drAdmin("JBackUpPath"), Me.chkDelGoods.Checked, "", "")
                    End If

                End If
            End If
        End If

        ' Reached after a backup, after any restore attempt whatever its result, and after
        ' clearing, or when the account number is zero or less.
        Me.Close()
    End Sub

    Private Sub PThreadBackup(ByVal args() As Object)
        ' Runs on the worker thread. The flags change only after the backup call returns, which
        ' ends the waiting loop in the OK handler.
        oServerData.PBackUpDataBase(args(0), args(1), args(2), args(3))
        _threaddoing = False
        _threaddone = True
    End Sub

    Private Sub cmbSeleAccSet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSeleAccSet.SelectedIndexChanged
        ' A new account invalidates any previously chosen path or file.
        sFilePathName = ""
        Me.txtPath.Text = ""
        If Not oListDS Is Nothing Then
            If oListDS.Tables(0).Rows.Count > 0 Then
                ' Guarded against an empty table; the index is the combo's position in the same
                ' bound table.
                sTargetDBName = oListDS.Tables(0).Rows(Me.cmbSeleAccSet.SelectedIndex).Item("JDBName")
            End If
        End If
        If iOperationID = 4 Then
            ' Mode 4 reloads departments with JDeptType > 0 from the selected account set, then
            ' appends a JID 0 "all" row at the end of the list.
            Dim dsDept As DataSet = oServerData.PRunSelectCmd("SELECT JID, JClassName FROM TDepartment WHERE JDeptType > 0", oListDS.Tables(0).Rows(Me.cmbSeleAccSet.SelectedIndex).Item("JAccountSetID"))

            Dim drDept As DataRow = dsDept.Tables(0).NewRow()
            drDept("JID") = 0
            drDept("JClassName") = "-全部机构-"
            dsDept.Tables(0).Rows.Add(drDept)

            Me.cmbJDeptID.DataSource = dsDept.Tables(0)
            Me.cmbJDeptID.DisplayMember = "JClassName"
            Me.cmbJDeptID.ValueMember = "JID"
        End If

    End Sub

    '======================================================
    '浏览按钮
    '======================================================
    Private Sub btnPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPath.Click
        Dim dsAdmin As DataSet
        Dim drAdmin As DataRow

        If iOperationID = 0 Then '------账套备份
            dsAdmin = New DataSet
            dsAdmin.ReadXml(Application.StartupPath & "\SAdminCon.xml", XmlReadMode.ReadSchema)

            drAdmin = dsAdmin.Tables(0).Rows(0)
            With Me.fbdPath
                .SelectedPath = drAdmin("JBackUpPath")
                If Me.fbdPath.ShowDialog = DialogResult.OK Then
                    ' The backup file is named folder\DBName_yyyyMMdd.TS, using today's date.
                    sFilePathName = Me.fbdPath.SelectedPath & "\" & sTargetDBName & "_" & Format(Now, "yyyyMMdd") & ".TS"
                    '加入备份的数据库名
                    Dim iLen, iLastSlash As Integer
                    iLen = sFilePathName.Length()
                    iLastSlash = sFilePathName.LastIndexOf("\")
                    If iLen >= 0 And iLastSlash >= 0 Then
                        ' Mid is 1-based, so start iLastSlash+2 is the first character after the
                        ' last backslash. The length drops the last four characters ".TS"; for
                        ' "C:\b\X_1.TS", the length is 11 and the slash index is 3, giving start 5
                        ' and length 4, which yields "X_1".
                        sSourceDBName = Mid(sFilePathName, iLastSlash + 2, iLen - 4 - iLastSlash)
                    End If
                    '------------
                    Me.txtPath.Text = sFilePathName
                End If
            End With
        ElseIf iOperationID = 1 Then
            '账套恢复
            Dim oReadPathDS As DataSet
            Dim drPath As DataRow

            oReadPathDS = New DataSet("ReadPath")
            oReadPathDS.ReadXml(Application.StartupPath & "\SAdminCon.xml", XmlReadMode.ReadSchema)
            drPath = oReadPathDS.Tables(0).Rows(0)

            With Me.ofdPath
                .Filter = "(*.ts)|*.ts"
                .FilterIndex = 1
                .InitialDirectory = "c:\"
                .Title = "选择恢复路径"
                ' Overrides the "c:\" set two lines above with the saved backup folder.
                .InitialDirectory = drPath("JBackUpPath")
                If Me.ofdPath.ShowDialog = DialogResult.OK Then
                    sFilePathName = Me.ofdPath.FileName
                    '加入恢复的数据库名
                    Dim iLen, iLastSlash As Integer
                    iLen = sFilePathName.Length()
                    iLastSlash = sFilePathName.LastIndexOf("\")
                    If iLen >= 0 And iLastSlash >= 0 Then
                        ' The same name extraction as for backup. The restore passes this as the
                        ' source name, and the demo-set check compares against it.
                        sSourceDBName = Mid(sFilePathName, iLastSlash + 2, iLen - 4 - iLastSlash)
                    End If
                    Me.txtPath.Text = sFilePathName

                End If
            End With
        End If
    End Sub

    Private Sub PSetCtrlSize()
        ' Modes 0 and 1 have no clear options, so the group box, both buttons and the form move up
        ' or shrink by the same 35 pixels.
        Me.grbBackup.Height = Me.grbBackup.Height - 35
        Me.btnPSure.Location = New Point(Me.btnPSure.Location.X, Me.btnPSure.Location.Y - 35)
        Me.btnPCancel.Location = New Point(Me.btnPCancel.Location.X, Me.btnPCancel.Location.Y - 35)
        Me.Height = Me.Height - 35
    End Sub

    Private Sub PClearDataCtrlValue()
        Me.lblPath.Visible = False
        Me.txtPath.Visible = False
        Me.btnPath.Visible = False

        Me.lblExplain.Visible = True
        Me.pnlDataToDate.Visible = True

        ' When this changes the checked state, CheckedChanged runs and sets the explanation text
        ' and disables the period inputs.
        Me.rdbClearAll.Checked = True
        Me.lblLine.Visible = True
        ' Defaults the clearing cutoff and the retail date range to the current year and month.
        Me.nudYear.Value = Now.Year
        Me.nudMonth.Value = Now.Month

        Me.dtpBegin.Value = Now
        Me.dtpEnd.Value = Now
    End Sub

    Private Sub rdbClearAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbClearAll.CheckedChanged
        ' Clear-all disables the period inputs; partial clearing enables them. In mode 4 the
        ' date-range panel is switched along with the year and month inputs, and the explanation
        ' gets retail wording.
        If Me.rdbClearAll.Checked Then
            Me.lblExplain.Text = "说明：本功能只保留基本资料，清除所有单据和账簿数据！"
            Me.nudYear.Enabled = False
            Me.nudMonth.Enabled = False
            If iOperationID = 4 Then
                Me.lblExplain.Text = "说明：本功能将清除所有零售单据！(清除前，请先零售日结。)"
                Me.pnlClearDate.Enabled = False
            End If
        Else
            Me.lblExplain.Text = "说明：本功能保留基本资料和设定时期以后(包括设定时期)的所有单据和账簿数据，设定时期之前的所有单据和账簿数据将被清除！"
            Me.nudYear.Enabled = True
            Me.nudMonth.Enabled = True
            If iOperationID = 4 Then
                Me.lblExplain.Text = "说明：本功能只清除设定日期区间内的零售单据。"
                Me.pnlClearDate.Enabled = True
            End If
        End If
    End Sub
End Class
