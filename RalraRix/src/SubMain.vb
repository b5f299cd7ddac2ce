Public Module SubMain

    <STAThread>
    Sub Main()
        If PIsInstallService() Then
            Dim p As New Diagnostics.Process
            Try
                ' The net process is never awaited, so Main returns before the service has started
                ' and its exit code is never checked.
                Dim psi As New Diagnostics.ProcessStartInfo("net", "start TSSrv")
                p.StartInfo = psi
                p.Start()
            Finally
                If p IsNot Nothing Then p.Dispose()
            End Try
        Else
            Application.EnableVisualStyles()
            ' This must run before any window is created, so it comes before Application.Run.
            Application.SetCompatibleTextRenderingDefault(False)
            ' The default instance, so UpdateSet reaches this running window's timer.
            Application.Run(My.Forms.ServerManagerForm)
        End If
    End Sub

    Private Function PIsInstallService() As Boolean
        Dim srvs As ServiceProcess.ServiceController()
        ' Where there is no Windows service manager (Linux) no service is installed.
        Try
            srvs = ServiceProcess.ServiceController.GetServices()
        Catch ex As Exception
            Return False
        End Try

        Dim bInstallService As Boolean = False
        For Each TempSrv As ServiceProcess.ServiceController In srvs
            If TempSrv.ServiceName = "TSSrv" Then
                bInstallService = True
                Exit For
            End If
        Next
        Return bInstallService
    End Function

End Module
