Imports System.Reflection
Imports GaltaTo.dsv2
Imports Microsoft.Win32

''' <summary>
''' The service's download and update code in the tests' own process, against the server
''' stand-in: the block rules FileTransfer rests on, the self-update and the test form. Content lands in the folder above the tests' binex, as above the service's.
''' </summary>
<Collection("Server")>
Public Class TransferTests
    Implements IDisposable

    ''' <summary>
    ''' ServerFixture is shared through the "Server" collection, so these tests do not run alongside
    ''' ServiceRunTests.
    ''' </summary>
    Private ReadOnly server As ServerFixture
    Private ReadOnly database As String = Install.ServiceDatabase()
    Private ReadOnly dbi As New GaltaTo.DbInterface()
    ''' <summary>
    ''' A unique folder per instance keeps this test's files apart from other runs' files.
    ''' </summary>
    Private ReadOnly folder As String = "transfer-" & Guid.NewGuid().ToString("N")

    Public Sub New(ByVal server As ServerFixture)
        Me.server = server
        ' Content goes into folders that exist, as an installed site's folder does.
        Directory.CreateDirectory(Path.Combine(Install.TestRoot, folder))
        ' Created up front because the test form's transfer writes welcome.mpg here.
        Directory.CreateDirectory(Path.Combine(Install.TestRoot, "Lorroria DalriVel"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both folders are removed recursively. The Exists check tolerates a folder already gone.
        For Each made As String In {Path.Combine(Install.TestRoot, folder), Path.Combine(Install.TestRoot, "Lorroria DalriVel")}
            If Directory.Exists(made) Then Directory.Delete(made, True)
        Next
    End Sub

    Private Function Status(ByVal fileID As Integer) As Object
        ' Single fails on a missing or duplicated row. The statuses seen here are 0 before a
        ' transfer, 2 for a file left pending and 4 for a complete one.
        Return Install.Sql(database, "SELECT Status FROM ContentFiles WHERE FileID = " & fileID).Single()
    End Function

    ''' <summary>Queues one file as the catalogue sync does and runs one transfer of it.</summary>
    Private Function Transfer(ByVal fileID As Integer, ByVal fileName As String, ByVal partialFile As Byte(), Optional ByVal packetSize As Integer = 4000) As Object
        ' Queued under set 90 in group 1, order 1. In this fresh database it is the only pending
        ' file, so GetNextFile returns it.
        dbi.DBContentFile(90, New ServerContentFile With {.ContentID = fileID, .FileName = fileName, .DownloadGroupID = 1, .OrderInGroup = 1, .Playorder = 1, .ExpirationDate = #1/1/2099#})
        Dim item As GaltaTo.FileTransfer.FileItem = dbi.GetNextFile()
        ' The block size defaults to 4000.
        item.PacketSize = packetSize
        item.TempFileName = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        ' The transfer resumes from this file's length. For example, 4000 of 9000 bytes leaves one
        ' full block of 4000 and then a short block of 1000.
        File.WriteAllBytes(item.TempFileName, partialFile)
        Dim fileTransfer As New GaltaTo.FileTransfer With {.CurFile = item}
        fileTransfer.InitiateTransfer()
        ' The transfer runs on its own thread, so this polls for up to 30 seconds. SQLite returns
        ' an Int64, which is why the comparison uses 0L.
        Assert.True(Install.WaitFor(Function() Not 0L.Equals(Status(fileID)), 30))
        Return Status(fileID)
    End Function

    <Fact>
    Public Sub APartialFileIsResumedAndEndsOnAShortBlock()
        ' 9000 bytes is two full 4000-byte blocks plus 1000.
        server.AddSet(91, 401, 91, folder & "\resume.mpg", 9000)
        Dim whole As Byte() = File.ReadAllBytes(Path.Combine(server.Content, folder, "resume.mpg"))

        Assert.Equal(4L, Transfer(91, folder & "\resume.mpg", whole.Take(4000).ToArray()))
        Assert.Equal(whole, File.ReadAllBytes(Path.Combine(Install.TestRoot, folder, "resume.mpg")))
    End Sub

    <Fact>
    Public Sub AFileOfWholeBlocksEndsOnAnEmptyBlock()
        ' 8000 bytes is exactly two blocks, so the end can only be seen on an empty third block.
        server.AddSet(92, 401, 92, folder & "\even.mpg", 8000)
        Assert.Equal(4L, Transfer(92, folder & "\even.mpg", {}))
        Assert.Equal(8000, New FileInfo(Path.Combine(Install.TestRoot, folder, "even.mpg")).Length)
    End Sub

    <Fact>
    Public Sub BlocksSmallerThan4000BytesRunToTheEndOfTheFile()
        ' With 1000-byte blocks, 2500 bytes is two full blocks and then 500.
        server.AddSet(94, 401, 94, folder & "\small.mpg", 2500)
        Assert.Equal(4L, Transfer(94, folder & "\small.mpg", {}, 1000))
        Assert.Equal(2500, New FileInfo(Path.Combine(Install.TestRoot, folder, "small.mpg")).Length)
    End Sub

    <Fact>
    Public Sub AFileNamedOutsideTheContentFolderIsLeftPending()
        server.AddSet(93, 401, 93, folder & "\escape.mpg", 100)
        ' The "..\..\" name points above the content folder. The file stays at status 2 and
        ' nothing is written there.
        Assert.Equal(2L, Transfer(93, "..\..\" & folder & "-escape.mpg", {}))
        Assert.False(File.Exists(Path.Combine(Install.TestRoot, "../..", folder & "-escape.mpg")))
    End Sub

    <Fact>
    Public Sub ANewerBuildOnTheServerIsWrittenBesideTheService()
        Dim written As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GaltaTo.tmp")
        Dim getNew As MethodInfo = GetType(GaltaTo.GaltaTo).GetMethod("GetNewMILEDEX", BindingFlags.Instance Or BindingFlags.NonPublic)
        Try
            ' With no GaltaTo.exe on the server yet, no .tmp is written.
            getNew.Invoke(New GaltaTo.GaltaTo(), Nothing)
            Assert.False(File.Exists(written))

            ' Any build whose file version is higher than the running one's.
            File.Copy("/usr/lib/mono/4.5/sn.exe", Path.Combine(server.Content, "GaltaTo.exe"))
            ' A larger file from an earlier update is replaced whole.
            File.WriteAllBytes(written, New Byte(1000000) {})
            ' The leftover .tmp holds 1,000,001 bytes. Equality with the server's file shows it
            ' was replaced, not overwritten in part.
            getNew.Invoke(New GaltaTo.GaltaTo(), Nothing)
            Assert.Equal(File.ReadAllBytes(Path.Combine(server.Content, "GaltaTo.exe")), File.ReadAllBytes(written))
        Finally
            File.Delete(Path.Combine(server.Content, "GaltaTo.exe"))
            File.Delete(written)
        End Try
    End Sub

    <Fact>
    Public Sub TheTestFormFetchesUpdatesTransfersAndSetsTheIcon()
        ' This key is separate from the service's icon key, so the test form's changes don't touch
        ' it.
        Const iconKey As String = "CLSID\{ac6b6ce1-dbe4-4138-98cd-d070758e5e91}\DefaultIcon"
        ' Channel 401 is enabled so the form's sync has a channel to fetch.
        dbi.CheckDalriVelChannels(401, "Music Videos", "MusicVideos.jpg", True)
        Using key As RegistryKey = Registry.ClassesRoot.CreateSubKey(iconKey)
            key.SetValue("", "test.exe,1")
        End Using
        Using form As New GaltaTo.test()
            form.Show()
            ' Finds the button anywhere in the form's control tree. Single fails if the name is
            ' missing or repeated.
            Dim click As Action(Of String) = Sub(name) CType(form.Controls.Find(name, True).Single(), Button).PerformClick()

            ' Button6 fetches the catalogue, which adds set 1.
            click("Button6")
            Assert.NotEmpty(Install.Sql(database, "SELECT FileSetID FROM FileSets WHERE FileSetID = 1"))
            click("Button1")
            Assert.True(Install.WaitFor(Function() 4L.Equals(Status(1)), 30))
            Assert.True(File.Exists(Path.Combine(Install.TestRoot, "Lorroria DalriVel", "welcome.mpg")))
            Assert.True(Install.WaitFor(Function()
                                            ' Pumping messages lets label updates queued for the
                                            ' UI thread take effect while the test waits.
                                            Application.DoEvents()
                                            Return form.Controls.Find("lblReceived", True).Single().Text = "Received: 3"
                                        End Function, 10))

            ' Button4 switches the icon to index 2, and Button5 switches it back to 1.
            click("Button4")
            Assert.Equal("test.exe,2", Install.Value(Registry.ClassesRoot, iconKey, ""))
            click("Button5")
            Assert.Equal("test.exe,1", Install.Value(Registry.ClassesRoot, iconKey, ""))
        End Using
        ' Deletes the whole CLSID key. The False argument means no error if it is already gone.
        Registry.ClassesRoot.DeleteSubKeyTree("CLSID\{ac6b6ce1-dbe4-4138-98cd-d070758e5e91}", False)
    End Sub

End Class
