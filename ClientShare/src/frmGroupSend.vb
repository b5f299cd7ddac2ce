''' <summary>群发：勾选收信人，确定后 UserID 为所选用户 ID（未选或取消时为 Nothing）。</summary>
Public Class frmGroupSend
    Inherits ImeForm

    Private oUserID() As String
    Private chlJUserID As New CheckedListBox
    Private oUserDS As DataSet

    Public ReadOnly Property UserID() As String()
        Get
            Return oUserID
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Text = "群发"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 340)
        chlJUserID.CheckOnClick = True
        chlJUserID.SetBounds(8, 8, 244, 286)
        Dim btnPSure As New Button With {.Text = "确定", .DialogResult = DialogResult.OK}
        btnPSure.SetBounds(80, 304, 80, 26)
        AddHandler btnPSure.Click, AddressOf btnPSure_Click
        Dim btnPCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
        btnPCancel.SetBounds(170, 304, 80, 26)
        Controls.AddRange(New Control() {chlJUserID, btnPSure, btnPCancel})
        AcceptButton = btnPSure
        CancelButton = btnPCancel
    End Sub

    Private Sub frmGroupSend_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If ClientPara.oAllInUseUserDS Is Nothing Then ClientPara.oAllInUseUserDS = UISupportForm.objClientData.PSelect("TUser", " Where JNoUse =0")
        oUserDS = ClientPara.oAllInUseUserDS.Clone
        oUserDS.Merge(ClientPara.oAllInUseUserDS.Tables(0).Select("JID not in (900,10000," & ClientPara.iUserID & ")"))
        For Each oRow As DataRow In oUserDS.Tables(0).Rows
            chlJUserID.Items.Add(oRow("JUserName").ToString)
        Next
    End Sub

    Private Sub btnPSure_Click(ByVal sender As Object, ByVal e As EventArgs)
        If chlJUserID.CheckedIndices.Count = 0 Then Return
        oUserID = chlJUserID.CheckedIndices.Cast(Of Integer).Select(Function(i) oUserDS.Tables(0).Rows(i)("JID").ToString).ToArray
    End Sub

End Class
