Namespace My
    ''' <summary>启动窗体为 MDIForm（登录、装载都在其 Load 中）。</summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.CALDETRO.MDIForm
        End Sub
    End Class
End Namespace
