<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AccBrowse
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AccBrowse))
        Me.tbcAccBrowse = New System.Windows.Forms.TabControl()
        Me.tbpAll = New System.Windows.Forms.TabPage()
        Me.trvAll = New System.Windows.Forms.TreeView()
        Me.tbpAsset = New System.Windows.Forms.TabPage()
        Me.trvAsset = New System.Windows.Forms.TreeView()
        Me.tbpDebt = New System.Windows.Forms.TabPage()
        Me.trvDebt = New System.Windows.Forms.TreeView()
        Me.tbpEquity = New System.Windows.Forms.TabPage()
        Me.trvEquity = New System.Windows.Forms.TreeView()
        Me.tbpCost = New System.Windows.Forms.TabPage()
        Me.trvCost = New System.Windows.Forms.TreeView()
        Me.tbpLost = New System.Windows.Forms.TabPage()
        Me.trvLost = New System.Windows.Forms.TreeView()
        Me.lblAcclName = New System.Windows.Forms.Label()
        Me.tbcAccBrowse.SuspendLayout()
        Me.tbpAll.SuspendLayout()
        Me.tbpAsset.SuspendLayout()
        Me.tbpDebt.SuspendLayout()
        Me.tbpEquity.SuspendLayout()
        Me.tbpCost.SuspendLayout()
        Me.tbpLost.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcAccBrowse
        '
        Me.tbcAccBrowse.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcAccBrowse.Controls.Add(Me.tbpAll)
        Me.tbcAccBrowse.Controls.Add(Me.tbpAsset)
        Me.tbcAccBrowse.Controls.Add(Me.tbpDebt)
        Me.tbcAccBrowse.Controls.Add(Me.tbpEquity)
        Me.tbcAccBrowse.Controls.Add(Me.tbpCost)
        Me.tbcAccBrowse.Controls.Add(Me.tbpLost)
        Me.tbcAccBrowse.Location = New System.Drawing.Point(0, 41)
        Me.tbcAccBrowse.Name = "tbcAccBrowse"
        Me.tbcAccBrowse.SelectedIndex = 0
        Me.tbcAccBrowse.Size = New System.Drawing.Size(592, 347)
        Me.tbcAccBrowse.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tbcAccBrowse.TabIndex = 57
        '
        'tbpAll
        '
        Me.tbpAll.Controls.Add(Me.trvAll)
        Me.tbpAll.Location = New System.Drawing.Point(4, 21)
        Me.tbpAll.Name = "tbpAll"
        Me.tbpAll.Size = New System.Drawing.Size(584, 322)
        Me.tbpAll.TabIndex = 0
        Me.tbpAll.Text = "全部"
        '
        'trvAll
        '
        Me.trvAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvAll.Location = New System.Drawing.Point(0, 0)
        Me.trvAll.Name = "trvAll"
        Me.trvAll.Size = New System.Drawing.Size(584, 322)
        Me.trvAll.TabIndex = 2
        '
        'tbpAsset
        '
        Me.tbpAsset.Controls.Add(Me.trvAsset)
        Me.tbpAsset.Location = New System.Drawing.Point(4, 21)
        Me.tbpAsset.Name = "tbpAsset"
        Me.tbpAsset.Size = New System.Drawing.Size(584, 322)
        Me.tbpAsset.TabIndex = 1
        Me.tbpAsset.Text = "资产"
        Me.tbpAsset.Visible = False
        '
        'trvAsset
        '
        Me.trvAsset.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvAsset.Location = New System.Drawing.Point(0, 0)
        Me.trvAsset.Name = "trvAsset"
        Me.trvAsset.Size = New System.Drawing.Size(584, 322)
        Me.trvAsset.TabIndex = 3
        '
        'tbpDebt
        '
        Me.tbpDebt.Controls.Add(Me.trvDebt)
        Me.tbpDebt.Location = New System.Drawing.Point(4, 21)
        Me.tbpDebt.Name = "tbpDebt"
        Me.tbpDebt.Size = New System.Drawing.Size(584, 322)
        Me.tbpDebt.TabIndex = 2
        Me.tbpDebt.Text = "负债"
        Me.tbpDebt.Visible = False
        '
        'trvDebt
        '
        Me.trvDebt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvDebt.Location = New System.Drawing.Point(0, 0)
        Me.trvDebt.Name = "trvDebt"
        Me.trvDebt.Size = New System.Drawing.Size(584, 322)
        Me.trvDebt.TabIndex = 3
        '
        'tbpEquity
        '
        Me.tbpEquity.Controls.Add(Me.trvEquity)
        Me.tbpEquity.Location = New System.Drawing.Point(4, 21)
        Me.tbpEquity.Name = "tbpEquity"
        Me.tbpEquity.Size = New System.Drawing.Size(584, 322)
        Me.tbpEquity.TabIndex = 3
        Me.tbpEquity.Text = "权益"
        Me.tbpEquity.Visible = False
        '
        'trvEquity
        '
        Me.trvEquity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvEquity.Location = New System.Drawing.Point(0, 0)
        Me.trvEquity.Name = "trvEquity"
        Me.trvEquity.Size = New System.Drawing.Size(584, 322)
        Me.trvEquity.TabIndex = 3
        '
        'tbpCost
        '
        Me.tbpCost.Controls.Add(Me.trvCost)
        Me.tbpCost.Location = New System.Drawing.Point(4, 21)
        Me.tbpCost.Name = "tbpCost"
        Me.tbpCost.Size = New System.Drawing.Size(584, 322)
        Me.tbpCost.TabIndex = 4
        Me.tbpCost.Text = "成本"
        Me.tbpCost.Visible = False
        '
        'trvCost
        '
        Me.trvCost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvCost.Location = New System.Drawing.Point(0, 0)
        Me.trvCost.Name = "trvCost"
        Me.trvCost.Size = New System.Drawing.Size(584, 322)
        Me.trvCost.TabIndex = 3
        '
        'tbpLost
        '
        Me.tbpLost.Controls.Add(Me.trvLost)
        Me.tbpLost.Location = New System.Drawing.Point(4, 21)
        Me.tbpLost.Name = "tbpLost"
        Me.tbpLost.Size = New System.Drawing.Size(584, 322)
        Me.tbpLost.TabIndex = 5
        Me.tbpLost.Text = "损益"
        Me.tbpLost.Visible = False
        '
        'trvLost
        '
        Me.trvLost.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trvLost.Location = New System.Drawing.Point(0, 0)
        Me.trvLost.Name = "trvLost"
        Me.trvLost.Size = New System.Drawing.Size(592, 322)
        Me.trvLost.TabIndex = 3
        '
        'lblAcclName
        '
        Me.lblAcclName.AutoSize = True
        Me.lblAcclName.BackColor = System.Drawing.Color.Transparent
        Me.lblAcclName.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblAcclName.Location = New System.Drawing.Point(12, 9)
        Me.lblAcclName.Name = "lblAcclName"
        Me.lblAcclName.Size = New System.Drawing.Size(136, 16)
        Me.lblAcclName.TabIndex = 58
        Me.lblAcclName.Text = "请选择会计科目："
        '
        'AccBrowse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 385)
        Me.Controls.Add(Me.lblAcclName)
        Me.Controls.Add(Me.tbcAccBrowse)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "AccBrowse"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "请选择会计科目"
        Me.tbcAccBrowse.ResumeLayout(False)
        Me.tbpAll.ResumeLayout(False)
        Me.tbpAsset.ResumeLayout(False)
        Me.tbpDebt.ResumeLayout(False)
        Me.tbpEquity.ResumeLayout(False)
        Me.tbpCost.ResumeLayout(False)
        Me.tbpLost.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents tbcAccBrowse As System.Windows.Forms.TabControl
    Friend WithEvents tbpAll As System.Windows.Forms.TabPage
    Friend WithEvents trvAll As System.Windows.Forms.TreeView
    Friend WithEvents tbpAsset As System.Windows.Forms.TabPage
    Friend WithEvents trvAsset As System.Windows.Forms.TreeView
    Friend WithEvents tbpDebt As System.Windows.Forms.TabPage
    Friend WithEvents trvDebt As System.Windows.Forms.TreeView
    Friend WithEvents tbpEquity As System.Windows.Forms.TabPage
    Friend WithEvents trvEquity As System.Windows.Forms.TreeView
    Friend WithEvents tbpCost As System.Windows.Forms.TabPage
    Friend WithEvents trvCost As System.Windows.Forms.TreeView
    Friend WithEvents tbpLost As System.Windows.Forms.TabPage
    Friend WithEvents trvLost As System.Windows.Forms.TreeView
    Protected WithEvents lblAcclName As System.Windows.Forms.Label
End Class
