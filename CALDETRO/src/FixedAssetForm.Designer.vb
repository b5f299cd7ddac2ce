<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FixedAssetForm
    Inherits SystemShare.ImeForm

    'Form 重写 Dispose，以清理组件列表。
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FixedAssetForm))
        Me.pnlBack = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblFixAssetFind = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblAssetSub = New System.Windows.Forms.Label
        Me.lblDepre = New System.Windows.Forms.Label
        Me.lblAssetTrans = New System.Windows.Forms.Label
        Me.lblAssetAdd2 = New System.Windows.Forms.Label
        Me.lblAssetAdd1 = New System.Windows.Forms.Label
        Me.lblUseState = New System.Windows.Forms.Label
        Me.lblSubClass = New System.Windows.Forms.Label
        Me.lblAddClass = New System.Windows.Forms.Label
        Me.lblAssetClass = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblUseDepre = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblSetTopDesk = New System.Windows.Forms.Label
        Me.pnlBack.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBack
        '
        Me.pnlBack.BackColor = System.Drawing.Color.Transparent
        Me.pnlBack.Controls.Add(Me.Panel5)
        Me.pnlBack.Controls.Add(Me.Panel3)
        Me.pnlBack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBack.Location = New System.Drawing.Point(16, 0)
        Me.pnlBack.Name = "pnlBack"
        Me.pnlBack.Size = New System.Drawing.Size(664, 493)
        Me.pnlBack.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.PictureBox1)
        Me.Panel5.Controls.Add(Me.Label5)
        Me.Panel5.Controls.Add(Me.lblFixAssetFind)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.lblAssetSub)
        Me.Panel5.Controls.Add(Me.lblDepre)
        Me.Panel5.Controls.Add(Me.lblAssetTrans)
        Me.Panel5.Controls.Add(Me.lblAssetAdd2)
        Me.Panel5.Controls.Add(Me.lblAssetAdd1)
        Me.Panel5.Controls.Add(Me.lblUseState)
        Me.Panel5.Controls.Add(Me.lblSubClass)
        Me.Panel5.Controls.Add(Me.lblAddClass)
        Me.Panel5.Controls.Add(Me.lblAssetClass)
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Controls.Add(Me.Label2)
        Me.Panel5.Controls.Add(Me.lblUseDepre)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 25)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(664, 468)
        Me.Panel5.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = Global.CALDETRO.My.Resources.Resources.splite1
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Location = New System.Drawing.Point(15, 42)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(589, 9)
        Me.PictureBox1.TabIndex = 23
        Me.PictureBox1.TabStop = False
        '
        'Label5
        '
        Me.Label5.Image = Global.CALDETRO.My.Resources.Resources.right
        Me.Label5.Location = New System.Drawing.Point(99, 202)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 30)
        Me.Label5.TabIndex = 17
        '
        'lblFixAssetFind
        '
        Me.lblFixAssetFind.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblFixAssetFind.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblFixAssetFind.Image = Global.CALDETRO.My.Resources.Resources.Search
        Me.lblFixAssetFind.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblFixAssetFind.Location = New System.Drawing.Point(155, 182)
        Me.lblFixAssetFind.Name = "lblFixAssetFind"
        Me.lblFixAssetFind.Size = New System.Drawing.Size(60, 69)
        Me.lblFixAssetFind.TabIndex = 22
        Me.lblFixAssetFind.Tag = "30773"
        Me.lblFixAssetFind.Text = "资产查询"
        Me.lblFixAssetFind.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label4
        '
        Me.Label4.Image = Global.CALDETRO.My.Resources.Resources.down
        Me.Label4.Location = New System.Drawing.Point(169, 130)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 51)
        Me.Label4.TabIndex = 16
        '
        'lblAssetSub
        '
        Me.lblAssetSub.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAssetSub.Image = Global.CALDETRO.My.Resources.Resources.sub1
        Me.lblAssetSub.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblAssetSub.Location = New System.Drawing.Point(247, 278)
        Me.lblAssetSub.Name = "lblAssetSub"
        Me.lblAssetSub.Size = New System.Drawing.Size(72, 64)
        Me.lblAssetSub.TabIndex = 12
        Me.lblAssetSub.Tag = "1703"
        Me.lblAssetSub.Text = "资产减少"
        Me.lblAssetSub.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblDepre
        '
        Me.lblDepre.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDepre.Image = Global.CALDETRO.My.Resources.Resources.纸笔
        Me.lblDepre.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblDepre.Location = New System.Drawing.Point(379, 277)
        Me.lblDepre.Name = "lblDepre"
        Me.lblDepre.Size = New System.Drawing.Size(72, 64)
        Me.lblDepre.TabIndex = 11
        Me.lblDepre.Tag = "1704"
        Me.lblDepre.Text = "工作量录入"
        Me.lblDepre.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblAssetTrans
        '
        Me.lblAssetTrans.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAssetTrans.Image = Global.CALDETRO.My.Resources.Resources.trans1
        Me.lblAssetTrans.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblAssetTrans.Location = New System.Drawing.Point(318, 83)
        Me.lblAssetTrans.Name = "lblAssetTrans"
        Me.lblAssetTrans.Size = New System.Drawing.Size(72, 64)
        Me.lblAssetTrans.TabIndex = 10
        Me.lblAssetTrans.Tag = "1702"
        Me.lblAssetTrans.Text = "资产变动"
        Me.lblAssetTrans.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblAssetAdd2
        '
        Me.lblAssetAdd2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAssetAdd2.Image = Global.CALDETRO.My.Resources.Resources.add1
        Me.lblAssetAdd2.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblAssetAdd2.Location = New System.Drawing.Point(31, 178)
        Me.lblAssetAdd2.Name = "lblAssetAdd2"
        Me.lblAssetAdd2.Size = New System.Drawing.Size(72, 64)
        Me.lblAssetAdd2.TabIndex = 9
        Me.lblAssetAdd2.Tag = "30773"
        Me.lblAssetAdd2.Text = "资产增加"
        Me.lblAssetAdd2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblAssetAdd1
        '
        Me.lblAssetAdd1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAssetAdd1.Image = Global.CALDETRO.My.Resources.Resources.付款
        Me.lblAssetAdd1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblAssetAdd1.Location = New System.Drawing.Point(154, 61)
        Me.lblAssetAdd1.Name = "lblAssetAdd1"
        Me.lblAssetAdd1.Size = New System.Drawing.Size(72, 64)
        Me.lblAssetAdd1.TabIndex = 8
        Me.lblAssetAdd1.Tag = "30773"
        Me.lblAssetAdd1.Text = "原始资产"
        Me.lblAssetAdd1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblUseState
        '
        Me.lblUseState.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblUseState.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblUseState.Image = CType(resources.GetObject("lblUseState.Image"), System.Drawing.Image)
        Me.lblUseState.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblUseState.Location = New System.Drawing.Point(450, 13)
        Me.lblUseState.Name = "lblUseState"
        Me.lblUseState.Size = New System.Drawing.Size(76, 21)
        Me.lblUseState.TabIndex = 6
        Me.lblUseState.Tag = "30168"
        Me.lblUseState.Text = "使用状态"
        Me.lblUseState.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSubClass
        '
        Me.lblSubClass.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSubClass.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblSubClass.Image = CType(resources.GetObject("lblSubClass.Image"), System.Drawing.Image)
        Me.lblSubClass.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSubClass.Location = New System.Drawing.Point(315, 13)
        Me.lblSubClass.Name = "lblSubClass"
        Me.lblSubClass.Size = New System.Drawing.Size(76, 21)
        Me.lblSubClass.TabIndex = 5
        Me.lblSubClass.Tag = "30167"
        Me.lblSubClass.Text = "减少方式"
        Me.lblSubClass.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAddClass
        '
        Me.lblAddClass.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAddClass.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblAddClass.Image = CType(resources.GetObject("lblAddClass.Image"), System.Drawing.Image)
        Me.lblAddClass.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAddClass.Location = New System.Drawing.Point(191, 13)
        Me.lblAddClass.Name = "lblAddClass"
        Me.lblAddClass.Size = New System.Drawing.Size(76, 21)
        Me.lblAddClass.TabIndex = 4
        Me.lblAddClass.Tag = "30166"
        Me.lblAddClass.Text = "增加方式"
        Me.lblAddClass.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAssetClass
        '
        Me.lblAssetClass.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAssetClass.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lblAssetClass.Image = CType(resources.GetObject("lblAssetClass.Image"), System.Drawing.Image)
        Me.lblAssetClass.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAssetClass.Location = New System.Drawing.Point(44, 13)
        Me.lblAssetClass.Name = "lblAssetClass"
        Me.lblAssetClass.Size = New System.Drawing.Size(100, 21)
        Me.lblAssetClass.TabIndex = 3
        Me.lblAssetClass.Tag = "30165"
        Me.lblAssetClass.Text = "固定资产类别"
        Me.lblAssetClass.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Image = Global.CALDETRO.My.Resources.Resources.up
        Me.Label3.Location = New System.Drawing.Point(258, 225)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 57)
        Me.Label3.TabIndex = 15
        '
        'Label6
        '
        Me.Label6.Image = Global.CALDETRO.My.Resources.Resources.down
        Me.Label6.Location = New System.Drawing.Point(336, 152)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(34, 52)
        Me.Label6.TabIndex = 18
        '
        'Label7
        '
        Me.Label7.Image = Global.CALDETRO.My.Resources.Resources.up
        Me.Label7.Location = New System.Drawing.Point(397, 228)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 49)
        Me.Label7.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.Image = Global.CALDETRO.My.Resources.Resources.line
        Me.Label2.Location = New System.Drawing.Point(207, 203)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(300, 23)
        Me.Label2.TabIndex = 14
        '
        'lblUseDepre
        '
        Me.lblUseDepre.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblUseDepre.Image = Global.CALDETRO.My.Resources.Resources.deprec
        Me.lblUseDepre.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblUseDepre.Location = New System.Drawing.Point(503, 181)
        Me.lblUseDepre.Name = "lblUseDepre"
        Me.lblUseDepre.Size = New System.Drawing.Size(62, 65)
        Me.lblUseDepre.TabIndex = 13
        Me.lblUseDepre.Tag = "1705"
        Me.lblUseDepre.Text = "计提折旧"
        Me.lblUseDepre.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(664, 25)
        Me.Panel3.TabIndex = 0
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.Color.Transparent
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(16, 493)
        Me.pnlLeft.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me.lblSetTopDesk)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(680, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(20, 493)
        Me.Panel4.TabIndex = 2
        '
        'lblSetTopDesk
        '
        Me.lblSetTopDesk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSetTopDesk.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSetTopDesk.Image = CType(resources.GetObject("lblSetTopDesk.Image"), System.Drawing.Image)
        Me.lblSetTopDesk.Location = New System.Drawing.Point(0, 0)
        Me.lblSetTopDesk.Name = "lblSetTopDesk"
        Me.lblSetTopDesk.Size = New System.Drawing.Size(20, 16)
        Me.lblSetTopDesk.TabIndex = 19
        Me.lblSetTopDesk.Visible = False
        '
        'FixedAssetForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(700, 493)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlBack)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.pnlLeft)
        Me.DisableTheme = True
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FixedAssetForm"
        Me.Text = "固定资产"
        Me.pnlBack.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBack As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents lblUseState As System.Windows.Forms.Label
    Friend WithEvents lblSubClass As System.Windows.Forms.Label
    Friend WithEvents lblAddClass As System.Windows.Forms.Label
    Friend WithEvents lblAssetClass As System.Windows.Forms.Label
    Friend WithEvents lblUseDepre As System.Windows.Forms.Label
    Friend WithEvents lblAssetSub As System.Windows.Forms.Label
    Friend WithEvents lblDepre As System.Windows.Forms.Label
    Friend WithEvents lblAssetTrans As System.Windows.Forms.Label
    Friend WithEvents lblAssetAdd2 As System.Windows.Forms.Label
    Friend WithEvents lblAssetAdd1 As System.Windows.Forms.Label
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Public WithEvents lblSetTopDesk As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblFixAssetFind As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
