''' <summary>
''' 起始页面：MDIForm3/4/5 的选项卡桌面。pnlLsv 放桌面图标列表（主窗体运行时加入 lsvDeskTop），
''' pnlDistribution 是连锁配送/分销业务流程图（MDIForm3 按区域改写标签的 Text/Image/Tag），
''' pnlMemFacture 是会员管理流程图（MDIForm4）。标签的 Tag 是功能号，由主窗体接到 PEventInterface。
''' </summary>
Public Class StartLsvForm
    Inherits SystemShare.ImeForm

    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
