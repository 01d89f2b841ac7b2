Imports Microsoft.Win32

''' <summary>
''' The age check and the edit-channels dialog: DraleZa's ucMediaPlayer hosted as frmMaster hosts it,
''' with the server stand-in answering the age check.
''' </summary>
<Collection("Server")>
Public Class PlayerServerTests

    Private Const UserKey As String = "Software\DalriVel\44444"
    Private ReadOnly database As String = Install.ServiceDatabase()
    Private ReadOnly startup As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly connection As String = Install.PlayerConnection(startup)

    ''' <summary>
    ''' The parameter makes xUnit create the shared server fixture before these tests run; the
    ''' constructor itself does nothing with it.
    ''' </summary>
    Public Sub New(ByVal server As ServerFixture)
    End Sub

    <Fact>
    Public Sub TheAgeIsCheckedWithTheServerAndKept()
        ' MA 0 means no age is kept yet, so showing the player runs the check.
        Dim restore As New List(Of Action) From {
            Install.SetValue(Registry.LocalMachine, "Software\DalriVel", "AccumValue", "7"),
            Install.SetValue(Registry.CurrentUser, UserKey, "Registered", 1),
            Install.SetValue(Registry.CurrentUser, UserKey, "MA", 0)}
        Try
            ' The birth year and month that registration uploaded through the service.
            Dim upload As New GaltaTo.userinfo.UserInfo()
            ' The year and the month are uploaded as separate answers under different question
            ' numbers.
            upload.UploadUserInfo(44444, 3, "1990", 7)
            upload.UploadUserInfo(44444, 2, "6", 7)
            Using host As New Form()
                ' Showing the host on screen makes the player run the age check; the form is
                ' disposed right after.
                host.Controls.Add(Install.NewPlayer(startup))
                host.Show()
            End Using
            ' The month is June: in year Y the age is Y-1990 from June 1 onward and Y-1991 before
            ' it.
            Dim age As Integer = Date.Today.Year - 1990 - If(Date.Today < New Date(Date.Today.Year, 6, 1), 1, 0)
            Assert.Equal(age, Install.Value(Registry.CurrentUser, UserKey, "MA"))
        Finally
            restore.ForEach(Sub(r) r())
        End Try
    End Sub

    <Fact>
    Public Sub TheChannelDialogListsTheChannelsAndSavesTheChoice()
        ' Group 301 lies outside 401 to 498, so the dialog should leave it out.
        Install.Sql(database, "INSERT INTO FileGroups (GroupID, GroupName, enabled, SortOrder) VALUES (401, 'Music Videos', 1, 1), (402, 'Studio', 0, 2), (301, 'Elsewhere', 1, 3)")
        Dim restore As New List(Of Action) From {Install.SetValue(Registry.CurrentUser, UserKey, "Registered", 1), Install.SetValue(Registry.CurrentUser, UserKey, "MA", 30)}
        Using host As New Form()
            Dim player As DraleZa.ucMediaPlayer = Install.NewPlayer(startup)
            host.Controls.Add(player)
            host.Show()
            Using dialog As New DraleZa.frmChannels(connection, 401, 498, Color.Black, Color.White) With {.TargetMediaPlayer = player}
                dialog.Show()
                Dim boxes As List(Of CheckBox) = Install.AllControls(dialog).OfType(Of CheckBox)().ToList()
                ' Only 401 and 402 are listed, in SortOrder.
                Assert.Equal({"Music Videos", "Studio"}, boxes.Select(Function(b) b.Text))
                Assert.Equal({True, False}, boxes.Select(Function(b) b.Checked))
                boxes(0).Checked = False
                boxes(1).Checked = True
                Install.AllControls(dialog).OfType(Of Button)().First(Function(b) b.Name = "cmdSet").PerformClick()
            End Using
        End Using
        restore.ForEach(Sub(r) r())
        ' In GroupID order, 301 stays 1 untouched, 401 becomes 0 and 402 becomes 1.
        Assert.Equal(New Object() {1L, 0L, 1L}, Install.Sql(database, "SELECT enabled FROM FileGroups ORDER BY GroupID").ToArray())
    End Sub

End Class
