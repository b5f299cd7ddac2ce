<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasicReport
    Inherits SystemShare.ImeForm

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
    Friend WithEvents imgBorder As System.Windows.Forms.ImageList

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    Protected WithEvents tlbBorder As System.Windows.Forms.ToolBar
    Friend WithEvents tbb00000 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb01000 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb00100 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb00010 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb03000 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb02000 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb11000 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb13000 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb12000 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb11111 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb11112 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbb22222 As System.Windows.Forms.ToolBarButton
    Protected WithEvents tlbFont As System.Windows.Forms.ToolBar
    Friend WithEvents tbbBold As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbItalic As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbUnderline As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLeftCenter As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbCenterCenter As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbCenterRight As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmbFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFontName As System.Windows.Forms.ComboBox
    Friend WithEvents tbbInsRow As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbInsCol As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDelRow As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDelCol As System.Windows.Forms.ToolBarButton
    Protected WithEvents tlbRowCol As System.Windows.Forms.ToolBar
    Protected WithEvents pnlFont As System.Windows.Forms.Panel
    Friend WithEvents txtColWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblColWidth As System.Windows.Forms.Label
    Friend WithEvents txtRowHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblRowHeight As System.Windows.Forms.Label
    Friend WithEvents txtCellName As System.Windows.Forms.TextBox
    Friend WithEvents tbbIncreaHeight As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbIncreaWidth As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDecreaHeight As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDecreaWidth As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPreview As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents imgRowCol As System.Windows.Forms.ImageList
    Friend WithEvents imgSystem As System.Windows.Forms.ImageList
    Protected WithEvents tbbSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblTools1 As System.Windows.Forms.Label
    Friend WithEvents lblTools2 As System.Windows.Forms.Label
    Protected WithEvents pnlTools2 As System.Windows.Forms.Panel
    Protected WithEvents pnlTools1 As System.Windows.Forms.Panel
    Protected WithEvents tlbSystem As System.Windows.Forms.ToolBar
    Friend WithEvents tbbCellMoveRight As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbCellMoveDown As System.Windows.Forms.ToolBarButton
    Friend WithEvents txtContext As System.Windows.Forms.TextBox
    Friend WithEvents tbbFormulaExplain As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBasicReport))
        Me.tbb00000 = New System.Windows.Forms.ToolBarButton
        Me.imgBorder = New System.Windows.Forms.ImageList(Me.components)
        Me.tlbBorder = New System.Windows.Forms.ToolBar
        Me.tbb01000 = New System.Windows.Forms.ToolBarButton
        Me.tbb00100 = New System.Windows.Forms.ToolBarButton
        Me.tbb00010 = New System.Windows.Forms.ToolBarButton
        Me.tbb03000 = New System.Windows.Forms.ToolBarButton
        Me.tbb02000 = New System.Windows.Forms.ToolBarButton
        Me.tbb11000 = New System.Windows.Forms.ToolBarButton
        Me.tbb13000 = New System.Windows.Forms.ToolBarButton
        Me.tbb12000 = New System.Windows.Forms.ToolBarButton
        Me.tbb11111 = New System.Windows.Forms.ToolBarButton
        Me.tbb11112 = New System.Windows.Forms.ToolBarButton
        Me.tbb22222 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.tlbFont = New System.Windows.Forms.ToolBar
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.tbbBold = New System.Windows.Forms.ToolBarButton
        Me.tbbItalic = New System.Windows.Forms.ToolBarButton
        Me.tbbUnderline = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbbLeftCenter = New System.Windows.Forms.ToolBarButton
        Me.tbbCenterCenter = New System.Windows.Forms.ToolBarButton
        Me.tbbCenterRight = New System.Windows.Forms.ToolBarButton
        Me.pnlFont = New System.Windows.Forms.Panel
        Me.cmbFontSize = New System.Windows.Forms.ComboBox
        Me.cmbFontName = New System.Windows.Forms.ComboBox
        Me.tlbRowCol = New System.Windows.Forms.ToolBar
        Me.tbbInsRow = New System.Windows.Forms.ToolBarButton
        Me.tbbDelRow = New System.Windows.Forms.ToolBarButton
        Me.tbbInsCol = New System.Windows.Forms.ToolBarButton
        Me.tbbDelCol = New System.Windows.Forms.ToolBarButton
        Me.tbbIncreaHeight = New System.Windows.Forms.ToolBarButton
        Me.tbbDecreaHeight = New System.Windows.Forms.ToolBarButton
        Me.tbbIncreaWidth = New System.Windows.Forms.ToolBarButton
        Me.tbbDecreaWidth = New System.Windows.Forms.ToolBarButton
        Me.tbbCellMoveRight = New System.Windows.Forms.ToolBarButton
        Me.tbbCellMoveDown = New System.Windows.Forms.ToolBarButton
        Me.imgRowCol = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlTools2 = New System.Windows.Forms.Panel
        Me.txtContext = New System.Windows.Forms.TextBox
        Me.txtColWidth = New System.Windows.Forms.TextBox
        Me.lblColWidth = New System.Windows.Forms.Label
        Me.txtRowHeight = New System.Windows.Forms.TextBox
        Me.lblRowHeight = New System.Windows.Forms.Label
        Me.txtCellName = New System.Windows.Forms.TextBox
        Me.lblTools2 = New System.Windows.Forms.Label
        Me.tlbSystem = New System.Windows.Forms.ToolBar
        Me.tbbSave = New System.Windows.Forms.ToolBarButton
        Me.tbbPreview = New System.Windows.Forms.ToolBarButton
        Me.tbbPrint = New System.Windows.Forms.ToolBarButton
        Me.tbbFormulaExplain = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.imgSystem = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlTools1 = New System.Windows.Forms.Panel
        Me.lblTools1 = New System.Windows.Forms.Label
        Me.pnlFont.SuspendLayout()
        Me.pnlTools2.SuspendLayout()
        Me.pnlTools1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbb00000
        '
        Me.tbb00000.ImageIndex = 0
        Me.tbb00000.Name = "tbb00000"
        Me.tbb00000.Tag = "PC00000"
        Me.tbb00000.ToolTipText = "无框线"
        '
        'imgBorder
        '
        Me.imgBorder.ImageStream = CType(resources.GetObject("imgBorder.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgBorder.TransparentColor = System.Drawing.Color.Transparent
        Me.imgBorder.Images.SetKeyName(0, "")
        Me.imgBorder.Images.SetKeyName(1, "")
        Me.imgBorder.Images.SetKeyName(2, "")
        Me.imgBorder.Images.SetKeyName(3, "")
        Me.imgBorder.Images.SetKeyName(4, "")
        Me.imgBorder.Images.SetKeyName(5, "")
        Me.imgBorder.Images.SetKeyName(6, "")
        Me.imgBorder.Images.SetKeyName(7, "")
        Me.imgBorder.Images.SetKeyName(8, "")
        Me.imgBorder.Images.SetKeyName(9, "")
        Me.imgBorder.Images.SetKeyName(10, "")
        Me.imgBorder.Images.SetKeyName(11, "")
        '
        'tlbBorder
        '
        Me.tlbBorder.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbBorder.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbb00000, Me.tbb01000, Me.tbb00100, Me.tbb00010, Me.tbb03000, Me.tbb02000, Me.tbb11000, Me.tbb13000, Me.tbb12000, Me.tbb11111, Me.tbb11112, Me.tbb22222, Me.ToolBarButton4})
        Me.tlbBorder.ButtonSize = New System.Drawing.Size(22, 22)
        Me.tlbBorder.Dock = System.Windows.Forms.DockStyle.None
        Me.tlbBorder.DropDownArrows = True
        Me.tlbBorder.ImageList = Me.imgBorder
        Me.tlbBorder.Location = New System.Drawing.Point(115, 0)
        Me.tlbBorder.Name = "tlbBorder"
        Me.tlbBorder.ShowToolTips = True
        Me.tlbBorder.Size = New System.Drawing.Size(270, 27)
        Me.tlbBorder.TabIndex = 3
        '
        'tbb01000
        '
        Me.tbb01000.ImageIndex = 1
        Me.tbb01000.Name = "tbb01000"
        Me.tbb01000.Tag = "PC01000"
        Me.tbb01000.ToolTipText = "下框线"
        '
        'tbb00100
        '
        Me.tbb00100.ImageIndex = 2
        Me.tbb00100.Name = "tbb00100"
        Me.tbb00100.Tag = "PC00100"
        Me.tbb00100.ToolTipText = "左框线"
        '
        'tbb00010
        '
        Me.tbb00010.ImageIndex = 3
        Me.tbb00010.Name = "tbb00010"
        Me.tbb00010.Tag = "PC00010"
        Me.tbb00010.ToolTipText = "右框线"
        '
        'tbb03000
        '
        Me.tbb03000.ImageIndex = 4
        Me.tbb03000.Name = "tbb03000"
        Me.tbb03000.Tag = "PC03000"
        Me.tbb03000.ToolTipText = "双底框线"
        '
        'tbb02000
        '
        Me.tbb02000.ImageIndex = 5
        Me.tbb02000.Name = "tbb02000"
        Me.tbb02000.Tag = "PC02000"
        Me.tbb02000.ToolTipText = "粗底框线"
        '
        'tbb11000
        '
        Me.tbb11000.ImageIndex = 6
        Me.tbb11000.Name = "tbb11000"
        Me.tbb11000.Tag = "PC11000"
        Me.tbb11000.ToolTipText = "上下框线"
        '
        'tbb13000
        '
        Me.tbb13000.ImageIndex = 7
        Me.tbb13000.Name = "tbb13000"
        Me.tbb13000.Tag = "PC13000"
        Me.tbb13000.ToolTipText = "上框线和双下框线"
        '
        'tbb12000
        '
        Me.tbb12000.ImageIndex = 8
        Me.tbb12000.Name = "tbb12000"
        Me.tbb12000.Tag = "PC12000"
        Me.tbb12000.ToolTipText = "上框线和粗下框线"
        '
        'tbb11111
        '
        Me.tbb11111.ImageIndex = 9
        Me.tbb11111.Name = "tbb11111"
        Me.tbb11111.Tag = "PC11111"
        Me.tbb11111.ToolTipText = "所有框线"
        '
        'tbb11112
        '
        Me.tbb11112.ImageIndex = 10
        Me.tbb11112.Name = "tbb11112"
        Me.tbb11112.Tag = "PC11112"
        Me.tbb11112.ToolTipText = "外部框线"
        '
        'tbb22222
        '
        Me.tbb22222.ImageIndex = 11
        Me.tbb22222.Name = "tbb22222"
        Me.tbb22222.Tag = "PC22222"
        Me.tbb22222.ToolTipText = "粗匣框线"
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.Name = "ToolBarButton4"
        Me.ToolBarButton4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tlbFont
        '
        Me.tlbFont.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbFont.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton2, Me.tbbBold, Me.tbbItalic, Me.tbbUnderline, Me.ToolBarButton1, Me.tbbLeftCenter, Me.tbbCenterCenter, Me.tbbCenterRight})
        Me.tlbFont.Dock = System.Windows.Forms.DockStyle.None
        Me.tlbFont.DropDownArrows = True
        Me.tlbFont.ImageList = Me.imgBorder
        Me.tlbFont.Location = New System.Drawing.Point(185, 2)
        Me.tlbFont.Name = "tlbFont"
        Me.tlbFont.ShowToolTips = True
        Me.tlbFont.Size = New System.Drawing.Size(150, 40)
        Me.tlbFont.TabIndex = 4
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbBold
        '
        Me.tbbBold.Name = "tbbBold"
        Me.tbbBold.Tag = "PBold"
        Me.tbbBold.Text = "1"
        Me.tbbBold.ToolTipText = "加粗"
        '
        'tbbItalic
        '
        Me.tbbItalic.Name = "tbbItalic"
        Me.tbbItalic.Tag = "PItalic"
        Me.tbbItalic.Text = "2"
        Me.tbbItalic.ToolTipText = "倾斜"
        '
        'tbbUnderline
        '
        Me.tbbUnderline.Name = "tbbUnderline"
        Me.tbbUnderline.Tag = "PUnderline"
        Me.tbbUnderline.Text = "3"
        Me.tbbUnderline.ToolTipText = "下划线"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbLeftCenter
        '
        Me.tbbLeftCenter.Name = "tbbLeftCenter"
        Me.tbbLeftCenter.Tag = "PLeftCenter"
        Me.tbbLeftCenter.Text = "4"
        Me.tbbLeftCenter.ToolTipText = "左对齐"
        '
        'tbbCenterCenter
        '
        Me.tbbCenterCenter.Name = "tbbCenterCenter"
        Me.tbbCenterCenter.Tag = "PCenterCenter"
        Me.tbbCenterCenter.Text = "5"
        Me.tbbCenterCenter.ToolTipText = "居中"
        '
        'tbbCenterRight
        '
        Me.tbbCenterRight.Name = "tbbCenterRight"
        Me.tbbCenterRight.Tag = "PCenterRight"
        Me.tbbCenterRight.Text = "6"
        Me.tbbCenterRight.ToolTipText = "右对齐"
        '
        'pnlFont
        '
        Me.pnlFont.Controls.Add(Me.cmbFontSize)
        Me.pnlFont.Controls.Add(Me.cmbFontName)
        Me.pnlFont.Controls.Add(Me.tlbFont)
        Me.pnlFont.Location = New System.Drawing.Point(344, 32)
        Me.pnlFont.Name = "pnlFont"
        Me.pnlFont.Size = New System.Drawing.Size(330, 30)
        Me.pnlFont.TabIndex = 5
        Me.pnlFont.Visible = False
        '
        'cmbFontSize
        '
        Me.cmbFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFontSize.Items.AddRange(New Object() {"9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72", "120"})
        Me.cmbFontSize.Location = New System.Drawing.Point(130, 4)
        Me.cmbFontSize.MaxDropDownItems = 12
        Me.cmbFontSize.Name = "cmbFontSize"
        Me.cmbFontSize.Size = New System.Drawing.Size(50, 20)
        Me.cmbFontSize.TabIndex = 1
        '
        'cmbFontName
        '
        Me.cmbFontName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFontName.Location = New System.Drawing.Point(4, 4)
        Me.cmbFontName.MaxDropDownItems = 12
        Me.cmbFontName.Name = "cmbFontName"
        Me.cmbFontName.Size = New System.Drawing.Size(120, 20)
        Me.cmbFontName.TabIndex = 0
        '
        'tlbRowCol
        '
        Me.tlbRowCol.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbRowCol.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbInsRow, Me.tbbDelRow, Me.tbbInsCol, Me.tbbDelCol, Me.tbbIncreaHeight, Me.tbbDecreaHeight, Me.tbbIncreaWidth, Me.tbbDecreaWidth, Me.tbbCellMoveRight, Me.tbbCellMoveDown})
        Me.tlbRowCol.Dock = System.Windows.Forms.DockStyle.None
        Me.tlbRowCol.DropDownArrows = True
        Me.tlbRowCol.ImageList = Me.imgRowCol
        Me.tlbRowCol.Location = New System.Drawing.Point(384, 0)
        Me.tlbRowCol.Name = "tlbRowCol"
        Me.tlbRowCol.ShowToolTips = True
        Me.tlbRowCol.Size = New System.Drawing.Size(230, 28)
        Me.tlbRowCol.TabIndex = 6
        '
        'tbbInsRow
        '
        Me.tbbInsRow.ImageIndex = 0
        Me.tbbInsRow.Name = "tbbInsRow"
        Me.tbbInsRow.Tag = "PInsRow"
        Me.tbbInsRow.ToolTipText = "插入行"
        '
        'tbbDelRow
        '
        Me.tbbDelRow.ImageIndex = 2
        Me.tbbDelRow.Name = "tbbDelRow"
        Me.tbbDelRow.Tag = "PDelRow"
        Me.tbbDelRow.ToolTipText = "删除行"
        '
        'tbbInsCol
        '
        Me.tbbInsCol.ImageIndex = 1
        Me.tbbInsCol.Name = "tbbInsCol"
        Me.tbbInsCol.Tag = "PInsCol"
        Me.tbbInsCol.ToolTipText = "插入列"
        '
        'tbbDelCol
        '
        Me.tbbDelCol.ImageIndex = 3
        Me.tbbDelCol.Name = "tbbDelCol"
        Me.tbbDelCol.Tag = "PDelCol"
        Me.tbbDelCol.ToolTipText = "删除列"
        '
        'tbbIncreaHeight
        '
        Me.tbbIncreaHeight.ImageIndex = 4
        Me.tbbIncreaHeight.Name = "tbbIncreaHeight"
        Me.tbbIncreaHeight.Tag = "PIncreaHeight"
        Me.tbbIncreaHeight.ToolTipText = "增加行高"
        '
        'tbbDecreaHeight
        '
        Me.tbbDecreaHeight.ImageIndex = 5
        Me.tbbDecreaHeight.Name = "tbbDecreaHeight"
        Me.tbbDecreaHeight.Tag = "PDecreaHeight"
        Me.tbbDecreaHeight.ToolTipText = "减少行高"
        '
        'tbbIncreaWidth
        '
        Me.tbbIncreaWidth.ImageIndex = 6
        Me.tbbIncreaWidth.Name = "tbbIncreaWidth"
        Me.tbbIncreaWidth.Tag = "PIncreaWidth"
        Me.tbbIncreaWidth.ToolTipText = "增加列宽"
        '
        'tbbDecreaWidth
        '
        Me.tbbDecreaWidth.ImageIndex = 7
        Me.tbbDecreaWidth.Name = "tbbDecreaWidth"
        Me.tbbDecreaWidth.Tag = "PDecreaWidth"
        Me.tbbDecreaWidth.ToolTipText = "减少列宽"
        '
        'tbbCellMoveRight
        '
        Me.tbbCellMoveRight.ImageIndex = 8
        Me.tbbCellMoveRight.Name = "tbbCellMoveRight"
        Me.tbbCellMoveRight.Tag = "PCellMoveRight"
        Me.tbbCellMoveRight.ToolTipText = "单元格右移"
        '
        'tbbCellMoveDown
        '
        Me.tbbCellMoveDown.ImageIndex = 9
        Me.tbbCellMoveDown.Name = "tbbCellMoveDown"
        Me.tbbCellMoveDown.Tag = "PCellMoveDown"
        Me.tbbCellMoveDown.ToolTipText = "单元格下移"
        '
        'imgRowCol
        '
        Me.imgRowCol.ImageStream = CType(resources.GetObject("imgRowCol.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgRowCol.TransparentColor = System.Drawing.Color.Transparent
        Me.imgRowCol.Images.SetKeyName(0, "")
        Me.imgRowCol.Images.SetKeyName(1, "")
        Me.imgRowCol.Images.SetKeyName(2, "")
        Me.imgRowCol.Images.SetKeyName(3, "")
        Me.imgRowCol.Images.SetKeyName(4, "")
        Me.imgRowCol.Images.SetKeyName(5, "")
        Me.imgRowCol.Images.SetKeyName(6, "")
        Me.imgRowCol.Images.SetKeyName(7, "")
        Me.imgRowCol.Images.SetKeyName(8, "")
        Me.imgRowCol.Images.SetKeyName(9, "")
        '
        'pnlTools2
        '
        Me.pnlTools2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTools2.BackColor = System.Drawing.Color.Transparent
        Me.pnlTools2.Controls.Add(Me.txtContext)
        Me.pnlTools2.Controls.Add(Me.txtColWidth)
        Me.pnlTools2.Controls.Add(Me.lblColWidth)
        Me.pnlTools2.Controls.Add(Me.txtRowHeight)
        Me.pnlTools2.Controls.Add(Me.lblRowHeight)
        Me.pnlTools2.Controls.Add(Me.txtCellName)
        Me.pnlTools2.Controls.Add(Me.lblTools2)
        Me.pnlTools2.Location = New System.Drawing.Point(0, 27)
        Me.pnlTools2.Name = "pnlTools2"
        Me.pnlTools2.Size = New System.Drawing.Size(744, 30)
        Me.pnlTools2.TabIndex = 10
        '
        'txtContext
        '
        Me.txtContext.Location = New System.Drawing.Point(333, 6)
        Me.txtContext.Name = "txtContext"
        Me.txtContext.Size = New System.Drawing.Size(397, 21)
        Me.txtContext.TabIndex = 13
        '
        'txtColWidth
        '
        Me.txtColWidth.Location = New System.Drawing.Point(243, 7)
        Me.txtColWidth.Name = "txtColWidth"
        Me.txtColWidth.Size = New System.Drawing.Size(50, 21)
        Me.txtColWidth.TabIndex = 11
        Me.txtColWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblColWidth
        '
        Me.lblColWidth.AutoSize = True
        Me.lblColWidth.Location = New System.Drawing.Point(195, 12)
        Me.lblColWidth.Name = "lblColWidth"
        Me.lblColWidth.Size = New System.Drawing.Size(41, 12)
        Me.lblColWidth.TabIndex = 10
        Me.lblColWidth.Text = "列宽："
        '
        'txtRowHeight
        '
        Me.txtRowHeight.Location = New System.Drawing.Point(131, 7)
        Me.txtRowHeight.Name = "txtRowHeight"
        Me.txtRowHeight.Size = New System.Drawing.Size(50, 21)
        Me.txtRowHeight.TabIndex = 9
        Me.txtRowHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblRowHeight
        '
        Me.lblRowHeight.AutoSize = True
        Me.lblRowHeight.Location = New System.Drawing.Point(83, 12)
        Me.lblRowHeight.Name = "lblRowHeight"
        Me.lblRowHeight.Size = New System.Drawing.Size(41, 12)
        Me.lblRowHeight.TabIndex = 0
        Me.lblRowHeight.Text = "行高："
        '
        'txtCellName
        '
        Me.txtCellName.BackColor = System.Drawing.SystemColors.Window
        Me.txtCellName.Enabled = False
        Me.txtCellName.Location = New System.Drawing.Point(10, 7)
        Me.txtCellName.Name = "txtCellName"
        Me.txtCellName.Size = New System.Drawing.Size(60, 21)
        Me.txtCellName.TabIndex = 8
        Me.txtCellName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTools2
        '
        Me.lblTools2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTools2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTools2.Location = New System.Drawing.Point(0, 3)
        Me.lblTools2.Name = "lblTools2"
        Me.lblTools2.Size = New System.Drawing.Size(750, 2)
        Me.lblTools2.TabIndex = 12
        '
        'tlbSystem
        '
        Me.tlbSystem.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbSystem.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbSave, Me.tbbPreview, Me.tbbPrint, Me.tbbFormulaExplain, Me.ToolBarButton3})
        Me.tlbSystem.Dock = System.Windows.Forms.DockStyle.None
        Me.tlbSystem.DropDownArrows = True
        Me.tlbSystem.ImageList = Me.imgSystem
        Me.tlbSystem.Location = New System.Drawing.Point(8, 0)
        Me.tlbSystem.Name = "tlbSystem"
        Me.tlbSystem.ShowToolTips = True
        Me.tlbSystem.Size = New System.Drawing.Size(108, 28)
        Me.tlbSystem.TabIndex = 11
        '
        'tbbSave
        '
        Me.tbbSave.ImageIndex = 2
        Me.tbbSave.Name = "tbbSave"
        Me.tbbSave.Tag = "PSave"
        Me.tbbSave.ToolTipText = "保存"
        '
        'tbbPreview
        '
        Me.tbbPreview.ImageIndex = 4
        Me.tbbPreview.Name = "tbbPreview"
        Me.tbbPreview.Tag = "PPreview"
        Me.tbbPreview.ToolTipText = "预览"
        '
        'tbbPrint
        '
        Me.tbbPrint.ImageIndex = 3
        Me.tbbPrint.Name = "tbbPrint"
        Me.tbbPrint.Tag = "PPrint"
        Me.tbbPrint.ToolTipText = "打印"
        '
        'tbbFormulaExplain
        '
        Me.tbbFormulaExplain.ImageIndex = 5
        Me.tbbFormulaExplain.Name = "tbbFormulaExplain"
        Me.tbbFormulaExplain.Tag = "PFormulaExplain"
        Me.tbbFormulaExplain.ToolTipText = "公式说明"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'imgSystem
        '
        Me.imgSystem.ImageStream = CType(resources.GetObject("imgSystem.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgSystem.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSystem.Images.SetKeyName(0, "")
        Me.imgSystem.Images.SetKeyName(1, "")
        Me.imgSystem.Images.SetKeyName(2, "")
        Me.imgSystem.Images.SetKeyName(3, "")
        Me.imgSystem.Images.SetKeyName(4, "")
        Me.imgSystem.Images.SetKeyName(5, "")
        '
        'pnlTools1
        '
        Me.pnlTools1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTools1.BackColor = System.Drawing.Color.Transparent
        Me.pnlTools1.Controls.Add(Me.tlbSystem)
        Me.pnlTools1.Controls.Add(Me.tlbBorder)
        Me.pnlTools1.Controls.Add(Me.tlbRowCol)
        Me.pnlTools1.Controls.Add(Me.lblTools1)
        Me.pnlTools1.Controls.Add(Me.pnlFont)
        Me.pnlTools1.Location = New System.Drawing.Point(0, 0)
        Me.pnlTools1.Name = "pnlTools1"
        Me.pnlTools1.Size = New System.Drawing.Size(744, 28)
        Me.pnlTools1.TabIndex = 12
        '
        'lblTools1
        '
        Me.lblTools1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTools1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTools1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTools1.Location = New System.Drawing.Point(344, 0)
        Me.lblTools1.Name = "lblTools1"
        Me.lblTools1.Size = New System.Drawing.Size(400, 2)
        Me.lblTools1.TabIndex = 13
        '
        'frmBasicReport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(742, 473)
        Me.Controls.Add(Me.pnlTools2)
        Me.Controls.Add(Me.pnlTools1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBasicReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "自定义报表"
        Me.pnlFont.ResumeLayout(False)
        Me.pnlFont.PerformLayout()
        Me.pnlTools2.ResumeLayout(False)
        Me.pnlTools2.PerformLayout()
        Me.pnlTools1.ResumeLayout(False)
        Me.pnlTools1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
