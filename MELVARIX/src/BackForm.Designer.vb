Partial Class BackForm
    Inherits SystemShare.ImeForm


    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblEdition As System.Windows.Forms.Label
    Friend WithEvents tipBackForm As System.Windows.Forms.ToolTip
    Friend WithEvents lblLogo As System.Windows.Forms.Label
    Friend WithEvents pnl0BasicFill As System.Windows.Forms.Panel
    Friend WithEvents pnl1BottomFill As System.Windows.Forms.Panel
    Friend WithEvents pnl1TopTop As System.Windows.Forms.Panel
    Friend WithEvents pnl2BottomBottom As System.Windows.Forms.Panel
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents pnl3BottomRightRight As System.Windows.Forms.Panel
    Friend WithEvents btnSetReport As System.Windows.Forms.Button
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnl2Fill As System.Windows.Forms.Panel
    Friend WithEvents flgReport As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnl3TopRightRight As System.Windows.Forms.Panel
    Friend WithEvents pnl4MsgContaner As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents pnlLinkLabel As System.Windows.Forms.Panel
    Public WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents PnlDataContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlDataNavigation As System.Windows.Forms.Panel
    Friend WithEvents lblDataNavigation As System.Windows.Forms.Label
    Friend WithEvents btnSetData As System.Windows.Forms.Button
    Friend WithEvents pnl3bottomLeftFill As System.Windows.Forms.Panel
    Friend WithEvents pnl3TopLeftFill As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnl4ToolTop As System.Windows.Forms.Panel
    Public WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents pnlSutdown As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pnlMenuNavigation As System.Windows.Forms.Panel
    Friend WithEvents btnSetMenu As System.Windows.Forms.Button
    Friend WithEvents lblMenuNavigation As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackForm))
        Me.tipBackForm = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSetReport = New System.Windows.Forms.Button
        Me.btnSetData = New System.Windows.Forms.Button
        Me.btnInfo = New System.Windows.Forms.Button
        Me.btnSetMenu = New System.Windows.Forms.Button
        Me.lblLogo = New System.Windows.Forms.Label
        Me.pnl0BasicFill = New System.Windows.Forms.Panel
        Me.pnl1BottomFill = New System.Windows.Forms.Panel
        Me.pnl2Fill = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnl3TopLeftFill = New System.Windows.Forms.Panel
        Me.pnlMenuNavigation = New System.Windows.Forms.Panel
        Me.lblMenuNavigation = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnl3TopRightRight = New System.Windows.Forms.Panel
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnl4MsgContaner = New System.Windows.Forms.Panel
        Me.pnl4ToolTop = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlSutdown = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnl2BottomBottom = New System.Windows.Forms.Panel
        Me.PnlDataContainer = New System.Windows.Forms.Panel
        Me.pnl3bottomLeftFill = New System.Windows.Forms.Panel
        Me.pnlDataNavigation = New System.Windows.Forms.Panel
        Me.lblDataNavigation = New System.Windows.Forms.Label
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.pnl3BottomRightRight = New System.Windows.Forms.Panel
        Me.flgReport = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.pnl1TopTop = New System.Windows.Forms.Panel
        Me.lblEdition = New System.Windows.Forms.Label
        Me.pnlLinkLabel = New System.Windows.Forms.Panel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblCopyRight = New System.Windows.Forms.Label
        Me.pnl0BasicFill.SuspendLayout()
        Me.pnl1BottomFill.SuspendLayout()
        Me.pnl2Fill.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlMenuNavigation.SuspendLayout()
        Me.pnl3TopRightRight.SuspendLayout()
        Me.pnl4ToolTop.SuspendLayout()
        Me.pnlSutdown.SuspendLayout()
        Me.pnl2BottomBottom.SuspendLayout()
        Me.PnlDataContainer.SuspendLayout()
        Me.pnlDataNavigation.SuspendLayout()
        Me.pnl3BottomRightRight.SuspendLayout()
        CType(Me.flgReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl1TopTop.SuspendLayout()
        Me.pnlLinkLabel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnClose.Location = New System.Drawing.Point(8, 1)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(16, 16)
        Me.btnClose.TabIndex = 0
        Me.tipBackForm.SetToolTip(Me.btnClose, "关闭")
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnSetReport
        '
        Me.btnSetReport.BackColor = System.Drawing.SystemColors.Info
        Me.btnSetReport.Image = CType(resources.GetObject("btnSetReport.Image"), System.Drawing.Image)
        Me.btnSetReport.Location = New System.Drawing.Point(2, 2)
        Me.btnSetReport.Name = "btnSetReport"
        Me.btnSetReport.Size = New System.Drawing.Size(22, 22)
        Me.btnSetReport.TabIndex = 40
        Me.tipBackForm.SetToolTip(Me.btnSetReport, "自定义报表显示")
        Me.btnSetReport.UseVisualStyleBackColor = False
        '
        'btnSetData
        '
        Me.btnSetData.BackColor = System.Drawing.SystemColors.Info
        Me.btnSetData.Image = CType(resources.GetObject("btnSetData.Image"), System.Drawing.Image)
        Me.btnSetData.Location = New System.Drawing.Point(2, 2)
        Me.btnSetData.Name = "btnSetData"
        Me.btnSetData.Size = New System.Drawing.Size(22, 22)
        Me.btnSetData.TabIndex = 39
        Me.tipBackForm.SetToolTip(Me.btnSetData, "自定义资料显示")
        Me.btnSetData.UseVisualStyleBackColor = False
        '
        'btnInfo
        '
        Me.btnInfo.BackColor = System.Drawing.SystemColors.Info
        Me.btnInfo.Image = CType(resources.GetObject("btnInfo.Image"), System.Drawing.Image)
        Me.btnInfo.Location = New System.Drawing.Point(1, 0)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(22, 22)
        Me.btnInfo.TabIndex = 41
        Me.tipBackForm.SetToolTip(Me.btnInfo, "设置工作流")
        Me.btnInfo.UseVisualStyleBackColor = False
        '
        'btnSetMenu
        '
        Me.btnSetMenu.BackColor = System.Drawing.SystemColors.Info
        Me.btnSetMenu.Image = CType(resources.GetObject("btnSetMenu.Image"), System.Drawing.Image)
        Me.btnSetMenu.Location = New System.Drawing.Point(2, 2)
        Me.btnSetMenu.Name = "btnSetMenu"
        Me.btnSetMenu.Size = New System.Drawing.Size(22, 22)
        Me.btnSetMenu.TabIndex = 47
        Me.tipBackForm.SetToolTip(Me.btnSetMenu, "自定义功能显示")
        Me.btnSetMenu.UseVisualStyleBackColor = False
        '
        'lblLogo
        '
        Me.lblLogo.AutoSize = True
        Me.lblLogo.BackColor = System.Drawing.Color.Transparent
        Me.lblLogo.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblLogo.Location = New System.Drawing.Point(392, 488)
        Me.lblLogo.Name = "lblLogo"
        Me.lblLogo.Size = New System.Drawing.Size(0, 14)
        Me.lblLogo.TabIndex = 41
        Me.lblLogo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl0BasicFill
        '
        Me.pnl0BasicFill.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl0BasicFill.BackColor = System.Drawing.Color.Transparent
        Me.pnl0BasicFill.Controls.Add(Me.pnl1BottomFill)
        Me.pnl0BasicFill.Controls.Add(Me.pnl1TopTop)
        Me.pnl0BasicFill.Location = New System.Drawing.Point(0, 0)
        Me.pnl0BasicFill.Name = "pnl0BasicFill"
        Me.pnl0BasicFill.Size = New System.Drawing.Size(794, 508)
        Me.pnl0BasicFill.TabIndex = 46
        '
        'pnl1BottomFill
        '
        Me.pnl1BottomFill.Controls.Add(Me.pnl2Fill)
        Me.pnl1BottomFill.Controls.Add(Me.Splitter2)
        Me.pnl1BottomFill.Controls.Add(Me.pnl2BottomBottom)
        Me.pnl1BottomFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl1BottomFill.Location = New System.Drawing.Point(0, 72)
        Me.pnl1BottomFill.Name = "pnl1BottomFill"
        Me.pnl1BottomFill.Size = New System.Drawing.Size(794, 436)
        Me.pnl1BottomFill.TabIndex = 2
        '
        'pnl2Fill
        '
        Me.pnl2Fill.Controls.Add(Me.Panel2)
        Me.pnl2Fill.Controls.Add(Me.Splitter1)
        Me.pnl2Fill.Controls.Add(Me.pnl3TopRightRight)
        Me.pnl2Fill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl2Fill.Location = New System.Drawing.Point(0, 0)
        Me.pnl2Fill.Name = "pnl2Fill"
        Me.pnl2Fill.Size = New System.Drawing.Size(794, 260)
        Me.pnl2Fill.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.pnl3TopLeftFill)
        Me.Panel2.Controls.Add(Me.pnlMenuNavigation)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(508, 260)
        Me.Panel2.TabIndex = 54
        '
        'pnl3TopLeftFill
        '
        Me.pnl3TopLeftFill.AutoScroll = True
        Me.pnl3TopLeftFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl3TopLeftFill.Location = New System.Drawing.Point(0, 24)
        Me.pnl3TopLeftFill.Name = "pnl3TopLeftFill"
        Me.pnl3TopLeftFill.Size = New System.Drawing.Size(504, 232)
        Me.pnl3TopLeftFill.TabIndex = 53
        '
        'pnlMenuNavigation
        '
        Me.pnlMenuNavigation.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlMenuNavigation.Controls.Add(Me.btnSetMenu)
        Me.pnlMenuNavigation.Controls.Add(Me.lblMenuNavigation)
        Me.pnlMenuNavigation.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMenuNavigation.Location = New System.Drawing.Point(0, 0)
        Me.pnlMenuNavigation.Name = "pnlMenuNavigation"
        Me.pnlMenuNavigation.Size = New System.Drawing.Size(504, 24)
        Me.pnlMenuNavigation.TabIndex = 51
        '
        'lblMenuNavigation
        '
        Me.lblMenuNavigation.BackColor = System.Drawing.Color.Transparent
        Me.lblMenuNavigation.Font = New System.Drawing.Font("宋体", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblMenuNavigation.ForeColor = System.Drawing.SystemColors.MenuText
        Me.lblMenuNavigation.Location = New System.Drawing.Point(30, 4)
        Me.lblMenuNavigation.Name = "lblMenuNavigation"
        Me.lblMenuNavigation.Size = New System.Drawing.Size(162, 20)
        Me.lblMenuNavigation.TabIndex = 0
        Me.lblMenuNavigation.Text = "常用功能"
        Me.lblMenuNavigation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(508, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(6, 260)
        Me.Splitter1.TabIndex = 48
        Me.Splitter1.TabStop = False
        '
        'pnl3TopRightRight
        '
        Me.pnl3TopRightRight.AutoScroll = True
        Me.pnl3TopRightRight.BackColor = System.Drawing.Color.BurlyWood
        Me.pnl3TopRightRight.Controls.Add(Me.Splitter3)
        Me.pnl3TopRightRight.Controls.Add(Me.pnl4MsgContaner)
        Me.pnl3TopRightRight.Controls.Add(Me.pnl4ToolTop)
        Me.pnl3TopRightRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnl3TopRightRight.Location = New System.Drawing.Point(514, 0)
        Me.pnl3TopRightRight.Name = "pnl3TopRightRight"
        Me.pnl3TopRightRight.Size = New System.Drawing.Size(280, 260)
        Me.pnl3TopRightRight.TabIndex = 5
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter3.Location = New System.Drawing.Point(273, 18)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(7, 242)
        Me.Splitter3.TabIndex = 16
        Me.Splitter3.TabStop = False
        '
        'pnl4MsgContaner
        '
        Me.pnl4MsgContaner.BackColor = System.Drawing.Color.Khaki
        Me.pnl4MsgContaner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl4MsgContaner.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.pnl4MsgContaner.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.pnl4MsgContaner.Location = New System.Drawing.Point(0, 18)
        Me.pnl4MsgContaner.Name = "pnl4MsgContaner"
        Me.pnl4MsgContaner.Size = New System.Drawing.Size(280, 242)
        Me.pnl4MsgContaner.TabIndex = 14
        '
        'pnl4ToolTop
        '
        Me.pnl4ToolTop.BackColor = System.Drawing.SystemColors.Control
        Me.pnl4ToolTop.Controls.Add(Me.Label2)
        Me.pnl4ToolTop.Controls.Add(Me.btnInfo)
        Me.pnl4ToolTop.Controls.Add(Me.pnlSutdown)
        Me.pnl4ToolTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl4ToolTop.Location = New System.Drawing.Point(0, 0)
        Me.pnl4ToolTop.Name = "pnl4ToolTop"
        Me.pnl4ToolTop.Size = New System.Drawing.Size(280, 18)
        Me.pnl4ToolTop.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(28, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 12)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "企业信息平台"
        '
        'pnlSutdown
        '
        Me.pnlSutdown.Controls.Add(Me.btnClose)
        Me.pnlSutdown.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSutdown.Location = New System.Drawing.Point(252, 0)
        Me.pnlSutdown.Name = "pnlSutdown"
        Me.pnlSutdown.Size = New System.Drawing.Size(28, 18)
        Me.pnlSutdown.TabIndex = 1
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 260)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(794, 8)
        Me.Splitter2.TabIndex = 3
        Me.Splitter2.TabStop = False
        '
        'pnl2BottomBottom
        '
        Me.pnl2BottomBottom.Controls.Add(Me.PnlDataContainer)
        Me.pnl2BottomBottom.Controls.Add(Me.Splitter4)
        Me.pnl2BottomBottom.Controls.Add(Me.pnl3BottomRightRight)
        Me.pnl2BottomBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl2BottomBottom.Location = New System.Drawing.Point(0, 268)
        Me.pnl2BottomBottom.Name = "pnl2BottomBottom"
        Me.pnl2BottomBottom.Size = New System.Drawing.Size(794, 168)
        Me.pnl2BottomBottom.TabIndex = 2
        '
        'PnlDataContainer
        '
        Me.PnlDataContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlDataContainer.Controls.Add(Me.pnl3bottomLeftFill)
        Me.PnlDataContainer.Controls.Add(Me.pnlDataNavigation)
        Me.PnlDataContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlDataContainer.Location = New System.Drawing.Point(0, 0)
        Me.PnlDataContainer.Name = "PnlDataContainer"
        Me.PnlDataContainer.Size = New System.Drawing.Size(508, 168)
        Me.PnlDataContainer.TabIndex = 50
        '
        'pnl3bottomLeftFill
        '
        Me.pnl3bottomLeftFill.AutoScroll = True
        Me.pnl3bottomLeftFill.BackColor = System.Drawing.Color.Transparent
        Me.pnl3bottomLeftFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl3bottomLeftFill.Location = New System.Drawing.Point(0, 24)
        Me.pnl3bottomLeftFill.Name = "pnl3bottomLeftFill"
        Me.pnl3bottomLeftFill.Size = New System.Drawing.Size(504, 140)
        Me.pnl3bottomLeftFill.TabIndex = 53
        '
        'pnlDataNavigation
        '
        Me.pnlDataNavigation.Controls.Add(Me.lblDataNavigation)
        Me.pnlDataNavigation.Controls.Add(Me.btnSetData)
        Me.pnlDataNavigation.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDataNavigation.Location = New System.Drawing.Point(0, 0)
        Me.pnlDataNavigation.Name = "pnlDataNavigation"
        Me.pnlDataNavigation.Size = New System.Drawing.Size(504, 24)
        Me.pnlDataNavigation.TabIndex = 52
        '
        'lblDataNavigation
        '
        Me.lblDataNavigation.BackColor = System.Drawing.Color.Transparent
        Me.lblDataNavigation.Font = New System.Drawing.Font("宋体", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblDataNavigation.ForeColor = System.Drawing.SystemColors.MenuText
        Me.lblDataNavigation.Location = New System.Drawing.Point(30, 4)
        Me.lblDataNavigation.Name = "lblDataNavigation"
        Me.lblDataNavigation.Size = New System.Drawing.Size(100, 20)
        Me.lblDataNavigation.TabIndex = 0
        Me.lblDataNavigation.Text = "我的资料"
        Me.lblDataNavigation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter4.Location = New System.Drawing.Point(508, 0)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(6, 168)
        Me.Splitter4.TabIndex = 2
        Me.Splitter4.TabStop = False
        '
        'pnl3BottomRightRight
        '
        Me.pnl3BottomRightRight.Controls.Add(Me.btnSetReport)
        Me.pnl3BottomRightRight.Controls.Add(Me.flgReport)
        Me.pnl3BottomRightRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnl3BottomRightRight.Location = New System.Drawing.Point(514, 0)
        Me.pnl3BottomRightRight.Name = "pnl3BottomRightRight"
        Me.pnl3BottomRightRight.Size = New System.Drawing.Size(280, 168)
        Me.pnl3BottomRightRight.TabIndex = 0
        '
        'flgReport
        '
        Me.flgReport.BackColor = System.Drawing.SystemColors.Window
        Me.flgReport.BackgroundImage = CType(resources.GetObject("flgReport.BackgroundImage"), System.Drawing.Image)
        Me.flgReport.ColumnInfo = "10,1,0,0,0,90,Columns:0{Width:23;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.flgReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flgReport.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.flgReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flgReport.Location = New System.Drawing.Point(0, 0)
        Me.flgReport.Name = "flgReport"
        Me.flgReport.Rows.MinSize = 25
        Me.flgReport.Size = New System.Drawing.Size(280, 168)
        Me.flgReport.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("flgReport.Styles"))
        Me.flgReport.TabIndex = 41
        '
        'pnl1TopTop
        '
        Me.pnl1TopTop.BackColor = System.Drawing.Color.Transparent
        Me.pnl1TopTop.BackgroundImage = CType(resources.GetObject("pnl1TopTop.BackgroundImage"), System.Drawing.Image)
        Me.pnl1TopTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl1TopTop.Controls.Add(Me.lblEdition)
        Me.pnl1TopTop.Controls.Add(Me.pnlLinkLabel)
        Me.pnl1TopTop.Controls.Add(Me.lblCopyRight)
        Me.pnl1TopTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl1TopTop.Location = New System.Drawing.Point(0, 0)
        Me.pnl1TopTop.Name = "pnl1TopTop"
        Me.pnl1TopTop.Size = New System.Drawing.Size(794, 72)
        Me.pnl1TopTop.TabIndex = 0
        '
        'lblEdition
        '
        Me.lblEdition.AutoSize = True
        Me.lblEdition.BackColor = System.Drawing.Color.Transparent
        Me.lblEdition.Font = New System.Drawing.Font("宋体", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblEdition.ForeColor = System.Drawing.Color.Red
        Me.lblEdition.Location = New System.Drawing.Point(180, 25)
        Me.lblEdition.Name = "lblEdition"
        Me.lblEdition.Size = New System.Drawing.Size(85, 24)
        Me.lblEdition.TabIndex = 5
        Me.lblEdition.Text = "试用版"
        Me.lblEdition.Visible = False
        '
        'pnlLinkLabel
        '
        Me.pnlLinkLabel.Controls.Add(Me.LinkLabel1)
        Me.pnlLinkLabel.Controls.Add(Me.lblTitle)
        Me.pnlLinkLabel.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlLinkLabel.Location = New System.Drawing.Point(462, 0)
        Me.pnlLinkLabel.Name = "pnlLinkLabel"
        Me.pnlLinkLabel.Size = New System.Drawing.Size(328, 68)
        Me.pnlLinkLabel.TabIndex = 1
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LinkLabel1.LinkColor = System.Drawing.SystemColors.GrayText
        Me.LinkLabel1.Location = New System.Drawing.Point(48, 40)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(242, 16)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "http://www.vendor.example"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("宋体", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.DimGray
        Me.lblTitle.Location = New System.Drawing.Point(48, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(212, 24)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "示例分销连锁.NET"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCopyRight
        '
        Me.lblCopyRight.Location = New System.Drawing.Point(200, 8)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(250, 28)
        Me.lblCopyRight.TabIndex = 0
        Me.lblCopyRight.Text = "Copyright(C) TallaZo SoftWare Co.,Ltd"
        Me.lblCopyRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCopyRight.Visible = False
        '
        'BackForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(796, 508)
        Me.Controls.Add(Me.pnl0BasicFill)
        Me.Controls.Add(Me.lblLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "BackForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导航窗口"
        Me.pnl0BasicFill.ResumeLayout(False)
        Me.pnl1BottomFill.ResumeLayout(False)
        Me.pnl2Fill.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlMenuNavigation.ResumeLayout(False)
        Me.pnl3TopRightRight.ResumeLayout(False)
        Me.pnl4ToolTop.ResumeLayout(False)
        Me.pnl4ToolTop.PerformLayout()
        Me.pnlSutdown.ResumeLayout(False)
        Me.pnl2BottomBottom.ResumeLayout(False)
        Me.PnlDataContainer.ResumeLayout(False)
        Me.pnlDataNavigation.ResumeLayout(False)
        Me.pnl3BottomRightRight.ResumeLayout(False)
        CType(Me.flgReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl1TopTop.ResumeLayout(False)
        Me.pnl1TopTop.PerformLayout()
        Me.pnlLinkLabel.ResumeLayout(False)
        Me.pnlLinkLabel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
