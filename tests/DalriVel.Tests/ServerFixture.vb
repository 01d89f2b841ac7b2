''' <summary>
''' The web-service stand-in, started by the test run (stubs/ContentServer/server.sh) on a content
''' folder of its own: the shipped sample catalogue, with the sets the tests add.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    ''' <summary>
    ''' A new temp folder for each fixture, so each run's server starts from its own copy of the
    ''' content.
    ''' </summary>
    Public ReadOnly Content As String = Path.Combine(Path.GetTempPath(), "dalrivel-content-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly script As String = Path.Combine(Install.TestRoot, "../../stubs/ContentServer/server.sh")

    Public Sub New()
        Dim shipped As String = Path.Combine(Install.TestRoot, "../../out/server/content")
        ' record.log and systemid.txt are skipped, so the copy starts with no recorded uploads and
        ' no system id.
        For Each source As String In Directory.GetFiles(shipped, "*", SearchOption.AllDirectories).Where(Function(f) Not {"record.log", "systemid.txt"}.Contains(Path.GetFileName(f)))
            ' Substring drops the shipped path and its separator, leaving the path relative to the
            ' shipped folder.
            Dim target As String = Path.Combine(Content, source.Substring(shipped.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(source, target)
        Next
        ' Starts the server on the copied folder; Run throws if the script fails.
        Run("start """ & Content & """")
    End Sub

    Private Sub Run(ByVal arguments As String)
        Using p As Process = Process.Start(New ProcessStartInfo("bash", """" & script & """ " & arguments) With {.UseShellExecute = False})
            p.WaitForExit()
            ' A failed start or stop throws, so the fixture fails rather than leaving tests with
            ' no server.
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("server.sh " & arguments & " failed")
        End Using
    End Sub

    ''' <summary>Adds a file to the content folder and a set holding it to the catalogue.</summary>
    Public Sub AddSet(ByVal fileSetID As Integer, ByVal groupID As Integer, ByVal contentID As Integer, ByVal fileName As String, ByVal size As Integer, Optional ByVal expires As String = "2099-01-01")
        ' Backslashes become forward slashes for the path on disk, while the catalogue keeps the
        ' name as given.
        Dim file As String = Path.Combine(Content, fileName.Replace("\"c, "/"c))
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' The file holds size bytes cycling 0 to 250, so its length and content are predictable.
        IO.File.WriteAllBytes(file, Enumerable.Range(0, size).Select(Function(i) CByte(i Mod 251)).ToArray())
        Dim catalogue As XDocument = XDocument.Load(Path.Combine(Content, "catalogue.xml"))
        ' The new set is appended to the catalogue's root, with its one file's OrderInGroup equal
        ' to its ContentID.
        catalogue.Root.Add(<set FileSetID=<%= fileSetID %> GroupID=<%= groupID %> SetName=<%= "Set " & fileSetID %> Thumbnail="t.jpg" Description="" Priority="1" ShouldUpdate="1" Remove="0" LeaveBehindImage="NONE" LeaveBehindURL="NONE">
                               <file ContentID=<%= contentID %> FileName=<%= fileName %> Playorder="1" AllowControls="1" DownloadGroupID="1" OrderInGroup=<%= contentID %> ExpirationDate=<%= expires %>/>
                           </set>)
        catalogue.Save(Path.Combine(Content, "catalogue.xml"))
    End Sub

    ''' <summary>The uploads the server recorded for one web method, each split into its arguments.</summary>
    Public Function Recorded(ByVal method As String) As List(Of String())
        Dim log As String = Path.Combine(Content, "record.log")
        ' Before any upload the log does not exist, and an empty list is returned.
        If Not File.Exists(log) Then Return New List(Of String())
        ' Each line is split on spaces, and the first field names the web method.
        Return File.ReadAllLines(log).Select(Function(l) l.Split(" "c)).Where(Function(f) f(0) = method).ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is stopped before its content folder is deleted.
        Run("stop")
        Directory.Delete(Content, True)
    End Sub
End Class

''' <summary>
''' Binds ServerFixture to the "Server" collection: one server is shared by every class marked with
''' that collection, and tests in it do not run in parallel.
''' </summary>
<CollectionDefinition("Server")>
Public Class ServerCollection
    Implements ICollectionFixture(Of ServerFixture)
End Class
