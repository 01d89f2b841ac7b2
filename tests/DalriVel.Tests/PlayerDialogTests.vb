Imports Microsoft.Win32

''' <summary>The options dialog and the player's own channel dialog, shown and used.</summary>
Public Class PlayerDialogTests

    Private ReadOnly database As String = Install.ServiceDatabase()
    ''' <summary>
    ''' The player's connection string is built from its folder under the test root.
    ''' </summary>
    Private ReadOnly connection As String = Install.PlayerConnection(Install.TestRoot & "/Lorroria DalriVel")

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal test As Func(Of T, Boolean)) As T
        ' Searches every nested control of the form and returns the first match; it throws if
        ' nothing matches.
        Return Install.AllControls(form).OfType(Of T)().First(test)
    End Function

    <Fact>
    Public Sub TheAudioAlertBoxReadsAndWritesAlertEnabled()
        ' SetValue returns an action that puts the earlier value back; the Finally block calls it.
        Dim restore As Action = Install.SetValue(Registry.CurrentUser, "Software\DalriVel\44444", "AlertEnabled", 0)
        Try
            Using options As New DraleZa.frmOptions(connection, 401, 498, Color.Black, Color.White, 44444)
                options.Show()
                Dim alert As CheckBox = Find(Of CheckBox)(options, Function(c) c.Text = "Audio Alert")
                ' The box starts unchecked because AlertEnabled was set to 0 above.
                Assert.False(alert.Checked)
                alert.Checked = True
                Find(Of Button)(options, Function(b) b.Name = "cmdSet").PerformClick()
            End Using
            ' The value is read after the dialog is disposed, so cmdSet must have written it
            ' before the form closed.
            Assert.Equal(1, Install.Value(Registry.CurrentUser, "Software\DalriVel\44444", "AlertEnabled"))
        Finally
            restore()
        End Try
    End Sub

    <Fact>
    Public Sub ThePlayersChannelDialogShowsAndSavesItsSixChannels()
        ' Six groups, three above 300 and three below, one for each of the dialog's boxes; enabled
        ' 1,0,0,1,0,0 is what the boxes should show at first.
        Install.Sql(database, "INSERT INTO FileGroups (GroupID, GroupName, enabled) VALUES (301, 'a', 1), (302, 'b', 0), (303, 'c', 0), (206, 'd', 1), (207, 'e', 0), (208, 'f', 0)")
        ' frmChannels takes no connection argument, so its Globals.gConnectionString is set by
        ' reflection before the dialog is built.
        GetType(LorraNor.frmChannels).Assembly.GetType("LorraNor.Globals").GetField("gConnectionString").SetValue(Nothing, connection)
        Using dialog As New LorraNor.frmChannels()
            dialog.Show()
            Dim box As Func(Of Integer, CheckBox) = Function(i) Find(Of CheckBox)(dialog, Function(c) c.Name = "chkChannel" & i)
            Assert.Equal({True, False, False, True, False, False}, Enumerable.Range(1, 6).Select(Function(i) box(i).Checked))
            box(2).Checked = True
            box(4).Checked = False
            box(6).Checked = True
            ' The boxes now read T,T,F,F,F,T for 301,302,303,206,207,208, so enabled should be
            ' 1,1,0,0,0,1; the ORDER BY below puts the three groups above 300 first to match.
            Find(Of Button)(dialog, Function(b) b.Name = "cmdSet").PerformClick()
        End Using
        ' In the boxes' order: 301, 302, 303, 206, 207, 208.
        Assert.Equal(New Object() {1L, 1L, 0L, 0L, 0L, 1L}, Install.Sql(database, "SELECT enabled FROM FileGroups WHERE GroupID IN (301, 302, 303, 206, 207, 208) ORDER BY GroupID < 300, GroupID").ToArray())
    End Sub

    <Fact>
    Public Sub RegistrationStoresTheAnswersForUploadAndMarksTheUserRegistered()
        ' Registered starts at 0 so the test can see the submit set it to 1.
        Dim restore As New List(Of Action) From {
            Install.SetValue(Registry.LocalMachine, "Software\DalriVel", "AccumValue", "7"),
            Install.SetValue(Registry.CurrentUser, "Software\DalriVel\44444", "Registered", 0)}
        Try
            ' The registration form gets a player as its CallingControl, as it would have when the
            ' player opens it.
            Using player As DraleZa.ucMediaPlayer = Install.NewPlayer(AppDomain.CurrentDomain.BaseDirectory),
                  registration As New DraleZa.frmUserInfo(44444) With {.CallingControl = player}
                registration.Show()
                Find(Of RadioButton)(registration, Function(r) r.Name = "RadioFemale").Checked = True
                Find(Of ComboBox)(registration, Function(c) c.Name = "cmbMonth").SelectedIndex = 5
                Dim year As ComboBox = Find(Of ComboBox)(registration, Function(c) c.Name = "cmbYear")
                ' The year is picked by the item's text, so the match works whatever type the
                ' combo's items are.
                year.SelectedItem = year.Items.Cast(Of Object)().First(Function(y) y.ToString() = "1990")
                Find(Of Button)(registration, Function(b) b.Name = "butSubmit").PerformClick()
            End Using
            ' Female is answer 1; months count from 1.
            Assert.Equal(New Object() {"1", "6", "1990"}, Install.Sql(database, "SELECT [Value] FROM USERINFO WHERE DalriVelID = 44444 AND Uploaded = 0 ORDER BY QuestionID").ToArray())
            Assert.Equal(1, Install.Value(Registry.CurrentUser, "Software\DalriVel\44444", "Registered"))
        Finally
            ' Both registry values are restored even when an assertion fails.
            restore.ForEach(Sub(r) r())
        End Try
    End Sub

    <Fact>
    Public Sub TheLibrarysOtherScreensOpen()
        Using host As New Form()
            Dim archive As New DraleZa.ucVideoArchive(connection), survey As New DraleZa.ucSurvey(connection), web As New DraleZa.ucWebBrowser()
            host.Controls.AddRange({archive, survey, web})
            host.Show()
            Dim tree As TreeView = Install.AllControls(archive).OfType(Of TreeView)().Single()
            ' The archive's tree has one root, Dana, whose children are PAT, PAT1 and PAT2.
            Assert.Equal({"Dana", "PAT", "PAT1", "PAT2"}, {tree.Nodes(0).Text}.Concat(tree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text)))
            Assert.Contains(Install.AllControls(survey), Function(c) c.Text = "DalriVel Survey")
            Assert.Single(Install.AllControls(web).OfType(Of AxSHDocVw.AxWebBrowser)())
        End Using
        ' Each form is built without arguments, shown, checked for visibility and disposed by
        ' Using.
        For Each screen As Form In {New DraleZa.frmPassword(), New DraleZa.Videos(), New DraleZa.SendtoFriend()}
            Using screen
                screen.Show()
                Assert.True(screen.Visible)
            End Using
        Next
    End Sub

End Class
