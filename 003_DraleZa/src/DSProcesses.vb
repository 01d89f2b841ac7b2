''' <summary>
''' Counts the running processes that match a name, so zero means none are running.
''' </summary>
Public Class DSProcesses
    Public Function IsProcessRunning(ByVal processname As String) As Integer
        Dim i As Integer = 0
        For Each proc As Process In Process.GetProcessesByName(processname)
            i = i + 1
        Next
        Return i
    End Function
End Class
