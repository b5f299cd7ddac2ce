Imports System.Data.SqlClient
Imports SystemShare
Imports DataAccess

Public Class AdminPasswordForm
    Inherits UISer

#Region "私有变量部分"
    '用来存储新密码
    Private sNewPw As String
    Private bOldPw As Boolean
    Private bNewPw As Boolean
    ''' <summary>
    ''' Starts False and is set True only in login modes (iFunctionID 0 or 2) once the password
    ''' check passes, so closing by Cancel leaves it False.
    ''' </summary>
    Public bPass As Boolean = False

#End Region

    Private Sub AdminPasswordForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '如果是第一次登陆(iFunctionID=0)
        If iFunctionID = 0 Then
            Me.Text = "账套管理登录"
            Me.Size = New System.Drawing.Size(320, 178)
            Me.pnlnewPw.Visible = False
            Me.lblOldPw.Text = "密　码："
            Me.pnlBtn.Location = New System.Drawing.Point(Me.lblOldPw.Location.X, Me.lblOldPw.Location.Y + Me.lblOldPw.Height + 15)
            Me.txtOldPw.Focus()
        ElseIf iFunctionID = 2 Then
            Me.Text = "账套管理登录"
            Me.Size = New System.Drawing.Size(320, 178)
            Me.pnlnewPw.Visible = False
            Me.lblOldPw.Text = "密　码："
            Me.txtOldPw.Text = ""
            Me.btnPCancel.Visible = False
            Me.pnlBtn.Location = New System.Drawing.Point(Me.lblOldPw.Location.X, Me.lblOldPw.Location.Y + Me.lblOldPw.Height + 15)
            ' Mode 2 hides Cancel and centres OK: a 200-wide panel and an 80-wide button put it at
            ' x = 60.
            Me.btnPSure.Location = New System.Drawing.Point(CInt((Me.pnlBtn.Width - Me.btnPSure.Width) / 2), Me.btnPSure.Location.Y)
            Me.txtOldPw.Focus()
        Else
            ' Only the change-password mode loads the settings dataset, which the click handler
            ' later writes the new password into.
            listDataset = oServerData.PReadXML("SAdminCon.xml")
        End If
    End Sub

   


    '---------------------------
    '按[确定]按钮
    '---------------------------
    Private Sub btnPSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSure.Click
        bOldPw = PChkOldPw(Me.txtOldPw.Text)
        '旧密码正确
        If bOldPw Then
            ' Login modes exit here, before the change-password path that uses the dataset they
            ' never loaded.
            If (iFunctionID = 0) Or (iFunctionID = 2) Then
                bPass = True
                Me.Close()
                Exit Sub
            End If
            '检查新密码，即输入密码和确认密码是否一致
            If Me.txtPwSure.Text = Me.txtNewPw.Text Then
                ' The confirmed text is converted by PSetPassNumber, stored in JAdminPw of the
                ' first row of the first table, and saved back to the same XML file.
                sNewPw = sysFunction.PSetPassNumber(Me.txtPwSure.Text)
                listDataset.Tables(0).Rows(0)("JAdminPw") = sNewPw
                listDataset.AcceptChanges()
                oServerData.PWriteXML("SAdminCon.xml", listDataset)
                c.PMsgIDFromXml(60086)
                Me.Close()
            Else
                c.PMsgIDFromXml(60084)
                Me.txtPwSure.Text = ""
                ' Only the confirmation box is cleared, so the user retypes just that.
                bNewPw = False
            End If
        Else
            Me.txtOldPw.Clear()
        End If
    End Sub


    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        Me.Close()
    End Sub
    
End Class
