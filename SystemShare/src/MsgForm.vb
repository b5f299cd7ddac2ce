''' <summary>
''' Message dialog showing an explanation label and message text, modal when no parent is given,
''' otherwise modeless under that parent form.
''' </summary>
Public Class MsgForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "公共函数"

    '相应方法重写.
    Public Overloads Sub Show(ByVal sExplain As String, _
   ByVal Message As String, Optional ByVal parent As System.Windows.Forms.Form = Nothing)
        lblExplain.Text = sExplain
        txtJDisp.Text = Message
        Application.DoEvents()
        If parent Is Nothing Then
            Me.ShowDialog()
        Else
            Me.Show(parent)
        End If
    End Sub

#End Region

End Class
