' Lets the user pick which channel groups stay enabled, then updates the database and the media
' player's menu. The constructor stores the connection string, group ID range and colors before
' the form loads. Load reads every FileGroups row in that range and adds a checkbox per group,
' tagged with its GroupID and checked when enabled is nonzero. Clicking cmdSet warns about pending
' files in unchecked groups, writes each box back to FileGroups.enabled, expires and restores
' content to match, and has TargetMediaPlayer rebuild its menu.
Imports System.Data.OleDb
Public Class frmChannels

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Inclusive upper bound of the GroupID range listed by Load; mvarmingroupid is the lower
    ''' bound.
    ''' </summary>
    Private mvarmaxgroupid As Integer
    Private mvarmingroupid As Integer
    Private mvarMPBackColor As System.Drawing.Color
    Private mvarTextColor As System.Drawing.Color
    ''' <summary>
    ''' Media player whose menu is rebuilt after a save; it must be assigned before cmdSet is
    ''' clicked.
    ''' </summary>
    Private mvarTargetMediaPlayer As ucMediaPlayer
    Private FileGroups() As FileGroup
    Private mvarConnectionString As String

    ''' <summary>
    ''' Holds every channel checkbox made in Load, in SORTORDER. Both loops in cmdSet_Click walk it
    ''' and read each GroupID from Tag.
    ''' </summary>
    Private collectionofcb As New Collection


    ''' <summary>
    ''' Properties are assigned before InitializeComponent so they are in place when Load runs; Load
    ''' applies MPBackColor to the form and TextColor to each checkbox.
    ''' </summary>
    Public Sub New(ByVal argconnectionstring As String, ByVal argmingroupid As Integer, ByVal argmaxgroupid As Integer, _
        ByVal argBackColor As System.Drawing.Color, _
        ByVal argTextColor As System.Drawing.Color)
        MyBase.New()
        mingroupid = argmingroupid
        maxgroupid = argmaxgroupid
        MPBackColor = argBackColor
        ConnectionString = argconnectionstring
        TextColor = argTextColor
        InitializeComponent()

    End Sub

    Public Property TargetMediaPlayer() As ucMediaPlayer
        Get

            Return mvarTargetMediaPlayer

        End Get
        Set(ByVal Val As ucMediaPlayer)

            mvarTargetMediaPlayer = Val

        End Set
    End Property

    Public Property ConnectionString() As String
        Get

            Return mvarConnectionString

        End Get
        Set(ByVal Val As String)

            mvarConnectionString = Val

        End Set
    End Property

    Public Property MPBackColor() As System.Drawing.Color

        Get

            Return mvarMPBackColor

        End Get
        Set(ByVal Val As System.Drawing.Color)

            mvarMPBackColor = Val

        End Set
    End Property


    Public Property TextColor() As System.Drawing.Color

        Get

            Return mvarTextColor

        End Get
        Set(ByVal Val As System.Drawing.Color)

            mvarTextColor = Val

        End Set
    End Property

    Public Property maxgroupid() As Integer

        Get

            Return mvarmaxgroupid

        End Get
        Set(ByVal Val As Integer)

            mvarmaxgroupid = Val

        End Set
    End Property

    Public Property mingroupid() As Integer

        Get

            Return mvarmingroupid

        End Get
        Set(ByVal Val As Integer)

            mvarmingroupid = Val

        End Set
    End Property

    ''' <summary>
    ''' Saves the checkbox choices. Nothing is written if no box is checked or if the user declines
    ''' either confirmation, and in those cases the form stays open.
    ''' </summary>
    Private Sub cmdSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSet.Click

        Dim selectedchannelcount As Integer
        Dim notselectedchannelnames As String
        Dim pendingfiles As Integer
        Dim grp As System.Windows.Forms.CheckBox
        Dim remainingchannels As Integer

        For Each grp In collectionofcb
            If grp.Checked Then
                selectedchannelcount = selectedchannelcount + 1
            Else
                ' Only unchecked groups are queried, since those are the ones whose pending files
                ' would be expired.
                pendingfiles = CheckForPendingDownloads(grp.Tag)
                If pendingfiles > 0 Then
                    remainingchannels = remainingchannels + 1
                    ' Builds one line per such group, e.g. "Channel: News has 3 Files Pending",
                    ' and the list is shown in both prompts below.
                    notselectedchannelnames = notselectedchannelnames & "Channel: " & grp.Text & " has " & pendingfiles.ToString & " Files Pending" & vbCrLf
                End If

            End If
        Next

        If selectedchannelcount = 0 Then
            If MsgBox("You must select at least one channel." & vbCrLf & vbCrLf, MsgBoxStyle.OkOnly, "Select Channels") = MsgBoxResult.Ok Then
                Me.Enabled = True
                Return
            End If

        End If


        ' Removing channels that have pending files needs two Yes answers in a row; No on either
        ' leaves the database untouched.
        If remainingchannels > 0 Then
            If MsgBox("You have pending content on channels you have not selected.  Are you sure you would like to remove these channels?" & vbCrLf & vbCrLf & notselectedchannelnames & vbCrLf & vbCrLf & "Click YES to remove these deliveries.", MsgBoxStyle.YesNo, "Pending Content Alert") <> MsgBoxResult.Yes Then
                Me.Enabled = True
                Return
            Else
                If MsgBox("Are you sure you would like to remove these channels?" & vbCrLf & vbCrLf & notselectedchannelnames & vbCrLf & vbCrLf & "Click YES to remove these deliveries.", MsgBoxStyle.YesNo, "Pending Content Alert") <> MsgBoxResult.Yes Then
                    Me.Enabled = True
                    Return
                End If

            End If
        End If

        ' The choice stands now. This writes 1 for a checked box and 0 otherwise. Load treats
        ' any nonzero enabled value as checked.
        For Each grp In collectionofcb
            SetChannel(grp.Tag, IIf(grp.Checked = True, 1, 0))
        Next

        ' Both updates select rows by FileGroups.enabled, so they run only after every SetChannel
        ' call has stored the new values.
        ExpireNonselectedContent()
        UnExpireSelectedContent()
        ' The menu is rebuilt from the updated database before the form closes.
        TargetMediaPlayer.ReloadMediaMenu()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Counts content links in group argChannel whose file has Status 0 and whose PlayOrder is
    ''' nonzero. The query groups by GroupID and filters with HAVING, so a group with no such links
    ''' returns no row and the method returns 0. A file linked twice in the group counts twice, and
    ''' database errors are not caught here.
    ''' </summary>
    Private Function CheckForPendingDownloads(ByVal argChannel As Integer) As Integer
        Dim strConnectionString As String
        Dim pendingcount As Integer
        Dim sqlGroups As OleDbCommand
        Dim drGroups As OleDbDataReader
        strConnectionString = ConnectionString

        Dim fGroupCon As New OleDbConnection(strConnectionString)
        fGroupCon.Open()
        Dim fGroupsSQL As String = "SELECT Count(ContentLink.FileSetID) AS fCount"
        fGroupsSQL = fGroupsSQL & " FROM (Filesets INNER JOIN ContentLink ON Filesets.FileSetID = ContentLink.FileSetID) INNER JOIN ContentFiles ON ContentLink.ContentFileID = ContentFiles.FileID"
        fGroupsSQL = fGroupsSQL & " WHERE(((ContentFiles.Status) = 0)) and ((ContentLink.PlayOrder)<>0)"
        fGroupsSQL = fGroupsSQL & " GROUP BY Filesets.GroupID"
        fGroupsSQL = fGroupsSQL & " HAVING(((Filesets.GroupID) = " & argChannel.ToString & "))"
        sqlGroups = New OleDbCommand(fGroupsSQL, fGroupCon)
        drGroups = sqlGroups.ExecuteReader
        If drGroups.Read() = True Then

            pendingcount = drGroups.GetInt32(drGroups.GetOrdinal("fCount"))
        Else
            pendingcount = 0
        End If
        drGroups.Close()
        fGroupCon.Close()
        Return pendingcount

    End Function

    ''' <summary>
    ''' Returns True only when the group's row exists and its enabled value is nonzero; a missing
    ''' row or any error, including a failed connection, gives False.
    ''' </summary>
    Private Function CheckChannel(ByVal argGroup As Integer) As Boolean
        Dim strConnectionString As String

        Dim sqlGroups As OleDbCommand
        Dim drGroups As OleDbDataReader
        strConnectionString = ConnectionString
        Dim fGroupsSQL As String
        Try
            Dim fGroupCon As New OleDbConnection(strConnectionString)
            fGroupCon.Open()
            fGroupsSQL = "SELECT enabled from FileGroups where GroupID = " & argGroup.ToString
            sqlGroups = New OleDbCommand(fGroupsSQL, fGroupCon)
            drGroups = sqlGroups.ExecuteReader
            If drGroups.Read() = True Then

                If drGroups.GetInt32(drGroups.GetOrdinal("Enabled")) <> 0 Then
                    CheckChannel = True
                Else
                    CheckChannel = False
                End If
            Else
                CheckChannel = False
            End If
            drGroups.Close()
            fGroupCon.Close()

        Catch

            Return False
        End Try
    End Function
    Private Sub frmChannels_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = 300
        Me.BackColor = MPBackColor
        Try
            Me.picSelectChannels.Image = New System.Drawing.Bitmap(Application.StartupPath & "/images/picSelectChannels.jpg")
        Catch ex As Exception
            Me.picSelectChannels.Visible = False
        End Try

        Me.picSelectChannels.Top = 0

        Me.picSelectChannels.Left = 0
        Me.picSelectChannels.Width = 215

        ' Centers the button on the 300-pixel form; a 75-wide button, for example, gets Left 150 -
        ' 37 = 113.
        Me.cmdSet.Left = Int(Me.Width / 2) - Int(Me.cmdSet.Width / 2)
        Dim i As Integer
        Dim twobeginpoint As Integer
        Dim twobeginpoint2 As Integer
        Dim SQL As String
        Dim strConnectionString As String
        Dim MyCon As OleDbConnection
        twobeginpoint = 0
        twobeginpoint2 = 0
        i = 0
        strConnectionString = mvarConnectionString
        Try
            MyCon = New OleDbConnection(strConnectionString)
            SQL = "SELECT * from FileGroups where groupid >=" & mvarmingroupid.ToString & " and groupid <= " & mvarmaxgroupid.ToString & " ORDER BY SORTORDER"

            Dim Cmd As OleDbCommand

            Cmd = New OleDbCommand(SQL, MyCon)
            Dim dr As OleDbDataReader

            MyCon.Open()
            dr = Cmd.ExecuteReader()
            ' Both column cursors start 20 pixels below the header picture.
            twobeginpoint = Me.picSelectChannels.Height + 20
            twobeginpoint2 = Me.picSelectChannels.Height + 20
            Dim cb As System.Windows.Forms.CheckBox
            While dr.Read()
                cb = New System.Windows.Forms.CheckBox


                ' The first ten groups fill the left column at Left 20 and the rest fill the right
                ' column at Left 170, each column stepping 30 pixels. With a 100-pixel picture,
                ' boxes 1 and 11 sit at Top 120 and box 10 at 390.
                If i < 10 Then
                    cb.Top = twobeginpoint
                Else
                    cb.Top = twobeginpoint2
                End If
                cb.Text = dr.GetString(dr.GetOrdinal("groupname"))
                cb.BringToFront()
                cb.Visible = True
                ' Half the form width less 10, which is 140 pixels on the 300-pixel form.
                cb.Width = (Me.Width / 2) - 10
                cb.Height = 20
                If i < 10 Then
                    cb.Left = 20
                Else
                    cb.Left = 170
                End If
                cb.AccessibleRole = AccessibleRole.Default
                ' GroupID travels in Tag so cmdSet_Click can pass it to SetChannel and
                ' CheckForPendingDownloads.
                cb.Tag = dr.GetInt32(dr.GetOrdinal("groupid"))
                cb.ForeColor = TextColor
                If dr.GetInt32(dr.GetOrdinal("enabled")) <> 0 Then
                    cb.Checked = True
                Else
                    cb.Checked = False
                End If

                Me.Controls.Add(cb)
                Try
                    collectionofcb.Add(cb)
                Catch

                End Try

                If i < 10 Then
                    twobeginpoint = twobeginpoint + 30
                Else
                    twobeginpoint2 = twobeginpoint2 + 30
                End If
                i = i + 1

            End While

            ' The form height comes from the left column's cursor alone, leaving 75 pixels below
            ' its next free slot.
            Me.Height = twobeginpoint + 75

            dr.Close()

        Catch
        End Try
        ' Any error while reading ends the loop silently and keeps the boxes added so far. The
        ' connection is closed either way, and MyCon is Nothing only if it could not be created.
        If MyCon IsNot Nothing Then MyCon.Close()
        ' The button takes the left column's next free slot.
        Me.cmdSet.Top = twobeginpoint
        Me.cmdSet.Visible = True


        Return

    End Sub

    ''' <summary>
    ''' Writes argValue to FileGroups.enabled for one group; errors are not caught and propagate to
    ''' cmdSet_Click.
    ''' </summary>
    Private Sub SetChannel(ByVal argGroupID As Integer, ByVal argValue As Integer)
        Dim strConnectionString As String
        Dim sqlGroups As OleDbCommand

        strConnectionString = mvarConnectionString

        Dim fGroupCon As New OleDbConnection(strConnectionString)
        fGroupCon.Open()
        Dim fGroupsSQL As String = "Update FileGroups set enabled = " & argValue.ToString & " where GroupID = " & argGroupID.ToString
        sqlGroups = New OleDbCommand(fGroupsSQL, fGroupCon)
        sqlGroups.ExecuteNonQuery()
        fGroupCon.Close()

    End Sub

    ''' <summary>
    ''' Sets Status 11 on each file that has Status 0, is linked to a group with enabled = 0, and is
    ''' not also linked to a group with enabled = 1 while at Status 0. A file shared with a kept
    ''' channel is therefore left alone. Errors are ignored.
    ''' </summary>
    Private Sub ExpireNonselectedContent()


        Dim strConnectionString As String
        Dim sqlGroups As OleDbCommand

        strConnectionString = mvarConnectionString
        Try
            Dim fGroupCon As New OleDbConnection(strConnectionString)
            fGroupCon.Open()
            Dim fGroupsSQL As String = ""
            fGroupsSQL = fGroupsSQL & " UPDATE ContentFiles INNER JOIN ((ContentLink INNER JOIN Filesets ON ContentLink.FileSetID = Filesets.FileSetID) INNER JOIN FileGroups ON Filesets.GroupID = FileGroups.GroupID) ON ContentFiles.FileID = ContentLink.ContentFileID SET ContentFiles.Status = 11"
            fGroupsSQL = fGroupsSQL & " WHERE (((ContentFiles.FileID) Not In (SELECT distinct ContentFiles.FileID"
            fGroupsSQL = fGroupsSQL & " FROM ContentFiles INNER JOIN ((ContentLink INNER JOIN Filesets ON ContentLink.FileSetID = Filesets.FileSetID) INNER JOIN FileGroups ON Filesets.GroupID = FileGroups.GroupID) ON ContentFiles.FileID = ContentLink.ContentFileID"
            fGroupsSQL = fGroupsSQL & " WHERE (((ContentFiles.Status)=0) AND ((FileGroups.enabled)=1)))) AND ((ContentFiles.Status)=0) AND ((FileGroups.enabled)=0))"

            sqlGroups = New OleDbCommand(fGroupsSQL, fGroupCon)
            sqlGroups.ExecuteNonQuery()
            fGroupCon.Close()
        Catch

        End Try


    End Sub


    ''' <summary>
    ''' Sets Status 0 on every file linked to a group with enabled = 1 unless its Status is 4, so
    ''' files expired on an earlier save come back when their channel is checked again. Errors are
    ''' ignored.
    ''' </summary>
    Private Sub UnExpireSelectedContent()


        Dim strConnectionString As String
        Dim sqlGroups As OleDbCommand

        strConnectionString = mvarConnectionString
        Try
            Dim fGroupCon As New OleDbConnection(strConnectionString)
            fGroupCon.Open()
            Dim fGroupsSQL As String = ""
            fGroupsSQL = fGroupsSQL & " UPDATE (FileGroups INNER JOIN (ContentLink INNER JOIN Filesets ON ContentLink.FileSetID = Filesets.FileSetID) ON FileGroups.GroupID = Filesets.GroupID) INNER JOIN ContentFiles ON ContentLink.ContentFileID = ContentFiles.FileID SET ContentFiles.Status = 0"
            fGroupsSQL = fGroupsSQL & " WHERE (((ContentFiles.Status)<>4) AND ((FileGroups.enabled)=1))"


            sqlGroups = New OleDbCommand(fGroupsSQL, fGroupCon)
            sqlGroups.ExecuteNonQuery()
            fGroupCon.Close()
        Catch

        End Try


    End Sub


End Class
