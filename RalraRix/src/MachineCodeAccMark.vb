''' <summary>
''' Edits which account sets each workstation code is linked to, keeping the links as rows of
''' JMachineID and JAccountSetID in an XML file read and written through oServerData. On load, the
''' station rows feed the workstation list on the left and the account-set file fills the checked
''' list on the right; choosing a station rebuilds the check marks from its rows. A row whose
''' JAccountSetID is 0 marks a station as linked to every account set, and a newly typed station
''' starts with such a row. Edits go straight into oMachineDS through oMachineDV and the shared
''' iJMachineID, and only the Save button writes them back to the file.
''' </summary>
Public Class MachineCodeAccMark
    Dim oAccountSetDS As DataSet
    Dim oAccountSetTB As DataTable
    ''' <summary>
    ''' Grouped copy of the station rows that backs lstMachineID; the list's SelectedIndex is an
    ''' index into this table, so it must change together with oMachineDS.
    ''' </summary>
    Dim oTempMachineTB As DataTable
    Dim SysRowColumn As New SystemShare.SysRowColumn
    Dim sName As String = "SpermitStationAcc.xml"
    ''' <summary>
    ''' Station code of the current selection, shared by checklstAccSet, delete and checklist
    ''' clicks; 0 stops checklist clicks and blocks delete.
    ''' </summary>
    Dim iJMachineID As Integer
    Dim sFistName As String
    Private Sub MachineCodeAccMark_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InterSetUp()
        oMachineDS = oServerData.PReadXML(sName)
        oAccountSetDS = oServerData.PReadXML("SAccUnitSet.xml") '取得台帐类别的信息
        If Not oAccountSetDS Is Nothing And Not oMachineDS Is Nothing Then
            oTempMachineTB = SysRowColumn.PGroupByDataTable2(oMachineDS.Tables(0), "JMachineID", "JAccountSetID").Tables(0)
            ' Rows added through this view land in oMachineDS.Tables(0), so later Select calls and
            ' the saved XML include them.
            oMachineDV = New DataView(oMachineDS.Tables(0), Nothing, Nothing, DataViewRowState.CurrentRows)
            lstMachineID.DataSource = oTempMachineTB
            lstMachineID.DisplayMember = "JMachineID"
            oAccountSetTB = oAccountSetDS.Tables(0)
            If Not oAccountSetTB Is Nothing Then Call lstAddData()
        End If
        lstMachineID.Focus()
        Call checklstAccSet()

    End Sub
    ''' <summary>
    ''' Items are added in the row order of oAccountSetTB, so checklist index i matches account-set
    ''' row i, which checklstAccSet relies on.
    ''' </summary>
    Private Sub lstAddData()
        chdlstAccountSetID.CheckOnClick = True
        If oAccountSetTB.Rows.Count = 0 Then Exit Sub
        Dim i As Integer
        Dim sJAccountSetIDD As String
        For i = 0 To oAccountSetTB.Rows.Count - 1
            sJAccountSetIDD = oAccountSetTB.Rows(i).Item("JAccountSetID")
            chdlstAccountSetID.Items.Add(sJAccountSetIDD)
        Next

    End Sub
    Private Sub InterSetUp()
        txtJMachineID.Location = New Point(110, 56)
        txtJMachineID.Size = New Size(140, 21)
        lstMachineID.Size = New Size(220, 244)
    End Sub
    '在右边列表中显示或去掉选择框的标记
    Private Sub checklstAccSet()
        ' With no station selected, the check marks are left as they are.
        If lstMachineID.SelectedIndex < 0 Then Exit Sub
        If Not oAccountSetTB Is Nothing Then
            '取的工作站的编码,用于在oMachineDS中取得相应的行
            iJMachineID = oTempMachineTB.Rows(lstMachineID.SelectedIndex).Item("JMachineID")
            Dim MySelectRow() As DataRow = oMachineDS.Tables(0).Select("JMachineID=" & iJMachineID)
            If Not oAccountSetTB.Rows.Count = 0 And Not MySelectRow.Length = 0 Then
                Dim i As Integer
                Dim j As Integer
                For i = 0 To oAccountSetTB.Rows.Count - 1
                    For j = 0 To MySelectRow.Length - 1
                        ' A 0 row checks the item. Otherwise item i is checked once any row
                        ' matches it, and Exit For keeps later rows from unchecking it. For
                        ' example, with rows 3 and 5, item 5 is unchecked at j=0 and then checked
                        ' at j=1.
                        If MySelectRow(j).Item("JAccountSetID") = 0 Then
                            chdlstAccountSetID.SetItemCheckState(i, CheckState.Checked)
                        ElseIf MySelectRow(j).Item("JAccountSetID") = oAccountSetTB.Rows(i).Item("JAccountSetID") Then
                            chdlstAccountSetID.SetItemCheckState(i, CheckState.Checked)
                            Exit For
                        Else
                            chdlstAccountSetID.SetItemCheckState(i, CheckState.Unchecked)
                        End If
                    Next
                Next
            ElseIf MySelectRow.Length = 0 Then
                Dim k As Integer
                For k = 0 To chdlstAccountSetID.Items.Count - 1
                    chdlstAccountSetID.SetItemCheckState(k, CheckState.Unchecked)
                Next
            End If
        End If
    End Sub

    Protected Overrides Sub lstMachineID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstMachineID.Click
        Call checklstAccSet()
    End Sub

    Protected Overrides Sub txtJMachineID_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Trim(txtJMachineID.Text) = sFistName And Not Trim(txtJMachineID.Text) = "" Then
            Try
                ' Accepts exactly eight characters that convert to Int32; text that is not a
                ' number throws and shows the conversion message.
                If Len(Trim(txtJMachineID.Text)) = 8 Then
                    Convert.ToInt32(txtJMachineID.Text)
                Else
                    c.PMsgIDFromXml(60642) '输入错误，工作站编码必须是８位长度，请重新输入。
                    txtJMachineID.Text = ""
                    txtJMachineID.Focus()
                    Exit Sub
                End If
            Catch ex As Exception
                c.PMsgIDFromXml(60125) '数据类型不能转换，请检查是否正确。
                txtJMachineID.Clear()
                Exit Sub
            End Try
            ' The sign is dropped, so -1234567 (eight characters) is checked and stored as
            ' 1234567.
            If Not oTempMachineTB Is Nothing AndAlso oTempMachineTB.Select("JMachineID=" & Math.Abs(CInt(Trim(txtJMachineID.Text)))).Length > 0 Then
                c.PMsgIDFromXml(60538) '已经存在，请重新输入！
                txtJMachineID.Clear()
                txtJMachineID.Focus()
                Exit Sub
            End If
            Try
                ' The new station goes into both oMachineDS and oTempMachineTB with account set 0,
                ' so it shows in the list and starts linked to every account set.
                drv = oMachineDV.AddNew
                drv.Item("JMachineID") = Math.Abs(CInt(Trim(txtJMachineID.Text)))
                drv.Item("JAccountSetID") = 0
                drv.EndEdit()
                Dim newRow As DataRow
                newRow = oTempMachineTB.NewRow
                newRow.Item("JMachineID") = Math.Abs(CInt(Trim(txtJMachineID.Text)))
                newRow.Item("JAccountSetID") = 0
                oTempMachineTB.Rows.Add(newRow)
                txtJMachineID.Clear()
            Catch ex As Exception
                c.PMsgIDFromXml(60125) '数据类型不能转换，请检查是否正确。
                ' Removes the partly built view row if a later step fails.
                If Not drv Is Nothing Then drv.Delete()
                txtJMachineID.Clear()
            End Try
            txtJMachineID.Focus()
        End If
    End Sub

    Protected Overrides Sub tlbMachineIDMark_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        tlbMachineIDMark.Focus()
        Dim sButtonTag As String
        sButtonTag = e.Button.Tag.ToString
        If sButtonTag = "PDelete" Then
            If Not oMachineDV Is Nothing AndAlso oMachineDV.Count > 0 And iJMachineID > 0 Then
                Dim MySelectRow() As DataRow = oMachineDS.Tables(0).Select("JMachineID=" & iJMachineID)
                If Not MySelectRow.Length = 0 And lstMachineID.SelectedIndex >= 0 Then
                    If c.PMsgAskIDFromXmlBybtn2(60241) = True Then '要删除该工作站吗？
                        ' The list row is removed by its index before the station's rows are
                        ' removed. iJMachineID is then reset, so checklist clicks are ignored
                        ' until another station is chosen.
                        oTempMachineTB.Rows(lstMachineID.SelectedIndex).Delete()
                        Dim r As Integer
                        For r = 0 To MySelectRow.Length - 1
                            MySelectRow(r).Delete()
                        Next
                        iJMachineID = 0
                        Call checklstAccSet()
                    End If
                End If
            End If
        ElseIf sButtonTag = "PSave" Then
            ' The form closes whether or not the write succeeds; the success message and the
            ' refresh run only after a successful write.
            If oServerData.PWriteXML(sName, oMachineDS) = True Then
                c.PMsgIDFromXml(60020)
                oServerData.PReflashPmtStation()
            End If
            Me.Close()
        ElseIf sButtonTag = "PExit" Then
            Me.Close()
        End If
        lstMachineID.Focus()
    End Sub

    Private Sub chdlstAccountSetID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chdlstAccountSetID.Click
        If chdlstAccountSetID.SelectedIndex < 0 Then Exit Sub
        If Not iJMachineID = 0 Then
            ' If the station still holds its 0 row, that row is dropped and replaced by one row
            ' for each item still checked after the clicked item is toggled. This turns "every
            ' account set" into an explicit list.
            Dim MySelectRow() As DataRow = oMachineDS.Tables(0).Select("JAccountSetID=0 and JMachineID=" & iJMachineID)
            If Not MySelectRow.Length = 0 Then
                MySelectRow(0).Delete()
                If chdlstAccountSetID.GetItemCheckState(chdlstAccountSetID.SelectedIndex) = CheckState.Checked Then
                    chdlstAccountSetID.SetItemCheckState(chdlstAccountSetID.SelectedIndex, CheckState.Unchecked)
                Else
                    chdlstAccountSetID.SetItemCheckState(chdlstAccountSetID.SelectedIndex, CheckState.Checked)
                End If
                Dim i As Integer
                For i = 0 To chdlstAccountSetID.CheckedItems.Count - 1
                    drv = oMachineDV.AddNew
                    drv.Item("JMachineID") = iJMachineID
                    drv.Item("JAccountSetID") = chdlstAccountSetID.CheckedItems(i)
                    drv.EndEdit()
                Next
            Else
                ' When the clicked item reads Unchecked, a link row is added for it; otherwise
                ' every row linking it to this station is deleted.
                If chdlstAccountSetID.GetItemCheckState(chdlstAccountSetID.SelectedIndex) = CheckState.Unchecked Then
                    drv = oMachineDV.AddNew
                    drv.Item("JMachineID") = iJMachineID
                    drv.Item("JAccountSetID") = chdlstAccountSetID.Items.Item(chdlstAccountSetID.SelectedIndex)
                    drv.EndEdit()
                Else
                    Dim MySelectRow1() As DataRow = oMachineDS.Tables(0).Select("JAccountSetID=" & chdlstAccountSetID.Items.Item(chdlstAccountSetID.SelectedIndex) & "and JMachineID=" & iJMachineID)
                    If Not MySelectRow1.Length = 0 Then
                        Dim i As Integer
                        For i = 0 To MySelectRow1.Length - 1
                            MySelectRow1(i).Delete()
                        Next
                    End If
                End If
            End If
        End If
        lstMachineID.Focus()
    End Sub

End Class
