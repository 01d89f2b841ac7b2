Imports Microsoft.Win32

''' <summary>The updater stops the service, replaces the service and the alert poller from
''' their .tmp files, and starts both again.</summary>
Public Class UpdaterTests

    Private Const ServiceKey As String = "SYSTEM\CurrentControlSet\Services\GaltaTo"

    ''' <summary>A new build of a program beside it as its .tmp: the same program with a byte more, which a PE file allows.</summary>
    Private Shared Function NewBuild(ByVal program As String) As Byte()
        Dim build As Byte() = File.ReadAllBytes(program).Concat({CByte(7)}).ToArray()
        File.WriteAllBytes(Path.ChangeExtension(program, ".tmp"), build)
        Return build
    End Function

    ''' <summary>Installs the service's key, runs the updater, and undoes what it started.</summary>
    Private Shared Sub RunUpdater(ByVal install As Install, ByVal check As Action)
        ' Closed at once: Mono's registry reaches its file, where the updater reads it, on close.
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(ServiceKey)
            key.SetValue("ImagePath", Path.Combine(install.Binex, "GaltaTo.exe"))
        End Using
        Try
            Assert.Equal(0, install.Run(Path.Combine(install.Binex, "DalriVelRNA.exe")))
            check()
        Finally
            install.Run(Path.Combine(install.Binex, "KillProcess.exe"), 30, "DalriVelAlert")
            install.RemoveService()
        End Try
    End Sub

    <Fact>
    Public Sub StartReplacesTheProgramsAndStartsThemAgain()
        Using install As New Install()
            Dim alert As String = Path.Combine(install.Binex, "DalriVelAlert.exe")
            Dim service As String = Path.Combine(install.Binex, "GaltaTo.exe")
            Dim newAlert As Byte() = NewBuild(alert), newService As Byte() = NewBuild(service)
            RunUpdater(install, Sub()
                                    Assert.Equal(newAlert, File.ReadAllBytes(alert))
                                    Assert.Equal(newService, File.ReadAllBytes(service))
                                    Assert.Empty(Directory.GetFiles(install.Binex, "*.tmp"))
                                    Assert.NotEmpty(install.Running("DalriVelAlert"))
                                    Assert.NotEqual(0, Install.ServiceProcess())
                                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub AFailedCopyDoesNotStopTheOtherSteps()
        Using install As New Install()
            Dim alert As String = Path.Combine(install.Binex, "DalriVelAlert.exe")
            Dim service As String = Path.Combine(install.Binex, "GaltaTo.exe")
            Dim newAlert As Byte() = NewBuild(alert), oldService As Byte() = File.ReadAllBytes(service)
            ' There is no GaltaTo.tmp, so replacing the service fails.
            RunUpdater(install, Sub()
                                    Assert.Equal(oldService, File.ReadAllBytes(service))
                                    Assert.Equal(newAlert, File.ReadAllBytes(alert))
                                    Assert.NotEmpty(install.Running("DalriVelAlert"))
                                    Assert.NotEqual(0, Install.ServiceProcess())
                                End Sub)
        End Using
    End Sub

End Class
