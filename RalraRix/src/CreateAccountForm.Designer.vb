Partial Class CreateAccountForm
    Inherits UISer

    Private bConnet As Boolean = False
    Private objSystemLogic As SystemShare.SystemLogic = New SystemShare.SystemLogic()

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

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
    Friend WithEvents lblAccountCode As System.Windows.Forms.Label
    Friend WithEvents lblAccountName As System.Windows.Forms.Label
    Friend WithEvents lblDataName As System.Windows.Forms.Label
    Friend WithEvents txtAccountCode As System.Windows.Forms.TextBox
    Friend WithEvents txtAccountName As System.Windows.Forms.TextBox
    Friend WithEvents txtDataName As System.Windows.Forms.TextBox
    Friend WithEvents chkModityBillCode As System.Windows.Forms.CheckBox
    Friend WithEvents chkNetAdvise As System.Windows.Forms.CheckBox
    Friend WithEvents lblNetAdvise As System.Windows.Forms.Label
    Friend WithEvents lblModityBillCode As System.Windows.Forms.Label
    Friend WithEvents btnPCacel As System.Windows.Forms.Button
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Friend WithEvents pnlUseAccClrBill As System.Windows.Forms.Panel
    Friend WithEvents cmbUseAccClrBill As System.Windows.Forms.ComboBox
    Friend WithEvents lblUseAccClrBill As System.Windows.Forms.Label
    Friend WithEvents pnlUseFun As System.Windows.Forms.Panel
    Friend WithEvents chkUseAllotBill As System.Windows.Forms.CheckBox
    Friend WithEvents lblUseAllotBill As System.Windows.Forms.Label
    Friend WithEvents lblGoodsLowerestPriceManage As System.Windows.Forms.Label
    Friend WithEvents cmbGoodsLowerestPriceManage As System.Windows.Forms.ComboBox
    Friend WithEvents lblCardType As System.Windows.Forms.Label
    Friend WithEvents cmbCardType As System.Windows.Forms.ComboBox
    Friend WithEvents pnlUseSort As System.Windows.Forms.Panel
    Friend WithEvents chkUseSort As System.Windows.Forms.CheckBox
    Friend WithEvents lblUseSort As System.Windows.Forms.Label
    Friend WithEvents pnlUsePresent As System.Windows.Forms.Panel
    Friend WithEvents chkUsePresent As System.Windows.Forms.CheckBox
    Friend WithEvents lblUsePresent As System.Windows.Forms.Label
    Friend WithEvents pnlUseQC As System.Windows.Forms.Panel
    Friend WithEvents chkUseQC As System.Windows.Forms.CheckBox
    Friend WithEvents lblUseQC As System.Windows.Forms.Label
    Friend WithEvents pnlYM As System.Windows.Forms.Panel
    Friend WithEvents pnlFaintly As System.Windows.Forms.Panel
    Friend WithEvents chkFaintly As System.Windows.Forms.CheckBox
    Friend WithEvents lblFaintly As System.Windows.Forms.Label
    Friend WithEvents lblCutBarCodeBit As System.Windows.Forms.Label
    Friend WithEvents nudCutBarCodeBit As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbCutBarCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblCutBarCode As System.Windows.Forms.Label
    Friend WithEvents chkDeptGoods As System.Windows.Forms.CheckBox
    Friend WithEvents cmbAllowShortStock As System.Windows.Forms.ComboBox
    Friend WithEvents pnlCardPwd As System.Windows.Forms.Panel
    Friend WithEvents lblCardPwd As System.Windows.Forms.Label
    Friend WithEvents txtCardPwd As System.Windows.Forms.TextBox
    Friend WithEvents lblCompressNum As System.Windows.Forms.Label
    Friend WithEvents numCpsRecord As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlExpensesBy1101 As System.Windows.Forms.Panel
    Friend WithEvents lblExpensesBy1101 As System.Windows.Forms.Label
    Friend WithEvents chkExpensesBy1101 As System.Windows.Forms.CheckBox
    Friend WithEvents chkConsignmentConfirm As System.Windows.Forms.CheckBox
    Friend WithEvents lblConsignmentConfirm As System.Windows.Forms.Label
    Friend WithEvents chkJBillType As System.Windows.Forms.CheckBox
    Friend WithEvents lblBillType As System.Windows.Forms.Label
    Friend WithEvents pnlSendSupClient As System.Windows.Forms.Panel
    Friend WithEvents ChkSendClient As System.Windows.Forms.CheckBox
    Friend WithEvents lblSendSupClient As System.Windows.Forms.Label
    Friend WithEvents pnlCardCom As System.Windows.Forms.Panel
    Friend WithEvents lblCardCom As System.Windows.Forms.Label
    Friend WithEvents cmbCardCom As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents chkRepProduct As System.Windows.Forms.CheckBox
    Friend WithEvents lblRepProduct As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents chkShortStock As System.Windows.Forms.CheckBox
End Class
