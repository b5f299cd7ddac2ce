''' <summary>
''' 小键盘（btnKeyboard）：0–9、小数点、退格、清除，按键写入 oTarget（前台的输入框）。
''' 不取得焦点，输入框里的光标不动。
''' </summary>
Public Class Calcu
    Inherits System.Windows.Forms.Form

    Public oTarget As TextBox

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.ClientSize = New Size(307, 270)
        Me.Text = "小键盘"
        Dim arrKeys() As String = {"7", "8", "9", "←", "4", "5", "6", "C", "1", "2", "3", ".", "0", "00"}
        For i As Integer = 0 To arrKeys.Length - 1
            Dim oButton As New Button
            oButton.Text = arrKeys(i)
            oButton.Font = New Font("宋体", 14.0!, FontStyle.Bold)
            oButton.SetBounds(4 + (i Mod 4) * 75, 4 + (i \ 4) * 66, 72, 62)
            AddHandler oButton.Click, AddressOf PKey_Click
            Me.Controls.Add(oButton)
        Next
    End Sub

    Private Sub PKey_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PKey(CType(sender, Button).Text)
    End Sub

    ''' <summary>一个键：数字与小数点接在后面，← 去掉最后一位，C 清空。</summary>
    Public Sub PKey(ByVal sKey As String)
        Select Case sKey
            Case "←"
                If oTarget.Text.Length > 0 Then oTarget.Text = oTarget.Text.Substring(0, oTarget.Text.Length - 1)
            Case "C"
                oTarget.Text = ""
            Case Else
                oTarget.Text = oTarget.Text & sKey
        End Select
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property
End Class
