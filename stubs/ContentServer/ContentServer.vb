' Stand-in for the DalriVel web services (content, user info, clicks, age check, reporting) that
' the service and the player call. It serves the catalogue and the files of a content folder, and
' records every upload in record.log there, answering 1 as the real services do.
Imports System.Configuration
Imports System.Diagnostics
Imports System.Globalization
Imports System.Web.Services.Protocols

Namespace Global.ContentServer

    ''' <summary>The content folder, its catalogue and its record of uploads.</summary>
    Public Module Content

        Public Function Folder() As String
            Dim named As String = Environment.GetEnvironmentVariable("DALRIVEL_CONTENT")
            If String.IsNullOrEmpty(named) Then named = Path.Combine(Web.HttpRuntime.AppDomainAppPath, ConfigurationManager.AppSettings("ContentFolder"))
            Return named
        End Function

        ''' <summary>A file of the content folder, named with \ between folders as in the catalogue.</summary>
        Public Function FilePath(ByVal name As String) As String
            Return Path.Combine(Folder(), name.Replace("\"c, "/"c))
        End Function

        Public Function Sets() As IEnumerable(Of XElement)
            Return XDocument.Load(Path.Combine(Folder(), "catalogue.xml")).Root.Elements("set")
        End Function

        Public Function Files() As IEnumerable(Of XElement)
            Return Sets().SelectMany(Function(s) s.Elements("file"))
        End Function

        Private ReadOnly Gate As New Object

        ''' <summary>Appends one line to record.log: the call and its arguments.</summary>
        Public Function Record(ByVal method As String, ParamArray values() As Object) As Integer
            Dim line As String = method & " " & String.Join(" ", values.Select(Function(v) Convert.ToString(v, CultureInfo.InvariantCulture)))
            SyncLock Gate
                File.AppendAllText(Path.Combine(Folder(), "record.log"), line & vbLf)
            End SyncLock
            Return 1
        End Function

        ''' <summary>The lines of record.log for one call, each split into its arguments.</summary>
        Public Function Recorded(ByVal method As String) As IEnumerable(Of String())
            Dim log As String = Path.Combine(Folder(), "record.log")
            If Not File.Exists(log) Then Return New String()() {}
            Return File.ReadAllLines(log).Select(Function(l) l.Split(" "c)).Where(Function(f) f(0) = method)
        End Function

        Public Function NextSystemID() As Integer
            SyncLock Gate
                Dim counter As String = Path.Combine(Folder(), "systemid.txt")
                Dim id As Integer = If(File.Exists(counter), Integer.Parse(File.ReadAllText(counter)), 0) + 1
                File.WriteAllText(counter, id.ToString())
                Return id
            End SyncLock
        End Function

    End Module

    <Xml.Serialization.XmlType([Namespace]:="http://tempuri.org/")>
    Public Class FileBlock
        Public FileID As Long
        Public SeqNo As Long
        Public PacketSize As Long
        Public FileData As Byte()
    End Class

    <Xml.Serialization.XmlType([Namespace]:="http://tempuri.org/")>
    Public Class ServerContentFile
        Public ExpirationDate As Date
        Public FileSize As Integer
        Public AllowControls As Integer
        Public FileName As String
        Public ContentID As Integer
        Public Playorder As Integer
        Public DownloadGroupID As Integer
        Public OrderInGroup As Integer
    End Class

    <Xml.Serialization.XmlType([Namespace]:="http://tempuri.org/")>
    Public Class ServerFileSet
        Public LeaveBehindImage As String
        Public LeaveBehindURL As String
        Public FileSetID As Integer
        Public Remove As Integer
        Public GroupID As Integer
        Public Thumbnail As String
        Public SetName As String
        Public Description As String
        Public Priority As Integer
        Public ShouldUpdate As Integer
    End Class

    ''' <summary>The content service (ccav2.asmx): catalogue, files, IDs, time, updates, check-in.</summary>
    <WebService([Namespace]:="http://tempuri.org/")>
    Public Class Ccav2
        Inherits WebService

        <WebMethod()>
        Public Function GetFileSets(ByVal argSystemID As Integer, ByVal argChannelID As Integer) As ServerFileSet()
            Return Sets().Where(Function(s) CInt(s.@GroupID) = argChannelID).Select(Function(s) New ServerFileSet With {
                .FileSetID = CInt(s.@FileSetID), .GroupID = CInt(s.@GroupID), .SetName = s.@SetName, .Thumbnail = s.@Thumbnail,
                .Description = s.@Description, .Priority = CInt(s.@Priority), .ShouldUpdate = CInt(s.@ShouldUpdate),
                .Remove = CInt(s.@Remove), .LeaveBehindImage = s.@LeaveBehindImage, .LeaveBehindURL = s.@LeaveBehindURL}).ToArray()
        End Function

        <WebMethod()>
        Public Function GetContentFiles(ByVal argSystemID As Integer, ByVal argFileSetID As Integer) As ServerContentFile()
            Return Sets().Where(Function(s) CInt(s.@FileSetID) = argFileSetID).SelectMany(Function(s) s.Elements("file")).Select(Function(f) New ServerContentFile With {
                .ContentID = CInt(f.@ContentID), .FileName = f.@FileName, .Playorder = CInt(f.@Playorder), .AllowControls = CInt(f.@AllowControls),
                .DownloadGroupID = CInt(f.@DownloadGroupID), .OrderInGroup = CInt(f.@OrderInGroup),
                .ExpirationDate = Date.Parse(f.@ExpirationDate, CultureInfo.InvariantCulture), .FileSize = CInt(New FileInfo(FilePath(f.@FileName)).Length)}).ToArray()
        End Function

        ''' <summary>Block argPSeq (counted from 1) of argPSize bytes of the file; a short block is the last.</summary>
        <WebMethod()>
        Public Function GetFileBlock(ByVal argSystemID As Integer, ByVal argFileID As Integer, ByVal argPSeq As Long, ByVal argPSize As Long) As FileBlock
            Dim entry As XElement = Files().First(Function(f) CInt(f.@ContentID) = argFileID)
            Dim data(CInt(argPSize) - 1) As Byte
            Dim count As Integer
            Using stream As FileStream = File.OpenRead(FilePath(entry.@FileName))
                stream.Seek((argPSeq - 1) * argPSize, SeekOrigin.Begin)
                Do
                    Dim read As Integer = stream.Read(data, count, data.Length - count)
                    If read = 0 Then Exit Do
                    count += read
                Loop While count < data.Length
            End Using
            Array.Resize(data, count)
            Return New FileBlock With {.FileID = argFileID, .SeqNo = argPSeq, .PacketSize = count, .FileData = data}
        End Function

        <WebMethod()>
        Public Function GetSystemID(ByVal argDSID As Integer) As Integer
            Dim id As Integer = NextSystemID()
            Record("GetSystemID", argDSID, id)
            Return id
        End Function

        <WebMethod()>
        Public Function GetServerTime() As Date
            Return Date.Now
        End Function

        ''' <summary>The build GaltaTo.exe in the content folder, when it is newer than the caller's.</summary>
        <WebMethod()>
        Public Function GetNewMILEDEX(ByVal argInboundVersion As String, ByVal argSystemID As Integer) As FileBlock
            Dim build As String = Path.Combine(Folder(), "GaltaTo.exe")
            Dim caller As Version = Nothing
            If Not Version.TryParse(argInboundVersion, caller) Then caller = New Version(0, 0)
            If File.Exists(build) AndAlso New Version(FileVersionInfo.GetVersionInfo(build).FileVersion) > caller Then
                Dim data As Byte() = File.ReadAllBytes(build)
                Return New FileBlock With {.SeqNo = 1, .PacketSize = data.Length, .FileData = data}
            End If
            Return New FileBlock With {.SeqNo = 1, .PacketSize = 0, .FileData = New Byte() {}}
        End Function

        <WebMethod()>
        Public Function MILEDEXCheckInWithServer(ByVal argInboundVersion As String, ByVal argSystemID As Integer) As Integer
            Return Record("MILEDEXCheckInWithServer", argInboundVersion, argSystemID)
        End Function

        <WebMethod()>
        Public Function UploadClicks(ByVal argSystemid As Integer, ByVal argDalriVelID As Integer, ByVal argFileSetID As Integer, ByVal argClickDate As Date, ByVal argClickID As Integer, ByVal argFileID As Integer) As Integer
            Return Record("UploadClicks", argSystemid, argDalriVelID, argFileSetID, argClickDate.ToString("s"), argClickID, argFileID)
        End Function

        <WebMethod()>
        Public Function UploadErrors(ByVal argSystemid As Integer, ByVal argDalriVelID As Integer, ByVal argErrorText As Integer, ByVal argErrorDate As Date, ByVal argErrorID As Integer) As Integer
            Return Record("UploadErrors", argSystemid, argDalriVelID, argErrorText, argErrorDate.ToString("s"), argErrorID)
        End Function
    End Class

    ''' <summary>The user-info service (userinfo.asmx): registration answers from the service.</summary>
    <WebService([Namespace]:="http://tempuri.org/userinfo/UserInfo")>
    Public Class UserInfo
        Inherits WebService

        <WebMethod(), SoapDocumentMethod("http://tempuri.org/userinfo/UserInfo/UploadUserInfo")>
        Public Function UploadUserInfo(ByVal argDalriVelID As Integer, ByVal argQuestionID As Integer, ByVal argValue As String, ByVal argSystemID As Integer) As Integer
            Return Record("UploadUserInfo", argDalriVelID, argQuestionID, argValue, argSystemID)
        End Function
    End Class

    ''' <summary>The clicks service (uploadclicks.asmx).</summary>
    <WebService([Namespace]:="http://tempuri.org/UpLoadClicks/UploadClicks")>
    Public Class UploadClicks
        Inherits WebService

        <WebMethod(MessageName:="UploadClicks"), SoapDocumentMethod("http://tempuri.org/UpLoadClicks/UploadClicks/UploadClicks")>
        Public Function Upload(ByVal argSystemid As Integer, ByVal argDalriVelID As Integer, ByVal argFileSetID As Integer, ByVal argClickDate As Date, ByVal argClickID As Integer, ByVal argFileID As Integer) As Integer
            Return New Ccav2().UploadClicks(argSystemid, argDalriVelID, argFileSetID, argClickDate, argClickID, argFileID)
        End Function
    End Class

    ''' <summary>
    ''' The reporting and age-check service (JaldeLia.asmx, on both hosts). The age is worked out
    ''' from the birth month and year answered for that DalriVel ID (questions 2 and 3), by either
    ''' upload; 0 while none is known.
    ''' </summary>
    <WebService([Namespace]:="http://tempuri.org/JaldeLia/JaldeLia")>
    Public Class JaldeLia
        Inherits WebService

        <WebMethod(), SoapDocumentMethod("http://tempuri.org/JaldeLia/JaldeLia/InsertUserInfo")>
        Public Function InsertUserInfo(ByVal argDalriVelID As Integer, ByVal argQuestionID As Integer, ByVal argSystemID As Integer, ByVal argValue As Integer) As Integer
            Return Record("InsertUserInfo", argDalriVelID, argQuestionID, argSystemID, argValue)
        End Function

        <WebMethod(), SoapDocumentMethod("http://tempuri.org/JaldeLia/JaldeLia/VerifyAge")>
        Public Function VerifyAge(ByVal argDalriVelID As Integer, ByVal argSystemID As Integer) As Integer
            Dim answers As New Dictionary(Of Integer, Integer)
            For Each f As String() In Recorded("UploadUserInfo")
                If f(1) = argDalriVelID.ToString() Then answers(CInt(f(2))) = CInt(f(3))
            Next
            For Each f As String() In Recorded("InsertUserInfo")
                If f(1) = argDalriVelID.ToString() Then answers(CInt(f(2))) = CInt(f(4))
            Next
            If Not answers.ContainsKey(3) Then Return 0
            Dim born As New Date(answers(3), If(answers.ContainsKey(2), answers(2), 1), 1)
            Dim age As Integer = Date.Today.Year - born.Year
            If Date.Today < born.AddYears(age) Then age -= 1
            Return age
        End Function
    End Class

End Namespace
