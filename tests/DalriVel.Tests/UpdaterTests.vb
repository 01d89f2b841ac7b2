Imports Microsoft.Win32

''' <summary>U1: the updater stops the service, replaces the service and the alert poller from
''' their .tmp files, and starts both again.</summary>
Public Class UpdaterTests

    Private Const ServiceKey As String = "SYSTEM\CurrentControlSet\Services\GaltaTo"

    <Fact>
    Public Sub StartReplacesTheProgramsAndStartsThemAgain()
        Using install As New Install()
            Dim alert As String = Path.Combine(install.Binex, "DalriVelAlert.exe")
            Dim service As String = Path.Combine(install.Binex, "GaltaTo.exe")
            ' The new builds: the same programs with a byte more, which a PE file allows.
            Dim newAlert As Byte() = File.ReadAllBytes(alert).Concat({CByte(7)}).ToArray()
            Dim newService As Byte() = File.ReadAllBytes(service).Concat({CByte(7)}).ToArray()
            File.WriteAllBytes(Path.Combine(install.Binex, "DalriVelAlert.tmp"), newAlert)
            File.WriteAllBytes(Path.Combine(install.Binex, "GaltaTo.tmp"), newService)
            ' Closed at once: Mono's registry reaches its file, where the updater reads it, on close.
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(ServiceKey)
                key.SetValue("ImagePath", service)
            End Using
            Try
                Assert.Equal(0, install.Run(Path.Combine(install.Binex, "DalriVelRNA.exe")))

                Assert.Equal(newAlert, File.ReadAllBytes(alert))
                Assert.Equal(newService, File.ReadAllBytes(service))
                Assert.Empty(Directory.GetFiles(install.Binex, "*.tmp"))
                Assert.NotEmpty(install.Running("DalriVelAlert"))
                Assert.True(File.Exists(Path.Combine(Path.GetTempPath(), "GaltaTo.service.lock")))
            Finally
                install.StopService()
                install.Run(Path.Combine(install.Binex, "KillProcess.exe"), 30, "DalriVelAlert")
                Registry.LocalMachine.DeleteSubKeyTree(ServiceKey, False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AFailedCopyDoesNotStopTheOtherSteps()
        Using install As New Install()
            Dim alert As String = Path.Combine(install.Binex, "DalriVelAlert.exe")
            Dim service As String = Path.Combine(install.Binex, "GaltaTo.exe")
            Dim newAlert As Byte() = File.ReadAllBytes(alert).Concat({CByte(7)}).ToArray()
            Dim oldService As Byte() = File.ReadAllBytes(service)
            ' There is no GaltaTo.tmp, so replacing the service fails.
            File.WriteAllBytes(Path.Combine(install.Binex, "DalriVelAlert.tmp"), newAlert)
            Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(ServiceKey)
                key.SetValue("ImagePath", service)
            End Using
            Try
                Assert.Equal(0, install.Run(Path.Combine(install.Binex, "DalriVelRNA.exe")))
                Assert.Equal(oldService, File.ReadAllBytes(service))
                Assert.Equal(newAlert, File.ReadAllBytes(alert))
                Assert.NotEmpty(install.Running("DalriVelAlert"))
                Assert.NotEqual(0, Install.ServiceProcess())
            Finally
                install.StopService()
                install.Run(Path.Combine(install.Binex, "KillProcess.exe"), 30, "DalriVelAlert")
                Registry.LocalMachine.DeleteSubKeyTree(ServiceKey, False)
            End Try
        End Using
    End Sub

End Class
