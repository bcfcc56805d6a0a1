Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ComputerBox.Text = My.Computer.Name
        Catch ex As Exception
            MessageBox.Show("Unable to get local computer name - " & ex.Message, "Error Accessing Local Computer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub StartBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartBtn.Click
        'Check computer name length. If < 1 then attempt to populate with local PC name
        If ComputerBox.TextLength < 1 Then
            Try
                ComputerBox.Text = My.Computer.Name
            Catch ex As Exception
                MessageBox.Show("Unable to get local computer name - " & ex.Message, "Error Accessing Local Computer", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        'Now check that worker thread isn't already busy before creating new request
        If BgThread.IsBusy = False Then
            'Ok, not busy so we can now continue...

            'Disable GUI controls
            ComputerBox.Enabled = False
            ProgBar.Visible = True
            StatusLbl.Text = "Gathering service information..."

            StartBtn.Enabled = False
            ' The tree is cleared before the worker starts, so each run ends with exactly one root
            ' node.
            SvchostTree.Nodes.Clear()

            'Start the background operation
            BgThread.RunWorkerAsync(ComputerBox.Text)
        Else
            'The thread is currently busy
            MessageBox.Show("The application is currently busy gathering service information from the specified computer", "Application Busy", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
    End Sub

    Private Sub BgThread_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgThread.DoWork
        'Worker thread to retrieve required service information
        'Get computer name from event argument
        Dim ComputerName As String = e.Argument()

        'Create bespoke GetServiceResult class instance to return GUI-safe results to real GUI thread
        Dim Res As New GetServiceResult
        ' Result is set before any step can fail, so every Exit Sub below still hands the
        ' completed handler a GetServiceResult whose error flag and message describe the failure.
        e.Result = Res

        'Get list of running svchost processes on specified computer
        Dim SvchostProcesses As Process()
        Try
            SvchostProcesses = Process.GetProcessesByName("svchost", ComputerName)
        Catch ex As Exception
            Res.ErrorEncountered = True
            Res.ErrorMessage = "Failed to get list of running svchost.exe processes on the specified computer. " & ex.Message
            Exit Sub
        End Try

        'Now get list of running services on specified computer
        Dim ServiceList As List(Of NativeService) = Nothing
        Try
            ServiceList = NativeService.GetServices(NativeService.ServiceStateToEnumerate.Active, ComputerName)
        Catch ex As Exception
            Res.ErrorEncountered = True
            Res.ErrorMessage = "Failed to get list of running services on the specified computer. " & ex.Message
            Exit Sub
        End Try

        'OK, got both lists. Need to compare them and identify services associated with each SVCHOST process
        Dim TreeResult As New TreeNode("Svchost.exe processes on " & ComputerName)
        Try
            For Each ProcessItem In SvchostProcesses
                'Once here, we have the next process. Check service list for any entries using required svchost processID
                Dim ProcessNode As New TreeNode("Svchost.exe - Process ID " & ProcessItem.Id, 1, 1)
                For Each ServiceItem In ServiceList
                    ' Services are matched to a host purely by process ID. A process with no
                    ' matching service is still added, as an empty node.
                    If ServiceItem.ProcessID = ProcessItem.Id Then
                        ProcessNode.Nodes.Add(New TreeNode(ServiceItem.DisplayName, 2, 2))
                    End If
                Next

                'Add the current process node to the main tree
                TreeResult.Nodes.Add(ProcessNode)
            Next

            ' ServiceTreeNode is only assigned when the whole loop succeeds; the completed handler
            ' reads it only when ErrorEncountered is False.
            Res.ServiceTreeNode = TreeResult
        Catch ex As Exception
            Res.ErrorEncountered = True
            Res.ErrorMessage = "Error encountered whilst comparing process IDs with service process IDs. " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' This handler runs on the GUI thread, so the finished node is only attached to the tree
    ''' control here, never from the worker.
    ''' </summary>
    Private Sub BgThread_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BgThread.RunWorkerCompleted
        'Worker thread has finished, so enable GUI elements and await user's instructions
        ProgBar.Visible = False
        StatusLbl.Text = "Ready"
        StartBtn.Enabled = True
        ComputerBox.Enabled = True

        ' DoWork catches its own exceptions, so no worker error reaches e.Error here and Result
        ' always holds the object created there.
        Dim res As GetServiceResult = e.Result

        If res.ErrorEncountered Then
            'Something went wrong, so advise user...
            MessageBox.Show("The operation could not be completed due to the following error: " & vbNewLine & res.ErrorMessage, "Error Encountered", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            'All OK so add resultant treenode to SvchostTree treeview control
            SvchostTree.Nodes.Add(res.ServiceTreeNode)
        End If
    End Sub
End Class
