''' <summary>
''' The player's database jobs, through DraleZa's DbInterface, FileGroup and FileSet as the player
''' calls them, on the database the service keeps (see Install.ServiceDatabase).
''' </summary>
Public Class PlayerDatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' The Sql helper below runs statements directly on this database, both to set up rows and to
    ''' check what the DbInterface calls left behind.
    ''' </summary>
    Private ReadOnly database As String = Install.ServiceDatabase()
    ''' <summary>
    ''' File names stored as contentFolder\name resolve against this folder's parent, TestRoot,
    ''' which is where Content writes them.
    ''' </summary>
    Private ReadOnly appPath As String = Path.Combine(Install.TestRoot, "Lorroria DalriVel")
    Private ReadOnly connection As String = Install.PlayerConnection(appPath)
    Private ReadOnly db As New DraleZa.DbInterface(connection)
    ''' <summary>
    ''' A new folder name for each test instance keeps the tests' files apart, and Dispose removes
    ''' the folder once the test ends.
    ''' </summary>
    Private ReadOnly contentFolder As String = "content-" & Guid.NewGuid().ToString("N")

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The folder exists only if the test called Content, so the delete is skipped otherwise.
        If Directory.Exists(Path.Combine(Install.TestRoot, contentFolder)) Then Directory.Delete(Path.Combine(Install.TestRoot, contentFolder), True)
    End Sub

    Private Function Sql(ByVal text As String) As List(Of Object)
        Return Install.Sql(database, text)
    End Function

    ''' <summary>A set with one content file, as the service's catalogue writes them.</summary>
    Private Sub AddSet(ByVal fileSetID As Integer, ByVal groupID As Integer, ByVal fileID As Integer, ByVal fileName As String, ByVal status As Integer, ByVal playOrder As Integer)
        ' INSERT OR IGNORE lets several calls share a set or a content file, because a repeated ID
        ' keeps the first row; ContentLink gets a new row on every call.
        Sql(String.Format("INSERT OR IGNORE INTO FileSets (FileSetID, GroupID, Name, Thumbnail, ShouldUpdate) VALUES ({0}, {1}, 'Set {0}', '{0}.jpg', 1)", fileSetID, groupID))
        Sql(String.Format("INSERT OR IGNORE INTO ContentFiles (FileID, FileName, Status) VALUES ({0}, '{1}', {2})", fileID, fileName, status))
        Sql(String.Format("INSERT INTO ContentLink (FileSetID, ContentFileID, PlayOrder, AllowControls) VALUES ({0}, {1}, {2}, 1)", fileSetID, fileID, playOrder))
    End Sub

    Private Function Content(ByVal name As String) As String
        Dim file As String = Path.Combine(Install.TestRoot, contentFolder, name)
        ' Creates the content folder on the first call; later calls find it already there.
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, "content")
        Return file
    End Function

    Private Function Status(ByVal fileID As Integer) As Object
        ' Returns the first column of the first row, so a FileID with no row makes the test fail.
        Return Sql("SELECT Status FROM ContentFiles WHERE FileID = " & fileID)(0)
    End Function

    <Fact>
    Public Sub MissingRequiredFilesAreFoundAndRequestedAgain()
        ' Status 4 is recorded, but no file exists on disk yet.
        AddSet(1, 499, 11, contentFolder & "\required.jpg", 4, 0)
        ' True reports a missing required file, and its status drops to 0 so the file is requested
        ' again.
        Assert.True(db.CheckforRequiredFiles(499))
        Assert.Equal(0L, Status(11))

        Content("required.jpg")
        Assert.False(db.CheckforRequiredFiles(499))
        ' A set with no content links has no file to miss.
        Sql("INSERT INTO FileSets (FileSetID, GroupID) VALUES (6, 499)")
        ' Set 6 has no ContentLink rows, so it adds nothing missing and the result stays False.
        Assert.False(db.CheckforRequiredFiles(499))
    End Sub

    <Fact>
    Public Sub TheChannelListReadsTheGroupsInItsRange()
        db.AddFileGroups(401, "Music Videos", "MusicVideos.jpg", 1)
        db.AddFileGroups(499, "REQUIRED", "REQUIRED", 1)
        ' Group 499 lies outside 401 to 498, so the reader returns only 401.
        Dim reader = db.EditChannelsSelectDR(401, 498)
        Assert.True(reader.Read())
        Assert.Equal(401, reader.GetInt32(reader.GetOrdinal("GroupID")))
        Assert.False(reader.Read())
        reader.Close()
    End Sub

    <Fact>
    Public Sub MissingContentIsRequestedAgainButTheAlertFileIsNot()
        AddSet(2, 401, 21, contentFolder & "\video.mpg", 4, 1)
        AddSet(2, 401, 22, contentFolder & "\here.mpg", 4, 2)
        ' The alert file's name is passed as the first argument below, and it keeps status 4 even
        ' though no such file is written.
        AddSet(2, 401, 23, "binex\44444.dsa", 4, 0)
        Content("here.mpg")

        ' video.mpg is missing, so the result is True and its status becomes 0; here.mpg exists,
        ' so it keeps 4.
        Assert.True(db.CheckforFilesandReRequest("44444.dsa", 401, 498, appPath & "\..\"))
        Assert.Equal({0L, 4L, 4L}, {Status(21), Status(22), Status(23)})
    End Sub

    <Fact>
    Public Sub ClicksAndAnswersAreKeptForUpload()
        AddSet(2, 401, 21, "a.mpg", 4, 1)
        AddSet(2, 401, 22, "b.mpg", 4, 2)
        AddSet(2, 401, 23, "thumb.jpg", 4, 0)
        ' File 23 has PlayOrder 0, like a thumbnail, so it gets no click row; only 21 and 22 do.
        db.AddClicktoDB(2, 44444, Now)
        ' A click row for each file that plays, and the set marked played.
        Assert.Equal(New Object() {21, 22}, Sql("SELECT FileID FROM CLICKS WHERE DalriVelID = 44444 AND FileSetID = 2 ORDER BY FileID").ToArray())
        ' One click raises NumberofPlays from its starting value to 1.
        Assert.Equal(New Object() {1}, Sql("SELECT NumberofPlays FROM FileSets WHERE FileSetID = 2").ToArray())

        db.AddUserInfo(44444, 1, "M")
        ' After two answers to the same question, only the later answer, F, is left waiting for
        ' upload.
        db.AddUserInfo(44444, 1, "F")
        Assert.Equal(New Object() {"F"}, Sql("SELECT [Value] FROM USERINFO WHERE DalriVelID = 44444 AND QuestionID = 1 AND Uploaded = 0").ToArray())
    End Sub

    <Fact>
    Public Sub TheMenuReadsAGroupAndItsSets()
        db.AddFileGroups(401, "Music Videos", "MusicVideos.jpg", 1)
        AddSet(3, 401, 31, contentFolder & "\a.mpg", 4, 1)

        Dim group As New DraleZa.FileGroup()
        group.LoadFileGroup(401, 0, 2, appPath)
        Assert.Equal("Music Videos", group.GroupName)
        Assert.Equal(3, group.FileSets.Single().FileSetID)

        Dim fileSet As New DraleZa.FileSet()
        fileSet.LoadFileSet(3, appPath)
        ' LastErrorDesc stays Nothing when the set loaded without error.
        Assert.Null(fileSet.LastErrorDesc)
        Assert.Equal(contentFolder & "\a.mpg", fileSet.ContentFiles.Single().fileName)
    End Sub

    <Fact>
    Public Sub DeletingAVideoRemovesItsSetLinksAndUnsharedFiles()
        AddSet(4, 401, 41, contentFolder & "\own.mpg", 4, 1)
        AddSet(4, 401, 42, contentFolder & "\shared.mpg", 4, 2)
        AddSet(5, 402, 42, contentFolder & "\shared.mpg", 4, 1)
        Dim own As String = Content("own.mpg"), sharedFile As String = Content("shared.mpg")

        ' As the menu's delete button does after Yes.
        db.RemoveFileSetFromAllGroups(4)
        ' File 42 is also linked from set 5, so its file stays on disk while own.mpg is deleted.
        db.DeleteFilesForFileSet(4, appPath)
        db.DeleteContentLink(4)

        Assert.False(IO.File.Exists(own))
        Assert.True(IO.File.Exists(sharedFile))
        ' The set's row is kept, with GroupID -1, so it leaves every channel.
        Assert.Equal(New Object() {-1L}, Sql("SELECT GroupID FROM FileSets WHERE FileSetID = 4").ToArray())
        Assert.Empty(Sql("SELECT ContentFileID FROM ContentLink WHERE FileSetID = 4"))
    End Sub

End Class
