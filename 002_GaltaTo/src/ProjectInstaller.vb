' Registers the GaltaTo Windows service for setup tools that honour RunInstaller, running it as
' LocalSystem with automatic start. Before install and before uninstall it stops any running
' instance and polls for up to about 31 seconds until it reports Stopped. After the service
' installer finishes, it sets the interactive bit in the service's registry Type value and then
' starts the service. The name "GaltaTo" appears in InitializeComponent and again in each handler,
' so every copy must change together.
Imports System
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.Threading
Imports Microsoft.Win32

<RunInstaller(True)> Public Class ProjectInstaller
    Inherits System.Configuration.Install.Installer

#Region " Component Designer generated code "

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can attach to their AfterInstall events.
    ''' </summary>
    Friend WithEvents ServiceProcessInstaller1 As System.ServiceProcess.ServiceProcessInstaller
    Friend WithEvents ServiceInstaller1 As System.ServiceProcess.ServiceInstaller

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()

        'This call is required by the Component Designer.
        InitializeComponent()
    End Sub

    'Installer overrides Dispose to clean up the component list
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose, not when called from the finalizer
        ' path with disposing False.
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer - do not modify
    'it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceProcessInstaller1 = New System.ServiceProcess.ServiceProcessInstaller
        Me.ServiceInstaller1 = New System.ServiceProcess.ServiceInstaller
        '
        'ServiceProcessInstaller1
        '
        Me.ServiceProcessInstaller1.Account = System.ServiceProcess.ServiceAccount.LocalSystem
        Me.ServiceProcessInstaller1.Password = Nothing
        Me.ServiceProcessInstaller1.Username = Nothing
        '
        'ServiceInstaller1
        '
        Me.ServiceInstaller1.ServiceName = "GaltaTo"
        Me.ServiceInstaller1.StartType = System.ServiceProcess.ServiceStartMode.Automatic
        '
        'ProjectInstaller
        '
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.ServiceProcessInstaller1, Me.ServiceInstaller1})

    End Sub

#End Region

    Private Sub ServiceProcessInstaller1_AfterInstall(ByVal sender As System.Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles ServiceProcessInstaller1.AfterInstall

    End Sub

    ''' <summary>
    ''' Runs once the service's registration exists; every failure in the Try, including the
    ''' registry edit and the start, is swallowed so installation still completes.
    ''' </summary>
    Private Sub ServiceInstaller1_AfterInstall(ByVal sender As System.Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles ServiceInstaller1.AfterInstall

        Dim ctl As ServiceController
        Try
            ctl = New ServiceController("GaltaTo")
            ' after installing the service, open its registry key
            Dim key2 As RegistryKey
            ' Opened writable because the Type value is rewritten below.
            key2 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\GaltaTo", True)

            ' set the interactive flag on and save it back
            If (key2 Is Nothing = False) Then
                If (key2.GetValue("Type") Is Nothing = False) Then
                    ' The Or keeps every existing Type bit and only adds &H100, so running this
                    ' twice leaves the value unchanged.
                    key2.SetValue("Type", Convert.ToInt32(key2.GetValue("Type")) Or &H100)

                End If
            End If
            key2.Close()
            ' Started only after the Type edit has been written.
            ctl.Start()
        Catch ex As Exception
        Finally
            If ctl IsNot Nothing Then ctl.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' A service that is not installed yet makes the controller throw on Refresh; the outer Catch
    ''' absorbs that and installation goes ahead.
    ''' </summary>
    Private Sub ProjectInstaller_BeforeInstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.BeforeInstall

        Dim ctl As ServiceController
        Dim count As Integer
        Try
            ctl = New ServiceController("GaltaTo")
            ctl.Refresh()

            Try
                ' Stop fails when the service is already stopped or cannot stop; that is ignored
                ' so the status poll still runs.
                ctl.Stop()
            Catch
            End Try

            ctl.Refresh()
            ' Polls once a second; count passes 30 after the 31st sleep, so the wait ends after
            ' about 31 seconds even if the service never reaches Stopped.
            While ctl.Status <> ServiceControllerStatus.Stopped
                Thread.Sleep(1000)

                count = count + 1
                If count > 30 Then Exit While
                ctl.Refresh()
            End While
            ctl.Dispose()
            ctl = Nothing
        Catch
            If ctl IsNot Nothing Then ctl.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Same stop-and-wait as BeforeInstall, but with no outer Try, so an exception from Refresh or
    ''' the status poll leaves this handler.
    ''' </summary>
    Private Sub ProjectInstaller_BeforeUninstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.BeforeUninstall

        Dim ctl As New System.ServiceProcess.ServiceController("GaltaTo")
        Dim count As Integer

        ctl.Refresh()

        Try
            ctl.Stop()
        Catch
        End Try

        ctl.Refresh()
        While ctl.Status <> ServiceControllerStatus.Stopped
            Thread.Sleep(1000)

            count = count + 1
            If count > 30 Then Exit While
            ctl.Refresh()
        End While
        ctl.Dispose()
        ctl = Nothing
    End Sub
End Class
