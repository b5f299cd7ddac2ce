' Base form for the module's windows. It gives subclasses data-access helpers, message display and
' dataset fields, and shares client-data objects across all forms. One shared array of instance
' IDs, handled by SystemLogic helpers, is common to every form. PAutoBind ties child controls to a
' dataset's first table by control name. PSetUserPower copies a group's function and operation IDs
' into a newly built dataset, so objClientData must be assigned before it is called.
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports SystemShare
Imports ClientDataManage
Imports Support = ClientShare

Public Class UIUser
    Inherits ImeForm
#Region " 共用变量 "

    ''' <summary>
    ''' Shared by all forms. An upper bound of 32 gives 33 slots, with indices 0 to 32.
    ''' </summary>
    Protected Shared iInstanceID(32) As Integer
    <CLSCompliant(False)> Public Shared objClientData As ClientDataManage.ClientData
    <CLSCompliant(False)> Public Shared objPosClientData As ClientDataManage.PosClientData

#End Region

#Region " 公共变量 "

    ' 共有的变量
    Protected objClientLogic As New Support.ClientLogic 'ClientShare类的实例化
    Protected objSystemLogic As New SystemShare.SystemLogic
    Protected sysFunction As SystemShare.sysFunction
    Protected objMsg As New SystemShare.MsgShow

    Protected oSystempara As SystemShare.SystemPara
    <CLSCompliant(False)> Protected ClientPara As ClientDataManage.ClientPara
    Protected objDataSet As DataSet ' 用于存放数据库连接或内存数据表
    Protected listDataSet As DataSet
    Protected objRow As DataRow '用于存放内存数据表中的行
    Protected listRow As DataRow

    ' 用于存放数据服务器中的条件 No
    Protected sSeleCon As String

#End Region

#Region " 给Control赋值的过程(自动绑定或自定义方式) "
    Public sVSelectCondition As String
    Public sVTableName As String
    Public iFunctionID As Integer
    Public iOperationID As Integer
    Protected iIdentityID As Integer

#End Region

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

#End Region

#Region " 实例ID "
    Public Shared Function GetInstance(ByVal myInstanceID As Integer) As Boolean
        Return SystemLogic.PAddIntToArray(myInstanceID, iInstanceID)
    End Function

    Public Shared Function DelInstance(ByVal myInstanceID As Integer) As Boolean
        Return SystemLogic.PDelIntFromArray(myInstanceID, iInstanceID)
    End Function

    Public Shared Function PFindInstance() As Integer
        Return SystemLogic.PTotalIntInArray(iInstanceID)
    End Function
#End Region

#Region " 自动绑定 "
    Protected Sub PAutoBind(ByVal objContol As Windows.Forms.Control, ByVal MyDataset As DataSet)
        Dim i As Integer
        Dim sMyObjName As String
        Dim sMyObjTypeName As String
        Dim sMyFieldName As String

        Dim objMyBinding As Binding
        ' Only direct children of objContol are visited. Controls inside nested containers stay
        ' unbound unless this is called on that container too.
        For i = 0 To objContol.Controls.Count - 1
            sMyObjName = objContol.Controls(i).Name
            ' The first three characters of a control's name choose the bound property, and the
            ' rest names the column. For example, txtUserName binds Text to column UserName.
            sMyObjTypeName = Microsoft.VisualBasic.Left(sMyObjName, 3)
            Select Case sMyObjTypeName
                Case "txt"
                    sMyFieldName = Microsoft.VisualBasic.Mid(sMyObjName, 4)
                    ' Old bindings are cleared first, so rebinding to another dataset does not add
                    ' a second binding for the same property.
                    objContol.Controls(i).DataBindings.Clear()
                    ' 为绑定准备一个 Binding 对象。
                    objMyBinding = New Binding("Text", MyDataset.Tables(0), sMyFieldName)
                    objContol.Controls(i).DataBindings.Add(objMyBinding)
                Case "chk"
                    sMyFieldName = Microsoft.VisualBasic.Mid(sMyObjName, 4)
                    objContol.Controls(i).DataBindings.Clear()
                    objContol.Controls(i).DataBindings.Add(New Binding("Checked", MyDataset.Tables(0), sMyFieldName))
                Case "rdb"
                    sMyFieldName = Microsoft.VisualBasic.Mid(sMyObjName, 4)
                    objContol.Controls(i).DataBindings.Clear()
                    objContol.Controls(i).DataBindings.Add(New Binding("Checked", MyDataset.Tables(0), sMyFieldName))
                ' Grids, and controls with any other prefix, are left unbound.
                Case "grd"
            End Select
        Next i

    End Sub

#End Region

    ''' <summary>
    ''' Enter moves focus to the next control, like Tab.
    ''' </summary>
    Private Sub UIUser_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Protected Function PSetUserPower(ByVal iNewGroupID As Integer, ByVal sTName As String, ByVal iPowerID As Integer) As DataSet
        Dim i As Integer
        Dim DSGroupFunc As DataSet '相当于ADO的RecordSet
        Dim objRow As DataRow '用于存放内存数据表中的行

        ' Reads every function and operation pair granted to the group.
        DSGroupFunc = objClientData.PSelect("TUserGroupFunc", " Where JUserGroupID = " & iNewGroupID)
        ' The result starts as an empty dataset built for sTName, and each group row adds one new
        ' row. A group with no rows gives an empty dataset.
        PSetUserPower = objClientData.PBuildDataSet(sTName)
        For i = 0 To DSGroupFunc.Tables(0).Rows.Count - 1
            objRow = objSystemLogic.PInsertRows(PSetUserPower) '定位
            objRow.Item("JFunctionID") = DSGroupFunc.Tables(0).Rows(i).Item("JFunctionID")
            objRow.Item("JOperationID") = DSGroupFunc.Tables(0).Rows(i).Item("JOperationID")
        Next i

    End Function

End Class
