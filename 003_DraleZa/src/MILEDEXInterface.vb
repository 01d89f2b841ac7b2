' Restarts the Windows service named "GaltaTo". It asks the service to stop, then waits for it to
' report Stopped, then starts it. Any failure is swallowed, and the controller is disposed in
' every case.
Imports System.ServiceProcess
Imports System.Threading
Public Class MILEDEXInterface
    Public Sub refreshcma()
        Dim cmacontrol As New ServiceProcess.ServiceController("GaltaTo")
        Try
            Dim cntr As Integer
            cmacontrol.Refresh()
            Try
                cmacontrol.Stop()
            Catch
            End Try
            cmacontrol.Refresh()
            While cmacontrol.Status <> ServiceProcess.ServiceControllerStatus.Stopped
                Thread.Sleep(1000)
                cntr = cntr + 1
                ' cntr goes up once per one-second sleep, so the wait ends after 31 sleeps even if
                ' Stopped never appears.
                If cntr > 30 Then
                    Exit While
                End If
                cmacontrol.Refresh()
            End While
            cmacontrol.Start()
        Catch
        Finally
            cmacontrol.Dispose()
        End Try
    End Sub
End Class
