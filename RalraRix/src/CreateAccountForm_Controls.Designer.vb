Partial Class CreateAccountForm
    Inherits RalraRix.UISer

    Friend WithEvents lblUnitName As System.Windows.Forms.Label
    Friend WithEvents lblUnitTel As System.Windows.Forms.Label
    Friend WithEvents txtUnitName As System.Windows.Forms.TextBox
    Friend WithEvents txtUnitTel As System.Windows.Forms.TextBox
    Friend WithEvents lblSameGoodsToSameBill As System.Windows.Forms.Label
    Friend WithEvents tbpPara1 As System.Windows.Forms.TabPage
    Friend WithEvents tbpPara2 As System.Windows.Forms.TabPage
    Friend WithEvents chkSameGoodsToSameBill As System.Windows.Forms.CheckBox
    Friend WithEvents lblExplain As System.Windows.Forms.Label
    Friend WithEvents chkDispalySureForm As System.Windows.Forms.CheckBox
    Friend WithEvents lblDispalySureForm As System.Windows.Forms.Label
    Friend WithEvents cmbVer As System.Windows.Forms.ComboBox
    Friend WithEvents lblVer As System.Windows.Forms.Label
    Friend WithEvents lblUseGoodsClr As System.Windows.Forms.Label
    Friend WithEvents chkUseGoodsClr As System.Windows.Forms.CheckBox
    Friend WithEvents tbpPara3 As System.Windows.Forms.TabPage
    Friend WithEvents tbpBasic As System.Windows.Forms.TabPage
    Friend WithEvents chkNotModifyBill As System.Windows.Forms.CheckBox
    Friend WithEvents lblNotModifyBill As System.Windows.Forms.Label
    Friend WithEvents chkGoodsClientFuzzySeek As System.Windows.Forms.CheckBox
    Friend WithEvents lblAllowShortStock As System.Windows.Forms.Label
    Friend WithEvents lblGoodsClientFuzzySeek As System.Windows.Forms.Label
    Friend WithEvents chkDisplayStockQty As System.Windows.Forms.CheckBox
    Friend WithEvents lblDisplayStockQty As System.Windows.Forms.Label
    Friend WithEvents TbcAcc As System.Windows.Forms.TabControl
    Friend WithEvents chkUsePYCode As System.Windows.Forms.CheckBox
    Friend WithEvents gbppara4 As System.Windows.Forms.TabPage
    Friend WithEvents lblVerExplain As System.Windows.Forms.Label
    Friend WithEvents cmbClientCreditManage As System.Windows.Forms.ComboBox
    Friend WithEvents lblClientCreditManage As System.Windows.Forms.Label
    Friend WithEvents chkReportMemo As System.Windows.Forms.CheckBox
    Friend WithEvents lblReportMemo As System.Windows.Forms.Label
    Friend WithEvents lblJWarningDate As System.Windows.Forms.Label
    Friend WithEvents nudJWarningDate As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblday As System.Windows.Forms.Label
    Friend WithEvents lblTaxRate As System.Windows.Forms.Label
    Friend WithEvents txtTaxRate As System.Windows.Forms.TextBox
    Friend WithEvents lblTax As System.Windows.Forms.Label
    Friend WithEvents chkTax As System.Windows.Forms.CheckBox
    Friend WithEvents chkCurreny As System.Windows.Forms.CheckBox
    Friend WithEvents lblCurreny As System.Windows.Forms.Label
    Friend WithEvents pnlCurreny As System.Windows.Forms.Panel
    Friend WithEvents pnlServerSet As System.Windows.Forms.Panel
    Friend WithEvents pnlLocation As System.Windows.Forms.Panel
End Class
