Partial Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm

    Friend WithEvents lblJMoveInStockID As System.Windows.Forms.Label
    Friend WithEvents lblJInputrID As System.Windows.Forms.Label
    Friend WithEvents cmbAccFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAccID As System.Windows.Forms.ComboBox
    Friend WithEvents pnlAccID As System.Windows.Forms.Panel
    Friend WithEvents lblAccID As System.Windows.Forms.Label
    Friend WithEvents tbbFormatID0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbFormatID3 As System.Windows.Forms.ToolBarButton
    Protected WithEvents tlbReportFormatID As System.Windows.Forms.ToolBar
    Friend WithEvents pnlReportFormatID As System.Windows.Forms.Panel
    Friend WithEvents pnlPersonID As System.Windows.Forms.Panel
    Friend WithEvents lblPersonID As System.Windows.Forms.Label
    Friend WithEvents pnlDeptID As System.Windows.Forms.Panel
    Friend WithEvents lblDeptID As System.Windows.Forms.Label
    Friend WithEvents cmbDeptID As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPersonID As System.Windows.Forms.ComboBox
    Friend WithEvents lblTeamCommintion As System.Windows.Forms.Label
    Friend WithEvents pnlSupClientID As System.Windows.Forms.Panel
    Friend WithEvents lblSupClientID As System.Windows.Forms.Label
    Friend WithEvents cmbSupClientID As System.Windows.Forms.ComboBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblJSaleTypeName As System.Windows.Forms.Label
    Friend WithEvents lblJSaleAmt As System.Windows.Forms.Label
    Friend WithEvents cmiCopyReport As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmiCopyRow As System.Windows.Forms.MenuItem
    Friend WithEvents cmiCopyCell As System.Windows.Forms.MenuItem
    Friend WithEvents pnlJInnerSupClient As System.Windows.Forms.Panel
    Friend WithEvents cmbJInnerSupClient As System.Windows.Forms.ComboBox
    Friend WithEvents lblJInnerSupClient As System.Windows.Forms.Label
    Friend WithEvents pnlJInExID As System.Windows.Forms.Panel
    Friend WithEvents cmbJInExID As System.Windows.Forms.ComboBox
    Friend WithEvents lblJInExID As System.Windows.Forms.Label
    Friend WithEvents tbbFormatID2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblSeleDate As System.Windows.Forms.Label
    Friend WithEvents cmClipboard As System.Windows.Forms.ContextMenu

End Class
