' Edits the server connection settings kept in SAdminCon.xml. On load, the file's first row is
' read, its JLogPw passed through PGetPassNumber, and the row bound to the form's panels.
' Confirming writes the row back with the password passed through PSetPassNumber, then tests a
' connection to Master. Only a passing test reloads the saved settings and closes the form; a
' failing one leaves the file written and the form open.
Imports SystemShare
Imports System.Net
Public Class ServerParaForm
    Inherits UISer

#Region "窗口初始化"
    Private Sub ServerParaForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        objDataset = oServerData.PReadXML("SAdminCon.xml")
        objRow = objDataset.Tables(0).Rows(0)
        objRow("JLogPw") = sysFunction.PGetPassNumber(CStr(objRow("JLogPw")))
        PAutoBind(Me.pnlUIServer, objDataset)
        ' JTallaZoPara2 is 0 for SQL Server sign-in and 1 for Windows sign-in.
        If objRow("JTallaZoPara2") = 0 Then
            Me.rdbSQL.Checked = True
            PAutoBind(Me.pnlSQL, objDataset)
        Else
            Me.rdbWindows.Checked = True
        End If
        Try
            ' Any failure of the host-name lookup is ignored, leaving the box empty.
            If Trim(Me.txtJServer.Text) = "" Then Me.txtJServer.Text = Dns.GetHostName()
        Catch ex As Exception
        End Try
    End Sub


#End Region

#Region "按钮控制事件"
    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        Me.Close()
    End Sub

    Private Sub btnPSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSure.Click
        ' The password comes from the text box, which the Windows branch empties.
        objRow("JLogPw") = sysFunction.PSetPassNumber(Me.txtJLogPw.Text)
        oServerData.PWriteXML("SAdminCon.xml", objDataset)
        If oServerData.PTestConnection("Master") Then
            ' The middle layer takes the settings as saved (password coded), as at start: the bound row
            ' gets the typed password back from its box.
            oServerData.PGetSerParaDS(oServerData.PReadXML("SAdminCon.xml"))
            oRalraRixClass.PMsgIDFromXml(60157)
            Me.Close()
        Else
            oRalraRixClass.PMsgIDFromXml(60158)
        End If
    End Sub
#End Region

#Region "RadioButton状态改变事件"
    Private Sub rdbWindows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbWindows.CheckedChanged
        If Me.rdbWindows.Checked Then
            objRow("JTallaZoPara2") = 1
            Me.pnlSQL.Enabled = False
            Me.txtJLogUser.Text = ""
            Me.txtJLogPw.Text = ""
        Else
            objRow("JTallaZoPara2") = 0
            Me.pnlSQL.Enabled = True
            ' Binds pnlSQL again, since choosing Windows had cleared its boxes.
            PAutoBind(Me.pnlSQL, objDataset)
        End If
    End Sub
#End Region

End Class
