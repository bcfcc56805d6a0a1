''' <summary>
''' These tests run GetServices against the live Service Control Manager. The services whose
''' ProcessID matches a started svchost process must be exactly its two display names, sorted before
''' comparing so the returned order does not matter. An unreachable computer name must raise
''' Win32Exception.
''' </summary>
Public Class NativeServiceTests
    <Fact>
    Sub GetServicesGivesEachServiceWithItsHostProcess()
        Dim Host = StartSvchost("Alpha=Alpha Service", "Beta=Beta Service")
        Try
            Dim Services = NativeService.GetServices(NativeService.ServiceStateToEnumerate.Active, Environment.MachineName)
            Dim Hosted = Services.Where(Function(s) s.ProcessID = Host.Id).Select(Function(s) s.DisplayName)
            Assert.Equal({"Alpha Service", "Beta Service"}, Hosted.OrderBy(Function(n) n))
        Finally
            StopSvchost(Host)
        End Try
    End Sub

    <Fact>
    Sub GetServicesOnAnUnreachableComputerThrowsWin32Exception()
        Assert.Throws(Of Win32Exception)(Function() NativeService.GetServices(NativeService.ServiceStateToEnumerate.Active, "no-such-computer"))
    End Sub
End Class
