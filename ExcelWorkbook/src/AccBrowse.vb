''' <summary>
''' Shows a hierarchy of accounts from the rows of objTreeDS as tree views, one per tab, and returns
''' the code of the account the user double-clicks. The caller sets objTreeDS before the form loads.
''' Loading builds the full tree, and switching tabs rebuilds that tab's tree from the rows whose
''' JClassID equals the tab index. PTreeViewFlash nests each row under the node whose text matches
''' its parent row, using ScanNodes and the shared sNodeText and oNode fields for the search. A
''' double-click parses the bracketed code of the selected node into sAccNo and closes the form, so
''' the caller reads sAccNo afterwards.
''' </summary>
Public Class AccBrowse
    Public objTreeDS As DataSet
    Public sAccNo As String
    Private sVTableName As String
    Private listRow As DataRow
    Private sNodeText As String
    Private oNode As TreeNode

    Private Sub AccBrowse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Cleared so that a caller reading sAccNo after the form closes gets an empty code unless
        ' a node was chosen.
        sAccNo = ""
        If objTreeDS Is Nothing OrElse objTreeDS.Tables.Count = 0 Then
            Exit Sub
        End If
        ' PTreeViewFlash finds rows by this name in every data set it receives, so the filtered
        ' copies built in PSeleTrvByTabPage must carry the same table name.
        sVTableName = objTreeDS.Tables(0).TableName
        '全部
        Call PTreeViewFlash(Me.trvAll, objTreeDS)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        Dim r As New Rectangle(0, 0, 0, 0)
        ' Paints a 45-degree gradient from near-white to the control colour, skipped when the
        ' client area has no size.
        If (Not Me.ClientRectangle = r) Then
            If (Me.ClientSize.Width > 0) Then
                If (Me.ClientSize.Height > 0) Then
                    Using oBrush As New Drawing2D.LinearGradientBrush( _
                    Me.ClientRectangle, Color.FromArgb(252, 252, 254), SystemColors.Control, 45)
                        e.Graphics.FillRectangle(oBrush, Me.ClientRectangle)
                    End Using
                End If
            End If
        End If
    End Sub

    Private Sub PSeleTrvByTabPage(ByVal myTreeView As TreeView, ByVal iTabPageIndex As Integer)
        Dim myFitDS As New DataSet

        myTreeView.Nodes.Clear()
        Select Case iTabPageIndex
            Case 0
                '全部
                Call PTreeViewFlash(Me.trvAll, objTreeDS)
            Case Else
                ' The tab index doubles as the JClassID value, so tab 3 lists rows with JClassID =
                ' 3; if nothing matches, the tree stays empty after the Clear above.
                Dim ListDR As DataRow() = objTreeDS.Tables(0).Select(" JClassID = " & iTabPageIndex)
                If ListDR.Length > 0 Then
                    myFitDS.Merge(ListDR)
                    Call PTreeViewFlash(myTreeView, myFitDS)
                End If
        End Select

    End Sub

    Public Sub PTreeViewFlash(ByVal myTrvCtrl As TreeView, ByVal myListDataSet As DataSet)
        Dim objL2Row As DataRow, objFitRows As DataRow()
        Dim iParentID As Int32
        Dim ListDS As DataSet
        Dim iRowCount As Integer
        ' Works on a copy because placed rows are marked by setting JParentID to -1, which leaves
        ' the caller's parent links intact for later rebuilds.
        ListDS = myListDataSet.Copy
        myTrvCtrl.Nodes.Clear()
        Dim oRootNode As TreeNode = myTrvCtrl.Nodes.Add(Me.tbcAccBrowse.TabPages(Me.tbcAccBrowse.SelectedIndex).Text)
        myTrvCtrl.BeginUpdate()
        iRowCount = 10
        ' Passes repeat until one places no row, so a child listed before its parent is placed on
        ' a later pass; the starting value 10 only forces the first pass.
        While iRowCount > 0
            iRowCount = 0
            For Each objL2Row In ListDS.Tables(sVTableName).Rows
                ' -1 marks a row already placed, and 0 means a top-level account under the root.
                If objL2Row("JParentID") > -1 Then
                    iParentID = CInt(objL2Row("JParentID"))
                    If iParentID = 0 Then
                        oRootNode.Nodes.Add("[" & objL2Row("JAccCode") & "]" & objL2Row("JAccName"))
                        objL2Row("JParentID") = -1
                        iRowCount = iRowCount + 1
                    Else
                        ' The parent's text is built from the unmodified table; a parent absent
                        ' from this data set, for example one filtered out by class, leaves the
                        ' row for the final loop.
                        objFitRows = myListDataSet.Tables(0).Select("JID = " & iParentID)
                        If objFitRows.Length < 1 Then Continue For
                        listRow = objFitRows(0)
                        sNodeText = "[" & listRow("JAccCode") & "]" & listRow("JAccName")
                        oNode = Nothing
                        ' If the parent has no node yet, the row waits. For example, child B
                        ' listed before top-level A: pass 1 places A and skips B, pass 2 places B
                        ' under A, and pass 3 places nothing, which ends the loop.
                        Me.ScanNodes(oRootNode)
                        If oNode Is Nothing Then Continue For
                        oNode.Nodes.Add("[" & objL2Row("JAccCode") & "]" & objL2Row("JAccName"))
                        objL2Row("JParentID") = -1
                        iRowCount = iRowCount + 1
                    End If
                End If
            Next
        End While
        ' Rows whose parent never got a node are hung directly under the root so that none are
        ' dropped.
        For Each objL2Row In ListDS.Tables(sVTableName).Rows
            If objL2Row("JParentID") > -1 Then
                oRootNode.Nodes.Add("[" & objL2Row("JAccCode") & "]" & objL2Row("JAccName"))
            End If
        Next
        oRootNode.ExpandAll()
        myTrvCtrl.EndUpdate()
        myTrvCtrl.SelectedNode = myTrvCtrl.Nodes(0)
    End Sub

    ''' <summary>
    ''' Depth-first search that does not descend below a match; if several nodes share the text, the
    ''' last one visited is kept.
    ''' </summary>
    Private Sub ScanNodes(ByVal oInnode As TreeNode)
        If oInnode.Text = sNodeText Then
            oNode = oInnode
        Else
            Dim oChildNode As TreeNode
            For Each oChildNode In oInnode.Nodes
                Me.ScanNodes(oChildNode)
            Next
        End If
    End Sub

    Private Sub tbcAccBrowse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcAccBrowse.SelectedIndexChanged
        If objTreeDS Is Nothing Then Exit Sub
        Select Case Me.tbcAccBrowse.SelectedIndex
            Case 0
                Call Me.PSeleTrvByTabPage(Me.trvAll, Me.tbcAccBrowse.SelectedIndex)
            Case 1
                Call Me.PSeleTrvByTabPage(Me.trvAsset, Me.tbcAccBrowse.SelectedIndex)
            Case 2
                Call Me.PSeleTrvByTabPage(Me.trvDebt, Me.tbcAccBrowse.SelectedIndex)
            Case 3
                Call Me.PSeleTrvByTabPage(Me.trvEquity, Me.tbcAccBrowse.SelectedIndex)
            Case 4
                Call Me.PSeleTrvByTabPage(Me.trvCost, Me.tbcAccBrowse.SelectedIndex)
            Case 5
                Call Me.PSeleTrvByTabPage(Me.trvLost, Me.tbcAccBrowse.SelectedIndex)
        End Select
    End Sub

    Private Sub PGetTreeCode(ByVal oTree As TreeView)
        ' The form closes only when a code was parsed; otherwise it shows an information prompt
        ' and stays open.
        If Not Me.PGetSeleNodesCode(oTree) Then
            MessageBox.Show("请选择科目！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        Else
            Me.Close()
        End If
    End Sub

    Private Function PGetSeleNodesCode(ByVal myTrvContrl As TreeView) As Boolean
        PGetSeleNodesCode = True
        sAccNo = ""
        If myTrvContrl.SelectedNode Is Nothing Then
            PGetSeleNodesCode = False
            Exit Function
        End If
        sNodeText = myTrvContrl.SelectedNode.Text

        Dim iIndex As Int32 = 0
        ' Node text has the form "[code]name". For "[1001]Cash", InStr gives 6 and Mid(text, 2, 4)
        ' yields "1001"; text without "]" returns False.
        iIndex = InStr(sNodeText, "]")
        If iIndex = 0 Then
            PGetSeleNodesCode = False
            Exit Function
        End If
        sAccNo = Mid(sNodeText, 2, iIndex - 2)
    End Function

    ''' <summary>
    ''' Each tab's tree routes its double-click through PGetTreeCode with its own control.
    ''' </summary>
    Private Sub trvAll_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvAll.DoubleClick
        Me.PGetTreeCode(Me.trvAll)
    End Sub

    Private Sub trvAsset_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvAsset.DoubleClick
        Me.PGetTreeCode(Me.trvAsset)
    End Sub

    Private Sub trvDebt_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvDebt.DoubleClick
        Me.PGetTreeCode(Me.trvDebt)
    End Sub

    Private Sub trvEquity_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvEquity.DoubleClick
        Me.PGetTreeCode(Me.trvEquity)
    End Sub

    Private Sub trvCost_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvCost.DoubleClick
        Me.PGetTreeCode(Me.trvCost)
    End Sub

    Private Sub trvLost_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvLost.DoubleClick
        Me.PGetTreeCode(Me.trvLost)
    End Sub
End Class
