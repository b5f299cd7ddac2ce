' Builds tree nodes from a DataTable. Assigning uDataSource stores the table and fills the tree at
' once, so the column-name, root-text and expand properties must be set before it. With a parent
' column, rows whose parent value is 0 become top-level nodes. Each node keeps its row's JID value
' in Tag, and that value is used to find its children recursively. With no parent column, every
' row is added flat. Nodes go under a single root node when uRootText is non-empty.
<System.ComponentModel.ToolboxItem(False)> _
Partial Public Class uscTreeview

#Region "TreeView"

    ''' <summary>
    ''' Table kept after assignment so PAddChiledNode can run a fresh Select against it for every
    ''' node.
    ''' </summary>
    Private oTreeviewTable As DataTable

    Private bExPandAll As Boolean
    <System.ComponentModel.Category("UscControl"), System.ComponentModel.Description("是否展开树.")> _
    Public Property uExpandAll() As Boolean
        Get
            Return bExPandAll
        End Get
        Set(ByVal value As Boolean)
            bExPandAll = value
        End Set
    End Property

    ''' <summary>
    ''' An empty or Nothing value makes the fill produce a flat list with no child lookups.
    ''' </summary>
    Private sParentField As String
    <System.ComponentModel.Category("UscControl"), System.ComponentModel.Description("保存上级ID的列名.")> _
    Public Property uParentField() As String
        Get
            Return sParentField
        End Get
        Set(ByVal value As String)
            sParentField = value
        End Set
    End Property
    Private sTreeCode As String
    <System.ComponentModel.Category("UscControl"), System.ComponentModel.Description("编码对应列名.")> _
    Public Property uTreeCode() As String
        Get
            Return sTreeCode
        End Get
        Set(ByVal value As String)
            sTreeCode = value
            ' Nothing is stored as an empty string.
            If sTreeCode Is Nothing Then
                sTreeCode = ""
            End If
        End Set
    End Property
    Private sTreeName As String
    <System.ComponentModel.Category("UscControl"), System.ComponentModel.Description("名称对应列名.")> _
    Public Property uTreeName() As String
        Get
            Return sTreeName
        End Get
        Set(ByVal value As String)
            sTreeName = value
            If sTreeName Is Nothing Then
                sTreeName = ""
            End If
        End Set
    End Property
    Private sRootText As String
    <System.ComponentModel.Category("UscControl"), System.ComponentModel.Description("根名称.")> _
    Public Property uRootText() As String
        Get
            Return sRootText
        End Get
        Set(ByVal value As String)
            sRootText = value
            If sRootText Is Nothing Then
                sRootText = ""
            End If
        End Set
    End Property
    <System.ComponentModel.Category("UscControl"), System.ComponentModel.Description("设置数据源.")> _
    Public WriteOnly Property uDataSource() As DataTable
        Set(ByVal value As DataTable)
            oTreeviewTable = value
            ' Nodes are appended to whatever the tree already holds; nothing is cleared here.
            PAddTreeNode()
        End Set
    End Property


    Private Sub PAddTreeNode()
        Dim oParentDR() As DataRow
        If sParentField Is Nothing Then sParentField = ""
        If sRootText Is Nothing Then sRootText = ""
        Dim oRootNode As System.Windows.Forms.TreeNode = Nothing
        If sRootText <> "" Then
            oRootNode = Me.Nodes.Add(sRootText)
        End If
        ' Without a parent column every row is top-level; otherwise the filter becomes, for
        ' example, "PID = 0" for a parent column named PID.
        If sParentField = "" Then
            oParentDR = oTreeviewTable.Select()
        Else : oParentDR = oTreeviewTable.Select(sParentField + " = 0")
        End If
        For Each oDR As DataRow In oParentDR
            Dim oTreeNode As System.Windows.Forms.TreeNode
            Dim sName As String
            sName = ""
            ' Label is the bracketed code followed by the name, e.g. code A1 and name Sales give
            ' "[A1]Sales"; a part whose column is absent is left out.
            If oTreeviewTable.Columns.Contains(sTreeCode) Then
                sName &= "[" & oDR(sTreeCode) & "]"
            End If
            If oTreeviewTable.Columns.Contains(sTreeName) Then
                sName &= oDR(sTreeName)
            End If
            oTreeNode = New System.Windows.Forms.TreeNode
            oTreeNode.Text = sName
            ' The table must have a JID column; its value is what child rows' parent column is
            ' matched against.
            oTreeNode.Tag = oDR("JID")
            ' Children are looked up only when a parent column is configured.
            If sParentField <> "" Then
                PAddChiledNode(oTreeNode)
            End If
            If sRootText <> "" Then
                ' Rows go under the root added above.
                oRootNode.Nodes.Add(oTreeNode)
            Else : Me.Nodes.Add(oTreeNode)
            End If
        Next
        ' Runs once after all nodes are in place, so the whole tree is expanded.
        If bExPandAll = True Then
            ExpandAll()
        End If
    End Sub
    Private Sub PAddChiledNode(ByVal oCurTreeNode As System.Windows.Forms.TreeNode)

        ' The filter is built by concatenation, e.g. parent field PID and Tag 5 give "PID =5".
        Dim oChileDR As DataRow() = oTreeviewTable.Select(sParentField & " =" & oCurTreeNode.Tag)
        For Each oDR As DataRow In oChileDR
            Dim oTreeNode As System.Windows.Forms.TreeNode
            Dim sName As String
            sName = ""
            If oTreeviewTable.Columns.Contains(sTreeCode) Then
                sName &= "[" & oDR(sTreeCode) & "]"
            End If
            If oTreeviewTable.Columns.Contains(sTreeName) Then
                sName &= oDR(sTreeName)
            End If
            oTreeNode = New System.Windows.Forms.TreeNode
            oTreeNode.Text = sName
            oTreeNode.Tag = oDR("JID")
            oCurTreeNode.Nodes.Add(oTreeNode)
            ' Depth-first: each child's own children are added before moving to the next sibling.
            PAddChiledNode(oTreeNode)
        Next
    End Sub

#End Region

End Class
