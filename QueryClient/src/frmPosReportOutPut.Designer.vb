<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPosReportOutPut
    Inherits ClientShare.UIBrowseForm

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlTitleAndGrid As System.Windows.Forms.Panel
    Friend WithEvents pnlReportTitle As System.Windows.Forms.Panel
    Friend WithEvents pnlLittleItem As System.Windows.Forms.Panel
    Friend WithEvents lblJGoodsID As System.Windows.Forms.Label
    Friend WithEvents lblJModel As System.Windows.Forms.Label
    Public WithEvents lblJDeptID As System.Windows.Forms.Label
    Friend WithEvents lblJStockID As System.Windows.Forms.Label
    Friend WithEvents lblJGoodsName As System.Windows.Forms.Label
    Friend WithEvents lblJUnit As System.Windows.Forms.Label
    Friend WithEvents lblJClassID As System.Windows.Forms.Label
    Friend WithEvents lblJSupClientID As System.Windows.Forms.Label
    Friend WithEvents lblJBankID As System.Windows.Forms.Label
    Friend WithEvents lblJSecondDeptID As System.Windows.Forms.Label
    Friend WithEvents lblJAccID As System.Windows.Forms.Label
    Friend WithEvents lblJMoveInStockID As System.Windows.Forms.Label
    Friend WithEvents lblReportDate As System.Windows.Forms.Label
    Friend WithEvents lblReportTitle As System.Windows.Forms.Label
    Friend WithEvents grdList As C1.Win.C1FlexGrid.C1FlexGrid

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPosReportOutPut))
        Me.pnlTitleAndGrid = New System.Windows.Forms.Panel
        Me.pnlReportTitle = New System.Windows.Forms.Panel
        Me.pnlLittleItem = New System.Windows.Forms.Panel
        Me.lblJGoodsID = New System.Windows.Forms.Label
        Me.lblJModel = New System.Windows.Forms.Label
        Me.lblJDeptID = New System.Windows.Forms.Label
        Me.lblJStockID = New System.Windows.Forms.Label
        Me.lblJGoodsName = New System.Windows.Forms.Label
        Me.lblJUnit = New System.Windows.Forms.Label
        Me.lblJClassID = New System.Windows.Forms.Label
        Me.lblJSupClientID = New System.Windows.Forms.Label
        Me.lblJBankID = New System.Windows.Forms.Label
        Me.lblJSecondDeptID = New System.Windows.Forms.Label
        Me.lblJAccID = New System.Windows.Forms.Label
        Me.lblJMoveInStockID = New System.Windows.Forms.Label
        Me.lblReportDate = New System.Windows.Forms.Label
        Me.lblReportTitle = New System.Windows.Forms.Label
        Me.grdList = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.pnlUIBrowse.SuspendLayout()
        Me.pnlTitleAndGrid.SuspendLayout()
        Me.pnlReportTitle.SuspendLayout()
        Me.pnlLittleItem.SuspendLayout()
        CType(Me.grdList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlUIBrowse
        '
        Me.pnlUIBrowse.Controls.Add(Me.pnlTitleAndGrid)
        Me.pnlUIBrowse.Size = New System.Drawing.Size(640, 437)
        '
        'tbbPDeleteLine
        '
        Me.tbbPDeleteLine.Visible = False
        '
        'tbbPSave
        '
        Me.tbbPSave.Visible = False
        '
        'tbbPClear
        '
        Me.tbbPClear.Visible = False
        '
        'tbbPSeparator1
        '
        Me.tbbPSeparator1.Visible = False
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
        'tbbPExcel
        '
        Me.tbbPExcel.Visible = False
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
        '
        'tbbPProduct
        '
        Me.tbbPProduct.Visible = False
        '
        'tlbUISupport
        '
        Me.tlbUISupport.Size = New System.Drawing.Size(640, 40)
        '
        'pnlTitleAndGrid
        '
        Me.pnlTitleAndGrid.Controls.Add(Me.pnlReportTitle)
        Me.pnlTitleAndGrid.Controls.Add(Me.grdList)
        Me.pnlTitleAndGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTitleAndGrid.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitleAndGrid.Name = "pnlTitleAndGrid"
        Me.pnlTitleAndGrid.Size = New System.Drawing.Size(640, 437)
        Me.pnlTitleAndGrid.TabIndex = 4
        '
        'pnlReportTitle
        '
        Me.pnlReportTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlReportTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlReportTitle.Controls.Add(Me.pnlLittleItem)
        Me.pnlReportTitle.Controls.Add(Me.lblReportDate)
        Me.pnlReportTitle.Controls.Add(Me.lblReportTitle)
        Me.pnlReportTitle.Location = New System.Drawing.Point(0, 40)
        Me.pnlReportTitle.Name = "pnlReportTitle"
        Me.pnlReportTitle.Size = New System.Drawing.Size(638, 65)
        Me.pnlReportTitle.TabIndex = 1
        '
        'pnlLittleItem
        '
        Me.pnlLittleItem.BackColor = System.Drawing.SystemColors.Window
        Me.pnlLittleItem.Controls.Add(Me.lblJGoodsID)
        Me.pnlLittleItem.Controls.Add(Me.lblJModel)
        Me.pnlLittleItem.Controls.Add(Me.lblJDeptID)
        Me.pnlLittleItem.Controls.Add(Me.lblJStockID)
        Me.pnlLittleItem.Controls.Add(Me.lblJGoodsName)
        Me.pnlLittleItem.Controls.Add(Me.lblJUnit)
        Me.pnlLittleItem.Controls.Add(Me.lblJClassID)
        Me.pnlLittleItem.Controls.Add(Me.lblJSupClientID)
        Me.pnlLittleItem.Controls.Add(Me.lblJBankID)
        Me.pnlLittleItem.Controls.Add(Me.lblJSecondDeptID)
        Me.pnlLittleItem.Controls.Add(Me.lblJAccID)
        Me.pnlLittleItem.Controls.Add(Me.lblJMoveInStockID)
        Me.pnlLittleItem.Location = New System.Drawing.Point(0, 56)
        Me.pnlLittleItem.Name = "pnlLittleItem"
        Me.pnlLittleItem.Size = New System.Drawing.Size(796, 0)
        Me.pnlLittleItem.TabIndex = 3
        Me.pnlLittleItem.Visible = False
        '
        'lblJGoodsID
        '
        Me.lblJGoodsID.Location = New System.Drawing.Point(0, 0)
        Me.lblJGoodsID.Name = "lblJGoodsID"
        Me.lblJGoodsID.Size = New System.Drawing.Size(250, 18)
        Me.lblJGoodsID.TabIndex = 0
        Me.lblJGoodsID.Text = "货品编码："
        '
        'lblJModel
        '
        Me.lblJModel.Location = New System.Drawing.Point(272, 0)
        Me.lblJModel.Name = "lblJModel"
        Me.lblJModel.Size = New System.Drawing.Size(250, 18)
        Me.lblJModel.TabIndex = 1
        Me.lblJModel.Text = "规    格："
        '
        'lblJDeptID
        '
        Me.lblJDeptID.Location = New System.Drawing.Point(536, 0)
        Me.lblJDeptID.Name = "lblJDeptID"
        Me.lblJDeptID.Size = New System.Drawing.Size(250, 18)
        Me.lblJDeptID.TabIndex = 6
        Me.lblJDeptID.Text = "机    构："
        '
        'lblJStockID
        '
        Me.lblJStockID.Location = New System.Drawing.Point(0, 24)
        Me.lblJStockID.Name = "lblJStockID"
        Me.lblJStockID.Size = New System.Drawing.Size(250, 18)
        Me.lblJStockID.TabIndex = 2
        Me.lblJStockID.Text = "仓    库："
        '
        'lblJGoodsName
        '
        Me.lblJGoodsName.Location = New System.Drawing.Point(272, 24)
        Me.lblJGoodsName.Name = "lblJGoodsName"
        Me.lblJGoodsName.Size = New System.Drawing.Size(250, 18)
        Me.lblJGoodsName.TabIndex = 3
        Me.lblJGoodsName.Text = "货品名称："
        '
        'lblJUnit
        '
        Me.lblJUnit.Location = New System.Drawing.Point(528, 24)
        Me.lblJUnit.Name = "lblJUnit"
        Me.lblJUnit.Size = New System.Drawing.Size(250, 18)
        Me.lblJUnit.TabIndex = 4
        Me.lblJUnit.Text = "单    位："
        '
        'lblJClassID
        '
        Me.lblJClassID.Location = New System.Drawing.Point(0, 40)
        Me.lblJClassID.Name = "lblJClassID"
        Me.lblJClassID.Size = New System.Drawing.Size(250, 18)
        Me.lblJClassID.TabIndex = 5
        Me.lblJClassID.Text = "所属分类："
        '
        'lblJSupClientID
        '
        Me.lblJSupClientID.Location = New System.Drawing.Point(280, 40)
        Me.lblJSupClientID.Name = "lblJSupClientID"
        Me.lblJSupClientID.Size = New System.Drawing.Size(250, 18)
        Me.lblJSupClientID.TabIndex = 7
        Me.lblJSupClientID.Text = "往来单位："
        '
        'lblJBankID
        '
        Me.lblJBankID.Location = New System.Drawing.Point(544, 32)
        Me.lblJBankID.Name = "lblJBankID"
        Me.lblJBankID.Size = New System.Drawing.Size(250, 18)
        Me.lblJBankID.TabIndex = 8
        Me.lblJBankID.Text = "账户："
        '
        'lblJSecondDeptID
        '
        Me.lblJSecondDeptID.Location = New System.Drawing.Point(480, 32)
        Me.lblJSecondDeptID.Name = "lblJSecondDeptID"
        Me.lblJSecondDeptID.Size = New System.Drawing.Size(250, 18)
        Me.lblJSecondDeptID.TabIndex = 9
        Me.lblJSecondDeptID.Text = "去向机构："
        '
        'lblJAccID
        '
        Me.lblJAccID.Location = New System.Drawing.Point(520, 24)
        Me.lblJAccID.Name = "lblJAccID"
        Me.lblJAccID.Size = New System.Drawing.Size(250, 18)
        Me.lblJAccID.TabIndex = 10
        Me.lblJAccID.Text = "固定资产："
        '
        'lblJMoveInStockID
        '
        Me.lblJMoveInStockID.Location = New System.Drawing.Point(304, 24)
        Me.lblJMoveInStockID.Name = "lblJMoveInStockID"
        Me.lblJMoveInStockID.Size = New System.Drawing.Size(250, 18)
        Me.lblJMoveInStockID.TabIndex = 11
        Me.lblJMoveInStockID.Text = "调入仓库："
        '
        'lblReportDate
        '
        Me.lblReportDate.AutoSize = True
        Me.lblReportDate.BackColor = System.Drawing.Color.Transparent
        Me.lblReportDate.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblReportDate.Location = New System.Drawing.Point(360, 40)
        Me.lblReportDate.Name = "lblReportDate"
        Me.lblReportDate.Size = New System.Drawing.Size(75, 13)
        Me.lblReportDate.TabIndex = 2
        Me.lblReportDate.Text = "xxxx年xx月"
        Me.lblReportDate.Visible = False
        '
        'lblReportTitle
        '
        Me.lblReportTitle.AutoSize = True
        Me.lblReportTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblReportTitle.Font = New System.Drawing.Font("宋体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblReportTitle.Location = New System.Drawing.Point(345, 8)
        Me.lblReportTitle.Name = "lblReportTitle"
        Me.lblReportTitle.Size = New System.Drawing.Size(94, 21)
        Me.lblReportTitle.TabIndex = 1
        Me.lblReportTitle.Text = "报表标题"
        '
        'grdList
        '
        Me.grdList.AllowEditing = False
        Me.grdList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grdList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdList.BackColor = System.Drawing.SystemColors.Window
        Me.grdList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdList.ColumnInfo = "10,1,0,0,0,75,Columns:1{AllowEditing:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{AllowEditing:False;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.grdList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grdList.Location = New System.Drawing.Point(0, 104)
        Me.grdList.Name = "grdList"
        Me.grdList.Size = New System.Drawing.Size(638, 334)
        Me.grdList.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("")
        Me.grdList.TabIndex = 3
        '
        'frmPosReportOutPut
        '
        Me.ClientSize = New System.Drawing.Size(640, 437)
        Me.MaximizeBox = False
        Me.Name = "frmPosReportOutPut"
        Me.ShowInTaskbar = False
        Me.pnlUIBrowse.ResumeLayout(False)
        Me.pnlTitleAndGrid.ResumeLayout(False)
        Me.pnlReportTitle.ResumeLayout(False)
        Me.pnlReportTitle.PerformLayout()
        Me.pnlLittleItem.ResumeLayout(False)
        CType(Me.grdList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
