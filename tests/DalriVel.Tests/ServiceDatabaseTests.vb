Imports GaltaTo.dsv2

''' <summary>
''' The service's database jobs, through its own DbInterface. As in the service, DbInterface finds
''' dalrivelex.dsd beside GaltaTo.exe (here the tests' copy), which each test makes anew.
''' </summary>
Public Class ServiceDatabaseTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own path from
    ''' Install.ServiceDatabase and starts with a fresh database.
    ''' </summary>
    Private ReadOnly database As String = Install.ServiceDatabase()
    ''' <summary>
    ''' The DbInterface finds its database on its own. Its writes show up in the assertions only
    ''' because it and the Sql helper resolve to the same file.
    ''' </summary>
    Private ReadOnly dbi As New GaltaTo.DbInterface()

    ''' <summary>
    ''' Runs raw SQL for the arrange and assert steps. The tests compare the result with arrays of
    ''' single values, so each query here selects one column.
    ''' </summary>
    Private Function Sql(ByVal text As String) As List(Of Object)
        Return Install.Sql(database, text)
    End Function

    ''' <summary>
    ''' Only id, group and order vary, which lets a test set the download order. For example,
    ''' ContentFile(72, 1, 5) is dequeued before ContentFile(71, 2, 1) because its group is lower,
    ''' even though its order is higher. The 2030 expiry keeps these files out of expiry checks.
    ''' </summary>
    Private Shared Function ContentFile(ByVal id As Integer, ByVal group As Integer, ByVal order As Integer) As ServerContentFile
        Return New ServerContentFile With {.ContentID = id, .DownloadGroupID = group, .OrderInGroup = order, .FileName = "Lorroria DalriVel\" & id & ".mpg", .FileSize = 1000, .Playorder = 1, .ExpirationDate = #1/1/2030#}
    End Function

    <Fact>
    Public Sub MaintenanceCreatesTheTablesColumnsAndSites()
        ' Assert.Single fails on a missing table and on a duplicate entry in sqlite_master.
        For Each table As String In {"CLICKS", "ERRORS", "DALRIVELTIME", "PLAYFILESET", "AGE", "GENDER", "USERINFO", "GLOBALS"}
            Assert.Single(Sql("SELECT name FROM sqlite_master WHERE name = '" & table & "'"))
        Next
        ' Maintenance seeds exactly nine GLOBALS rows.
        Assert.Equal(9, Sql("SELECT DalriVelID FROM GLOBALS").Count)
        Dim columns As List(Of Object) = Sql("SELECT name FROM pragma_table_info('FileSets')")
        Assert.Contains("NumberofPlays", columns)
        Assert.Contains("LeaveBehindURL", columns)
        ' The CLICKS key numbers itself, as Jet's "Int Identity" did.
        Sql("INSERT INTO CLICKS (DalriVelID, FileSetID) VALUES (44444, 7)")
        ' The first row gets key 1, which SQLite returns as a Long, hence 1L.
        Assert.Equal(New Object() {1L}, Sql("SELECT ClicksID FROM CLICKS").ToArray())
    End Sub

    <Fact>
    Public Sub ModifyTableFillsOldRowsWithTheColumnDefault()
        ' The row exists before the columns are added, so the test sees how ModifyTable fills rows
        ' that were already there.
        Sql("INSERT INTO FileGroups (GroupID, GroupName) VALUES (1, 'x')")
        dbi.ModifyTable("FileGroups", "Notes", "TEXT", "ADD")
        dbi.ModifyTable("FileGroups", "Until", "DATETIME", "ADD")
        ' An added TEXT column fills old rows with "NONE", and a DATETIME column fills them with
        ' 1/1/2099.
        Assert.Equal(New Object() {"NONE"}, Sql("SELECT Notes FROM FileGroups").ToArray())
        Assert.Equal(New Object() {#1/1/2099#}, Sql("SELECT Until FROM FileGroups").ToArray())
        ' The same method removes the column when given "DELETE".
        dbi.ModifyTable("FileGroups", "Notes", "TEXT", "DELETE")
        Assert.DoesNotContain("Notes", Sql("SELECT name FROM pragma_table_info('FileGroups')"))
    End Sub

    <Fact>
    Public Sub TheCatalogueFillsTheDownloadQueueInOrder()
        ' SetName contains an apostrophe and Description is empty. ShouldUpdate 3 is the stored
        ' value that the checks below compare against.
        Dim fileSet As New ServerFileSet With {.FileSetID = 7, .GroupID = 401, .SetName = "Set's name", .Thumbnail = "7.jpg", .Description = "", .Priority = 1, .ShouldUpdate = 3, .LeaveBehindImage = "lb.jpg", .LeaveBehindURL = "http://x.example/"}
        Assert.True(dbi.DBFileSet(fileSet))
        Assert.True(dbi.DBContentFile(7, ContentFile(71, 2, 1)))
        Assert.True(dbi.DBContentFile(7, ContentFile(72, 1, 5)))

        Dim first As GaltaTo.FileTransfer.FileItem = dbi.GetNextFile()
        Assert.Equal(72, first.FileID)
        ' A file that has never been started has an empty temp name.
        Assert.Equal("", first.TempFileName)
        first.TempFileName = "/tmp/part"
        ' Saving the temp path means the next GetNextFile returns the same file with its partial
        ' download, which is what lets a transfer resume.
        dbi.UpdateTempFile(first)
        Assert.Equal("/tmp/part", dbi.GetNextFile().TempFileName)
        ' Once 72 is Complete it leaves the queue, so 71 becomes next.
        dbi.UpdateFileStatus(72, GaltaTo.DbInterface.enumFileStatus.Complete)
        Assert.Equal(71, dbi.GetNextFile().FileID)

        ' Against a stored 3, the value 4 returns True and the same 3 returns False.
        Assert.True(dbi.ShouldUpdate(7, 4))
        Assert.False(dbi.ShouldUpdate(7, 3))
        ' Deleting the set also removes its ContentLink rows, as the check on ContentLink shows.
        Assert.True(dbi.DeleteFileSetandContentLink(7))
        Assert.False(dbi.FileSetExists(7))
        Assert.Empty(Sql("SELECT FileSetID FROM ContentLink"))
    End Sub

    <Fact>
    Public Sub TheServerTimeIsStoredAndReadBack()
        dbi.UpdateCurrentTime(#12/15/2026 8:30:00 PM#)
        ' The 8:30 PM time reads back as midnight, so only the date part is kept.
        Assert.Equal(#12/15/2026#, dbi.WhatisDalriVelTime())
    End Sub

    <Fact>
    Public Sub OnlyExpiredContentIsDeletedInADayFirstRegion()
        ' DeleteExpiredContent is private and instance-level, so it is reached through reflection.
        Dim deleteExpired As Reflection.MethodInfo = GetType(GaltaTo.GaltaTo).GetMethod("DeleteExpiredContent", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' Both rows are complete (status 4). 61 expires on 2026-06-01, after the cutoff, and 62
        ' expires on 2025-06-01, before it.
        Sql("INSERT INTO ContentFiles (FileID, FileName, Status, ExpirationDate) VALUES (61, 'x61', 4, '2026-06-01 00:00:00'), (62, 'x62', 4, '2025-06-01 00:00:00')")
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' en-GB writes dates day first. If the cutoff's text were read month first it would be 1
        ' December 2026, which is after 61's expiry, and 61 would be deleted as well.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            ' 12 January 2026, written 12/01/2026 in this region.
            deleteExpired.Invoke(New GaltaTo.GaltaTo(), New Object() {#1/12/2026#})
        Finally
            ' Restoring in Finally keeps the en-GB culture from leaking into later tests on this
            ' thread if Invoke throws.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal(New Object() {61L}, Sql("SELECT FileID FROM ContentFiles").ToArray())
    End Sub

    <Fact>
    Public Sub ChannelsAreAddedThenUpdatedInPlace()
        ' The second call updates the same row instead of adding one, so enabled ends as 0.
        dbi.CheckDalriVelChannels(401, "Music Videos", "MusicVideos.jpg", True)
        dbi.CheckDalriVelChannels(401, "Music Videos", "MusicVideos.jpg", False)
        Assert.Equal(New Object() {0L}, Sql("SELECT enabled FROM FileGroups WHERE GroupID = 401").ToArray())
        dbi.CheckDalriVelChannels(402, "D-12 Recording Studio", "d12recordingstudio.jpg", True)
        ' 401 is now disabled, so only 402 is listed.
        Assert.Equal(New Integer() {402}, dbi.GetChannels())
    End Sub

    <Fact>
    Public Sub AnInstalledSiteKeepsItsChannelsAndARemovedOneLosesThemWithTheirContent()
        ' Whether this folder's exe exists decides whether PrePareLorraNor treats the site as
        ' installed.
        Dim siteFolder As String = Path.Combine(Install.TestRoot, "Lorroria DalriVel")
        ' PrePareLorraNor is private, so it is invoked through reflection.
        Dim prepare As Reflection.MethodInfo = GetType(GaltaTo.GaltaTo).GetMethod("PrePareLorraNor", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Directory.CreateDirectory(siteFolder)
        File.WriteAllText(Path.Combine(siteFolder, "Lorroria DalriVel.exe"), "")
        Try
            prepare.Invoke(New GaltaTo.GaltaTo(), Nothing)
            ' With the exe present, exactly these eight channel groups are created.
            Assert.Equal(New Object() {401L, 402L, 403L, 404L, 405L, 406L, 495L, 499L}, Sql("SELECT GroupID FROM FileGroups ORDER BY GroupID").ToArray())

            ' A set in channel 402 with one linked file, so the removal below has content to take
            ' with it.
            Sql("INSERT INTO FileSets (FileSetID, GroupID) VALUES (5, 402)")
            Sql("INSERT INTO ContentFiles (FileID, FileName) VALUES (51, 'x')")
            Sql("INSERT INTO ContentLink (FileSetID, ContentFileID) VALUES (5, 51)")
            File.Delete(Path.Combine(siteFolder, "Lorroria DalriVel.exe"))
            prepare.Invoke(New GaltaTo.GaltaTo(), Nothing)
            ' With the exe gone, every group is dropped. The UNION query below is empty only if
            ' ContentFiles, FileSets and ContentLink are all empty.
            Assert.Empty(Sql("SELECT GroupID FROM FileGroups"))
            Assert.Empty(Sql("SELECT FileID FROM ContentFiles UNION SELECT FileSetID FROM FileSets UNION SELECT FileSetID FROM ContentLink"))
        Finally
            ' The exe test depends on this folder existing, so it is deleted even if an assertion
            ' fails.
            Directory.Delete(siteFolder, True)
        End Try
    End Sub

End Class
