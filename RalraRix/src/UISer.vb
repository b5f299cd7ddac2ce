' Base form that the application's forms inherit. It holds shared helper objects and the dataset
' fields that derived forms reuse, creates ServerData on load outside the designer, and turns
' Enter into Tab. A shared array counts open instances through SystemLogic helpers, PAutoBind ties
' child controls to the first table of a dataset by naming convention, and PChkOldPw compares a
' typed password with the stored admin password.
Imports SystemShare
Public Class UISer

    ''' <summary>
    ''' Shared by every form deriving from UISer, so GetInstance, DelInstance and PFindInstance all
    ''' work on one array of 33 slots (indices 0 to 32).
    ''' </summary>
    Protected Shared iInstanceID(32) As Integer
    Protected oSystemLogic As New SystemLogic
    Protected sysFunction As sysFunction
    Protected c As New MsgShow
    Protected oServerLog As ServerLog
    Protected oServerManager As ServerMangBasic
    Protected SystemPara As SystemPara
    Protected oAboutSoft As SystemShare.AboutSoftWare
    Protected oAboutSetUp As AboutSetup
    Protected oServerData As ServerData
    '''<summary>
    '''当前所属的父菜单的功能号
    '''</summary>
    Public iOperationID As Integer
    '''<summary>
    '''当前所属有权限的菜单的一个具体功能
    '''</summary>
    Public iFunctionID As Integer
    ''' <summary>
    ''' objDataset and objRow are shared scratch state: PChkOldPw overwrites objDataset, and derived
    ''' forms such as the parameter form keep their loaded row here between Load and the button
    ''' handlers.
    ''' </summary>
    Protected objDataset As DataSet
    Protected listDataset As DataSet
    Protected objRow As DataRow

    Public Sub New()
        MyBase.New()
        Application.EnableVisualStyles()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' 实例名数组中添加一个元素,iInstanceID中只记录打开了多少实例
    ''' </summary>
    ''' <param name="myInstanceID">实例名</param>
    ''' <returns>返回值为True表示添加成功, 返回值为False表示添加不成功</returns>
    ''' <remarks>
    ''' 引用时传引用参数,iInstanceID中只记录打开了多少实例
    ''' </remarks>
    Protected Shared Function GetInstance(ByVal myInstanceID As Integer) As Boolean
        GetInstance = SystemLogic.PAddIntToArray(myInstanceID, iInstanceID)
    End Function
    ''' <summary>
    ''' 实例名数组中删除一个元素，该元素一定存在
    ''' </summary>
    ''' <param name="myInstanceID">实例名</param>
    ''' <returns>返回值为True表示删除成功, 返回值为False表示删除不成功</returns>
    ''' <remarks>
    ''' 引用时传引用参数
    ''' </remarks>
    Protected Shared Function DelInstance(ByVal myInstanceID As Integer) As Boolean
        DelInstance = SystemLogic.PDelIntFromArray(myInstanceID, iInstanceID)
    End Function

    ''' <summary>
    ''' 计算目前的元素个数
    ''' </summary>
    ''' <returns>返回数组元素个数</returns>
    ''' <remarks></remarks>
    Public Shared Function PFindInstance() As Integer
        PFindInstance = SystemLogic.PTotalIntInArray(iInstanceID)
    End Function

    ''' <summary>
    ''' 自动的将在窗体中的WERFORM中的控件名(去掉前面三个字符)和数据集的字段绑定
    ''' </summary>
    ''' <param name="objContol">控件对象</param>
    ''' <param name="MyDataset">数据集</param>
    ''' <remarks>
    ''' 控件名与字段名必须相同,字符前三位表示对象类型, 从第4位开始表示字段名
    ''' </remarks>
    Protected Sub PAutoBind(ByVal objContol As System.Windows.Forms.Control, ByVal MyDataset As DataSet)

        Dim i As Integer
        Dim sControlName As String
        Dim sFildName As String
        Dim myBinding As Binding

        ' Only direct children of objContol are visited, so controls inside panels or group boxes
        ' need their own call with that container.
        For i = 0 To objContol.Controls.Count - 1
            sControlName = objContol.Controls(i).Name
            Select Case Strings.Left(sControlName, 3)
                Case "txt"
                    ' Mid is 1-based, so "txtJName" yields the field "JName", bound to the
                    ' control's Text on Tables(0); chk and rdb names bind Checked the same way,
                    ' and any other prefix is skipped.
                    sFildName = Mid(sControlName, 4)   '字段名
                    ' Clearing first lets PAutoBind be called again on the same controls, since
                    ' adding a second binding to one property raises an error.
                    objContol.Controls(i).DataBindings.Clear()
                    myBinding = New Binding("Text", MyDataset.Tables(0), sFildName)
                    objContol.Controls(i).DataBindings.Add(myBinding)
                Case "chk"
                    sFildName = Mid(sControlName, 4)   '字段名
                    objContol.Controls(i).DataBindings.Clear()
                    objContol.Controls(i).DataBindings.Add(New Binding("Checked", MyDataset.Tables(0), sFildName))
                Case "rdb"
                    sFildName = Mid(sControlName, 4)   '字段名
                    objContol.Controls(i).DataBindings.Clear()
                    objContol.Controls(i).DataBindings.Add(New Binding("Checked", MyDataset.Tables(0), sFildName))
            End Select
        Next

    End Sub
    ''' <summary>
    ''' 检查原密码是否正确
    ''' </summary>
    ''' <param name="password">原密码</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function PChkOldPw(ByVal password As String) As Boolean
        Dim sPasswordinXML As String
        PChkOldPw = False
        objDataset = oServerData.PReadXML("SAdminCon.xml")
        ' With no row the result stays False and no message is shown.
        If objDataset.Tables(0).Rows.Count > 0 Then
            sPasswordinXML = sysFunction.PGetPassNumber(CStr(objDataset.Tables(0).Rows(0)("JAdminPw")))
            If password = sPasswordinXML Then
                PChkOldPw = True
            Else
                c.PMsgIDFromXml(60084) '密码输入不正确
            End If
        End If
    End Function

    ''' <summary>
    '''控件之间切换Tab功能
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UISer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub UISer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Skipped in the designer so that design-time hosting does not construct ServerData;
        ' derived Load handlers that use oServerData depend on this assignment.
        If Not Me.DesignMode Then
            oServerData = New ServerData
        End If
    End Sub
End Class
