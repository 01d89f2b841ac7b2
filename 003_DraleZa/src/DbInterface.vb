' Wraps an OLE DB database of channels (FileGroups), filesets, content files, the ContentLink rows
' that join them, clicks and client answers, so that each method runs one short job against it.
' Most methods build a SQL string, open a new connection from ConnectionString, run it and close
' the connection, so calls share no open connection. GetFileGroupDr and GetFileSetInfoDR use a
' connection the caller supplies, and EditChannelsSelectDR opens its own; all three hand back an
' open reader. AddClicktoDB and AddClick write CLICKS, PLAYFILESET and FILESETS.NUMBEROFPLAYS, and
' the new-video and played-count queries read those tables back. The file checks compare
' ContentFiles rows with files on disk and reset missing ones, and several methods also set the
' flags ShowFileMissingImage, MissingRequiredFiles, VideoisNew and GrouphasNewVideos next to their
' return values.
Imports System.Data.oledb
Imports System.IO
Public Class DbInterface

    ''' <summary>
    ''' Only the connection string is kept between calls; each method builds its own connection from
    ''' it, so assigning ConnectionString redirects every later call.
    ''' </summary>
    Private mvarConnectionString As String

    Public Property ConnectionString() As String
        Get
            Return mvarConnectionString
        End Get
        Set(ByVal Value As String)
            mvarConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' No connection is opened here, so a bad connection string only shows up when a method first
    ''' opens a connection.
    ''' </summary>
    Public Sub New(ByVal argConnStr As String)
        ConnectionString = argConnStr
    End Sub

    ''' <summary>
    ''' Records a play of a whole fileset: one AddClick per linked content file, then NUMBEROFPLAYS
    ''' is marked on the fileset. A fileset with three linked files therefore gets three CLICKS rows
    ''' and three PLAYFILESET rows. Errors opening or querying return without writing anything.
    ''' </summary>
    Public Sub AddClicktoDB(ByVal argFileSetID As Integer, ByVal argDalriVelID As Integer, ByVal argClickDate As DateTime)
        Dim mydr As OleDbDataReader
        Dim mycmd, updatefslinksCmd As OleDbCommand
        Dim myconn As OleDbConnection
        Dim connstr, fslinkstr, cmdtxt As String

        ' This sub adds clicks for each video in a filest
        connstr = ConnectionString

        Try
            myconn = New Data.OleDb.OleDbConnection(connstr)
            myconn.Open()

            'If its a filesetid then get the contentfileid's associated and record it for the click

            cmdtxt = "SELECT ContentLink.FileSetID, ContentLink.ContentFileID, ContentLink.PlayOrder FROM ContentLink "
            ' Links with PlayOrder 0 are skipped; negative play orders still count here, unlike
            ' DeleteFilesForFileSet, which takes only PlayOrder > 0.
            cmdtxt += "WHERE (((ContentLink.FileSetID)=" & argFileSetID.ToString & ") AND ((ContentLink.PlayOrder)<>0))"
            mycmd = New OleDbCommand(cmdtxt, myconn)
            mydr = mycmd.ExecuteReader
        Catch ex As Exception
            ' Without a reader there are no clicks to add.
            If myconn IsNot Nothing Then myconn.Close()
            Exit Sub
        End Try

        ' The reader stays on myconn while AddClick opens its own connection for each insert.
        Do While mydr.Read

            ' A failed insert for one file is swallowed, so the remaining files in the set still
            ' get their clicks.
            Try
                AddClick(argDalriVelID, mydr.GetInt32(mydr.GetOrdinal("contentfileid")), argFileSetID)
            Catch ex As Exception

            End Try

        Loop

        ' The same connection object is reopened for the FILESETS update below.
        myconn.Close()

        'Update fileset click table

        Try
            myconn.Open()
            ' NUMBEROFPLAYS is set to 1, not incremented. HowManyVideosPlayedForThisDalriVel only
            ' tests whether it is above 0.
            fslinkstr = "UPDATE FILESETS SET NUMBEROFPLAYS = 1 WHERE FILESETID = " & argFileSetID.ToString
            updatefslinksCmd = New OleDbCommand(fslinkstr, myconn)
            updatefslinksCmd.CommandType = CommandType.Text
            updatefslinksCmd.ExecuteNonQuery()
            myconn.Close()

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' OLE DB binds "?" placeholders by position, so the two AddWithValue calls must stay in the
    ''' column order of the INSERT. Any error is swallowed and nothing is reported.
    ''' </summary>
    Public Sub AddGender(ByVal argDalriVelID As Integer, ByVal argGender As String)
        Dim connstr As String
        Dim cmd As OleDBCommand
        Dim genderstr As String
        Dim myconn As OleDBConnection

        connstr = ConnectionString

        Try
            myconn = New OleDbConnection(connstr)
            myconn.Open()
            genderstr = "INSERT INTO GENDER (Dalrivelid, gender) values (?, ?)"
            cmd = New OleDBCommand(genderstr, myconn)
            cmd.CommandType = CommandType.Text
            cmd.Parameters.AddWithValue("@Dalrivelid", argDalriVelID)
            cmd.Parameters.AddWithValue("@gender", argGender)
            cmd.ExecuteNonQuery()
            myconn.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Looks at every status-4 content file in filesets whose GroupID lies in the inclusive range
    ''' argMinGroupID to argMaxGroupID. Each file missing from disk under argApplicationstartuppath
    ''' is set back to Status 0 with its download attempts cleared, and the method returns True. The
    ''' file named by argDSAFileName under binex\ is exempt. If the query cannot run, it returns
    ''' False and ShowFileMissingImage is not touched.
    ''' </summary>
    Public Function CheckforFilesandReRequest(ByVal argDSAFileName As String, ByVal argMinGroupID As Integer, ByVal argMaxGroupID As Integer, ByVal argApplicationstartuppath As String) As Boolean

        Dim mydr As OleDbDataReader
        Dim mycmd, updatecontentfiles As OleDbCommand
        Dim myconn, myupdateconn As OleDbConnection
        Dim cmdstring, filestatusstr, FileName, updatestr As String
        Dim isthisthedselite, Missingfiles As Boolean

        ' This Sub returns true if content file is missing. In that case download the file 
        ' For a client to download a file 
        '   1. Status of the file must be - 4
        '   2. Download file should be dselite.dsa

        myconn = New OleDbConnection(ConnectionString)
        Try
            myconn.Open()
            cmdstring = "SELECT ContentFiles.FileID, Filesets.GroupID, ContentFiles.Status, ContentFiles.FileName"
            cmdstring += " FROM (Filesets INNER JOIN ContentLink ON Filesets.FileSetID = ContentLink.FileSetID) INNER JOIN ContentFiles ON ContentLink.ContentFileID = ContentFiles.FileID"
            ' Both bounds are inclusive: a range of 100 to 199 checks groups 100 and 199 as well.
            cmdstring += " WHERE (((Filesets.GroupID)>=" & argMinGroupID.ToString & " And (Filesets.GroupID)<=" & argMaxGroupID.ToString & ") AND ((ContentFiles.Status)=4))"


            mycmd = New OleDbCommand(cmdstring, myconn)

            mycmd.CommandType = CommandType.Text

            mydr = mycmd.ExecuteReader

        Catch ex As Exception
            ' Without a reader no file can be checked.
            myconn.Close()
            Return False
        End Try

        CheckforFilesandReRequest = False
        ' The flag is cleared before the scan, so it ends True only when this call reset at least
        ' one file.
        ShowFileMissingImage = False

        While mydr.Read


            FileName = mydr.GetString(mydr.GetOrdinal("FileName"))

            ' Search for dselite.dsa
            If FileName = "binex\" & argDSAFileName Then
                isthisthedselite = True
            Else
                isthisthedselite = False
            End If
            ' The start-up path is joined with no separator in between, so it must end with one.
            ' For example, "C:\App\" & "video\a.wmv" gives "C:\App\video\a.wmv".
            filestatusstr = argApplicationstartuppath & FileName
            Dim fileinf As New FileInfo(filestatusstr)

            If Not fileinf.Exists Then

                myupdateconn = New OleDbConnection(ConnectionString)

                ' This Open sits outside the Try, so a failure to connect here propagates to the
                ' caller instead of being swallowed.
                myupdateconn.Open()

                Try
                    ' If the exempt file is missing, it is neither counted nor reset, so on its
                    ' own it leaves the result False.
                    If isthisthedselite = False Then
                        Missingfiles = True
                        ShowFileMissingImage = True
                        ' Setting Status to 0 takes the row out of the status-4 filter, so the
                        ' same file is not reset again on the next check.
                        updatestr = "UPDATE ContentFiles SET Status = 0, downloadattempts = 0 WHERE FileID = " & mydr.GetInt32(mydr.GetOrdinal("FileID")).ToString
                        updatecontentfiles = New OleDBCommand(updatestr, myupdateconn)

                        updatecontentfiles.CommandType = CommandType.Text
                        updatecontentfiles.ExecuteNonQuery()

                    End If
                Catch ex As Exception

                End Try
                myupdateconn.Close()

            End If

        End While

        Try
            myconn.Close()

        Catch ex As Exception

        End Try

        CheckforFilesandReRequest = Missingfiles

    End Function

    ''' <summary>
    ''' Checks every file linked to filesets of exactly argGroupID, whatever its status, against the
    ''' folder one level above this assembly. Each missing file is reset to Status 0 with download
    ''' attempts cleared, and both the return value and MissingRequiredFiles become True. A failed
    ''' query returns False.
    ''' </summary>
    Public Function CheckforRequiredFiles(ByVal argGroupID As Integer) As Boolean

        MissingRequiredFiles = False

        Dim mydr As OleDbDataReader
        Dim mycmd, updatecontentfiles As OleDbCommand
        Dim myconn, myupdateconn As OleDbConnection
        Dim cmdstring, filestatusstr, FileName, updatestr As String
        Dim curdir As String
        Dim Missingfiles As Boolean
        ' The folder comes from the first module's full path minus the module's file name. For
        ' example, "C:\App\bin\Player.exe" minus "Player.exe" leaves "C:\App\bin\".
        Dim objmodule As System.Reflection.Module = System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0)
        curdir = objmodule.FullyQualifiedName
        curdir = curdir.Replace(objmodule.Name, "")

        ' This Sub returns true if content file is missing. Every video content file should be present.

        myconn = New OleDbConnection(ConnectionString)
        Try
            myconn.Open()
            cmdstring = "SELECT ContentFiles.FileID, ContentFiles.FileName "
            cmdstring += "FROM (Filesets LEFT JOIN ContentLink ON Filesets.FileSetID = ContentLink.FileSetID) LEFT JOIN ContentFiles ON ContentLink.ContentFileID = ContentFiles.FileID "
            cmdstring += "WHERE (((Filesets.GroupID)=" & argGroupID.ToString & "))"


            mycmd = New OleDbCommand(cmdstring, myconn)

            mycmd.CommandType = CommandType.Text

            mydr = mycmd.ExecuteReader

        Catch ex As Exception
            ' Without a reader no file can be checked.
            myconn.Close()
            Return False
        End Try

        MissingRequiredFiles = False
        While mydr.Read()
            ' A set with no content links has no file to look for.
            If mydr.IsDBNull(mydr.GetOrdinal("FileName")) Then Continue While
            FileName = mydr.GetString(mydr.GetOrdinal("FileName"))
            ' The path is the folder above this assembly's, where the player plays from. For
            ' example, "C:\App\bin\" & "..\" & "video\a.wmv" gives "C:\App\video\a.wmv".
            filestatusstr = curdir & "..\" & FileName

            Dim fileinf As New FileInfo(filestatusstr)

            ' Unlike CheckforFilesandReRequest, no file is exempt here, so any missing linked file
            ' counts.
            If Not fileinf.Exists Then
                Missingfiles = True
                MissingRequiredFiles = True

                myupdateconn = New OleDbConnection(ConnectionString)

                ' As in CheckforFilesandReRequest, this Open is outside the Try, so a connection
                ' failure propagates.
                myupdateconn.Open()

                Try
                    updatestr = "UPDATE ContentFiles SET Status = 0, downloadattempts = 0 WHERE FileID = " & mydr.GetInt32(mydr.GetOrdinal("FileID")).ToString
                    updatecontentfiles = New OleDbCommand(updatestr, myupdateconn)

                    updatecontentfiles.CommandType = CommandType.Text
                    updatecontentfiles.ExecuteNonQuery()

                Catch ex As Exception

                End Try
                myupdateconn.Close()

            End If

        End While

        Try
            myconn.Close()

        Catch ex As Exception

        End Try

        CheckforRequiredFiles = Missingfiles

    End Function

    ''' <summary>
    ''' Treats a fileset as new when PLAYFILESET has no row for it, or when the first row read has
    ''' numplays of 0 or less. Because AddClick inserts rows with NumPlays 1, one recorded click
    ''' makes the fileset no longer new. On any error the result is False and VideoisNew keeps its
    ''' previous value.
    ''' </summary>
    Public Function CheckforNewVideoStatus(ByVal argFileSetID As Integer) As Boolean

        Dim dr As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        Dim cmdstring, connstr As String
        Dim myconn As OleDbConnection

        'For any video that has not been played at all then it is a new video and should receive the highest priority
        'This gives the new video a chance to play as often as a possible.

        connstr = ConnectionString
        myconn = New OleDb.OleDbConnection(connstr)

        Try
            Dim numofplays As Integer

            myconn.Open()

            cmdstring = "Select * From PlayFileSet where filesetid = " & argFileSetID.ToString

            cmd = New OleDb.OleDbCommand(cmdstring, myconn)

            dr = cmd.ExecuteReader
            ' Only the first matching row is read, so with several rows the others have no effect
            ' on the result.
            If dr.Read() Then
                
                numofplays = dr.GetInt32(dr.GetOrdinal("numplays" ))

                If numofplays > 0 Then
                    CheckforNewVideoStatus = False
                    VideoisNew = False
                Else
                    CheckforNewVideoStatus = True
                    VideoisNew = True
                End If
                myconn.Close()
                Exit Function
            Else
                CheckforNewVideoStatus = True
                VideoisNew = true
            End If
        Catch ex As Exception

        End Try

        Try

            myconn.Close()
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Counts filesets in the inclusive group range with numberofplays above 0, a value that
    ''' AddClicktoDB sets to 1 once a fileset is played. If the query fails, the result is the
    ''' Integer default of 0.
    ''' </summary>
    Public Function HowManyVideosPlayedForThisDalriVel(ByVal argmingroupid As Integer, ByVal argmaxgroupid As Integer) As Integer

        Dim connstr As String
        connstr = ConnectionString

        Dim myconn As OleDbConnection
        myconn = New OleDb.OleDbConnection(connstr)

        Dim dr As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        Dim cmdstring As String


        Try
            myconn.Open()

            cmdstring = "Select count(filesetid) as fcount From Filesets where groupid >= " & argmingroupid.ToString & " and groupid <= " & argmaxgroupid.ToString & " and numberofplays > 0"

            cmd = New OleDb.OleDbCommand(cmdstring, myconn)

            dr = cmd.ExecuteReader

            If dr.Read Then

                HowManyVideosPlayedForThisDalriVel = dr.GetInt32(dr.GetOrdinal("fcount"))
                myconn.Close()
                Exit Function
            Else
                HowManyVideosPlayedForThisDalriVel = 0
            End If
        Catch ex As Exception

        End Try

        Try

            myconn.Close()
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Creates the CRM table with an auto-number Id. Nothing here catches errors, so running it
    ''' when the table already exists throws to the caller.
    ''' </summary>
    Public Sub AddTable()

        Dim cmd As OleDbCommand
        Dim connstr As String
        connstr = ConnectionString

        Dim myconn As OleDbConnection
        myconn = New OleDbConnection(connstr)

        Dim mystr As String

        mystr = "CREATE TABLE CRM ([Id] COUNTER, [URL] TEXT(10), [DalriVelID] NUMBER(3))"


        myconn.Open()

        cmd = New OleDbCommand(mystr, myconn)

        cmd.ExecuteNonQuery()

        myconn.Close()


    End Sub

    ''' <summary>
    ''' Inserts a FileGroups row only when no row with argGroupID exists. An existing group keeps
    ''' its stored name, image and enabled value, because nothing is updated.
    ''' </summary>
    Public Sub AddFileGroups(ByVal argGroupID As Integer, ByVal argGroupName As String, ByVal argJPG As String, ByVal argEnabled As Integer)

        Dim dr As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        Dim cmdstring, connstr As String

        connstr = ConnectionString

        Dim myconn As OleDbConnection
        myconn = New OleDbConnection(connstr)

        myconn.Open()
        cmdstring = "Select GroupID from FileGroups where GroupID = " & argGroupID.ToString
        cmd = New OleDbCommand(cmdstring, myconn)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            myconn.Close()
        Else
            dr.Close()
            Dim Sqlstr As String
            Dim SqlCmd As OleDBCommand

            ' The group id and enabled value go into the text as numbers, while name and image
            ' bind to the two placeholders in that order.
            Sqlstr = "Insert into FileGroups (groupid,groupname,groupimage,enabled) values (" & argGroupID.ToString & ",?,?," & argEnabled.ToString & ")"
            SqlCmd = New OleDbCommand(Sqlstr, myconn)
            SqlCmd.Parameters.AddWithValue("@groupname", argGroupName)
            SqlCmd.Parameters.AddWithValue("@groupimage", argJPG)
            SqlCmd.ExecuteNonQuery()
            myconn.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns True as soon as one fileset in the group has never been clicked and has no linked
    ''' file with a status other than 4. For example, if unplayed fileset 10 has files with statuses
    ''' 4 and 0 and unplayed fileset 11 has only status-4 files, fileset 10 gives False and fileset
    ''' 11 then gives True.
    ''' </summary>
    Public Function CheckforNewVideoStatusforGroup(ByVal argGroupID As Integer) As Boolean

        Dim dr As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        Dim cmdstring, connstr As String
        Dim myconn As OleDbConnection

        'If there at least one playset-fileset combination in a group that is NOT PLAYED then
        ' return true. When a client first loads there should be no playset-fileset combination found

        connstr = ConnectionString

        Try
            myconn = New OleDbConnection(connstr)

            myconn.Open()

            cmdstring = "SELECT Filesets.GroupID, Filesets.FileSetID, PLAYFILESET.NumPlays"
            cmdstring += " FROM Filesets LEFT JOIN PLAYFILESET ON Filesets.FileSetID = PLAYFILESET.FileSetID"
            ' The Is Null test on the left join keeps only filesets with no PLAYFILESET row, which
            ' are the ones AddClick has never recorded.
            cmdstring += " WHERE(((Filesets.GroupID) = " & argGroupID.ToString & ") And ((PLAYFILESET.NumPlays) Is Null))"

            cmd = New OleDb.OleDbCommand(cmdstring, myconn)

            dr = cmd.ExecuteReader()

            If dr.HasRows Then

                While dr.Read
                    Dim allcontentpresent As Boolean
                    Dim FileSetID As Integer
                    FileSetID = dr.GetInt32(dr.GetOrdinal("filesetid"))

                    allcontentpresent = False

                    Dim dr2 As OleDb.OleDbDataReader
                    Dim cmd2 As Object
                    Dim cmdstring2 As String

                    Dim myconn2 As OleDbConnection
                    myconn2 = New OleDbConnection(connstr)

                    myconn2.Open()

                    cmdstring2 = "SELECT Filesets.FileSetID, ContentFiles.Status"
                    cmdstring2 += " FROM (Filesets INNER JOIN ContentLink ON Filesets.FileSetID = ContentLink.FileSetID) INNER JOIN ContentFiles ON ContentLink.ContentFileID = ContentFiles.FileID"
                    cmdstring2 += " WHERE (((Filesets.FileSetID)=" & FileSetID.ToString & ") AND ((ContentFiles.Status) <> 4))"

                    cmd2 = New OleDb.OleDbCommand(cmdstring2, myconn2)

                    dr2 = cmd2.ExecuteReader


                    ' An unplayed fileset with no content links returns no rows here, so it counts
                    ' as having all its content present.
                    If dr2.HasRows Then
                        ' There are records where the status is not 4
                        allcontentpresent = False
                    Else
                        'We are home free here. The records found has a status of 4 which means that there is content
                        allcontentpresent = True
                    End If

                    If allcontentpresent Then
                        'Check if the fileset has content. 

                        CheckforNewVideoStatusforGroup = True
                        GrouphasNewVideos = True
                        myconn2.Close()

                        ' Exit Try leaves the loop at the first qualifying fileset; the main
                        ' connection is still closed after the Try.
                        Exit Try
                    Else
                        ' A False here is overwritten if a later fileset qualifies, so the final
                        ' result reflects only whether any fileset passed.
                        CheckforNewVideoStatusforGroup = False
                        GrouphasNewVideos = False
                        myconn2.Close()
                    End If
                End While

            Else
                ' When every fileset in the group has been played, the return value stays at its
                ' default of False.
                GrouphasNewVideos = False
                ' All the videos have been played

            End If

        Catch ex As Exception

        End Try


        myconn.Close()


    End Function
    ''' <summary>
    ''' There is no Catch, so failures opening the connection, reading the time or inserting reach
    ''' the caller. The Finally still closes the connection once the Try is reached.
    ''' </summary>
    Public Sub AddError(ByVal argsystemID As Integer, ByVal argDalriVelID As Integer, ByVal argErrorText As String)

        Dim cmdstr, connstr As String

        connstr = ConnectionString


        Dim myconn As OleDbConnection
        myconn = New OleDbConnection(connstr)
        Dim DalriVelTime As Date

        Dim cmd As OleDbCommand

        myconn.Open()

        DalriVelTime = GetDalriVelTime()

        ' The error date comes from GetDalriVelTime, which opens its own second connection.
        ' Date.ToString follows the current culture, and the database must parse it as a quoted
        ' literal.
        cmdstr = "INSERT INTO ERRORS (SystemID, DalriVelID, ErrorText, ErrorDate) VALUES (" & argsystemID.ToString & "," & argDalriVelID.ToString & ",?,'" & DalriVelTime.ToString & "')"
        cmd = New OleDbCommand(cmdstr, myconn)
        cmd.Parameters.AddWithValue("@ErrorText", argErrorText)
        Try
            cmd.ExecuteNonQuery()
        Finally
            myconn.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Each call inserts a new PLAYFILESET row with NumPlays 1 rather than updating a count. A
    ''' fileset clicked twice therefore has two rows, and readers that test NumPlays only see
    ''' whether a row exists. All errors are swallowed.
    ''' </summary>
    Public Sub AddClick(ByVal argDalriVelID As Integer, ByVal argFileID As Integer, ByVal argfilesetid As Integer)
        Dim connstr As String
        Dim cmdstr As String

        connstr = ConnectionString
        Try
            Dim myconn As OleDbConnection
            myconn = New OleDbConnection(connstr)

            cmdstr = "INSERT INTO CLICKS (DalriVelID, FileSetID, ClickDate, Fileid) "
            myconn.Open()

            ' The click time is this machine's local Now, written as a quoted literal in the
            ' current culture's format. It does not come from GetDalriVelTime.
            cmdstr &= "VALUES (" & argDalriVelID.ToString & ", " & argfilesetid.ToString & ", '" & Now.ToString & "', " & argFileID.ToString & ")"

            Dim cmd As OleDBCommand

            cmd = New OleDBCommand(cmdstr, myconn)

            cmd.ExecuteNonQuery()

            cmdstr = ("INSERT INTO PLAYFILESET (FileSetID, NumPlays) ")
            cmdstr &= ("VALUES (" & argfilesetid.ToString & ", 1)")

            cmd = New OleDBCommand(cmdstr, myconn)
            cmd.ExecuteNonQuery()

            myconn.Close()
       
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Stores the answer to one question for one DalriVelID, with Uploaded starting at '0'. Errors
    ''' in either statement are swallowed.
    ''' </summary>
    Public Sub AddUserInfo(ByVal argDalriVelID As Integer, ByVal argQuestionID As Integer, ByVal argValue As String)

        Dim connstr As String
        Dim cmdstr As String

        connstr = ConnectionString

        Try
            Dim myconn As OleDbConnection
            myconn = New OleDbConnection(connstr)


            myconn.Open()

            ' Deleting first keeps a single answer per DalriVelID and QuestionID. The delete and
            ' the insert are not atomic, so a failed insert leaves no answer at all.
            cmdstr = "DELETE FROM USERINFO WHERE DalriVelID = " & argDalriVelID.ToString & " and QuestionID = " & argQuestionID.ToString

            Dim cmd As OleDBCommand

            cmd = New OleDBCommand(cmdstr, myconn)

            cmd.ExecuteNonQuery()

            cmdstr = "INSERT INTO USERINFO (DalriVelID, QuestionID, [Value], Uploaded) "
            ' The two ids and Uploaded go into the text as quoted literals; only the free-text
            ' value goes through a parameter.
            cmdstr &= "VALUES ('" & argDalriVelID.ToString & "', '" & argQuestionID.ToString & "', ?, '0')"

            cmd = New OleDBCommand(cmdstr, myconn)
            cmd.Parameters.AddWithValue("@Value", argValue)

            cmd.ExecuteNonQuery()

            myconn.Close()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs on the caller's connection, which must already be open, and returns the open reader;
    ''' the caller closes both. With argIsGroup it returns the FileGroups row; otherwise it returns
    ''' the group's filesets, highest priority first. argFileSetIndexStart and argFileSetIndexEnd do
    ''' not change the query.
    ''' </summary>
    Public Function GetFileGroupDr(ByRef conn As OleDbConnection, ByVal argGroupID As Integer, ByVal argFileSetIndexStart As Integer, _
                        ByVal argFileSetIndexEnd As Integer, ByVal argIsGroup As Boolean) As OleDbDataReader

        'This funsction returns the dataset of channels or filesets that need to available to the client 

        Dim dbdr As OleDbDataReader
        Dim dbcmd As OleDbCommand
        Dim cmdstr As String

        If argIsGroup Then
            cmdstr = "SELECT * FROM FileGroups where GroupID = " & argGroupID.ToString
        Else
            cmdstr = "SELECT filesets.* FROM FileSets where GroupID = " & argGroupID.ToString
            ' Any fileset with even one linked file whose status is not 4 is left out. For
            ' example, a set linking files with statuses 4 and 0 is dropped, while a set with no
            ' links stays in.
            cmdstr &= " AND FileSets.FileSetID Not In (Select FileSetID from contentlink inner join ContentFiles on contentlink.contentfileid = contentfiles.fileid where status<>4) "
            cmdstr &= " ORDER BY FileSets.priority DESC"
        End If

        dbcmd = New OleDbCommand(cmdstr, conn)

        dbdr = dbcmd.ExecuteReader

        GetFileGroupDr = dbdr

    End Function

    ''' <summary>
    ''' With argIsContentLink True it returns the FileSets row; with False it returns the set's
    ''' links joined to their files in PlayOrder. It uses the caller's open connection, and on error
    ''' it returns Nothing.
    ''' </summary>
    Public Function GetFileSetInfoDR(ByVal argconn As OleDbConnection, ByVal argFileSetID As Integer, ByVal argIsContentLink As Boolean) As OleDbDataReader

        Dim mystr As String

        If argIsContentLink Then
            mystr = "Select * from FileSets where FileSetID = " & argFileSetID.ToString
        Else
            mystr = "Select * from ContentLink  inner join contentFiles on contentLink.contentFileID = ContentFiles.fileid where Contentlink.FileSetID = " & argFileSetID.ToString & " order by PlayOrder"
        End If


        Try
            Dim cmd As OleDbCommand
            Dim dr As OleDbDataReader

            cmd = New OleDbCommand(mystr, argconn)
            dr = cmd.ExecuteReader()
            GetFileSetInfoDR = dr
            Exit Function
        Catch ex As Exception


        End Try

    End Function

    ''' <summary>
    ''' Opens its own connection and returns the open reader over FileGroups in the inclusive id
    ''' range; this method does not close that connection.
    ''' </summary>
    Public Function EditChannelsSelectDR(ByVal argmingroupidID As Integer, ByVal argmaxgroupidID As Integer) As OleDbDataReader
        Dim connectionstr, mystr As String
        connectionstr = ConnectionString


        Dim conn As OleDbConnection
        conn = New OleDbConnection(connectionstr)


        conn.Open()

        mystr = "SELECT FileGroups.* FROM(FileGroups)"
        mystr &= "WHERE(((FileGroups.GroupID) >= " & argmingroupidID.ToString & " And (FileGroups.GroupID) <= " & argmaxgroupidID.ToString & "))"


        Dim dr As OleDbDataReader

        Dim cmd As OleDBCommand = New OleDBCommand(mystr, conn)

        dr = cmd.ExecuteReader

        EditChannelsSelectDR = dr

    End Function
    ''' <summary>
    ''' Counts only groups in the inclusive range whose enabled value is exactly 1. Errors
    ''' propagate, since nothing here catches them.
    ''' </summary>
    Public Function HowManyActiveChannels(ByVal argmingroupidID As Integer, ByVal argmaxgroupidID As Integer) As Integer
        Dim connectionstr, mystr As String
        connectionstr = ConnectionString


        Dim conn As OleDbConnection
        conn = New OleDbConnection(connectionstr)


        conn.Open()

        mystr = "SELECT Count(groupid) AS fcount"
        mystr &= " FROM(filegroups)"
        mystr &= " WHERE(((filegroups.GroupID) >= " & argmingroupidID.ToString & " And (filegroups.GroupID) <= " & argmaxgroupidID.ToString & "))"
        mystr &= " AND enabled = 1"


        Dim cmd As OleDbCommand
        Dim dr As OleDb.OleDbDataReader

        cmd = New OleDbCommand(mystr, conn)

        dr = cmd.ExecuteReader

        If dr.Read() Then

            HowManyActiveChannels = dr.GetInt32(dr.GetOrdinal("fcount"))
        Else
            HowManyActiveChannels = 0
        End If
        dr.Close()
        conn.Close()


    End Function
    ''' <summary>
    ''' Reads LeaveBehindImage from the fileset row. When no row exists, it falls back to
    ''' "images/MediaCenter.jpg".
    ''' </summary>
    Public Function WhatisImageforLeaveBehind(ByVal argFileSetID As Integer) As String
        Dim cmd As OleDbCommand
        Dim mypgmconn As OleDbConnection
        Dim dr As OleDbDataReader
        mypgmconn = New OleDbConnection(ConnectionString)

        mypgmconn.Open()

        Dim Sqlstr As String
        Sqlstr = "SELECT * from filesets where filesetid = " & argFileSetID.ToString

        cmd = New Data.OleDb.OleDbCommand(Sqlstr, mypgmconn)

        dr = cmd.ExecuteReader

        If dr.Read() Then
            WhatisImageforLeaveBehind = dr.GetString(dr.GetOrdinal("LeaveBehindImage"))
        Else
            WhatisImageforLeaveBehind = "images/MediaCenter.jpg"
        End If
        dr.Close()
        mypgmconn.Close()
    End Function
    ''' <summary>
    ''' Reads LeaveBehindURL. When no row exists, it returns the same image path that
    ''' WhatisImageforLeaveBehind uses as its default.
    ''' </summary>
    Public Function WhatisURLforLeaveBehind(ByVal argFileSetID As Integer) As String
        Dim cmd As OleDbCommand
        Dim mypgmconn As OleDbConnection
        Dim dr As OleDbDataReader
        mypgmconn = New OleDbConnection(ConnectionString)

        mypgmconn.Open()

        Dim Sqlstr As String
        Sqlstr = "SELECT * from filesets where filesetid = " & argFileSetID.ToString

        cmd = New Data.OleDb.OleDbCommand(Sqlstr, mypgmconn)

        dr = cmd.ExecuteReader

        If dr.Read() Then
            WhatisURLforLeaveBehind = dr.GetString(dr.GetOrdinal("LeaveBehindURL"))
        Else
            WhatisURLforLeaveBehind = "images/MediaCenter.jpg"
        End If
        dr.Close()
        mypgmconn.Close()
    End Function
    ''' <summary>
    ''' Takes CurrentTime from the first DalriVelTime row, so the stored clock wins over the local
    ''' one. It falls back to local Now only when the table is empty.
    ''' </summary>
    Public Function GetDalriVelTime() As DateTime

        Dim cmd As OleDbCommand
        Dim mypgmconn As OleDbConnection
        Dim dr As OleDbDataReader
        mypgmconn = New OleDbConnection(ConnectionString)

        mypgmconn.Open()

        Dim Sqlstr As String
        Sqlstr = "SELECT * from DalriVelTime"

        cmd = New Data.OleDb.OleDbCommand(Sqlstr, mypgmconn)

        dr = cmd.ExecuteReader

        If dr.Read() Then
            GetDalriVelTime = dr.GetDateTime(dr.GetOrdinal("CurrentTime"))
        Else
            GetDalriVelTime = Now
        End If
        dr.Close()
        mypgmconn.Close()
    End Function
    ''' <summary>
    ''' Deletes only the FileSets row; links and files stay until DeleteContentLink and
    ''' DeleteFilesForFileSet run.
    ''' </summary>
    Public Sub DeleteFileSet(ByVal argfilesetid As Integer)
        Dim cmdstr, connstr As String
        Dim cmd As OleDbCommand
        Dim myconn As OleDbConnection
        connstr = ConnectionString

        myconn = New OleDbConnection(connstr)


        cmdstr = "delete from filesets where filesetid = " & argfilesetid.ToString

        myconn.Open()

        cmd = New OleDbCommand(cmdstr, myconn)

        cmd.ExecuteNonQuery()

        myconn.Close()

    End Sub
    ''' <summary>
    ''' Moves the fileset to group -1 and sets shouldupdate to 999999999, instead of deleting it.
    ''' The group queries here that match one exact id then no longer find it under its old group.
    ''' </summary>
    Public Sub RemoveFileSetFromAllGroups(ByVal argfilesetid As Integer)
        Dim cmdstr, connstr As String
        Dim cmd As OleDbCommand
        Dim myconn As OleDbConnection
        connstr = ConnectionString


        myconn = New OleDbConnection(connstr)


        cmdstr = "update filesets set groupid = -1, shouldupdate = 999999999 where filesetid = " & argfilesetid.ToString

        myconn.Open()

        cmd = New OleDbCommand(cmdstr, myconn)

        cmd.ExecuteNonQuery()

        myconn.Close()

    End Sub
    ''' <summary>
    ''' Removes every link of the fileset, whatever its PlayOrder.
    ''' </summary>
    Public Sub DeleteContentLink(ByVal argfilesetid As Integer)
        Dim cmdstr, connstr As String
        Dim cmd As OleDbCommand


        Dim myconn As OleDbConnection
        connstr = ConnectionString


        myconn = New OleDbConnection(connstr)


        cmdstr = "delete from contentlink where filesetid = " & argfilesetid.ToString

        myconn.Open()

        cmd = New OleDbCommand(cmdstr, myconn)
        cmd.ExecuteNonQuery()

        myconn.Close()

    End Sub
    ''' <summary>
    ''' Deletes from disk the files linked with PlayOrder &gt; 0. This must run before
    ''' DeleteContentLink: once the links are gone, this query finds nothing, and the shared-file
    ''' count would be 0.
    ''' </summary>
    Public Sub DeleteFilesForFileSet(ByVal argfilesetid As Integer, ByVal argApplicationStartupPath As String)
        Dim mydr As OleDbDataReader

        Dim mycmd As OleDbCommand
        Dim myconn As OleDbConnection
        Dim fileid As Integer
        Dim cmdstring As String
        Dim connectionstr As String
        connectionstr = ConnectionString


        myconn = New OleDbConnection(connectionstr)


        cmdstring = "select * from contentlink where playorder > 0 and filesetid = " & argfilesetid.ToString
        myconn.Open()
        mycmd = New OleDbCommand(cmdstring, myconn)
        mydr = mycmd.ExecuteReader
        While mydr.Read


            fileid = mydr.GetInt32(mydr.GetOrdinal("contentfileid"))

            ' We have the contentfileid now we need to remove the actual file from disk
            ' First get the file name

            DeleteFileForContentID(fileid, argApplicationStartupPath)
        End While


        myconn.Close()

    End Sub
    ''' <summary>
    ''' Deletes a content file from disk only if it exists and exactly one ContentLink row refers to
    ''' it. A file shared by two filesets is kept. The ContentFiles row itself is not removed.
    ''' </summary>
    Public Sub DeleteFileForContentID(ByVal argcontentid As Integer, ByVal argApplicationStartupPath As String)
        Dim mydr As OleDbDataReader
       
        Dim mycmd As OleDbCommand
        Dim myconn As OleDbConnection
        Dim cmdstring, filepath As String
        Dim connectionstr As String
        connectionstr = ConnectionString


        myconn = New OleDbConnection(connectionstr)


        cmdstring = "select * from contentfiles where fileid = " & argcontentid.ToString
        myconn.Open()
        mycmd = New OleDbCommand(cmdstring, myconn)
        mydr = mycmd.ExecuteReader

        While mydr.Read


            filepath = mydr.GetString(mydr.GetOrdinal("filename"))
            ' The path is resolved one folder above the start-up path. For example, "C:\App\bin" &
            ' "\..\" & "video\a.wmv" refers to C:\App\video\a.wmv.
            filepath = argApplicationStartupPath & "\..\" & filepath
            ' We have the contentlinkid now we need to remove the actual file from disk
            ' First get the file name
            'Test for existance before deletion


            Dim fileinf As New FileInfo(filepath)

            If fileinf.Exists Then
                Try

                    ' The count is taken while the links still exist, which is why the caller's
                    ' order matters. Delete errors are swallowed.
                    If HowManyFileSetsDoesThisContentIdBelongTo(argcontentid) = 1 Then
                        Kill(filepath)
                    End If
                Catch ex As Exception

                End Try
        
            End If
        End While


        myconn.Close()

    End Sub
    ''' <summary>
    ''' Counts ContentLink rows for the content file. Two links in the same fileset count as 2, and
    ''' a file with no links gives 0, because no group row is returned.
    ''' </summary>
    Public Function HowManyFileSetsDoesThisContentIdBelongTo(ByVal argcontentfileid As Integer) As Integer


        Dim connectionstr, cmdstr As String
        Dim mycmd As OleDbCommand
        Dim myconn As OleDbConnection
        Dim dr As OleDbDataReader
        Dim mycount As Integer

        connectionstr = ConnectionString
        myconn = New OleDbConnection(connectionstr)

        cmdstr = "SELECT ContentFileID, Count(ContentLink.ContentFileID) AS CountOfContentFileID"
        cmdstr &= " FROM ContentLink"
        cmdstr &= " GROUP BY ContentFileID HAVING Contentfileid = " & argcontentfileid.ToString

        myconn.Open()

        mycmd = New OleDb.OleDbCommand(cmdstr, myconn)
        dr = mycmd.ExecuteReader
        While dr.Read()

            mycount = dr.GetInt32(dr.GetOrdinal("CountOfContentFileID"))

        End While


        myconn.Close()

        HowManyFileSetsDoesThisContentIdBelongTo = mycount


    End Function

    ''' <summary>
    ''' Counts filesets whose GroupID equals argGroupID; if there are none, the count is 0.
    ''' </summary>
    Public Function HowManyVideosInGroup(ByVal argGroupID As Integer) As Integer
        Dim connectionstr, cmdstr As String
        Dim mycmd As OleDbCommand
        Dim myconn As OleDbConnection
        Dim dr As OleDbDataReader
        Dim FileSetCount As Integer

        connectionstr = ConnectionString
        myconn = New OleDbConnection(connectionstr)

        cmdstr = "SELECT Count(filesetid) AS CountOfFilesetIDs from filesets WHERE Groupid = " & argGroupID.ToString

        myconn.Open()

        mycmd = New OleDb.OleDbCommand(cmdstr, myconn)
        dr = mycmd.ExecuteReader
        While dr.Read()

            FileSetCount = dr.GetInt32(dr.GetOrdinal("CountOfFilesetIDs"))

        End While

        myconn.Close()

        HowManyVideosInGroup = FileSetCount
    End Function
    ''' <summary>
    ''' Returns LeaveBehindURL of the last row read. With no matching row the result is Nothing,
    ''' unlike WhatisURLforLeaveBehind, which falls back to a fixed path.
    ''' </summary>
    Public Function getstreamURL(ByVal argFileSetID As Integer) As String
        Dim connectionstr, cmdstr As String
        Dim mycmd As OleDbCommand
        Dim myconn As OleDbConnection
        Dim dr As OleDbDataReader

        connectionstr = ConnectionString
        myconn = New OleDbConnection(connectionstr)

        cmdstr = "SELECT LeaveBehindURL from filesets WHERE filesetid = " & argFileSetID.ToString

        myconn.Open()

        mycmd = New OleDb.OleDbCommand(cmdstr, myconn)
        dr = mycmd.ExecuteReader
        While dr.Read()

            getstreamURL = dr.GetString(dr.GetOrdinal("LeaveBehindURL"))

        End While

        myconn.Close()


    End Function

End Class
