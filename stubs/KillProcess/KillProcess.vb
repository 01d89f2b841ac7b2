' Stand-in for KillProcess.exe, which the updater runs as "KillProcess.exe DalriVelAlert": it ends
' every process of the name it is given and waits until they are gone. A program that Mono runs
' is named by its .exe on its command line ("mono-sgen .../DalriVelAlert.exe" is DalriVelAlert),
' which Process.GetProcessesByName does not see when Mono is started as mono-sgen.
Imports System.IO

Module KillProcess

    Sub Main(ByVal args() As String)
        For Each p As Process In ProcessesNamed(args(0))
            p.Kill()
            p.WaitForExit()
        Next
    End Sub

    Function ProcessesNamed(ByVal name As String) As List(Of Process)
        Dim found As New List(Of Process)
        For Each folder As String In Directory.GetDirectories("/proc")
            Dim id As Integer
            If Not Integer.TryParse(Path.GetFileName(folder), id) OrElse id = Process.GetCurrentProcess().Id Then Continue For
            Dim commandLine As String()
            Try
                commandLine = File.ReadAllText(Path.Combine(folder, "cmdline")).Split(ChrW(0))
            Catch ex As IOException
                Continue For
            End Try
            For Each argument As String In commandLine.Take(2)
                If String.Equals(Path.GetFileNameWithoutExtension(argument.Replace("\"c, "/"c)), name, StringComparison.OrdinalIgnoreCase) Then
                    Try
                        found.Add(Process.GetProcessById(id))
                    Catch ex As ArgumentException
                    End Try
                    Exit For
                End If
            Next
        Next
        Return found
    End Function

End Module
