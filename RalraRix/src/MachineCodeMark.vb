''' <summary>
''' A form for keeping a list of machine IDs stored in an XML file. On load it reads the file
''' through oServerData and binds the first table to the list box. Leaving the text box with a new
''' 8-character numeric entry adds a row. The toolbar deletes the selected row after confirmation,
''' or writes the whole DataSet back to the file and closes.
''' </summary>
Public Class MachineCodeMark
    Inherits UISer

    Protected oMachineDS As DataSet
    Protected oMachineDV As DataView
    Private sName As String = "SpermitStation.xml"
    ''' <summary>
    ''' Trimmed text captured when the box gains focus, so that leaving it without a change adds
    ''' nothing.
    ''' </summary>
    Private sFistName As String

#Region ""
    Protected drv As DataRowView
#End Region

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

#End Region

    Private Sub MachineCodeMark_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oMachineDS = oServerData.PReadXML(sName)
        ' If the read returns Nothing, the view stays Nothing and the list stays unbound.
        If Not oMachineDS Is Nothing Then
            oMachineDV = New DataView(oMachineDS.Tables(0))
            lstMachineID.DataSource = oMachineDV
            lstMachineID.DisplayMember = "JMachineID"
        End If

    End Sub

    Protected Overridable Sub tlbMachineIDMark_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMachineIDMark.ButtonClick


        tlbMachineIDMark.Focus()
        Select Case e.Button.Tag.ToString
            Case "PDelete"
                If Not oMachineDV Is Nothing AndAlso oMachineDV.Count > 0 Then
                    If oComponent.PMsgAskIDFromXmlBybtn2(CType(60241, String)) Then
                        ' Only marks the row at the list's selected index as deleted in the
                        ' DataSet; the file changes only on PSave.
                        oMachineDV.Item(lstMachineID.SelectedIndex).Delete()
                    End If
                End If
            Case "PSave"
                If oServerData.PWriteXML(sName, oMachineDS) Then
                    oComponent.PMsgIDFromXml(CType(60020, String))
                    oServerData.PReflashPmtStation()
                End If
                ' The form closes whether or not the write succeeded.
                Me.Close()
            Case "PExit"
                Me.Close()
        End Select
    End Sub

    Private Sub txtJMachineID_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtJMachineID.GotFocus
        sFistName = Trim(txtJMachineID.Text)
    End Sub

    Protected Overridable Sub txtJMachineID_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtJMachineID.Leave
        If Trim(txtJMachineID.Text) <> sFistName And Trim(txtJMachineID.Text) <> "" Then
            Try
                ' The length is checked on trimmed text, and Convert.ToInt32 throws on non-digits.
                ' For example, "1234567a" goes to the 60125 message, while "-1234567" passes and
                ' is stored as 1234567 by Math.Abs below.
                If Len(Trim(txtJMachineID.Text)) = 8 Then
                    Convert.ToInt32(txtJMachineID.Text)
                Else
                    oComponent.PMsgIDFromXml(CType(60642, String))
                    txtJMachineID.Text = ""
                    txtJMachineID.Focus()
                    Exit Sub
                End If
            Catch ex As Exception
                oComponent.PMsgIDFromXml(CType(60125, String))
                txtJMachineID.Clear()
                Exit Sub
            End Try

            Try
                ' EndEdit commits the new row to the table. If anything fails, the catch deletes
                ' the pending row so no half-filled entry remains.
                drv = oMachineDV.AddNew()
                drv.Item("JMachineID") = Math.Abs(CInt(Trim(txtJMachineID.Text)))
                drv.EndEdit()
                txtJMachineID.Clear()
            Catch ex As Exception
                oComponent.PMsgIDFromXml(CType(60125, String))
                If Not drv Is Nothing Then
                    drv.Delete()
                End If
                txtJMachineID.Clear()
            End Try
            txtJMachineID.Focus()
        End If

    End Sub

    Protected Overridable Sub lstMachineID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

End Class
