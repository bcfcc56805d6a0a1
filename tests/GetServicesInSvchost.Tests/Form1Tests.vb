''' <summary>
''' The tests drive Form1 through its own controls and a real svchost setup. Showing the form must
''' put this computer's name in the Computer box. Two processes are started with StartSvchost, one
''' hosting two services and one hosting none, and a click with an empty box must fill in the name.
''' The click must also build a single root with one node per svchost process, where only the
''' hosting one has service children, and a second click must not add a second root. BgThread_DoWork
''' is called by reflection with an unreachable computer name to check the failure result.
''' ClickAndWait returns once StartBtn is enabled again, so it depends on the button staying
''' disabled while the worker runs. The processes are killed in Finally, so failed asserts leave
''' none running.
''' </summary>
Public Class Form1Tests
    <Fact>
    Sub OpeningTheWindowFillsInThisComputersName()
        Using Form As New Form1
            Form.Show()
            Assert.Equal(Environment.MachineName, Form.ComputerBox.Text)
        End Using
    End Sub

    <Fact>
    Sub GetServicesListsEachSvchostProcessWithItsOwnServices()
        Dim Hosting = StartSvchost("Alpha=Alpha Service", "Beta=Beta Service")
        Dim Empty = StartSvchost()
        Try
            Using Form As New Form1
                Form.Show()
                'An empty Computer box is filled with this computer's name first
                Form.ComputerBox.Text = ""
                ClickAndWait(Form)
                Assert.Equal(Environment.MachineName, Form.ComputerBox.Text)
                Assert.True(Form.ComputerBox.Enabled)
                Assert.Equal("Ready", Form.StatusLbl.Text)

                Dim Root As TreeNode = Form.SvchostTree.Nodes.Cast(Of TreeNode).Single()
                Assert.Equal("Svchost.exe processes on " & Environment.MachineName, Root.Text)
                Dim Nodes = Root.Nodes.Cast(Of TreeNode).ToDictionary(Function(n) n.Text)
                Dim Services = Nodes("Svchost.exe - Process ID " & Hosting.Id).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)
                Assert.Equal({"Alpha Service", "Beta Service"}, Services.OrderBy(Function(n) n))
                Assert.Empty(Nodes("Svchost.exe - Process ID " & Empty.Id).Nodes)

                'A second run replaces the tree rather than adding to it
                ClickAndWait(Form)
                Assert.Equal(1, Form.SvchostTree.Nodes.Count)
            End Using
        Finally
            StopSvchost(Hosting, Empty)
        End Try
    End Sub

    <Fact>
    Sub WorkerReportsWhichListFailedForAnotherComputer()
        Using Form As New Form1
            Dim Args As New DoWorkEventArgs("no-such-computer")
            GetType(Form1).GetMethod("BgThread_DoWork", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, {Form.BgThread, Args})
            Dim Res As GetServiceResult = Args.Result
            Assert.True(Res.ErrorEncountered)
            Assert.StartsWith("Failed to get list of running", Res.ErrorMessage)
            Assert.Null(Res.ServiceTreeNode)
        End Using
    End Sub

    'Clicks Get Services and pumps the message loop until the worker has finished
    Private Sub ClickAndWait(ByVal Form As Form1)
        Form.StartBtn.PerformClick()
        Do Until Form.StartBtn.Enabled
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub
End Class
