''' <summary>
''' A service of a computer and the process that hosts it, read from the Windows Service Control Manager
''' </summary>
Public Class NativeService

    'Service states to enumerate (SERVICE_ACTIVE, SERVICE_INACTIVE and SERVICE_STATE_ALL)
    Public Enum ServiceStateToEnumerate As Integer
        ''' <summary>
        ''' These values go straight to EnumServicesStatusEx as the service state, and All is Active
        ''' Or Inactive (1 Or 2 = 3).
        ''' </summary>
        Active = 1
        Inactive = 2
        All = 3
    End Enum

    ''' <summary>
    ''' Level 0 selects records that include the process ID, and &amp;H30 is own-process (&amp;H10)
    ''' plus share-process (&amp;H20) Win32 services.
    ''' </summary>
    Private Const SC_MANAGER_ENUMERATE_SERVICE As Integer = &H4
    Private Const SC_ENUM_PROCESS_INFO As Integer = 0
    Private Const SERVICE_WIN32 As Integer = &H30
    Private Const ERROR_MORE_DATA As Integer = 234

    ''' <summary>
    ''' The field order and the Unicode charset must match the native record. The two strings arrive
    ''' as pointers into the same buffer, so the buffer must stay allocated until every entry has
    ''' been read.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure ENUM_SERVICE_STATUS_PROCESS
        Public ServiceName As String
        Public DisplayName As String
        Public ServiceType As Integer
        Public CurrentState As Integer
        Public ControlsAccepted As Integer
        Public Win32ExitCode As Integer
        Public ServiceSpecificExitCode As Integer
        Public CheckPoint As Integer
        Public WaitHint As Integer
        Public ProcessId As Integer
        Public ServiceFlags As Integer
    End Structure

    <DllImport("advapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function OpenSCManager(ByVal MachineName As String, ByVal DatabaseName As String, ByVal DesiredAccess As Integer) As IntPtr
    End Function

    <DllImport("advapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function EnumServicesStatusEx(ByVal SCManager As IntPtr, ByVal InfoLevel As Integer, ByVal ServiceType As Integer, ByVal ServiceState As Integer, _
        ByVal Services As IntPtr, ByVal BufSize As Integer, ByRef BytesNeeded As Integer, ByRef ServicesReturned As Integer, ByRef ResumeHandle As Integer, ByVal GroupName As String) As Boolean
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)> _
    Private Shared Function CloseServiceHandle(ByVal SCObject As IntPtr) As Boolean
    End Function

    Private ReadOnly _DisplayName As String
    Private ReadOnly _ProcessID As Integer

    ''' <summary>
    ''' The constructor is private, so instances come only from GetServices.
    ''' </summary>
    Private Sub New(ByVal DisplayName As String, ByVal ProcessID As Integer)
        _DisplayName = DisplayName
        _ProcessID = ProcessID
    End Sub

    Public ReadOnly Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
    End Property

    'ID of the process hosting the service (0 when the service isn't running)
    Public ReadOnly Property ProcessID() As Integer
        Get
            Return _ProcessID
        End Get
    End Property

    ''' <summary>
    ''' Gets the Win32 services of the named computer in the given state. A failed call throws a Win32Exception.
    ''' </summary>
    Public Shared Function GetServices(ByVal State As ServiceStateToEnumerate, ByVal ComputerName As String) As List(Of NativeService)
        Dim Services As New List(Of NativeService)
        ' Nothing as the database name opens the active service database.
        Dim SCManager As IntPtr = OpenSCManager(ComputerName, Nothing, SC_MANAGER_ENUMERATE_SERVICE)
        If SCManager = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())

        ' Buffer starts at Zero so that Finally frees only memory that was really allocated.
        Dim Buffer As IntPtr = IntPtr.Zero
        Try
            Dim BytesNeeded, ServicesReturned, ResumeHandle As Integer
            'First call with no buffer reports the bytes needed, then call again with a buffer of that size
            If Not EnumServicesStatusEx(SCManager, SC_ENUM_PROCESS_INFO, SERVICE_WIN32, State, IntPtr.Zero, 0, BytesNeeded, ServicesReturned, ResumeHandle, Nothing) Then
                ' Only the more-data error is expected from the sizing call. If that call succeeds
                ' outright, ServicesReturned is 0 and the loop below never reads the empty buffer.
                If Marshal.GetLastWin32Error() <> ERROR_MORE_DATA Then Throw New Win32Exception(Marshal.GetLastWin32Error())
                Buffer = Marshal.AllocHGlobal(BytesNeeded)
                ' BytesNeeded serves both as the buffer size passed in and as the count written
                ' back.
                If Not EnumServicesStatusEx(SCManager, SC_ENUM_PROCESS_INFO, SERVICE_WIN32, State, Buffer, BytesNeeded, BytesNeeded, ServicesReturned, ResumeHandle, Nothing) Then
                    Throw New Win32Exception(Marshal.GetLastWin32Error())
                End If
            End If

            ' The records sit back to back, so entry i starts at i times the record size. With
            ' 8-byte pointers that size is two pointers plus nine Integers (16 + 36 = 52), padded
            ' to 56, so entry 2 is read at offset 112.
            Dim EntrySize As Integer = Marshal.SizeOf(GetType(ENUM_SERVICE_STATUS_PROCESS))
            For i As Integer = 0 To ServicesReturned - 1
                Dim Entry As ENUM_SERVICE_STATUS_PROCESS = Marshal.PtrToStructure(IntPtr.Add(Buffer, i * EntrySize), GetType(ENUM_SERVICE_STATUS_PROCESS))
                Services.Add(New NativeService(Entry.DisplayName, Entry.ProcessId))
            Next
        Finally
            ' The buffer and handle are released whether the method returns or throws. The strings
            ' were already copied into the list, so nothing still points into the freed memory.
            If Buffer <> IntPtr.Zero Then Marshal.FreeHGlobal(Buffer)
            CloseServiceHandle(SCManager)
        End Try
        Return Services
    End Function
End Class
