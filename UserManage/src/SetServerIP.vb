''' <summary>
''' Dialog that asks for a server address and port. Yes, or Enter while Yes has focus, checks both
''' boxes. If both are filled it copies their trimmed text into the public fields and closes. Cancel
''' closes and leaves the fields as they were. Callers read the fields after the form closes.
''' </summary>
Public Class SetServerIP
    Inherits UIUser

    Public sHTTPAdress As String = ""
    Public sHTTPProt As String = ""

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub
#End Region


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        PWriteHTTPAdress()
    End Sub

    Protected Overrides Function ProcessCmdKey( _
       ByRef msg As System.Windows.Forms.Message, _
       ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Enter
                Select Case Me.ActiveControl.Name
                    Case "btnYes"
                        PWriteHTTPAdress()
                        Return True
                End Select
                ' Enter on any other control moves focus to the next control instead of
                ' submitting.
                SendKeys.Send("{Tab}")
                Return True
            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)
        End Select
    End Function

    Private Sub PWriteHTTPAdress()
        ' An empty address is reported before the port is checked, and nothing is stored. The form
        ' stays open until both boxes hold more than blanks.
        If Trim(txtHttpAdress.Text) = "" Then
            objMsg.PMsgIDFromXml(60637)
        ElseIf Trim(txtHttpPort.Text) = "" Then
            objMsg.PMsgIDFromXml(60638)
        Else
            sHTTPAdress = Trim(Me.txtHttpAdress.Text)
            sHTTPProt = Trim(Me.txtHttpPort.Text)
            Me.Close()
        End If
    End Sub

End Class
