Partial Class ServerManagerForm
    Inherits UISer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mnuServer = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuAccount = New System.Windows.Forms.MenuItem("账套管理(&A)")
        Me.mnuCreateAcc = New System.Windows.Forms.MenuItem("新建账套(&N)")
        Me.mnuModifyAcc = New System.Windows.Forms.MenuItem("修改账套参数(&M)")
        Me.mnuSeparator1 = New System.Windows.Forms.MenuItem("-")
        Me.mnuBackup = New System.Windows.Forms.MenuItem("数据备份(&B)")
        Me.mnuRestore = New System.Windows.Forms.MenuItem("数据恢复(&R)")
        Me.mnuClearAcc = New System.Windows.Forms.MenuItem("财务数据清除")
        Me.mnuClearStock = New System.Windows.Forms.MenuItem("分销数据清除")
        Me.mnuClearPos = New System.Windows.Forms.MenuItem("零售单据清除")
        Me.mnuSeparator2 = New System.Windows.Forms.MenuItem("-")
        Me.mnuCompanyInfo = New System.Windows.Forms.MenuItem("商城信息设置")
        Me.mnuMobilePos = New System.Windows.Forms.MenuItem("移动POS货品权限设置")
        Me.mnuImport = New System.Windows.Forms.MenuItem("导入Excel基础资料")
        Me.mnuSystem = New System.Windows.Forms.MenuItem("系统设置(&S)")
        Me.mnuServerPara = New System.Windows.Forms.MenuItem("SQL服务器参数设置")
        Me.mnuBackUpAutos = New System.Windows.Forms.MenuItem("自动备份参数设置")
        Me.mnuTallaZoPara = New System.Windows.Forms.MenuItem("启网服务器参数设置")
        Me.mnuUpdateSet = New System.Windows.Forms.MenuItem("自动升级设置")
        Me.mnuMachineCode = New System.Windows.Forms.MenuItem("工作站访问权限设置")
        Me.mnuMachineCodeAcc = New System.Windows.Forms.MenuItem("工作站/账套访问权限设置")
        Me.mnuTSMReg = New System.Windows.Forms.MenuItem("移动终端注册")
        Me.mnuAdminPw = New System.Windows.Forms.MenuItem("更改管理员密码")
        Me.mnuSeparator3 = New System.Windows.Forms.MenuItem("-")
        Me.mnuExit = New System.Windows.Forms.MenuItem("退出(&X)")
        Me.mnuHelp = New System.Windows.Forms.MenuItem("帮助(&H)")
        Me.mnuAbout = New System.Windows.Forms.MenuItem("关于(&A)")
        Me.lvwAccountSet = New System.Windows.Forms.ListView
        Me.colAccountSetID = New System.Windows.Forms.ColumnHeader
        Me.colAccountSetName = New System.Windows.Forms.ColumnHeader
        Me.colDBName = New System.Windows.Forms.ColumnHeader
        Me.stbServer = New System.Windows.Forms.StatusBar
        Me.tmeAutoUpgrade = New System.Windows.Forms.Timer(Me.components)
        Me.tmeTallaZo = New System.Windows.Forms.Timer(Me.components)
        Me.tmeAutoBackUp = New System.Windows.Forms.Timer(Me.components)
        Me.pnlUIServer.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuServer
        '
        Me.mnuServer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAccount, Me.mnuSystem, Me.mnuHelp})
        Me.mnuAccount.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCreateAcc, Me.mnuModifyAcc, Me.mnuSeparator1, Me.mnuBackup, Me.mnuRestore, Me.mnuClearAcc, Me.mnuClearStock, Me.mnuClearPos, Me.mnuSeparator2, Me.mnuCompanyInfo, Me.mnuMobilePos, Me.mnuImport})
        Me.mnuSystem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuServerPara, Me.mnuBackUpAutos, Me.mnuTallaZoPara, Me.mnuUpdateSet, Me.mnuMachineCode, Me.mnuMachineCodeAcc, Me.mnuTSMReg, Me.mnuAdminPw, Me.mnuSeparator3, Me.mnuExit})
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout})
        '
        'lvwAccountSet
        '
        Me.lvwAccountSet.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colAccountSetID, Me.colAccountSetName, Me.colDBName})
        Me.lvwAccountSet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwAccountSet.FullRowSelect = True
        Me.lvwAccountSet.HideSelection = False
        Me.lvwAccountSet.MultiSelect = False
        Me.lvwAccountSet.Name = "lvwAccountSet"
        Me.lvwAccountSet.View = System.Windows.Forms.View.Details
        Me.colAccountSetID.Text = "账套编号"
        Me.colAccountSetID.Width = 80
        Me.colAccountSetName.Text = "账套名称"
        Me.colAccountSetName.Width = 260
        Me.colDBName.Text = "数据库名称"
        Me.colDBName.Width = 160
        '
        'stbServer
        '
        Me.stbServer.Name = "stbServer"
        '
        'tmeAutoUpgrade、tmeTallaZo、tmeAutoBackUp
        '
        Me.tmeAutoUpgrade.Interval = 60000
        Me.tmeAutoBackUp.Interval = 60000
        '
        'pnlUIServer
        '
        Me.pnlUIServer.Controls.Add(Me.lvwAccountSet)
        '
        'ServerManagerForm
        '
        Me.ClientSize = New System.Drawing.Size(648, 429)
        Me.Controls.Add(Me.stbServer)
        Me.Menu = Me.mnuServer
        Me.Name = "ServerManagerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RalraRix 账套管理"
        Me.pnlUIServer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuServer As System.Windows.Forms.MainMenu
    Friend WithEvents mnuAccount As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreateAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuModifyAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBackup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRestore As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearStock As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearPos As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCompanyInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMobilePos As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSystem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerPara As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBackUpAutos As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTallaZoPara As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUpdateSet As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMachineCode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMachineCodeAcc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTSMReg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAdminPw As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSeparator3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents lvwAccountSet As System.Windows.Forms.ListView
    Friend WithEvents colAccountSetID As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAccountSetName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDBName As System.Windows.Forms.ColumnHeader
    Friend WithEvents stbServer As System.Windows.Forms.StatusBar
    Friend WithEvents tmeAutoUpgrade As System.Windows.Forms.Timer
    Friend WithEvents tmeTallaZo As System.Windows.Forms.Timer
    Friend WithEvents tmeAutoBackUp As System.Windows.Forms.Timer
End Class
