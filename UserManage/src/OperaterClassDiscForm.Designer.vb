<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OperaterClassDiscForm
    Inherits ClientShare.UISupportForm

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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblOperaterName As System.Windows.Forms.Label
    Friend WithEvents cmbOperaterName As System.Windows.Forms.ComboBox
    Friend WithEvents flgOperaterClassDisc As C1.Win.C1FlexGrid.C1FlexGrid


    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OperaterClassDiscForm))
        Me.lblOperaterName = New System.Windows.Forms.Label
        Me.cmbOperaterName = New System.Windows.Forms.ComboBox
        Me.flgOperaterClassDisc = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.flgOperaterClassDisc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbbPDeleteLine
        '
        Me.tbbPDeleteLine.Visible = False
        '
        'tbbPClear
        '
        Me.tbbPClear.Visible = False
        '
        'tbbPSeparator1
        '
        Me.tbbPSeparator1.Visible = False
        '
        'tbbPPrint
        '
        Me.tbbPPrint.Visible = False
        '
        'tbbPPreview
        '
        Me.tbbPPreview.Visible = False
        '
        'tbbPSet
        '
        Me.tbbPSet.Visible = False
        '
        'tbbPSparator2
        '
        Me.tbbPSparator2.Visible = False
        '
        'tbbPSeleStock
        '
        Me.tbbPSeleStock.Visible = False
        '
        'tbbPSurplus
        '
        Me.tbbPSurplus.Visible = False
        '
        'tbbPShortage
        '
        Me.tbbPShortage.Visible = False
        '
        'tbbPSeleBill
        '
        Me.tbbPSeleBill.Visible = False
        '
        'tbbPSeparator3
        '
        Me.tbbPSeparator3.Visible = False
        '
        'tbbPCalculator
        '
        Me.tbbPCalculator.Visible = False
        '
        'tbbPAdding
        '
        Me.tbbPAdding.Visible = False
        '
        'tbbPModify
        '
        Me.tbbPModify.Visible = False
        '
        'tbbPDelete
        '
        Me.tbbPDelete.Visible = False
        '
        'tbbPCancel
        '
        Me.tbbPCancel.Visible = False
        '
        'tbbPBill
        '
        Me.tbbPBill.Visible = False
        '
        'tbbPSeek
        '
        Me.tbbPSeek.Visible = False
        '
        'tbbPAutoGen
        '
        Me.tbbPAutoGen.Visible = False
        '
        'tbbEmail
        '
        Me.tbbEmail.Visible = False
        '
        'tbbPChkBill
        '
        Me.tbbPChkBill.Visible = False
        '
        'tbbPSeparator4
        '
        Me.tbbPSeparator4.Visible = False
        '
        'imgSupport
        '
        Me.imgSupport.ImageStream = CType(resources.GetObject("imgSupport.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgSupport.Images.SetKeyName(0, "")
        Me.imgSupport.Images.SetKeyName(1, "")
        Me.imgSupport.Images.SetKeyName(2, "")
        Me.imgSupport.Images.SetKeyName(3, "")
        Me.imgSupport.Images.SetKeyName(4, "")
        Me.imgSupport.Images.SetKeyName(5, "")
        Me.imgSupport.Images.SetKeyName(6, "")
        Me.imgSupport.Images.SetKeyName(7, "")
        Me.imgSupport.Images.SetKeyName(8, "")
        Me.imgSupport.Images.SetKeyName(9, "")
        Me.imgSupport.Images.SetKeyName(10, "")
        Me.imgSupport.Images.SetKeyName(11, "")
        Me.imgSupport.Images.SetKeyName(12, "")
        Me.imgSupport.Images.SetKeyName(13, "")
        Me.imgSupport.Images.SetKeyName(14, "")
        Me.imgSupport.Images.SetKeyName(15, "")
        Me.imgSupport.Images.SetKeyName(16, "")
        Me.imgSupport.Images.SetKeyName(17, "")
        Me.imgSupport.Images.SetKeyName(18, "")
        Me.imgSupport.Images.SetKeyName(19, "")
        Me.imgSupport.Images.SetKeyName(20, "")
        Me.imgSupport.Images.SetKeyName(21, "")
        Me.imgSupport.Images.SetKeyName(22, "")
        Me.imgSupport.Images.SetKeyName(23, "")
        Me.imgSupport.Images.SetKeyName(24, "")
        Me.imgSupport.Images.SetKeyName(25, "")
        Me.imgSupport.Images.SetKeyName(26, "")
        Me.imgSupport.Images.SetKeyName(27, "")
        Me.imgSupport.Images.SetKeyName(28, "")
        Me.imgSupport.Images.SetKeyName(29, "")
        Me.imgSupport.Images.SetKeyName(30, "")
        Me.imgSupport.Images.SetKeyName(31, "")
        Me.imgSupport.Images.SetKeyName(32, "")
        Me.imgSupport.Images.SetKeyName(33, "")
        Me.imgSupport.Images.SetKeyName(34, "")
        '
        'tbbPProduct
        '
        Me.tbbPProduct.Visible = False
        '
        'tlbUISupport
        '
        Me.tlbUISupport.Size = New System.Drawing.Size(624, 40)
        '
        'lblOperaterName
        '
        Me.lblOperaterName.BackColor = System.Drawing.Color.Transparent
        Me.lblOperaterName.Location = New System.Drawing.Point(16, 64)
        Me.lblOperaterName.Name = "lblOperaterName"
        Me.lblOperaterName.Size = New System.Drawing.Size(88, 17)
        Me.lblOperaterName.TabIndex = 8
        Me.lblOperaterName.Text = "操作员姓名："
        Me.lblOperaterName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbOperaterName
        '
        Me.cmbOperaterName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperaterName.Location = New System.Drawing.Point(112, 64)
        Me.cmbOperaterName.Name = "cmbOperaterName"
        Me.cmbOperaterName.Size = New System.Drawing.Size(128, 20)
        Me.cmbOperaterName.TabIndex = 7
        '
        'flgOperaterClassDisc
        '
        Me.flgOperaterClassDisc.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flgOperaterClassDisc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flgOperaterClassDisc.BackColor = System.Drawing.SystemColors.Window
        Me.flgOperaterClassDisc.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.flgOperaterClassDisc.ColumnInfo = "10,1,0,0,0,75,Columns:0{Width:23;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.flgOperaterClassDisc.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy
        Me.flgOperaterClassDisc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flgOperaterClassDisc.Location = New System.Drawing.Point(0, 104)
        Me.flgOperaterClassDisc.Name = "flgOperaterClassDisc"
        Me.flgOperaterClassDisc.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.flgOperaterClassDisc.Size = New System.Drawing.Size(792, 312)
        Me.flgOperaterClassDisc.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("")
        Me.flgOperaterClassDisc.TabIndex = 9
        '
        'OperaterClassDiscForm
        '
        Me.ClientSize = New System.Drawing.Size(624, 413)
        Me.Controls.Add(Me.flgOperaterClassDisc)
        Me.Controls.Add(Me.lblOperaterName)
        Me.Controls.Add(Me.cmbOperaterName)
        Me.Name = "OperaterClassDiscForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "收款员分类打折权限设置"
        Me.Controls.SetChildIndex(Me.tlbUISupport, 0)
        Me.Controls.SetChildIndex(Me.cmbOperaterName, 0)
        Me.Controls.SetChildIndex(Me.lblOperaterName, 0)
        Me.Controls.SetChildIndex(Me.flgOperaterClassDisc, 0)
        CType(Me.flgOperaterClassDisc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
