Imports Microsoft.Win32

''' <summary>
''' The player run as README starts it, in an install copy whose database the
''' service's maintenance made, with one downloaded video in channel 401 (player-session.sh).
''' </summary>
Public Class PlayerRunTests

    Private Const UserKey As String = "Software\DalriVel\44444"
    ''' <summary>
    ''' The DefaultIcon value of this class key holds the player's icon path with an icon index
    ''' after the comma.
    ''' </summary>
    Private Const IconKey As String = "CLSID\{112D8FC4-3E15-489c-980F-B73C632E5BE6}\DefaultIcon"

    Private Shared Sub RunSession(ByVal install As Install, Optional ByVal mode As String = "")
        ' The script gets the install root and the optional mode as arguments; UseShellExecute
        ' False is needed to start bash directly with them.
        Using session As Process = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "player-session.sh") & """ """ & install.Root & """ " & mode) With {.UseShellExecute = False})
            ' Waits at most 120000 ms, two minutes, and fails the test if the session is still
            ' running.
            Assert.True(session.WaitForExit(120000))
        End Using
    End Sub

    Private Shared Function PixelAt(ByVal install As Install, ByVal shot As String, ByVal x As Integer, ByVal y As Integer) As Integer
        ' Screenshots are written by the session into the install root; Using releases the file
        ' once the pixel is read.
        Using picture As New Bitmap(Path.Combine(install.Root, shot))
            ' ToArgb gives an integer that compares directly with Color.White.ToArgb() or
            ' Color.Black.ToArgb().
            Return picture.GetPixel(x, y).ToArgb()
        End Using
    End Function

    ''' <summary>The service's database in the install, made by its maintenance.</summary>
    Private Shared Sub ServiceDatabase(ByVal install As Install)
        Dim database As String = Path.Combine(install.Binex, "dalrivelEX.dsd")
        ' VACUUM INTO fails in SQLite when the target file already holds data, so any earlier copy
        ' is deleted first.
        File.Delete(database)
        Install.Sql(Install.ServiceDatabase(), "VACUUM INTO '" & database & "'")
    End Sub

    <Fact>
    Public Sub MissingRequiredFilesShowTheirPictureInsteadOfThePlayer()
        Using install As New Install()
            ServiceDatabase(install)
            ' A required set in group 499 whose file is never written, so the player finds it
            ' missing.
            install.Sql("INSERT INTO FileSets (FileSetID, GroupID, Name) VALUES (9, 499, 'Required')")
            install.Sql("INSERT INTO ContentFiles (FileID, FileName, Status) VALUES (9, 'Lorroria DalriVel\required.jpg', 4)")
            install.Sql("INSERT INTO ContentLink (FileSetID, ContentFileID, PlayOrder) VALUES (9, 9, 0)")
            Dim restore As Action = Install.SetValue(Registry.CurrentUser, UserKey, "Registered", 1)
            Try
                RunSession(install, "look")
            Finally
                restore()
            End Try
            ' No header: where its white band is, the picture covers the window.
            Assert.NotEqual(Color.White.ToArgb(), PixelAt(install, "started.png", 300, 240))
            ' The player set the missing file's status back to 0 so that it is requested again.
            Assert.Equal(New Object() {0L}, install.Sql("SELECT Status FROM ContentFiles WHERE FileID = 9").ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub TheTwentiethStartRunsTheUpdater()
        Using install As New Install()
            ServiceDatabase(install)
            ' The .tmp copy stands for a new alert poller waiting for the updater to take it.
            Dim waiting As String = Path.Combine(install.Binex, "DalriVelAlert.tmp")
            File.Copy(Path.Combine(install.Binex, "DalriVelAlert.exe"), waiting)
            ' OpenCount 19 makes this start the twentieth; ImagePath points the service key at the
            ' install's executable.
            Dim restore As New List(Of Action) From {
                Install.SetValue(Registry.CurrentUser, UserKey, "Registered", 1),
                Install.SetValue(Registry.CurrentUser, UserKey, "MA", 30),
                Install.SetValue(Registry.CurrentUser, UserKey, "OpenCount", 19),
                Install.SetValue(Registry.LocalMachine, "SYSTEM\CurrentControlSet\Services\GaltaTo", "ImagePath", Path.Combine(install.Binex, "GaltaTo.exe"))}
            Try
                RunSession(install, "look")
                ' The updater took the new alert poller from its .tmp file.
                Assert.True(Install.WaitFor(Function() Not File.Exists(waiting), 30))
            Finally
                ' Stops the alert poller the updater started, then restores the registry and
                ' removes the service, even if the test failed.
                install.Run(Path.Combine(install.Binex, "KillProcess.exe"), 30, "DalriVelAlert")
                restore.ForEach(Sub(r) r())
                install.RemoveService()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ThePlayerShowsTheChannelPlaysAVideoAndRunsOnce()
        Using install As New Install()
            ' The service's database, with a set whose file was downloaded.
            ServiceDatabase(install)
            ' Leave-behind values of NONE give the set no leave-behind picture.
            install.Sql("INSERT INTO FileSets (FileSetID, GroupID, Name, Thumbnail, ShouldUpdate, NumberofPlays, LeaveBehindImage, LeaveBehindURL) VALUES (1, 401, 'Clip', '1.jpg', 1, 0, 'NONE', 'NONE')")
            install.Sql("INSERT INTO ContentFiles (FileID, FileName, Status) VALUES (1, 'Lorroria DalriVel\clip.mpg', 4)")
            install.Sql("INSERT INTO ContentLink (FileSetID, ContentFileID, PlayOrder, AllowControls) VALUES (1, 1, 1, 1)")
            ' The file only has to exist for the set to count as downloaded; its text is not a
            ' real video.
            File.WriteAllText(Path.Combine(install.Root, "Lorroria DalriVel", "clip.mpg"), "video")
            ' A registered user whose age was checked, on the fifth start.
            Dim restore As New List(Of Action) From {Install.SetValue(Registry.CurrentUser, UserKey, "Registered", 1), Install.SetValue(Registry.CurrentUser, UserKey, "MA", 30), Install.SetValue(Registry.CurrentUser, UserKey, "OpenCount", 5), Install.SetValue(Registry.ClassesRoot, IconKey, "", "player.exe,2")}
            Try
                ' With no mode, the session runs the full sequence whose results are checked
                ' below.
                RunSession(install)
                ' White at this point is the header's band, unlike the required-files test where a
                ' picture covers it.
                Assert.Equal(Color.White.ToArgb(), PixelAt(install, "started.png", 300, 240))

                ' One click row for the single file that played.
                Assert.Equal(New Object() {1}, install.Sql("SELECT FileID FROM CLICKS WHERE DalriVelID = 44444 AND FileSetID = 1").ToArray())
                Assert.Equal(New Object() {1}, install.Sql("SELECT NumberofPlays FROM FileSets WHERE FileSetID = 1").ToArray())
                Assert.NotEmpty(install.Sql("SELECT PlayID FROM PLAYFILESET WHERE FileSetID = 1"))
                Assert.Equal(New Object() {401L, 402L, 403L, 404L, 495L, 499L}, install.Sql("SELECT GroupID FROM FileGroups ORDER BY GroupID").ToArray())
                ' OpenCount goes from 5 to 6 on this start.
                Assert.Equal("6", Install.Value(Registry.CurrentUser, UserKey, "OpenCount").ToString())
                ' The icon index is rewritten from 2 to 1.
                Assert.Equal("player.exe,1", Install.Value(Registry.ClassesRoot, IconKey, ""))
                Assert.Equal("second copy exited", File.ReadAllText(Path.Combine(install.Root, "second.txt")).Trim())
                ' An address shows the browser over the channel menu; Home brings the player back.
                Assert.Equal(Color.Black.ToArgb(), PixelAt(install, "browsed.png", 313, 378))
                ' Home puts the player back, so the same point is no longer black.
                Assert.NotEqual(Color.Black.ToArgb(), PixelAt(install, "home.png", 313, 378))
                ' After Yes the video is gone: its set leaves the channel, with its links and file.
                Assert.Equal(New Object() {-1L}, install.Sql("SELECT GroupID FROM FileSets WHERE FileSetID = 1").ToArray())
                ' The set's links are gone, and the file below has been deleted from disk.
                Assert.Empty(install.Sql("SELECT ContentFileID FROM ContentLink WHERE FileSetID = 1"))
                Assert.False(File.Exists(Path.Combine(install.Root, "Lorroria DalriVel", "clip.mpg")))
                ' Web opens the external browser window.
                Assert.NotEmpty(File.ReadAllText(Path.Combine(install.Root, "web.txt")).Trim())
            Finally
                ' Restores all four registry values whether or not the assertions passed.
                restore.ForEach(Sub(r) r())
            End Try
        End Using
    End Sub

End Class
