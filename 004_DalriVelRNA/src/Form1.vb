' Updates an installed service and an alert program when the form loads, then shuts the
' application down. The load handler stops the GaltaTo service, starts GC.exe, ends the
' DalriVelAlert process, copies each .tmp file over its .exe in the startup folder, relaunches
' DalriVelAlert.exe and restarts the service. Each step catches its own exceptions so that the
' later steps still run. The service and the alert process are stopped first so that their
' executables are not in use when they are overwritten.
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.Configuration.Install


Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Me.StopMILEDEX()

            Try
                ' Passing False means this call does not wait for GC.exe, so it runs alongside the
                ' remaining steps.
                Shell(Application.StartupPath + "\GC.exe", AppWinStyle.MinimizedFocus, False)
            Catch ex As Exception

            End Try

            Try
                Me.KillDalriVelAlert()
            Catch ex As Exception

            End Try


            ' This pause gives the ended process time to release its executable before the copy
            ' overwrites it.
            System.Threading.Thread.Sleep(2000)


            Try
                Me.ReplaceMILEDEX()
            Catch ex As Exception

            End Try

            Try
                Me.ReplaceDalriVelAlert()
            Catch ex As Exception

            End Try

            Try
                Shell(Application.StartupPath + "/DalriVelAlert.exe", AppWinStyle.MinimizedFocus, False)
            Catch ex As Exception

            End Try

            Me.StartMILEDEX()


        Catch

        Finally
            ' Finally also runs when stopping or starting the service throws, so the form always
            ' closes and the application exits.
            Me.Close()
            Application.Exit()
        End Try

    End Sub


    Private Sub KillDalriVelAlert()

        ' Passing True blocks until KillProcess.exe finishes.
        Shell(Application.StartupPath + "\KillProcess.exe DalriVelAlert", AppWinStyle.MinimizedFocus, True)

    End Sub

    Private Sub StopMILEDEX()

        Dim sc As ServiceController = New ServiceController("GaltaTo")
        Dim polls As Int32

        sc.Refresh()

        Try
            ' Stop throws when the service is not running. Ignoring that lets the polling loop
            ' below end at once.
            sc.Stop()
        Catch
        End Try

        sc.Refresh()

        ' Polls once a second and gives up after about 31 seconds (polls 0 to 31), carrying on even
        ' if the service has not stopped.
        Do While Not sc.Status = ServiceControllerStatus.Stopped

            System.Threading.Thread.Sleep(1000)
            polls = polls + 1

            If polls > 30 Then Exit Do

            sc.Refresh()

        Loop

        sc.Dispose()
        sc = Nothing

    End Sub

    Private Sub ReplaceMILEDEX()

        Try

            Dim pth As String
            pth = Application.StartupPath

            Dim SourceFile As String
            Dim DalriVelFile As String

            SourceFile = pth + "\GaltaTo.tmp"
            DalriVelFile = pth + "\GaltaTo.exe"

            ' FileCopy overwrites the existing exe. A missing .tmp file throws here, so the exe is
            ' left unchanged and Kill is skipped.
            FileCopy(SourceFile, DalriVelFile)

            System.Threading.Thread.Sleep(2000)

            Kill(SourceFile)

        Catch

        End Try


    End Sub

    Private Sub ReplaceDalriVelAlert()

        Try

            Dim pth As String
            pth = Application.StartupPath

            Dim SourceFile As String
            Dim DalriVelFile As String

            SourceFile = pth + "\DalriVelAlert.tmp"
            DalriVelFile = pth + "\DalriVelAlert.exe"

            FileCopy(SourceFile, DalriVelFile)

            System.Threading.Thread.Sleep(2000)

            Try
                Kill(SourceFile)
            Catch ex As Exception

            End Try

        Catch

        End Try

    End Sub

    Private Sub StartMILEDEX()

        Dim sc As ServiceController = New ServiceController("GaltaTo")

        sc.Refresh()

        Try
            ' Start throws when the service is already running. That error is ignored.
            sc.Start()
        Catch

        End Try

        sc.Dispose()
        sc = Nothing

    End Sub



End Class
