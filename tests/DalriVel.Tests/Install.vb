''' <summary>
''' A copy of the built install layout (out/) in a folder of its own, so a test runs the
''' programs as installed without touching the build's own files.
''' </summary>
Public Class Install
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dalrivel-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Dim built As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../out"))
        For Each source As String In Directory.GetFiles(built, "*", SearchOption.AllDirectories)
            Dim target As String = Path.Combine(Root, source.Substring(built.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            If Not source.EndsWith(".dsd-wal") AndAlso Not source.EndsWith(".dsd-shm") Then File.Copy(source, target)
        Next
        ' A fresh database from the shipped schema, whatever the build's copy holds.
        FreshDatabase(Path.Combine(Binex, "dalrivelEX.dsd"))
    End Sub

    ''' <summary>The folder above the tests' binex: their content folder, as out/ is the programs'.</summary>
    Public Shared ReadOnly TestRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))

    ''' <summary>
    ''' Makes the database beside the tests' GaltaTo.exe anew and runs the service's own start-up
    ''' maintenance on it, as an installed service does; returns its path.
    ''' </summary>
    Public Shared Function ServiceDatabase() As String
        Dim database As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dalrivelEX.dsd")
        FreshDatabase(database)
        GetType(GaltaTo.GaltaTo).GetMethod("CMADSDMaintenance", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(New GaltaTo.GaltaTo(), Nothing)
        Return database
    End Function

    ''' <summary>Makes the database file anew from the schema that ships with the service.</summary>
    Public Shared Sub FreshDatabase(ByVal database As String)
        For Each part As String In {"", "-wal", "-shm"}
            File.Delete(database & part)
        Next
        Sql(database, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../002_GaltaTo/src/dalrivelEX.sql")))
    End Sub

    ''' <summary>Where the shell and sound stand-ins log the calls of the programs that Run starts.</summary>
    Public ReadOnly Property CallLog As String
        Get
            Return Path.Combine(Root, "calls.log")
        End Get
    End Property

    Public ReadOnly Property Binex As String
        Get
            Return Path.Combine(Root, "binex")
        End Get
    End Property

    ''' <summary>Runs a program of the layout under Mono and waits for it to end by itself.</summary>
    Public Function Run(ByVal program As String, Optional ByVal seconds As Integer = 120, Optional ByVal arguments As String = "") As Integer
        Dim info As New ProcessStartInfo("mono", """" & program & """ " & arguments) With {.UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(program)}
        info.EnvironmentVariables("DALRIVEL_CALL_LOG") = CallLog
        Using p As Process = Process.Start(info)
            If Not p.WaitForExit(seconds * 1000) Then
                p.Kill()
                Throw New TimeoutException(program & " did not end within " & seconds & " s.")
            End If
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>Runs SQL on the installed database and returns the first column of each row.</summary>
    Public Function Sql(ByVal text As String) As List(Of Object)
        Return Sql(Path.Combine(Binex, "dalrivelEX.dsd"), text)
    End Function

    ''' <summary>Runs SQL on a database file and returns the first column of each row.</summary>
    Public Shared Function Sql(ByVal database As String, ByVal text As String) As List(Of Object)
        Dim rows As New List(Of Object)
        Using connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & database & ";Journal Mode=Wal")
            connection.Open()
            Using command As New Mono.Data.Sqlite.SqliteCommand(text, connection), reader = command.ExecuteReader()
                While reader.Read()
                    rows.Add(reader.GetValue(0))
                End While
            End Using
        End Using
        Return rows
    End Function

    Private Shared ReadOnly ServiceLockFile As String = Path.Combine(Path.GetTempPath(), "GaltaTo.service.lock")

    ''' <summary>The process ID of the service that mono-service runs, or 0 when none runs.</summary>
    Public Shared Function ServiceProcess() As Integer
        Dim id As Integer
        If File.Exists(ServiceLockFile) AndAlso Integer.TryParse(File.ReadAllText(ServiceLockFile).Trim(), id) AndAlso Directory.Exists("/proc/" & id) Then Return id
        Return 0
    End Function

    ''' <summary>Runs this install's service under mono-service, as the service stand-in starts it.</summary>
    Public Sub StartService()
        Dim service As String = Path.Combine(Binex, "GaltaTo.exe")
        Using p As Process = Process.Start(New ProcessStartInfo("mono-service", "-l:" & ServiceLockFile & " -d:""" & Binex & """ """ & service & """") With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>Waits until the condition holds, for at most the given seconds.</summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do
            If condition() Then Return True
            Threading.Thread.Sleep(500)
        Loop While Date.Now < until
        Return condition()
    End Function

    ''' <summary>Ends the service that mono-service runs, if it runs.</summary>
    Public Sub StopService()
        Dim id As Integer = ServiceProcess()
        If id <> 0 Then
            Using p As Process = Process.GetProcessById(id)
                p.Kill()
                p.WaitForExit()
            End Using
        End If
        File.Delete(ServiceLockFile)
    End Sub

    ''' <summary>Ends the service and removes its key, as after any test that installed it.</summary>
    Public Sub RemoveService()
        StopService()
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("SYSTEM\CurrentControlSet\Services\GaltaTo", False)
    End Sub

    ''' <summary>The processes running a program of this install, by its path on their command line.</summary>
    Public Function Running(ByVal name As String) As List(Of Integer)
        Dim found As New List(Of Integer)
        For Each folder As String In Directory.GetDirectories("/proc")
            Dim id As Integer
            If Integer.TryParse(Path.GetFileName(folder), id) AndAlso File.Exists(Path.Combine(folder, "cmdline")) AndAlso File.ReadAllText(Path.Combine(folder, "cmdline")).Contains(Path.Combine(Binex, name & ".exe")) Then found.Add(id)
        Next
        Return found
    End Function

    ''' <summary>Sets a registry value for the test and gives back what restores it.</summary>
    Public Shared Function SetValue(ByVal hive As Microsoft.Win32.RegistryKey, ByVal key As String, ByVal name As String, ByVal value As Object) As Action
        Dim before As Object
        Using k As Microsoft.Win32.RegistryKey = hive.CreateSubKey(key)
            before = k.GetValue(name)
            If value Is Nothing Then k.DeleteValue(name, False) Else k.SetValue(name, value)
        End Using
        Return Sub()
                   Using k As Microsoft.Win32.RegistryKey = hive.CreateSubKey(key)
                       If before Is Nothing Then k.DeleteValue(name, False) Else k.SetValue(name, before)
                   End Using
               End Sub
    End Function

    ''' <summary>A control's controls, and theirs, in order.</summary>
    Public Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The connection string the player builds for the program folder given.</summary>
    Public Shared Function PlayerConnection(ByVal programFolder As String) As String
        Return "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & programFolder & "\..\binex\dalrivelEX.dsd;Jet OLEDB:Database Password=DATABASE_PASSWORD"
    End Function

    ''' <summary>DraleZa's media player as frmMaster makes it, for the program folder given.</summary>
    Public Shared Function NewPlayer(ByVal programFolder As String) As DraleZa.ucMediaPlayer
        Return New DraleZa.ucMediaPlayer(programFolder, PlayerConnection(programFolder), "44444.dsa", 401, 498, 3, Color.Black, Color.Black, Color.White, True, True, True, 44444, Color.Black, Color.Red)
    End Function

    ''' <summary>Runs installutil on a program of this install.</summary>
    Public Function InstallUtil(ByVal program As String, Optional ByVal uninstall As Boolean = False) As Integer
        Return Run(Path.Combine(Binex, "InstallUtil.exe"), 60, If(uninstall, "/u ", "") & """" & program & """")
    End Function

    ''' <summary>Reads a value afresh: Mono reads the registry's file again only for a key opened anew.</summary>
    Public Shared Function Value(ByVal hive As Microsoft.Win32.RegistryKey, ByVal key As String, ByVal name As String) As Object
        Using k As Microsoft.Win32.RegistryKey = hive.OpenSubKey(key)
            Return k.GetValue(name)
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub
End Class
