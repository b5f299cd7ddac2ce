Imports System.Windows.Forms

''' <summary>
''' 业务窗体的基类：共用的客户端数据对象、实例登记、工具栏（按钮 Tag 为去掉 tbb 的名字，如 "PSave"）。
''' </summary>
Public Class UISupportForm
    Inherits ImeForm

#Region " 共用变量 "
    ' 已打开窗体的功能号，0..32 共 33 个位置；第二组供同一功能第二个实例使用
    Protected Shared iInstanceID(32) As Integer
    Protected Shared iInstanceID2(32) As Integer
    ' 登录时由 UserManage.LoginSoftWare 赋值
    <CLSCompliant(False)> Public Shared objClientData As ClientDataManage.ClientData
#End Region

#Region " 公共变量 "
    Protected objSystemLogic As New SystemShare.SystemLogic
    Protected objMsg As New SystemShare.MsgShow
    Protected objDataSet As DataSet
    Protected oPrint As Print

    Public sVSelectCondition As String
    Public sVTableName As String
    Public iFunctionID As Integer
    Public iOperationID As Integer
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " 实例ID "
    Public Shared Function GetInstance(ByVal myInstanceID As Integer) As Boolean
        Return SystemLogic.PAddIntToArray(myInstanceID, iInstanceID)
    End Function

    ''' <summary>同一功能已开一个时，再允许开第二个。</summary>
    Public Shared Function GetInstance2(ByVal myInstanceID As Integer) As Boolean
        Return SystemLogic.PAddIntToArray(myInstanceID, iInstanceID2)
    End Function

    Public Shared Function DelInstance(ByVal myInstanceID As Integer) As Boolean
        If SystemLogic.PDelIntFromArray(myInstanceID, iInstanceID) Then Return True
        Return SystemLogic.PDelIntFromArray(myInstanceID, iInstanceID2)
    End Function

    Public Shared Function PFindInstance() As Integer
        Return SystemLogic.PTotalIntInArray(iInstanceID) + SystemLogic.PTotalIntInArray(iInstanceID2)
    End Function
#End Region

    Private Sub tlbUISupport_Click(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs) Handles tlbUISupport.ButtonClick
        If Not PChkOperation(CStr(e.Button.Tag)) Then Exit Sub
        tlbUISupport_ButtonClick(sender, e)
    End Sub

    ''' <summary>新增 35010、修改 35020、删除\作废 35030、审核 35040、打印\预览\导出 35050 前按本窗体的功能号检查操作权限，无权时提示 60091。</summary>
    Protected Overridable Function PChkOperation(ByVal sTag As String) As Boolean
        Dim iOperID As Integer
        Select Case sTag
            Case "PAdding" : iOperID = 35010
            Case "PModify" : iOperID = 35020
            Case "PDelete", "PCancel" : iOperID = 35030
            Case "PChkBill" : iOperID = 35040
            Case "PPrint", "PPreview", "PExcel" : iOperID = 35050
            Case Else : Return True
        End Select
        ' 未指定功能号的窗体（如报表输出窗体自行按报表号检查）不在此检查；单据浏览功能号（如 110199）按单据类型（1101）检查
        If iFunctionID = 0 OrElse objClientData.PChkPower(IIf(iFunctionID > 9999 AndAlso iFunctionID Mod 100 = 99, iFunctionID \ 100, iFunctionID), iOperID) Then Return True
        objMsg.PMsgIDFromXml(60091)
        Return False
    End Function

    ''' <summary>默认：保存 objDataSet，输出窗体上第一个表格到 Excel，退出。</summary>
    Protected Overridable Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        Select Case CStr(e.Button.Tag)
            Case "PSave"
                If objDataSet IsNot Nothing AndAlso objClientData.PUpdate(objDataSet) Then objMsg.PMsgIDFromXml(60020)
            Case "PExcel"
                Dim oGrid As C1FlexGrid = PFindGrid(Me)
                If oGrid IsNot Nothing Then
                    oPrint = New Print
                    oPrint.PLoadToExcel(oGrid, New Control() {}, Text)
                End If
            Case "PExit"
                Close()
        End Select
    End Sub

    Protected Function PFindGrid(ByVal oParent As Control) As C1FlexGrid
        For Each oCtl As Control In oParent.Controls
            If TypeOf oCtl Is C1FlexGrid Then Return CType(oCtl, C1FlexGrid)
            Dim oGrid As C1FlexGrid = PFindGrid(oCtl)
            If oGrid IsNot Nothing Then Return oGrid
        Next
        Return Nothing
    End Function

End Class
