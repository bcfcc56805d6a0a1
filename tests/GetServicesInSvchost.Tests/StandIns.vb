''' <summary>
''' Starts stand-in svchost processes (stubs/svchost) hosting the given services, as ServiceName=Display Name
''' </summary>
Module StandIns
    Function StartSvchost(ParamArray Services As String()) As Process
        Dim Program As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/svchost"))
        Dim Host As Process = Process.Start(New ProcessStartInfo(Program, String.Join(" ", Services.Select(Function(s) """" & s & """"))) With {.UseShellExecute = False})
        'Wait until it runs as svchost, so that it can be found by name
        Do Until Process.GetProcessesByName("svchost").Any(Function(p) p.Id = Host.Id)
            Threading.Thread.Sleep(20)
        Loop
        Return Host
    End Function

    Sub StopSvchost(ParamArray Hosts As Process())
        For Each Host In Hosts
            Host.Kill()
            Host.WaitForExit()
        Next
    End Sub
End Module
