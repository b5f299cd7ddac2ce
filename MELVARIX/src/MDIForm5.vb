' Part of the main MDI window that opens warning dialogs, disables toolbar buttons and reuses open
' child windows. The warning routine reads the current user's warning settings through the shared
' objClientData and opens a modal dialog for each recognised function ID. Child windows are named
' by their function ID as text, and PShowHider uses that name to bring an existing window forward.
' PShowHider returns False when no window matches, so the caller knows to open a new one.
Imports SystemShare
Imports UIShare
Imports ClientDataManage
Imports UserManage
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports ClientShare
Imports System.Data.SqlClient
Imports System.Windows.Forms.Form
Imports System.Windows.Forms
Imports QueryClient
Imports System.Drawing.Printing
Imports DevExpress.XtraEditors.Controls
Partial Public Class MDIForm5
    Inherits ImeForm
#Region "变量"

    ''' <summary>
    ''' Shared, so every MDIForm5 instance reads data through this one object.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared objClientData As ClientDataManage.ClientData
    Private ClientPara As ClientDataManage.ClientPara
    Private SystemPara As SystemShare.SystemPara
    Private iUserID As Integer

    Private iFunID() As Integer

#End Region

    Private Sub PAutoWarningByCurUser()
        Dim datDataSet As DataSet
        Dim datRow As DataRow
        Dim frmFrom As ClientShare.EmployeeBrowseForm
        Dim frmBillFrom As BasicEdit.WarningBillForm
        Dim iFunctionID As Integer
        Dim blnMark As Boolean


        ' Filters by the user ID held in ClientPara; each returned row names one warning function
        ' for that user.
        datDataSet = objClientData.PSelectByFields("TWarningInform", "JFunctionID", " Where JUserID =" & ClientDataManage.ClientPara.iUserID)
        If datDataSet Is Nothing Then
            Exit Sub

        End If
        If datDataSet.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        ' The dialogs are modal, so several matching rows show one after another; function IDs
        ' other than 31201 and 1302 are skipped.
        For Each datRow In datDataSet.Tables(0).Rows
            iFunctionID = Convert.ToInt32(datRow("JFunctionID"))
            If iFunctionID = 31201 Then   '汇款单超时警告
                blnMark = UISupportForm.GetInstance(31201)
                If blnMark = True Then
                    frmFrom = New ClientShare.EmployeeBrowseForm
                    frmFrom.Name = 31201
                    frmFrom.iFunctionID = 31201
                    frmFrom.iChooseID = 1
                    frmFrom.ShowDialog()
                    frmFrom.Dispose()
                End If
            ElseIf iFunctionID = 1302 Then '超时加班自动发送工作流警告单据

                frmBillFrom = New BasicEdit.WarningBillForm
                If Not frmBillFrom Is Nothing Then
                    frmBillFrom.Activate()
                    frmBillFrom.ShowDialog()
                    frmBillFrom.Dispose()

                End If
            End If
        Next

    End Sub
    Private Sub PMainItemEnableFalseByNetTry(ByVal myBtnItem As DevExpress.XtraBars.BarButtonItem)
        ' A zero or negative ID leaves every item as it is; items are only disabled here, never
        ' re-enabled.
        If SystemShare.SystemPara.iNetTryID <= 0 Then
            Exit Sub
        End If
        Dim iBarItemID As Integer
        iBarItemID = myBtnItem.Id
        Select Case (iBarItemID)
            Case 80004, 20015, 80012                    '电话号码查询
                myBtnItem.Enabled = False
            Case 80007, 80006, 80002            '信用卡查询 / 票号查询 / 查材料属性

                myBtnItem.Enabled = False
            Case Else
        End Select

    End Sub
    Private Function PShowHider(ByVal iFuncID As Integer) As Boolean
        Dim i As Integer
        Select Case iFuncID
            Case 80057      '仓库查询
                iFuncID = 30101
            Case 80058      '查客户
                iFuncID = 1101
            Case 80059      '查供应商
                iFuncID = 1201

            Case 1000, 20016, 20017, 20018, 20019, 31210, 31215      '快捷管理
                ' & joins the values as text, so 1000 becomes "100099" and is converted back to
                ' the integer 100099.
                iFuncID = iFuncID & 99
            Case Else

        End Select

        ' The first child whose Name equals the ID text is restored and activated, and True stops
        ' the caller from opening a duplicate.
        For i = 0 To Me.MdiChildren.Length - 1
            If Me.MdiChildren(i).Name = CStr(iFuncID) Then
                Me.MdiChildren(i).WindowState = FormWindowState.Normal
                Me.MdiChildren(i).Activate()
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub POpenBillQueryConditionForm(ByVal iFunID As Integer)
        Dim frmFrom As New ClientShare.TSBillQueryConditionForm
        frmFrom.iFunctionID = iFunID
        frmFrom.iBillFunctionID = iFunID
        ' A form shown with ShowDialog is not disposed when it closes, hence the explicit Dispose.
        frmFrom.ShowDialog()
        frmFrom.Dispose()
    End Sub


End Class
