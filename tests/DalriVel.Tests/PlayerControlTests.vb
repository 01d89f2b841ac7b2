Imports System.Reflection
Imports AxWMPLib
Imports Microsoft.Win32

''' <summary>
''' DraleZa's ucMediaPlayer hosted on a form as frmMaster hosts it, on the service's
''' database, with the tests' binex as the player's folder and the folder above it for content.
''' </summary>
Public Class PlayerControlTests

    Private Const UserKey As String = "Software\DalriVel\44444"
    Private ReadOnly database As String = Install.ServiceDatabase()
    Private ReadOnly startup As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)

    Public Sub New()
        ' A set with a thumbnail that does not play (PlayOrder 0), two videos and a leave-behind.
        Install.Sql(database, "INSERT INTO FileSets (FileSetID, GroupID, Name, Thumbnail, LeaveBehindImage, LeaveBehindURL) VALUES (1, 401, 'Clip', '1.jpg', 'images/MediaCenter.jpg', 'http://leave.example/')")
        Install.Sql(database, "INSERT INTO ContentFiles (FileID, FileName, Status) VALUES (11, 'thumb.jpg', 4), (12, 'a.mpg', 4), (13, 'b.mpg', 4)")
        Install.Sql(database, "INSERT INTO ContentLink (FileSetID, ContentFileID, PlayOrder, AllowControls) VALUES (1, 11, 0, 1), (1, 12, 1, 1), (1, 13, 2, 1)")
    End Sub

    Private Shared Sub Click(ByVal control As Control, ByVal handler As String)
        control.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {control, EventArgs.Empty})
    End Sub

    Private Shared Function Part(ByVal control As Control, ByVal name As String) As PictureBox
        Return CType(control.Controls.Find(name, True).First(), PictureBox)
    End Function

    <Fact>
    Public Sub ASetPlaysItsVideosAndTheTransportAndLeaveBehindFollow()
        Dim restore As New List(Of Action) From {Install.SetValue(Registry.CurrentUser, UserKey, "Registered", 1), Install.SetValue(Registry.CurrentUser, UserKey, "MA", 30)}
        Using host As New Form With {.Width = 1040, .Height = 700}
            Dim mp As DraleZa.ucMediaPlayer = Install.NewPlayer(startup)
            mp.Width = 1040
            mp.Height = 640
            host.Controls.Add(mp)
            host.Show()
            Application.DoEvents()

            Dim fileSet As New DraleZa.FileSet()
            fileSet.LoadFileSet(1, startup)
            mp.LeaveBehindID = 1
            mp.LoadMediaPlayers(fileSet)
            Dim player As AxWindowsMediaPlayer = CType(GetType(DraleZa.ucMediaPlayer).GetField("mediap", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(mp), AxWindowsMediaPlayer())(0)

            ' The files that play, in order, from the folder above the player's.
            Dim parent As String = Directory.GetParent(startup).FullName
            Assert.Equal({parent & "\a.mpg", parent & "\b.mpg"}, Enumerable.Range(0, player.currentPlaylist.count).Select(Function(i) player.currentPlaylist.Item(i).sourceURL))
            Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, player.playState)
            Assert.False(Part(mp, "picStartup").Visible)

            ' Pause, play, full screen; FF and RW only for the IDs the code names.
            Click(mp, "picPause_Click")
            Assert.Equal(WMPLib.WMPPlayState.wmppsPaused, player.playState)
            Click(mp, "picPlay_Click")
            Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, player.playState)
            Click(mp, "picFullscreen_Click")
            Assert.True(player.fullScreen)
            Assert.False(Part(mp, "picFF").Visible)

            ' Stopping shows the leave-behind picture in place of the hidden player.
            Dim before As Image = Part(mp, "picStartup").Image
            mp.StopPlayers()
            Assert.Equal(WMPLib.WMPPlayState.wmppsStopped, player.playState)
            Assert.False(player.Visible)
            Assert.True(Part(mp, "picStartup").Visible)
            Assert.NotSame(before, Part(mp, "picStartup").Image)
            ' Clicking the picture opens its link in the external browser.
            Click(mp, "picStartup_Click")
            Dim opened As DraleZa.frmExternalBrowser = Application.OpenForms.OfType(Of DraleZa.frmExternalBrowser)().Single()
            Assert.Equal("http://leave.example/", opened.StartPage)
            opened.Close()
        End Using
        restore.ForEach(Sub(r) r())
    End Sub

    <Fact>
    Public Sub TheIconIndexIsAddedToAPathWithoutOneAndAMissingKeyIsLeftAlone()
        Const guid As String = "{5e0b7a4c-2d9e-4b8e-9c41-1f1a7c3d2b60}"
        Dim update As MethodInfo = GetType(DraleZa.IconManager).Assembly.GetType("DraleZa.support").GetMethod("UpdateDesktopIconEX")
        update.Invoke(Nothing, {44444L, guid, 1L, 0L})
        Assert.Null(Registry.ClassesRoot.OpenSubKey("CLSID\" & guid))
        Try
            Install.SetValue(Registry.ClassesRoot, "CLSID\" & guid & "\DefaultIcon", "", "player.exe")
            update.Invoke(Nothing, {44444L, guid, 1L, 0L})
            Assert.Equal("player.exe,1", Install.Value(Registry.ClassesRoot, "CLSID\" & guid & "\DefaultIcon", ""))
        Finally
            Registry.ClassesRoot.DeleteSubKeyTree("CLSID\" & guid, False)
        End Try
    End Sub

End Class
