Imports System.Reflection

''' <summary>
''' The channel dialogs' SQL (DraleZa's and LorraNor's frmChannels), through their own methods, on
''' the service's database: the pending count, the enabled flags, and expiring and re-requesting
''' content by the channels chosen.
''' </summary>
Public Class ChannelDialogTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts from a fresh service database
    ''' with its start-up maintenance already run.
    ''' </summary>
    Private ReadOnly database As String = Install.ServiceDatabase()
    ''' <summary>
    ''' The program folder sits beside binex under TestRoot, so the "\..\binex\dalrivelEX.dsd" of
    ''' this Jet string names the same file as database.
    ''' </summary>
    Private ReadOnly connection As String = Install.PlayerConnection(Install.TestRoot & "/Lorroria DalriVel")

    Public Sub New()
        ' Channel 401 will be turned off and 402 on. File 14 is in a set of each; 13 was expired.
        Install.Sql(database, "INSERT INTO FileGroups (GroupID, GroupName, enabled) VALUES (401, 'Music Videos', 1), (402, 'Studio', 0)")
        Install.Sql(database, "INSERT INTO FileSets (FileSetID, GroupID, Name) VALUES (1, 401, 'one'), (2, 402, 'two')")
        Install.Sql(database, "INSERT INTO ContentFiles (FileID, FileName, Status) VALUES (11, 'a', 0), (12, 'b', 0), (13, 'c', 11), (14, 'd', 0), (15, 'e', 4)")
        Install.Sql(database, "INSERT INTO ContentLink (FileSetID, ContentFileID, PlayOrder) VALUES (1, 11, 1), (1, 14, 2), (2, 12, 1), (2, 13, 2), (2, 14, 3), (2, 15, 4)")
    End Sub

    ''' <summary>
    ''' Calls a non-public instance method by name, since the dialogs' SQL methods are not public.
    ''' </summary>
    Private Shared Function Invoke(ByVal dialog As Form, ByVal name As String, ParamArray args() As Object) As Object
        Return dialog.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dialog, args)
    End Function

    Private Function Statuses() As Object()
        ' Mono.Data.Sqlite returns integer columns as Int64, hence the Long literals in the
        ' expected arrays, and ordering by FileID lists files 11 to 15 in turn.
        Return Install.Sql(database, "SELECT Status FROM ContentFiles ORDER BY FileID").ToArray()
    End Function

    <Fact>
    Public Sub TheEditChannelsDialogExpiresWhatNoChosenChannelNeeds()
        Using dialog As New DraleZa.frmChannels(connection, 401, 498, Color.Black, Color.White)
            ' Files 11 and 14 are in channel 401's set with status 0, so two are pending.
            Assert.Equal(2, Invoke(dialog, "CheckForPendingDownloads", 401))
            Invoke(dialog, "SetChannel", 401, 0)
            Invoke(dialog, "SetChannel", 402, 1)
            Assert.False(CBool(Invoke(dialog, "CheckChannel", 401)))
            Assert.True(CBool(Invoke(dialog, "CheckChannel", 402)))

            Invoke(dialog, "ExpireNonselectedContent")
            ' Only file 11 changes to 11: file 14 is also in chosen channel 402, 13 already held
            ' 11, and file 15's status 4 is left alone.
            Assert.Equal(New Object() {11L, 0L, 11L, 0L, 4L}, Statuses())
            Invoke(dialog, "UnExpireSelectedContent")
            ' File 13, in chosen channel 402, goes from 11 back to 0, while file 11, only in
            ' channel 401, stays at 11.
            Assert.Equal(New Object() {11L, 0L, 0L, 0L, 4L}, Statuses())
        End Using
    End Sub

    <Fact>
    Public Sub TheEditChannelsDialogSavesNoFlagsWhenNoChannelIsChosen()
        Using dialog As New DraleZa.frmChannels(connection, 401, 498, Color.Black, Color.White)
            dialog.Show()
            For Each box As CheckBox In Install.AllControls(dialog).OfType(Of CheckBox)()
                box.Checked = False
            Next
            ' The message that refuses the choice is answered with its OK button.
            Dim answer As New Windows.Forms.Timer With {.Interval = 200}
            ' PerformClick on cmdSet does not return while the modal message is up, but this timer
            ' still ticks in that message's own loop and clicks its OK button.
            AddHandler answer.Tick, Sub()
                                        For Each shown As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                            Install.AllControls(shown).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                        Next
                                    End Sub
            answer.Start()
            Install.AllControls(dialog).OfType(Of Button)().First(Function(b) b.Name = "cmdSet").PerformClick()
            answer.Dispose()
        End Using
        ' With every box cleared, both flags keep their seeded values of 1 and 0.
        Assert.Equal(New Object() {1L, 0L}, Install.Sql(database, "SELECT enabled FROM FileGroups WHERE GroupID IN (401, 402) ORDER BY GroupID").ToArray())
    End Sub

    <Fact>
    Public Sub ThePlayersChannelDialogWritesFlagsAndExpiresContent()
        ' This dialog takes no connection argument, so its Globals field is pointed at the test
        ' database before the dialog is made and its methods are called.
        GetType(LorraNor.frmChannels).Assembly.GetType("LorraNor.Globals").GetField("gConnectionString").SetValue(Nothing, connection)
        Using dialog As New LorraNor.frmChannels()
            ' Files 12 and 14 wait for download in channel 402.
            Assert.Equal(2, Invoke(dialog, "CheckForPendingDownloads", 402))
            Invoke(dialog, "SetChannel", 401, 0)
            Invoke(dialog, "SetChannel", 402, 1)
            Assert.False(CBool(Invoke(dialog, "CheckChannel", 401)))

            Invoke(dialog, "ExpireNonselectedContent")
            ' The same statuses result as with DraleZa's dialog for the same choice of channels.
            Assert.Equal(New Object() {11L, 0L, 11L, 0L, 4L}, Statuses())
        End Using
    End Sub

End Class
