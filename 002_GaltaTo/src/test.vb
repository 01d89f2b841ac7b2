''' <summary>
''' A Windows Forms test harness that drives file transfers, icon changes and server updates from
''' buttons. The FileTransfer instance created on Load is shared by the transfer buttons and the
''' timer, which polls its packet counters. Transfers take their next item from DbInterface. Icon
''' buttons set fixed values on a new IconManager before ChangeIcon. The updates button walks
''' channels, then file sets, then content files from a dsv2.ccav2 service and stores new ones
''' through DbInterface.
''' </summary>
Public Class test

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Stays Nothing until Load runs, so the timer and transfer handlers would throw a
    ''' NullReferenceException if they fired before Load.
    ''' </summary>
    Private mFT As FileTransfer

    Private Sub test_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mFT = New FileTransfer
    End Sub

    Private Sub CheckForFilesToGet()
        ' Unlike Button1_Click, this neither checks the transfer state nor assigns a temp file
        ' name before handing the item to mFT.
        Dim CurrentFile As FileTransfer.FileItem
        Dim dbi As New DbInterface

        CurrentFile = dbi.GetNextFile
        If Not CurrentFile Is Nothing Then
            mFT.CurFile = CurrentFile
            mFT.InitiateTransfer()
        End If
    End Sub

    Private Sub BeginSeq()
    End Sub

    ''' <summary>
    ''' The labels only change at each tick, so they lag the transfer by up to one timer interval.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'Return the last packet attempted, and the last packet received
        lblAttempted.Text = "Attempted: " & mFT.LastPacketAttempted.ToString
        lblReceived.Text = "Received: " & mFT.LastPacketReceived.ToString
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        mFT.StopTransfer()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'FT state should be idle.

        If mFT.FileTransferState = FileTransfer.enumFileTransferState.Transferring Then
            'Unable to start as the FT is still transfering.
            Exit Sub
        End If

        'First need to determine if any new files need to be transfered
        Dim CurrentFile As FileTransfer.FileItem
        Dim dbi As New DbInterface

        CurrentFile = dbi.GetNextFile

        If Not CurrentFile Is Nothing Then
            If CurrentFile.TempFileName = "" Then
                'Create Temp File Name if it is currently empty
                Dim modThis As System.Reflection.Module = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0)
                ' Builds the temp path from the executing module's folder plus a new GUID, e.g.
                ' C:\app\run.exe with name run.exe gives C:\app\ followed by the GUID. Replace
                ' removes every occurrence of the module name from the path, not only the trailing
                ' one.
                CurrentFile.TempFileName = modThis.FullyQualifiedName.Replace(modThis.Name, "") & System.Guid.NewGuid.ToString
                ' Saves the new name so that a later fetch of the same item reuses it rather than
                ' creating another path.
                dbi.UpdateTempFile(CurrentFile)
            End If
            mFT.CurFile = CurrentFile
            mFT.InitiateTransfer()
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim im As New IconManager
        im.MyGUID = "{ac6b6ce1-dbe4-4138-98cd-d070758e5e91}"
        im.DalriVelID = 10101
        im.TargetValue = 2
        im.ChangeIcon()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim im As New IconManager
        im.MyGUID = "{ac6b6ce1-dbe4-4138-98cd-d070758e5e91}"
        im.DalriVelID = 10101
        ' Same call as Button4 and Button7 except for TargetValue, which is 1 here and 2 there.
        im.TargetValue = 1
        im.ChangeIcon()
    End Sub


    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        GetNewUpdates()
    End Sub

    Private Sub GetNewUpdates()
        Dim ChanAr() As Integer
        Dim dbi As New DbInterface

        ' A Nothing result means no channels, and nothing is fetched.
        ChanAr = dbi.GetChannels
        If Not ChanAr Is Nothing Then
            For intCount As Integer = ChanAr.GetLowerBound(0) To ChanAr.GetUpperBound(0)
                GetFileSetByChannel(ChanAr(intCount))
            Next
        End If
    End Sub

    Private Sub GetFileSetByChannel(ByVal argChannel As Integer)
        Dim FileSetAr() As dsv2.ServerFileSet
        Dim miledex As New dsv2.ccav2
        Dim dbi As New DbInterface

        ' Both calls pass a fixed 1 as the first argument to the service.
        FileSetAr = miledex.GetFileSets(1, argChannel)
        If Not FileSetAr Is Nothing Then
            For intCount As Integer = FileSetAr.GetLowerBound(0) To FileSetAr.GetUpperBound(0)
                With FileSetAr(intCount)
                    ' Only file sets not already stored are saved, and their content files are
                    ' fetched only when that save returns True. So a set whose save failed is
                    ' retried on the next update, while an existing one is never fetched again.
                    If Not dbi.FileSetExists(.FileSetID) Then
                        If dbi.DBFileSet(FileSetAr(intCount)) Then
                            GetContentFilesByFileID(.FileSetID)
                        End If
                    End If
                End With
            Next
        End If
    End Sub
    Private Sub GetContentFilesByFileID(ByVal argFileSetID As Integer)
        Dim ContentFileAr() As dsv2.ServerContentFile
        Dim miledex As New dsv2.ccav2
        Dim dbi As New DbInterface

        ContentFileAr = miledex.GetContentFiles(1, argFileSetID)

        If Not ContentFileAr Is Nothing Then

            For intCount As Integer = ContentFileAr.GetLowerBound(0) To ContentFileAr.GetUpperBound(0)
                ' Each content file is stored under its parent file set ID.
                dbi.DBContentFile(argFileSetID, ContentFileAr(intCount))
            Next
        End If

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim im As New IconManager
        im.MyGUID = "{ac6b6ce1-dbe4-4138-98cd-d070758e5e91}"
        im.DalriVelID = 10101
        im.TargetValue = 2
        im.ChangeIcon()

    End Sub
End Class
