Imports Microsoft.Win32

''' <summary>
''' The service run as its users run it (mono-service, in an install copy)
''' against the server stand-in, with its timers in testing mode.
''' </summary>
<Collection("Server")>
Public Class ServiceRunTests

    Private ReadOnly server As ServerFixture
    Private Const IconKey As String = "CLSID\{112D8FC4-3E15-489c-980F-B73C632E5BE6}\DefaultIcon"

    Public Sub New(ByVal server As ServerFixture)
        Me.server = server
    End Sub

    <Fact>
    Public Sub TheServiceSyncsDownloadsUploadsAndCleansUp()
        server.AddSet(2, 401, 2, "Lorroria DalriVel\old.mpg", 100, expires:="2000-01-01")
        Using install As New Install()
            Dim restore As New List(Of Action) From {
                Install.SetValue(Registry.LocalMachine, "Software\DalriVel", "Testing", 1),
                Install.SetValue(Registry.LocalMachine, "Software\DalriVel", "AccumValue", Nothing),
                Install.SetValue(Registry.ClassesRoot, IconKey, "", "Lorroria DalriVel.exe,1")}
            Try
                install.StartService()
                ' Maintenance makes the tables; then a click and an answer wait for upload.
                Assert.True(Install.WaitFor(Function() install.Sql("SELECT name FROM sqlite_master WHERE name = 'USERINFO'").Any(), 30))
                install.Sql("INSERT INTO CLICKS (DalriVelID, FileSetID, ClickDate, FileID) VALUES (44444, 1, '2026-12-01 10:00:00', 1)")
                install.Sql("INSERT INTO USERINFO (DalriVelID, QuestionID, [Value], Uploaded) VALUES (44444, 3, '1990', 0)")

                Dim welcome As String = Path.Combine(install.Root, "Lorroria DalriVel", "welcome.mpg")
                Assert.True(Install.WaitFor(Function() install.Sql("SELECT Status FROM ContentFiles WHERE FileID = 1").Contains(4L), 90))

                ' An ID from the server, kept in the registry.
                ' (The service leaves the key open; Mono writes it to its file a few seconds later.)
                Assert.True(Install.WaitFor(Function() Install.Value(Registry.LocalMachine, "Software\DalriVel", "AccumValue") IsNot Nothing, 15))
                Dim id As String = Install.Value(Registry.LocalMachine, "Software\DalriVel", "AccumValue").ToString()
                Assert.Equal(id, server.Recorded("GetSystemID").Last()(2))
                ' The set and its file, where the player reads it, and the channel's icon.
                Assert.Equal(File.ReadAllBytes(Path.Combine(server.Content, "Lorroria DalriVel", "welcome.mpg")), File.ReadAllBytes(welcome))
                Assert.True(Install.WaitFor(Function() "Lorroria DalriVel.exe,2".Equals(Install.Value(Registry.ClassesRoot, IconKey, "")), 10))
                ' An expired file is deleted with its row once it is complete; the time is kept.
                Assert.True(Install.WaitFor(Function() install.Sql("SELECT FileSetID FROM FileSets WHERE FileSetID = 2").Any() AndAlso Not install.Sql("SELECT FileID FROM ContentFiles WHERE FileID = 2").Any(), 60))
                Assert.False(File.Exists(Path.Combine(install.Root, "Lorroria DalriVel", "old.mpg")))
                Assert.True(Install.WaitFor(Function() install.Sql("SELECT CurrentTime FROM DALRIVELTIME").Contains(Date.Today), 30))
                ' The click and the answer reached the server and left the queue.
                Assert.True(Install.WaitFor(Function() Not install.Sql("SELECT ClicksID FROM CLICKS").Any(), 30))
                Assert.Contains(server.Recorded("UploadClicks"), Function(f) f(1) = id AndAlso f(2) = "44444")
                Assert.Contains(server.Recorded("UploadUserInfo"), Function(f) f(1) = "44444" AndAlso f(3) = "1990")
                Assert.True(Install.WaitFor(Function() install.Sql("SELECT COUNT(*) FROM USERINFO WHERE Uploaded = 1").Contains(1L), 30))
                ' The check-in.
                Assert.Contains(server.Recorded("MILEDEXCheckInWithServer"), Function(f) f(2) = id)
            Finally
                install.StopService()
                restore.ForEach(Sub(r) r())
            End Try
        End Using
    End Sub

End Class
