' Form derived from SystemShare.ImeForm that holds object references, a group number and panel
' size fields; its constructor only builds the designer layout.
Partial Public Class BackForm
    Inherits SystemShare.ImeForm


#Region "变量定义"
    Public oGetMDIForm As Object  '计划将MDI 窗体传过来再

    Public oMsgExchangeForm As Object
    Public iParentGroupID As Integer          '主窗体
    Private ClientPara As ClientDataManage.ClientPara
    Private objSystemLogic As SystemShare.SystemLogic = New SystemShare.SystemLogic
    Private iThisPnlWidth As Integer
    Private iThisPnlHeight As Integer

    Public bMsgFormShow As Boolean

    ''' <summary>
    ''' The upper bound of 32 gives 33 elements (0 to 32), shared by every BackForm instance.
    ''' </summary>
    Private Shared iInstanceID(32) As Integer
#End Region


#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region
End Class
