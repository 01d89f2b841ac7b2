' Stand-in for the Windows Service Control Manager as System.ServiceProcess reaches it
' (ServiceController, ServiceInstaller, ServiceProcessInstaller), whose Mono versions throw. A
' service is installed as on Windows, under HKLM\SYSTEM\CurrentControlSet\Services\<name>, and
' runs under mono-service with a lock file that holds its process ID. Linked where used; the
' types are Friend, so each project keeps its own.
Imports System.Configuration.Install
Imports System.IO
Imports Microsoft.Win32

Namespace Global.System.ServiceProcess

    Friend Enum ServiceControllerStatus
        Stopped = 1
        StartPending = 2
        StopPending = 3
        Running = 4
    End Enum

    Friend Class ServiceController
        Inherits ComponentModel.Component

        Public Property ServiceName As String
        Private mStatus As ServiceControllerStatus = 0

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            ServiceName = name
        End Sub

        Friend Shared Function ServiceKey(ByVal name As String) As String
            Return "SYSTEM\CurrentControlSet\Services\" & name
        End Function

        Private ReadOnly Property LockFile As String
            Get
                Return Path.Combine(Path.GetTempPath(), ServiceName & ".service.lock")
            End Get
        End Property

        Private Function ImagePath() As String
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(ServiceKey(ServiceName))
                If key Is Nothing OrElse key.GetValue("ImagePath") Is Nothing Then Throw New InvalidOperationException("Service " & ServiceName & " was not found on computer '.'.")
                Return key.GetValue("ImagePath").ToString()
            End Using
        End Function

        ' The process ID in the lock file, when that process still runs; else 0.
        Private Function RunningProcessID() As Integer
            Dim id As Integer
            If File.Exists(LockFile) AndAlso Integer.TryParse(File.ReadAllText(LockFile).Trim(), id) AndAlso Directory.Exists("/proc/" & id) Then Return id
            Return 0
        End Function

        Public Sub Refresh()
            mStatus = 0
        End Sub

        ''' <summary>As on Windows, the status is read once and kept until Refresh.</summary>
        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                ImagePath()
                If mStatus = 0 Then mStatus = If(RunningProcessID() <> 0, ServiceControllerStatus.Running, ServiceControllerStatus.Stopped)
                Return mStatus
            End Get
        End Property

        Public Sub Start()
            Dim image As String = ImagePath()
            If RunningProcessID() <> 0 Then Throw New InvalidOperationException("An instance of the service is already running.")
            ' mono-service leaves its lock file when it stops, and will not start while one is there.
            File.Delete(LockFile)
            Dim info As New ProcessStartInfo("mono-service", "-l:""" & LockFile & """ -d:""" & Path.GetDirectoryName(image) & """ """ & image & """") With {.UseShellExecute = False}
            Using p As Process = Process.Start(info)
                p.WaitForExit()
            End Using
            ' mono-service writes its lock file once the service runs.
            For i As Integer = 1 To 100
                If RunningProcessID() <> 0 Then Exit For
                Threading.Thread.Sleep(100)
            Next
        End Sub

        Public Sub [Stop]()
            ImagePath()
            Dim id As Integer = RunningProcessID()
            If id = 0 Then Throw New InvalidOperationException("Cannot stop " & ServiceName & " service on computer '.'.")
            Using p As Process = Process.Start(New ProcessStartInfo("kill", "-TERM " & id) With {.UseShellExecute = False})
                p.WaitForExit()
            End Using
        End Sub
    End Class

    ''' <summary>Installs the service: its key, with the program's path and the start type.</summary>
    Friend Class ServiceInstaller
        Inherits Installer

        Public Property ServiceName As String
        Public Property StartType As ServiceStartMode = ServiceStartMode.Manual

        Public Overrides Sub Install(ByVal stateSaver As IDictionary)
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(ServiceController.ServiceKey(ServiceName))
                key.SetValue("ImagePath", Context.Parameters("assemblypath"))
                key.SetValue("DisplayName", ServiceName)
                key.SetValue("Start", CInt(StartType))
                ' SERVICE_WIN32_OWN_PROCESS
                key.SetValue("Type", &H10)
            End Using
            MyBase.Install(stateSaver)
        End Sub

        Public Overrides Sub Uninstall(ByVal savedState As IDictionary)
            MyBase.Uninstall(savedState)
            Registry.LocalMachine.DeleteSubKeyTree(ServiceController.ServiceKey(ServiceName), False)
        End Sub
    End Class

    ''' <summary>The account the service runs as; here it runs as the user who starts it.</summary>
    Friend Class ServiceProcessInstaller
        Inherits Installer

        Public Property Account As ServiceAccount
        Public Property Username As String
        Public Property Password As String
    End Class

End Namespace
