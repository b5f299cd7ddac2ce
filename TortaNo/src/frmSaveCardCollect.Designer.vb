<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaveCardCollect
    Inherits Global.TortaNo.frmEventSupport

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblSplitter As System.Windows.Forms.Label
    Friend WithEvents txtPw As System.Windows.Forms.TextBox
    Friend WithEvents lblPw As System.Windows.Forms.Label
    Friend WithEvents txtJCardNOTxt As System.Windows.Forms.TextBox
    Friend WithEvents lblJCardNOTxt As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblNameTxt As System.Windows.Forms.Label
    Friend WithEvents lblBalanceTxt As System.Windows.Forms.Label
    Friend WithEvents lblBalance As System.Windows.Forms.Label
    Friend WithEvents txtAmt As System.Windows.Forms.TextBox
    Friend WithEvents lblAmt As System.Windows.Forms.Label
    Friend WithEvents btnReadCard As System.Windows.Forms.Button
    Friend WithEvents flgCollectGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCash As System.Windows.Forms.TextBox
    Friend WithEvents btnGetCash As System.Windows.Forms.Button

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它.
    '不要使用代码编辑器修改它. 
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtJCardNOTxt = New System.Windows.Forms.TextBox
        Me.lblJCardNOTxt = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.lblSplitter = New System.Windows.Forms.Label
        Me.lblNameTxt = New System.Windows.Forms.Label
        Me.lblBalanceTxt = New System.Windows.Forms.Label
        Me.lblBalance = New System.Windows.Forms.Label
        Me.txtPw = New System.Windows.Forms.TextBox
        Me.lblPw = New System.Windows.Forms.Label
        Me.txtAmt = New System.Windows.Forms.TextBox
        Me.lblAmt = New System.Windows.Forms.Label
        Me.btnReadCard = New System.Windows.Forms.Button
        Me.flgCollectGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnSubmit = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCash = New System.Windows.Forms.TextBox
        Me.btnGetCash = New System.Windows.Forms.Button
        CType(Me.flgCollectGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtJCardNOTxt
        '
        Me.txtJCardNOTxt.AcceptsReturn = True
        Me.txtJCardNOTxt.BackColor = System.Drawing.SystemColors.Window
        Me.txtJCardNOTxt.Font = New System.Drawing.Font("宋体", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtJCardNOTxt.HideSelection = False
        Me.txtJCardNOTxt.Location = New System.Drawing.Point(160, 16)
        Me.txtJCardNOTxt.MaxLength = 50
        Me.txtJCardNOTxt.Name = "txtJCardNOTxt"
        Me.txtJCardNOTxt.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtJCardNOTxt.Size = New System.Drawing.Size(216, 41)
        Me.txtJCardNOTxt.TabIndex = 7
        Me.txtJCardNOTxt.WordWrap = False
        '
        'lblJCardNOTxt
        '
        Me.lblJCardNOTxt.AutoSize = True
        Me.lblJCardNOTxt.BackColor = System.Drawing.Color.Transparent
        Me.lblJCardNOTxt.Font = New System.Drawing.Font("华文中宋", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJCardNOTxt.Location = New System.Drawing.Point(24, 16)
        Me.lblJCardNOTxt.Name = "lblJCardNOTxt"
        Me.lblJCardNOTxt.Size = New System.Drawing.Size(105, 33)
        Me.lblJCardNOTxt.TabIndex = 0
        Me.lblJCardNOTxt.Text = "卡号："
        Me.lblJCardNOTxt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Font = New System.Drawing.Font("华文中宋", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(24, 288)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(73, 23)
        Me.lblName.TabIndex = 9
        Me.lblName.Text = "姓名："
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSplitter
        '
        Me.lblSplitter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSplitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSplitter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSplitter.Location = New System.Drawing.Point(24, 272)
        Me.lblSplitter.Name = "lblSplitter"
        Me.lblSplitter.Size = New System.Drawing.Size(472, 1)
        Me.lblSplitter.TabIndex = 8
        '
        'lblNameTxt
        '
        Me.lblNameTxt.AutoSize = True
        Me.lblNameTxt.BackColor = System.Drawing.Color.Transparent
        Me.lblNameTxt.Font = New System.Drawing.Font("华文中宋", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNameTxt.Location = New System.Drawing.Point(96, 288)
        Me.lblNameTxt.Name = "lblNameTxt"
        Me.lblNameTxt.Size = New System.Drawing.Size(114, 23)
        Me.lblNameTxt.TabIndex = 10
        Me.lblNameTxt.Text = "12345678"
        Me.lblNameTxt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBalanceTxt
        '
        Me.lblBalanceTxt.AutoSize = True
        Me.lblBalanceTxt.BackColor = System.Drawing.Color.Transparent
        Me.lblBalanceTxt.Font = New System.Drawing.Font("华文中宋", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBalanceTxt.Location = New System.Drawing.Point(352, 288)
        Me.lblBalanceTxt.Name = "lblBalanceTxt"
        Me.lblBalanceTxt.Size = New System.Drawing.Size(134, 23)
        Me.lblBalanceTxt.TabIndex = 12
        Me.lblBalanceTxt.Text = "1231056.33"
        Me.lblBalanceTxt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBalance
        '
        Me.lblBalance.AutoSize = True
        Me.lblBalance.BackColor = System.Drawing.Color.Transparent
        Me.lblBalance.Font = New System.Drawing.Font("华文中宋", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBalance.Location = New System.Drawing.Point(256, 288)
        Me.lblBalance.Name = "lblBalance"
        Me.lblBalance.Size = New System.Drawing.Size(94, 23)
        Me.lblBalance.TabIndex = 11
        Me.lblBalance.Text = "卡余额："
        Me.lblBalance.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtPw
        '
        Me.txtPw.AcceptsReturn = True
        Me.txtPw.BackColor = System.Drawing.SystemColors.Window
        Me.txtPw.Font = New System.Drawing.Font("宋体", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPw.HideSelection = False
        Me.txtPw.Location = New System.Drawing.Point(160, 80)
        Me.txtPw.MaxLength = 50
        Me.txtPw.Name = "txtPw"
        Me.txtPw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPw.Size = New System.Drawing.Size(216, 41)
        Me.txtPw.TabIndex = 8
        Me.txtPw.WordWrap = False
        '
        'lblPw
        '
        Me.lblPw.AutoSize = True
        Me.lblPw.BackColor = System.Drawing.Color.Transparent
        Me.lblPw.Font = New System.Drawing.Font("华文中宋", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPw.Location = New System.Drawing.Point(24, 80)
        Me.lblPw.Name = "lblPw"
        Me.lblPw.Size = New System.Drawing.Size(105, 33)
        Me.lblPw.TabIndex = 2
        Me.lblPw.Text = "密码："
        Me.lblPw.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtAmt
        '
        Me.txtAmt.AcceptsReturn = True
        Me.txtAmt.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtAmt.Enabled = False
        Me.txtAmt.Font = New System.Drawing.Font("宋体", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAmt.HideSelection = False
        Me.txtAmt.Location = New System.Drawing.Point(160, 144)
        Me.txtAmt.MaxLength = 50
        Me.txtAmt.Name = "txtAmt"
        Me.txtAmt.Size = New System.Drawing.Size(216, 41)
        Me.txtAmt.TabIndex = 9
        Me.txtAmt.WordWrap = False
        '
        'lblAmt
        '
        Me.lblAmt.AutoSize = True
        Me.lblAmt.BackColor = System.Drawing.Color.Transparent
        Me.lblAmt.Font = New System.Drawing.Font("华文中宋", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmt.Location = New System.Drawing.Point(24, 144)
        Me.lblAmt.Name = "lblAmt"
        Me.lblAmt.Size = New System.Drawing.Size(105, 33)
        Me.lblAmt.TabIndex = 4
        Me.lblAmt.Text = "金额："
        Me.lblAmt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnReadCard
        '
        Me.btnReadCard.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnReadCard.Location = New System.Drawing.Point(416, 16)
        Me.btnReadCard.Name = "btnReadCard"
        Me.btnReadCard.Size = New System.Drawing.Size(72, 36)
        Me.btnReadCard.TabIndex = 13
        Me.btnReadCard.Text = "读卡(F5)"
        '
        'flgCollectGrid
        '
        Me.flgCollectGrid.AllowEditing = False
        Me.flgCollectGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flgCollectGrid.BackColor = System.Drawing.SystemColors.Window
        Me.flgCollectGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.flgCollectGrid.ColumnInfo = "10,1,0,0,0,75,Columns:0{Width:17;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.flgCollectGrid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flgCollectGrid.Location = New System.Drawing.Point(24, 336)
        Me.flgCollectGrid.Name = "flgCollectGrid"
        Me.flgCollectGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.flgCollectGrid.Size = New System.Drawing.Size(352, 96)
        Me.flgCollectGrid.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("")
        Me.flgCollectGrid.TabIndex = 15
        '
        'btnSubmit
        '
        Me.btnSubmit.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSubmit.Location = New System.Drawing.Point(416, 336)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(72, 36)
        Me.btnSubmit.TabIndex = 11
        Me.btnSubmit.Text = "确认(F6)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("华文中宋", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(24, 208)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 33)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "补现金："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCash
        '
        Me.txtCash.Font = New System.Drawing.Font("宋体", 21.75!)
        Me.txtCash.Location = New System.Drawing.Point(160, 208)
        Me.txtCash.Name = "txtCash"
        Me.txtCash.Size = New System.Drawing.Size(216, 41)
        Me.txtCash.TabIndex = 10
        '
        'btnGetCash
        '
        Me.btnGetCash.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnGetCash.Location = New System.Drawing.Point(416, 104)
        Me.btnGetCash.Name = "btnGetCash"
        Me.btnGetCash.Size = New System.Drawing.Size(72, 36)
        Me.btnGetCash.TabIndex = 18
        Me.btnGetCash.TabStop = False
        Me.btnGetCash.Text = "现金(F4)"
        '
        'frmSaveCardCollect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(520, 461)
        Me.Controls.Add(Me.btnGetCash)
        Me.Controls.Add(Me.txtCash)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnSubmit)
        Me.Controls.Add(Me.flgCollectGrid)
        Me.Controls.Add(Me.btnReadCard)
        Me.Controls.Add(Me.txtAmt)
        Me.Controls.Add(Me.lblAmt)
        Me.Controls.Add(Me.txtPw)
        Me.Controls.Add(Me.lblPw)
        Me.Controls.Add(Me.lblBalanceTxt)
        Me.Controls.Add(Me.lblBalance)
        Me.Controls.Add(Me.lblNameTxt)
        Me.Controls.Add(Me.lblSplitter)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtJCardNOTxt)
        Me.Controls.Add(Me.lblJCardNOTxt)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaveCardCollect"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "储值卡收款"
        CType(Me.flgCollectGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
