' Lets the user pick which of six content groups stay enabled, loading each checkbox from
' FileGroups.enabled when the form opens and writing all six back when the set button is clicked.
' Before writing, each unchecked group is checked for content with Status 0, and if any is found
' the user must confirm. After the flags are saved, ExpireNonselectedContent moves Status-0 files
' that belong only to disabled groups to Status 11, so it has to run after every SetChannel call.
' Each database helper opens and closes its own OleDb connection built from
' Globals.gConnectionString.
Option Strict On
Option Explicit On

Imports System.Data.OleDb

Public Class frmChannels

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The form is disabled while the queries run and is re-enabled only when the user cancels,
    ''' because a successful run closes the form. Checkboxes map to group IDs as follows: 1 to 3 map
    ''' to 301 to 303, and 4 to 6 map to 206 to 208.
    ''' </summary>
    Private Sub cmdSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSet.Click
        Dim nActiveCount As Integer
        Dim bHasPendingContent As Boolean
        Dim sPendingAlert As String
        Dim nChannelContentCount As Integer

        ' ==================================================
        ' Figure out if any unselected channel still has content that is not yet downloaded
        ' ==================================================
        Me.Enabled = False
        ' Only unchecked groups are queried. For example, if chkChannel2 is unchecked and group
        ' 302 has 3 pending links, the line "Boarding: 3 pending" is appended to the alert text.
        If chkChannel1.Checked = True Then
            nActiveCount = nActiveCount + 1
        Else
            nChannelContentCount = CheckForPendingDownloads(301)
            If nChannelContentCount > 0 Then
                bHasPendingContent = True
                sPendingAlert = sPendingAlert & "BMX: " & nChannelContentCount.ToString & " pending" & ControlChars.CrLf
            End If
        End If
        If chkChannel2.Checked = True Then
            nActiveCount = nActiveCount + 1
        Else
            nChannelContentCount = CheckForPendingDownloads(302)
            If nChannelContentCount > 0 Then
                bHasPendingContent = True
                sPendingAlert = sPendingAlert & "Boarding: " & nChannelContentCount.ToString & " pending" & ControlChars.CrLf
            End If
        End If
        If chkChannel3.Checked = True Then
            nActiveCount = nActiveCount + 1
        Else
            nChannelContentCount = CheckForPendingDownloads(303)
            If nChannelContentCount > 0 Then
                bHasPendingContent = True
                sPendingAlert = sPendingAlert & "Classics: " & nChannelContentCount.ToString & " pending" & ControlChars.CrLf
            End If
        End If
        If chkChannel4.Checked = True Then
            nActiveCount = nActiveCount + 1
        Else
            nChannelContentCount = CheckForPendingDownloads(206)
            If nChannelContentCount > 0 Then
                bHasPendingContent = True
                sPendingAlert = sPendingAlert & "MLB: " & nChannelContentCount.ToString & " pending" & ControlChars.CrLf
            End If
        End If
        If chkChannel5.Checked = True Then
            nActiveCount = nActiveCount + 1
        Else
            nChannelContentCount = CheckForPendingDownloads(207)
            If nChannelContentCount > 0 Then
                bHasPendingContent = True
                sPendingAlert = sPendingAlert & "NASCAR: " & nChannelContentCount.ToString & " pending" & ControlChars.CrLf
            End If
        End If
        If chkChannel6.Checked = True Then
            nActiveCount = nActiveCount + 1
        Else
            nChannelContentCount = CheckForPendingDownloads(208)
            If nChannelContentCount > 0 Then
                bHasPendingContent = True
                sPendingAlert = sPendingAlert & "NBA: " & nChannelContentCount.ToString & " pending" & ControlChars.CrLf
            End If
        End If

        ' Any answer other than Yes returns before any SetChannel call, so the database is left
        ' exactly as it was.
        If bHasPendingContent = True Then
            If MsgBox("You have pending content on channels you have not selected.  Are you sure you would like to remove these channels?" & ControlChars.CrLf & ControlChars.CrLf & sPendingAlert & ControlChars.CrLf & ControlChars.CrLf & "Click Yes to remove these deliveries.", MsgBoxStyle.YesNo, "Pending Content Alert") <> MsgBoxResult.Yes Then
                Me.Enabled = True
                Exit Sub
            End If
        End If

        ' Flags are stored as 1 or 0. ExpireNonselectedContent matches enabled = 1 and enabled = 0
        ' exactly, so no other value may be written.
        SetChannel(301, CInt(IIf(chkChannel1.Checked = True, 1, 0)))
        SetChannel(302, CInt(IIf(chkChannel2.Checked = True, 1, 0)))
        SetChannel(303, CInt(IIf(chkChannel3.Checked = True, 1, 0)))
        SetChannel(206, CInt(IIf(chkChannel4.Checked = True, 1, 0)))
        SetChannel(207, CInt(IIf(chkChannel5.Checked = True, 1, 0)))
        SetChannel(208, CInt(IIf(chkChannel6.Checked = True, 1, 0)))

        ' This reads FileGroups.enabled, so it sees the six values just written above.
        ExpireNonselectedContent()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns how many ContentLink rows in the given group point at a file with Status 0. Because
    ''' it counts links rather than distinct files, a file reached through two filesets of the same
    ''' group is counted twice. The HAVING clause keeps at most the one row for this group, and a
    ''' group with no pending files yields no row, which gives 0.
    ''' </summary>
    Private Function CheckForPendingDownloads(ByVal argChannel As Integer) As Integer
        Dim sConnection As String = Globals.gConnectionString

        Dim oConnection As New OleDbConnection(sConnection)
        oConnection.Open()
        Dim sSQL As String = "SELECT Count(ContentLink.FileSetID) AS fCount"
        sSQL = sSQL & " FROM ((FileGroups INNER JOIN Filesets ON FileGroups.GroupID = Filesets.GroupID) INNER JOIN ContentLink ON Filesets.FileSetID = ContentLink.FileSetID)"
        sSQL = sSQL & " INNER JOIN ContentFiles ON ContentLink.ContentFileID = ContentFiles.FileID"
        sSQL = sSQL & " WHERE ContentFiles.Status=0"
        sSQL = sSQL & " GROUP BY FileGroups.GroupID"
        sSQL = sSQL & " HAVING (((FileGroups.GroupID)=?))"
        Dim oCommand As New OleDbCommand(sSQL, oConnection)
        ' OleDb binds parameters by position to the ? placeholder, so the name given here has no
        ' effect on matching.
        oCommand.Parameters.AddWithValue("@GroupID", argChannel)
        Dim oReader As OleDbDataReader = oCommand.ExecuteReader()
        If oReader.Read() Then
            CheckForPendingDownloads = oReader.GetInt32(oReader.GetOrdinal("fCount"))
        Else
            CheckForPendingDownloads = 0
        End If
        oReader.Close()
        oConnection.Close()

    End Function

    ''' <summary>
    ''' Returns True only when the row exists and its enabled value is nonzero. A missing row, or
    ''' any exception such as a failed open or a column that is not a 32-bit integer, gives False.
    ''' </summary>
    Private Function CheckChannel(ByVal argGroup As Integer) As Boolean
        Dim sConnection As String = Globals.gConnectionString
        Dim oConnection As New OleDbConnection(sConnection)
        Try


            oConnection.Open()
            Dim sSQL As String = "SELECT enabled from FileGroups where GroupID = " & argGroup.ToString
            Dim oCommand As New OleDbCommand(sSQL, oConnection)
            Dim oReader As OleDbDataReader = oCommand.ExecuteReader()
            If oReader.Read() Then
                If oReader.GetInt32(oReader.GetOrdinal("Enabled")) <> 0 Then
                    CheckChannel = True
                Else
                    CheckChannel = False
                End If
            Else
                CheckChannel = False
            End If
            oReader.Close()
        Catch
            CheckChannel = False
        End Try
        oConnection.Close()
    End Function

    ''' <summary>
    ''' Boxes are only ever set to checked here, so a group that reads as disabled keeps whatever
    ''' checked state the designer gave it.
    ''' </summary>
    Private Sub frmChannels_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If CheckChannel(301) = True Then chkChannel1.Checked = True
        If CheckChannel(302) = True Then chkChannel2.Checked = True
        If CheckChannel(303) = True Then chkChannel3.Checked = True
        If CheckChannel(206) = True Then chkChannel4.Checked = True
        If CheckChannel(207) = True Then chkChannel5.Checked = True
        If CheckChannel(208) = True Then chkChannel6.Checked = True


    End Sub
    ''' <summary>
    ''' Both values are integers, so the concatenated SQL contains only digits. A GroupID with no
    ''' matching row updates nothing and raises no error.
    ''' </summary>
    Private Sub SetChannel(ByVal argGroupID As Integer, ByVal argValue As Integer)
        Dim sConnection As String = Globals.gConnectionString
        Dim oConnection As New OleDbConnection(sConnection)
        oConnection.Open()
        Dim sSQL As String = "Update FileGroups set enabled = " & argValue.ToString & " where GroupID = " & argGroupID.ToString
        Dim oCommand As New OleDbCommand(sSQL, oConnection)
        oCommand.ExecuteNonQuery()
        oConnection.Close()
    End Sub
    Private Sub ExpireNonselectedContent()
        Dim sConnection As String = Globals.gConnectionString
        Dim oConnection As New OleDbConnection(sConnection)
        Try
            oConnection.Open()
            Dim sSql As String = ""
            ' This marks Status-0 files linked to a disabled group as Status 11, unless the same
            ' file is also linked, with Status 0, to an enabled group. For example, a file linked
            ' to disabled 302 and enabled 206 is excluded by the subquery and keeps Status 0.
            sSql = sSql & " UPDATE ContentFiles INNER JOIN ((ContentLink INNER JOIN Filesets ON ContentLink.FileSetID = Filesets.FileSetID) INNER JOIN FileGroups ON Filesets.GroupID = FileGroups.GroupID) ON ContentFiles.FileID = ContentLink.ContentFileID SET ContentFiles.Status = 11"
            sSql = sSql & " WHERE (((ContentFiles.FileID) Not In (SELECT distinct ContentFiles.FileID"
            sSql = sSql & " FROM ContentFiles INNER JOIN ((ContentLink INNER JOIN Filesets ON ContentLink.FileSetID = Filesets.FileSetID) INNER JOIN FileGroups ON Filesets.GroupID = FileGroups.GroupID) ON ContentFiles.FileID = ContentLink.ContentFileID"
            sSql = sSql & " WHERE (((ContentFiles.Status)=0) AND ((FileGroups.enabled)=1)))) AND ((ContentFiles.Status)=0) AND ((FileGroups.enabled)=0));"
            Dim oCommand As New OleDbCommand(sSql, oConnection)
            oCommand.ExecuteNonQuery()
        Catch
        End Try
        oConnection.Close()
    End Sub


End Class
