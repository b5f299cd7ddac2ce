' A settings form for backups that keeps its values in SAdminCon.xml in the application's startup
' folder. Load reads the first row of the first table into the controls and keeps that row in the
' row field. OK validates the controls, writes them back into the same row and saves the whole
' DataSet. The selected backup type decides which controls are enabled. Passwords go through
' sysFunction.PGetPassNumber when loaded and through PSetPassNumber when saved.
Imports System.Data.SqlClient
Imports SystemShare

Public Class BackUpAutos

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    Private oDS As New DataSet
    ''' <summary>
    ''' Row that btnOK_Click edits and saves; it is set only when Load finds at least one row.
    ''' </summary>
    Private row As DataRow

    Private Sub BackUpAutos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both this read and the save below use the same settings file.
        Me.oDS.ReadXml(Application.StartupPath + "\SAdminCon.xml", XmlReadMode.ReadSchema)
        If Not Me.oDS Is Nothing Then
            If Me.oDS.Tables(0).Rows.Count > 0 Then
                row = Me.oDS.Tables(0).Rows(0)
                Me.cmbJBackUpType.SelectedIndex = CType(row("JBackUpType"), Integer)
                Me.nudJBackUpDays.Value = CType(row("JBackUpDays"), Decimal)
                Me.nudJBackUpHour.Value = CType(row("JBackUpHour"), Decimal)
                Me.txtPath.Text = CType(row("JBackUpPath"), String)
                ' An empty stored password leaves both boxes blank, so they still match when OK is
                ' pressed.
                If row("JBackupPassword") <> "" Then
                    txtPassword.Text = sysFunction.PGetPassNumber(row("JBackupPassword"))
                    txtPassword2.Text = txtPassword.Text
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each listed type enables grbSet; PCtrlEnable then decides which controls inside it are
    ''' usable.
    ''' </summary>
    Private Sub cmbJBackUpType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbJBackUpType.SelectedIndexChanged
        Select Case Me.cmbJBackUpType.SelectedIndex
            Case 0
                Me.grbSet.Enabled = True
                Call PCtrlEnable()
            Case 1
                Me.grbSet.Enabled = True
                Call PCtrlEnable()
            Case 2
                Me.grbSet.Enabled = True
                Call PCtrlEnable()
        End Select
    End Sub

    Private Sub btnPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPath.Click
        If Me.fbdPath.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' A trailing backslash is appended, so C:\Backup becomes C:\Backup\.
            Me.txtPath.Text = Me.fbdPath.SelectedPath & "\"
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Types 1 and 2 need a path; type 0 may be saved with an empty path.
        If (Me.cmbJBackUpType.SelectedIndex = 1 Or Me.cmbJBackUpType.SelectedIndex = 2) And Trim(Me.txtPath.Text) = "" Then
            Dim oMsgShow As New MsgShow
            oMsgShow.PMsgIDFromXml("60457")
            Exit Sub
        End If
        If txtPassword.Text.Trim <> txtPassword2.Text.Trim Then
            ' The Leave handler warns and clears both boxes, and the exit leaves the row unsaved.
            Call txtPassword2_Leave(sender, e)
            Exit Sub
        End If
        Me.row("JBackUpType") = Me.cmbJBackUpType.SelectedIndex
        Me.row("JBackUpDays") = Me.nudJBackUpDays.Value
        Me.row("JBackUpHour") = Me.nudJBackUpHour.Value
        Me.row("JBackUpPath") = Trim(Me.txtPath.Text)
        ' The save time is stamped on every OK, whatever else changed.
        Me.row("JLastBackUpTime") = Now
        ' Only the first box is stored; the two boxes are checked to match above.
        Me.row("JBackupPassword") = sysFunction.PSetPassNumber(Me.txtPassword.Text.Trim)
        ' WriteSchema stores the schema with the data, which the ReadSchema load needs to restore
        ' the same table.
        Me.oDS.WriteXml(Application.StartupPath + "\SAdminCon.xml", XmlWriteMode.WriteSchema)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub nudJBackUpDays_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudJBackUpDays.Leave
        If Me.nudJBackUpDays.Value < 0 Then
            ' Only negative values are reset; zero is kept.
            Me.nudJBackUpDays.Value = 1
        End If
    End Sub

    Private Sub nudJBackUpHour_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudJBackUpHour.Leave
        If Me.nudJBackUpHour.Value > 23 Or Me.nudJBackUpHour.Value < 0 Then
            ' An hour outside 0 to 23, for example 25, is reset to 10.
            Me.nudJBackUpHour.Value = 10
        End If
    End Sub

    Private Sub PCtrlEnable()
        Select Case Me.cmbJBackUpType.SelectedIndex
            Case 1
                Me.nudJBackUpDays.Enabled = True
                Me.nudJBackUpHour.Enabled = True
                Me.txtPath.Enabled = True
                Me.btnPath.Enabled = True
            ' Days and hour are disabled, but the path stays editable.
            Case 0, 2 '手动和退出
                Me.nudJBackUpDays.Enabled = False
                Me.nudJBackUpHour.Enabled = False
                Me.txtPath.Enabled = True
                Me.btnPath.Enabled = True
        End Select
    End Sub

    Private Sub txtPassword2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword2.Leave
        If txtPassword.Text.Trim <> txtPassword2.Text.Trim Then
            MessageBox.Show("两次输入的密码不一样!", "Tallazo", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtPassword.Text = ""
            txtPassword2.Text = ""
            ' Focus returns to the first box, so the user retypes both.
            txtPassword.Focus()
        End If
    End Sub
End Class
