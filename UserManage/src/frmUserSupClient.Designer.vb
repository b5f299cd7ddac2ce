<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserSupClient
    Inherits UIUser

    '窗体重写 dispose 以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserSupClient))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.trvSupClientClass = New System.Windows.Forms.TreeView
        Me.flgSupClient = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.pnlDeptFilter = New System.Windows.Forms.TableLayoutPanel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.txtContact = New System.Windows.Forms.TextBox
        Me.txtTelephone = New System.Windows.Forms.TextBox
        Me.chkSel = New System.Windows.Forms.CheckBox
        Me.pnlOperator = New System.Windows.Forms.Panel
        Me.lblTxtOperator = New System.Windows.Forms.Label
        Me.lblOperator = New System.Windows.Forms.Label
        Me.pnlSetType = New System.Windows.Forms.Panel
        Me.cmbSetType = New System.Windows.Forms.ComboBox
        Me.lblSetType = New System.Windows.Forms.Label
        Me.lblTip = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.btnUnSelectAll = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.pnlUIUser.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.flgSupClient, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDeptFilter.SuspendLayout()
        Me.pnlOperator.SuspendLayout()
        Me.pnlSetType.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIUser
        '
        Me.pnlUIUser.Controls.Add(Me.btnSave)
        Me.pnlUIUser.Controls.Add(Me.lblTip)
        Me.pnlUIUser.Controls.Add(Me.btnExit)
        Me.pnlUIUser.Controls.Add(Me.btnUnSelectAll)
        Me.pnlUIUser.Controls.Add(Me.btnSelectAll)
        Me.pnlUIUser.Size = New System.Drawing.Size(795, 487)
        '
        'imgUIUser
        '
        Me.imgUIUser.ImageStream = CType(resources.GetObject("imgUIUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIUser.Images.SetKeyName(0, "")
        Me.imgUIUser.Images.SetKeyName(1, "")
        Me.imgUIUser.Images.SetKeyName(2, "")
        Me.imgUIUser.Images.SetKeyName(3, "")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 104)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.trvSupClientClass)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.flgSupClient)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlDeptFilter)
        Me.SplitContainer1.Size = New System.Drawing.Size(795, 383)
        Me.SplitContainer1.SplitterDistance = 203
        Me.SplitContainer1.TabIndex = 1
        '
        'trvSupClientClass
        '
        Me.trvSupClientClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvSupClientClass.HideSelection = False
        Me.trvSupClientClass.Location = New System.Drawing.Point(0, 0)
        Me.trvSupClientClass.Name = "trvSupClientClass"
        Me.trvSupClientClass.Size = New System.Drawing.Size(203, 383)
        Me.trvSupClientClass.TabIndex = 3
        '
        'flgSupClient
        '
        Me.flgSupClient.BackColor = System.Drawing.SystemColors.Window
        Me.flgSupClient.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.flgSupClient.ColumnInfo = "7,1,0,0,0,75,Columns:0{Width:40;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:40;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:75;}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{Width:100;}" & Global.Microsoft.VisualBasic.ChrW(9) & "4{Width:100;}" & Global.Microsoft.VisualBasic.ChrW(9) & "5{Width:" & _
            "60;}" & Global.Microsoft.VisualBasic.ChrW(9) & "6{Width:120;}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.flgSupClient.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flgSupClient.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flgSupClient.Location = New System.Drawing.Point(0, 38)
        Me.flgSupClient.Name = "flgSupClient"
        Me.flgSupClient.Rows.Fixed = 0
        Me.flgSupClient.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.flgSupClient.Size = New System.Drawing.Size(588, 345)
        Me.flgSupClient.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("flgSupClient.Styles"))
        Me.flgSupClient.TabIndex = 0
        '
        'pnlDeptFilter
        '
        Me.pnlDeptFilter.BackColor = System.Drawing.SystemColors.Control
        Me.pnlDeptFilter.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset
        Me.pnlDeptFilter.ColumnCount = 8
        Me.pnlDeptFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.pnlDeptFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.pnlDeptFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 73.0!))
        Me.pnlDeptFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 98.0!))
        Me.pnlDeptFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 98.0!))
        Me.pnlDeptFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 58.0!))
        Me.pnlDeptFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 118.0!))
        Me.pnlDeptFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 61.0!))
        Me.pnlDeptFilter.Controls.Add(Me.Label8, 0, 1)
        Me.pnlDeptFilter.Controls.Add(Me.Label7, 7, 1)
        Me.pnlDeptFilter.Controls.Add(Me.Label1, 1, 0)
        Me.pnlDeptFilter.Controls.Add(Me.Label2, 2, 0)
        Me.pnlDeptFilter.Controls.Add(Me.Label3, 3, 0)
        Me.pnlDeptFilter.Controls.Add(Me.Label4, 4, 0)
        Me.pnlDeptFilter.Controls.Add(Me.Label5, 5, 0)
        Me.pnlDeptFilter.Controls.Add(Me.Label6, 6, 0)
        Me.pnlDeptFilter.Controls.Add(Me.txtCode, 2, 1)
        Me.pnlDeptFilter.Controls.Add(Me.txtName, 3, 1)
        Me.pnlDeptFilter.Controls.Add(Me.txtAddress, 4, 1)
        Me.pnlDeptFilter.Controls.Add(Me.txtContact, 5, 1)
        Me.pnlDeptFilter.Controls.Add(Me.txtTelephone, 6, 1)
        Me.pnlDeptFilter.Controls.Add(Me.chkSel, 1, 1)
        Me.pnlDeptFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDeptFilter.Location = New System.Drawing.Point(0, 0)
        Me.pnlDeptFilter.Name = "pnlDeptFilter"
        Me.pnlDeptFilter.RowCount = 2
        Me.pnlDeptFilter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.pnlDeptFilter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.pnlDeptFilter.Size = New System.Drawing.Size(588, 38)
        Me.pnlDeptFilter.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.Location = New System.Drawing.Point(537, 20)
        Me.Label7.Margin = New System.Windows.Forms.Padding(0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 16)
        Me.Label7.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(42, 2)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "选择"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(82, 2)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 16)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "编码"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(157, 2)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 16)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "名称"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Location = New System.Drawing.Point(257, 2)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 16)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "地址"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(357, 2)
        Me.Label5.Margin = New System.Windows.Forms.Padding(0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 16)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "联系人"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.Location = New System.Drawing.Point(417, 2)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(118, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "电话"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCode
        '
        Me.txtCode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCode.Location = New System.Drawing.Point(82, 21)
        Me.txtCode.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(73, 14)
        Me.txtCode.TabIndex = 15
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtName.Location = New System.Drawing.Point(157, 21)
        Me.txtName.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(98, 14)
        Me.txtName.TabIndex = 15
        '
        'txtAddress
        '
        Me.txtAddress.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAddress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAddress.Location = New System.Drawing.Point(257, 21)
        Me.txtAddress.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(98, 14)
        Me.txtAddress.TabIndex = 15
        '
        'txtContact
        '
        Me.txtContact.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtContact.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtContact.Location = New System.Drawing.Point(357, 21)
        Me.txtContact.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(58, 14)
        Me.txtContact.TabIndex = 15
        '
        'txtTelephone
        '
        Me.txtTelephone.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtTelephone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtTelephone.Location = New System.Drawing.Point(417, 21)
        Me.txtTelephone.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.txtTelephone.Name = "txtTelephone"
        Me.txtTelephone.Size = New System.Drawing.Size(118, 14)
        Me.txtTelephone.TabIndex = 15
        '
        'chkSel
        '
        Me.chkSel.AutoSize = True
        Me.chkSel.BackColor = System.Drawing.Color.White
        Me.chkSel.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkSel.Location = New System.Drawing.Point(42, 20)
        Me.chkSel.Margin = New System.Windows.Forms.Padding(0)
        Me.chkSel.Name = "chkSel"
        Me.chkSel.Size = New System.Drawing.Size(38, 16)
        Me.chkSel.TabIndex = 16
        Me.chkSel.UseVisualStyleBackColor = False
        '
        'pnlOperator
        '
        Me.pnlOperator.BackColor = System.Drawing.Color.Transparent
        Me.pnlOperator.Controls.Add(Me.lblTxtOperator)
        Me.pnlOperator.Controls.Add(Me.lblOperator)
        Me.pnlOperator.Location = New System.Drawing.Point(21, 12)
        Me.pnlOperator.Name = "pnlOperator"
        Me.pnlOperator.Size = New System.Drawing.Size(184, 25)
        Me.pnlOperator.TabIndex = 7
        '
        'lblTxtOperator
        '
        Me.lblTxtOperator.AutoSize = True
        Me.lblTxtOperator.Location = New System.Drawing.Point(67, 5)
        Me.lblTxtOperator.Name = "lblTxtOperator"
        Me.lblTxtOperator.Size = New System.Drawing.Size(0, 12)
        Me.lblTxtOperator.TabIndex = 44
        '
        'lblOperator
        '
        Me.lblOperator.AutoSize = True
        Me.lblOperator.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblOperator.Location = New System.Drawing.Point(8, 5)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(53, 12)
        Me.lblOperator.TabIndex = 43
        Me.lblOperator.Text = "操作员："
        '
        'pnlSetType
        '
        Me.pnlSetType.BackColor = System.Drawing.Color.Transparent
        Me.pnlSetType.Controls.Add(Me.cmbSetType)
        Me.pnlSetType.Controls.Add(Me.lblSetType)
        Me.pnlSetType.Location = New System.Drawing.Point(211, 12)
        Me.pnlSetType.Name = "pnlSetType"
        Me.pnlSetType.Size = New System.Drawing.Size(184, 25)
        Me.pnlSetType.TabIndex = 8
        '
        'cmbSetType
        '
        Me.cmbSetType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSetType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSetType.ItemHeight = 12
        Me.cmbSetType.Items.AddRange(New Object() {"客户", "供应商"})
        Me.cmbSetType.Location = New System.Drawing.Point(80, 2)
        Me.cmbSetType.Name = "cmbSetType"
        Me.cmbSetType.Size = New System.Drawing.Size(100, 20)
        Me.cmbSetType.TabIndex = 6
        '
        'lblSetType
        '
        Me.lblSetType.AutoSize = True
        Me.lblSetType.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblSetType.Location = New System.Drawing.Point(8, 5)
        Me.lblSetType.Name = "lblSetType"
        Me.lblSetType.Size = New System.Drawing.Size(65, 12)
        Me.lblSetType.TabIndex = 43
        Me.lblSetType.Text = "设置类型："
        '
        'lblTip
        '
        Me.lblTip.Location = New System.Drawing.Point(25, 45)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(405, 57)
        Me.lblTip.TabIndex = 9
        Me.lblTip.Text = "说明：如果没有勾选客户/供应商,表示拥有所有查询权限," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "      只列出当前操作员所管辖的客户/供应商及其下属" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "      客户/供应商。如果只设置客户，不设置供应商，则" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "      查询不了供应商。需要同时设置客户/供应商。"
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.SystemColors.Control
        Me.btnSave.Location = New System.Drawing.Point(524, 51)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "保存"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.SystemColors.Control
        Me.btnExit.Location = New System.Drawing.Point(646, 51)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 11
        Me.btnExit.Text = "退出"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelectAll.Location = New System.Drawing.Point(524, 12)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 12
        Me.btnSelectAll.Text = "全选"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnUnSelectAll
        '
        Me.btnUnSelectAll.Location = New System.Drawing.Point(646, 11)
        Me.btnUnSelectAll.Name = "btnUnSelectAll"
        Me.btnUnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnUnSelectAll.TabIndex = 13
        Me.btnUnSelectAll.Text = "全消"
        Me.btnUnSelectAll.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label8.Location = New System.Drawing.Point(2, 20)
        Me.Label8.Margin = New System.Windows.Forms.Padding(0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 16)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "筛选"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmUserSupClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(795, 487)
        Me.Controls.Add(Me.pnlSetType)
        Me.Controls.Add(Me.pnlOperator)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmUserSupClient"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置往来单位查询权限"
        Me.Controls.SetChildIndex(Me.pnlUIUser, 0)
        Me.Controls.SetChildIndex(Me.SplitContainer1, 0)
        Me.Controls.SetChildIndex(Me.pnlOperator, 0)
        Me.Controls.SetChildIndex(Me.pnlSetType, 0)
        Me.pnlUIUser.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.flgSupClient, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDeptFilter.ResumeLayout(False)
        Me.pnlDeptFilter.PerformLayout()
        Me.pnlOperator.ResumeLayout(False)
        Me.pnlOperator.PerformLayout()
        Me.pnlSetType.ResumeLayout(False)
        Me.pnlSetType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents trvSupClientClass As System.Windows.Forms.TreeView
    Friend WithEvents flgSupClient As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents pnlOperator As System.Windows.Forms.Panel
    Protected WithEvents lblOperator As System.Windows.Forms.Label
    Protected WithEvents pnlSetType As System.Windows.Forms.Panel
    Protected WithEvents cmbSetType As System.Windows.Forms.ComboBox
    Protected WithEvents lblSetType As System.Windows.Forms.Label
    Friend WithEvents lblTip As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnUnSelectAll As System.Windows.Forms.Button
    Friend WithEvents lblTxtOperator As System.Windows.Forms.Label
    Friend WithEvents pnlDeptFilter As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    Friend WithEvents txtTelephone As System.Windows.Forms.TextBox
    Friend WithEvents chkSel As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
