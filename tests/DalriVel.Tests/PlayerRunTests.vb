Imports Microsoft.Win32

''' <summary>
''' P1 to P5, P8 and P12: the player run as README starts it, in an install copy whose database the
''' service's maintenance made, with one downloaded video in channel 401 (player-session.sh).
''' </summary>
Public Class PlayerRunTests

    Private Const UserKey As String = "Software\DalriVel\44444"

    <Fact>
    Public Sub ThePlayerShowsTheChannelPlaysAVideoAndRunsOnce()
        Using install As New Install()
            ' The service's database, with a set whose file was downloaded.
            Dim database As String = Path.Combine(install.Binex, "dalrivelEX.dsd")
            File.Delete(database)
            Install.Sql(Install.ServiceDatabase(), "VACUUM INTO '" & database & "'")
            install.Sql("INSERT INTO FileSets (FileSetID, GroupID, Name, Thumbnail, ShouldUpdate, NumberofPlays, LeaveBehindImage, LeaveBehindURL) VALUES (1, 401, 'Clip', '1.jpg', 1, 0, 'NONE', 'NONE')")
            install.Sql("INSERT INTO ContentFiles (FileID, FileName, Status) VALUES (1, 'Lorroria DalriVel\clip.mpg', 4)")
            install.Sql("INSERT INTO ContentLink (FileSetID, ContentFileID, PlayOrder, AllowControls) VALUES (1, 1, 1, 1)")
            File.WriteAllText(Path.Combine(install.Root, "Lorroria DalriVel", "clip.mpg"), "video")
            ' A registered user whose age was checked, on the fifth start.
            Dim restore As New List(Of Action) From {Install.SetValue(Registry.CurrentUser, UserKey, "Registered", 1), Install.SetValue(Registry.CurrentUser, UserKey, "MA", 30), Install.SetValue(Registry.CurrentUser, UserKey, "OpenCount", 5)}
            Try
                Using session As Process = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "player-session.sh") & """ """ & install.Root & """") With {.UseShellExecute = False})
                    Assert.True(session.WaitForExit(120000))
                End Using

                Assert.Equal(New Object() {1}, install.Sql("SELECT FileID FROM CLICKS WHERE DalriVelID = 44444 AND FileSetID = 1").ToArray())
                Assert.Equal(New Object() {1}, install.Sql("SELECT NumberofPlays FROM FileSets WHERE FileSetID = 1").ToArray())
                Assert.NotEmpty(install.Sql("SELECT PlayID FROM PLAYFILESET WHERE FileSetID = 1"))
                Assert.Equal(New Object() {401L, 402L, 403L, 404L, 495L, 499L}, install.Sql("SELECT GroupID FROM FileGroups ORDER BY GroupID").ToArray())
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(UserKey)
                    Assert.Equal("6", key.GetValue("OpenCount").ToString())
                End Using
                Assert.Equal("second copy exited", File.ReadAllText(Path.Combine(install.Root, "second.txt")).Trim())
                ' P2: an address shows the browser over the channel menu; Home brings the player back.
                Dim menuPoint As Func(Of String, Color) = Function(shot)
                                                              Using picture As New Bitmap(Path.Combine(install.Root, shot))
                                                                  Return picture.GetPixel(313, 378)
                                                              End Using
                                                          End Function
                Assert.Equal(Color.Black.ToArgb(), menuPoint("browsed.png").ToArgb())
                Assert.NotEqual(Color.Black.ToArgb(), menuPoint("home.png").ToArgb())
                ' P8: after Yes the video is gone: its set leaves the channel, with its links and file.
                Assert.Equal(New Object() {-1L}, install.Sql("SELECT GroupID FROM FileSets WHERE FileSetID = 1").ToArray())
                Assert.Empty(install.Sql("SELECT ContentFileID FROM ContentLink WHERE FileSetID = 1"))
                Assert.False(File.Exists(Path.Combine(install.Root, "Lorroria DalriVel", "clip.mpg")))
                ' P12: Web opens the external browser window.
                Assert.NotEmpty(File.ReadAllText(Path.Combine(install.Root, "web.txt")).Trim())
            Finally
                restore.ForEach(Sub(r) r())
            End Try
        End Using
    End Sub

End Class
