Partial Class ImportBasicData
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblGoodsCode As System.Windows.Forms.Label
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents cmbBarCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblBarCode As System.Windows.Forms.Label
    Friend WithEvents JSex As System.Windows.Forms.ComboBox
    Friend WithEvents lblJSex As System.Windows.Forms.Label
    Friend WithEvents pnlBuildType As System.Windows.Forms.Panel
    Friend WithEvents rdbHand As System.Windows.Forms.RadioButton
    Friend WithEvents lblBuildType As System.Windows.Forms.Label
    Friend WithEvents rbdSystem As System.Windows.Forms.RadioButton
    Friend WithEvents JBrandID As System.Windows.Forms.ComboBox
    Friend WithEvents lblBrand As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbJMemo As System.Windows.Forms.ComboBox
    Friend WithEvents lblJMemo As System.Windows.Forms.Label
    Friend WithEvents cmbJTaxRate As System.Windows.Forms.ComboBox
    Friend WithEvents lblJTaxRate As System.Windows.Forms.Label
    Friend WithEvents lblJAuxClassCode1 As System.Windows.Forms.Label
End Class
