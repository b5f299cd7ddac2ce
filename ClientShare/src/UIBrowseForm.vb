Imports System.Windows.Forms

''' <summary>
''' 浏览（查询、报表）窗体的基类：在 UISupportForm 的工具栏下加浏览面板 pnlUIBrowse 与“图表”按钮。
''' </summary>
Public Class UIBrowseForm
    Inherits UISupportForm

    Protected Friend WithEvents pnlUIBrowse As System.Windows.Forms.Panel
    Protected Friend WithEvents tbbPBalance As System.Windows.Forms.ToolBarButton
    ' 部门类型：-1 或 0 表示不限类型
    Public iDeptType As Integer

    Public Sub New()
        MyBase.New()
        Me.pnlUIBrowse = New System.Windows.Forms.Panel
        Me.tbbPBalance = New System.Windows.Forms.ToolBarButton
        Me.SuspendLayout()
        Me.tbbPBalance.Tag = "PBalance"
        Me.tbbPBalance.Text = "图表"
        Me.tbbPBalance.ToolTipText = "图表"
        Me.tbbPBalance.ImageIndex = 26
        Me.tbbPBalance.Visible = False
        ' 放在“退出”之前：Mono 的 Buttons.Insert 不给按钮设所属工具栏，按钮便不显示，故移去“退出”后依次 Add
        Me.tlbUISupport.Buttons.Remove(Me.tbbPExit)
        Me.tlbUISupport.Buttons.Add(Me.tbbPBalance)
        Me.tlbUISupport.Buttons.Add(Me.tbbPExit)
        Me.pnlUIBrowse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlUIBrowse.Name = "pnlUIBrowse"
        Me.pnlUIBrowse.TabIndex = 1
        Me.Controls.Add(Me.pnlUIBrowse)
        Me.Controls.SetChildIndex(Me.pnlUIBrowse, 0)
        Me.Name = "UIBrowseForm"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' 当前用户有报表权限的部门条件，形如 " and JDeptID in (0,3,5)"（0 为公共部门）；
    ''' iMyDeptType 大于 0 时只取该类型的部门。
    ''' </summary>
    Public Function PGetMaxDeptLimCondition(ByVal sField As String, ByVal iMyDeptType As Integer) As String
        Dim sCon As String = " where JUserID = " & ClientPara.iUserID.ToString
        If iMyDeptType > 0 Then sCon &= " and JDeptType = " & iMyDeptType.ToString
        Dim oDS As DataSet = objClientData.PSelectByFields("VUserDeptReportByAll", "JDeptID", sCon)
        Dim sIDs As String = "0"
        For Each oRow As DataRow In oDS.Tables(0).Rows
            If Not IsDBNull(oRow("JDeptID")) Then sIDs &= "," & oRow("JDeptID").ToString
        Next
        Return " and " & sField & " in (" & sIDs & ")"
    End Function

    ''' <summary>默认：查询按 sVTableName、sVSelectCondition 重新取数并显示在第一个表格中。</summary>
    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If CStr(e.Button.Tag) = "PSeek" Then
            objDataSet = objClientData.PSelect(sVTableName, sVSelectCondition)
            Dim oGrid As C1FlexGrid = PFindGrid(Me)
            If oGrid IsNot Nothing Then oGrid.SetDataBinding(objDataSet, objDataSet.Tables(0).TableName)
        Else
            MyBase.tlbUISupport_ButtonClick(sender, e)
        End If
    End Sub

End Class
