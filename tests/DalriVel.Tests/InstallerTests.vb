Imports Microsoft.Win32

''' <summary>G8 and P15: the programs' installers, run by installutil; and P14's refreshcma.</summary>
Public Class InstallerTests

    Private Const ServiceKey As String = "SYSTEM\CurrentControlSet\Services\GaltaTo"

    <Fact>
    Public Sub TheServiceInstallsStartsAndUninstalls()
        Using install As New Install()
            Dim service As String = Path.Combine(install.Binex, "GaltaTo.exe")
            Try
                Assert.Equal(0, install.Run(Path.Combine(install.Binex, "InstallUtil.exe"), 60, """" & service & """"))
                Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(ServiceKey)
                    Assert.Equal(service, key.GetValue("ImagePath"))
                    Assert.Equal(&H110, key.GetValue("Type"))
                End Using
                Assert.NotEqual(0, Install.ServiceProcess())

                Assert.Equal(0, install.Run(Path.Combine(install.Binex, "InstallUtil.exe"), 60, "/u """ & service & """"))
                Assert.Null(Registry.LocalMachine.OpenSubKey(ServiceKey))
                Assert.Equal(0, Install.ServiceProcess())
            Finally
                install.StopService()
                Registry.LocalMachine.DeleteSubKeyTree(ServiceKey, False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RefreshcmaRestartsTheService()
        Using install As New Install()
            Dim service As String = Path.Combine(install.Binex, "GaltaTo.exe")
            Try
                install.Run(Path.Combine(install.Binex, "InstallUtil.exe"), 60, """" & service & """")
                Dim before As Integer = Install.ServiceProcess()

                Call New DraleZa.MILEDEXInterface().refreshcma()

                Assert.NotEqual(0, Install.ServiceProcess())
                Assert.NotEqual(before, Install.ServiceProcess())
            Finally
                install.StopService()
                Registry.LocalMachine.DeleteSubKeyTree(ServiceKey, False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ThePlayerInstallerRefreshesTheDesktopIcons()
        Using install As New Install()
            Dim player As String = Path.Combine(install.Root, "Lorroria DalriVel", "Lorroria DalriVel.exe")
            Assert.Equal(0, install.Run(Path.Combine(install.Binex, "InstallUtil.exe"), 60, """" & player & """"))
            Assert.Equal(0, install.Run(Path.Combine(install.Binex, "InstallUtil.exe"), 60, "/u """ & player & """"))
            Assert.Equal(2, File.ReadAllLines(install.CallLog).Count(Function(l) l.StartsWith("SHChangeNotify(0x08000000")))
        End Using
    End Sub

End Class
