''' <summary>GC compacts the database beside it and keeps its rows.</summary>
Public Class CompactorTests

    <Fact>
    Public Sub CompactsTheDatabaseInPlace()
        Using install As New Install()
            install.Sql("INSERT INTO FileGroups (GroupID, GroupName, GroupImage, enabled) VALUES (401, 'Music Videos', 'MusicVideos.jpg', 1)")

            Assert.Equal(0, install.Run(Path.Combine(install.Binex, "GC.exe")))

            Assert.Equal(New Object() {"Music Videos"}, install.Sql("SELECT GroupName FROM FileGroups").ToArray())
            Assert.Equal(New String() {"dalrivelEX.dsd"}, Directory.GetFiles(install.Binex, "dalrivel*").Select(Function(f) Path.GetFileName(f)).ToArray())

            ' A compaction that fails (its target is taken) leaves the database under its name.
            File.WriteAllText(Path.Combine(install.Binex, "dalrivelEX.mdb"), "")
            install.Run(Path.Combine(install.Binex, "GC.exe"))
            Assert.Equal(New String() {"dalrivelEX.dsd", "dalrivelEX.mdb"}, Directory.GetFiles(install.Binex, "dalrivel*").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
            Assert.Equal(New Object() {"Music Videos"}, install.Sql("SELECT GroupName FROM FileGroups").ToArray())
        End Using
    End Sub

End Class
