Imports Microsoft.Win32

''' <summary>The programs' installers, run by installutil; and the library's refreshcma.</summary>
Public Class InstallerTests

    ''' <summary>
    ''' Registry key that installing the service creates; the tests read values under it and expect
    ''' it to be gone after uninstall.
    ''' </summary>
    Private Const ServiceKey As String = "SYSTEM\CurrentControlSet\Services\GaltaTo"

    <Fact>
    Public Sub TheServiceInstallsStartsAndUninstalls()
        Using install As New Install()
            ' The service executable is taken from the install copy's binex folder, so the tests
            ' never touch an installed copy elsewhere.
            Dim service As String = Path.Combine(install.Binex, "GaltaTo.exe")
            Try
                ' InstallUtil returns the tool's exit code, and 0 is success.
                Assert.Equal(0, install.InstallUtil(service))
                Assert.Equal(service, Install.Value(Registry.LocalMachine, ServiceKey, "ImagePath"))
                Assert.Equal(&H110, Install.Value(Registry.LocalMachine, ServiceKey, "Type"))
                ' A nonzero process id means installing also started the service.
                Assert.NotEqual(0, Install.ServiceProcess())

                Assert.Equal(0, install.InstallUtil(service, uninstall:=True))
                ' OpenSubKey returns Nothing for a missing key, which shows the uninstall removed
                ' the service's registration.
                Assert.Null(Registry.LocalMachine.OpenSubKey(ServiceKey))
                Assert.Equal(0, Install.ServiceProcess())
            Finally
                ' This runs even when an assertion fails, so a later test never finds the service
                ' still registered.
                install.RemoveService()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RefreshcmaRestartsTheService()
        Using install As New Install()
            Dim service As String = Path.Combine(install.Binex, "GaltaTo.exe")
            Try
                install.InstallUtil(service)
                ' before holds the process id of the running service from before refreshcma is
                ' called.
                Dim before As Integer = Install.ServiceProcess()

                Call New DraleZa.MILEDEXInterface().refreshcma()

                Assert.NotEqual(0, Install.ServiceProcess())
                ' A running process with a different id shows the service was restarted, not left
                ' alone or merely stopped.
                Assert.NotEqual(before, Install.ServiceProcess())
            Finally
                install.RemoveService()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ThePlayerInstallerRefreshesTheDesktopIcons()
        Using install As New Install()
            Dim player As String = Path.Combine(install.Root, "Lorroria DalriVel", "Lorroria DalriVel.exe")
            Assert.Equal(0, install.InstallUtil(player))
            Assert.Equal(0, install.InstallUtil(player, uninstall:=True))
            ' One SHChangeNotify line from install and one from uninstall give the count of 2.
            Assert.Equal(2, File.ReadAllLines(install.CallLog).Count(Function(l) l.StartsWith("SHChangeNotify(0x08000000")))
        End Using
    End Sub

End Class
