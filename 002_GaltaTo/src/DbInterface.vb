Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Each method opens its own connection to the Jet database and closes it before returning.
''' </summary>
Public Class DbInterface
    Public connectionString As String
    ''' <summary>
    ''' Returns Nothing when no file with status 0 remains.
    ''' </summary>
    Public Function GetNextFile() As FileTransfer.FileItem
        Dim DR As OleDbDataReader

        'Make a File object
        Dim myFile As FileTransfer.FileItem

        'The database connection
        Dim MyConn As New OleDbConnection(connectionString)

        'The database command ( I think of this as a SQL Query)
        Dim MyCmd As OleDbCommand

        'Open the database
        MyConn.Open()

        'Define a database command
        '(select only our current files)
        Dim tsql As String
        ' Files are handed out one at a time in DownloadGroupID, then OrderInGroup order. Only
        ' status 0 rows are queued, so a file leaves the queue once UpdateFileStatus writes any
        ' enum value (1 to 4).
        tsql = "SELECT Top 1 * FROM ContentFiles where status=0 order by DownloadGroupID, OrderInGroup"
        MyCmd = New OleDbCommand(tsql, MyConn)
        MyCmd.CommandType = CommandType.Text

        'Execute the database command,
        'setting a datareader to the result
        DR = MyCmd.ExecuteReader()

        'Define an new local File object
        myFile = New FileTransfer.FileItem()

        If DR.Read Then
            ' Read data from the datareader into the Fileobject
            myFile.FileID = DR.GetInt32(DR.GetOrdinal("FileID"))
            ' A null TempFileName becomes an empty string, so callers can Trim it, as
            ' UpdateTempFile does.
            If DR.IsDBNull(DR.GetOrdinal("TempFileName")) Then
                myFile.TempFileName = ""
            Else
                myFile.TempFileName = DR.GetString(DR.GetOrdinal("TempFileName"))
            End If
            myFile.FileName = DR.GetString(DR.GetOrdinal("FileName"))
            ' The packet size is fixed here. DoesFileSizeMatchDB uses the same 4000 as its size
            ' tolerance.
            myFile.PacketSize = 4000

        Else
            ' No more records
            myFile = Nothing

        End If

        'Close the datareader connection
        DR.Close()

        'Close the database
        MyConn.Close()

        GetNextFile = myFile
    End Function

    Public Sub DeleteContentFileEntry(ByVal argFileID As Integer)

        Dim MyCmd As OleDbCommand
        Dim MyConn As OleDbConnection

        Try
            MyConn = New OleDbConnection(connectionString)

            MyConn.Open()
            Dim tsql As String
            ' Only the ContentFiles row is removed. Its ContentLink rows stay until
            ' DeleteContentFileLinkEntry is called.
            tsql = "delete from contentfiles where fileid = " & argFileID.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()
        Catch
        End Try
        MyConn.Close()

    End Sub

    Public Sub DeleteContentFileLinkEntry(ByVal argFileID As Integer)

        Dim MyCmd As OleDbCommand
        Dim MyConn As OleDbConnection

        Try
            MyConn = New OleDbConnection(connectionString)
            MyConn.Open()
            Dim tsql As String
            tsql = "delete from contentlink where ContentFileID = " & argFileID.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()
        Catch
        End Try
        MyConn.Close()

    End Sub

    Public Sub ReDownloadContentFileEntry(ByVal argFileID As Integer)

        Dim MyCmd As OleDbCommand
        Dim MyConn As OleDbConnection

        Try
            MyConn = New OleDbConnection(connectionString)
            MyConn.Open()
            Dim tsql As String
            ' Status 0 puts the file back at its place in the GetNextFile queue.
            tsql = "update contentfiles set status = 0 where fileid = " & argFileID.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()
        Catch
        End Try
        MyConn.Close()

    End Sub

    ''' <summary>
    ''' Values start at 1. Status 0, which GetNextFile and the requeue statements use, has no member
    ''' here.
    ''' </summary>
    Public Enum enumFileStatus
        NotStarted = 1
        FileCopyPending = 2
        ErroredOut = 3
        Complete = 4
    End Enum

    Public Function UpdateFileStatus(ByVal argFileiD As Integer, ByVal argFileStatus As enumFileStatus) As Boolean
        Try
            Dim MyConn As New OleDbConnection(connectionString)
            MyConn.Open()
            Dim tsql As String
            ' The enum is written as its number, 1 to 4, so the SQL comparisons against 2 and 4
            ' elsewhere rely on these values staying fixed.
            tsql = "Update ContentFiles set status= " & Convert.ToInt32(argFileStatus).ToString & " where FileID=" & argFileiD.ToString
            Dim MyCmd As New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()
            UpdateFileStatus = True
            MyConn.Close()
        Catch
            UpdateFileStatus = False
        End Try
    End Function

    Public Function UpdateTempFile(ByVal argFI As FileTransfer.FileItem) As Boolean
        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()
        Dim tsql As String
        tsql = "Update ContentFiles Set TempFileName = ? where FileID = " & argFI.FileID.ToString
        Dim MyCmd As New OleDbCommand(tsql, MyConn)
        ' OLE DB parameters bind by position to each ?, not by name. Parameters must be added in
        ' the order their ? marks appear.
        MyCmd.Parameters.AddWithValue("@TempFileName", argFI.TempFileName.Trim)
        Try
            MyCmd.ExecuteNonQuery()
            UpdateTempFile = True
        Catch
            UpdateTempFile = False
        End Try
        Try
            MyConn.Close()
        Catch ex As Exception
        End Try
    End Function

    Public Function CompleteFile(ByVal argFI As FileTransfer.FileItem) As Boolean
        'Run this when a file is completely copied
        'This routine updates database tables,
        ' and shuffles files to appropriate
        ' folders.
    End Function

    Private Function DBThis()
        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()

        Dim MyCmd As OleDbCommand
        Dim DR As OleDbDataReader
        Dim tsql As String

        tsql = "SELECT * FROM Defaults"
        MyCmd = New OleDbCommand(tsql, MyConn)

        DR = MyCmd.ExecuteReader(CommandBehavior.SingleRow)

        If DR.Read Then
            'write data from the datareader to the fileobject

        End If
        DR.Close()

        MyConn.Close()
    End Function

    Public Sub UpdateCurrentTime(ByVal argCurrentTime As DateTime)
        Try
            Dim myConn As New OleDbConnection(connectionString)
            myConn.Open()
            Dim myCmd As OleDbCommand
            Dim tsql As String
            ' Only the date part is stored, from ToShortDateString. The time of day is dropped.
            ' The row updated is the one with IndexValue 1, which CreateTimeTable inserts.
            tsql = "UPDATE DALRIVELTIME SET CurrentTime = '" & argCurrentTime.ToShortDateString & "' where IndexValue = 1"
            myCmd = New OleDbCommand(tsql, myConn)
            myCmd.ExecuteNonQuery()
            myConn.Close()
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetChannels() As Integer()
        'The database connection
        Dim MyConn As New OleDbConnection(connectionString)

        'The database command ( I think of this as a SQL Query)
        Dim MyCmd As OleDbCommand

        '****************************
        ' Get the Channels tha tthe dalrivel subscribes to
        '****************************

        'Open the database
        MyConn.Open()

        'Define a database command
        '(select only the enabled channels)
        Dim tsql As String
        ' Enabled is stored as 1 or 0 by CheckDalriVelChannels. Any non-zero value counts as
        ' subscribed. Highest GroupID comes first.
        tsql = "select GroupID from FileGroups where enabled <> 0 order by groupid desc"
        MyCmd = New OleDbCommand(tsql, MyConn)
        MyCmd.CommandType = CommandType.Text

        'Execute the database command,
        'setting a datareader to the result
        Dim DR As OleDbDataReader
        DR = MyCmd.ExecuteReader()
        Dim myCounter As Integer
        myCounter = 0
        Dim locChannels() As Integer
        While DR.Read
            ' The array grows by one per row. When no channel is enabled, the loop never runs and
            ' the function returns Nothing, not an empty array.
            ReDim Preserve locChannels(myCounter)
            locChannels.SetValue(DR.GetInt32(DR.GetOrdinal("GroupID")), myCounter)
            myCounter = myCounter + 1
        End While

        'Close the datareader connection
        DR.Close()

        'Close the database
        MyConn.Close()

        '*************************************************
        ' end get channels
        '**************************************************

        Return locChannels
    End Function

    ''' <summary>
    ''' True when at least one FileSets row has this ID.
    ''' </summary>
    Public Function FileSetExists(ByVal argFileSetID As Integer) As Boolean
        '  returns a boolean to the existence of the file in the 
        '  database.
        '****************************
        'Entry point defintion:
        '   Given a FileID, the function returns yes/no
        '
        ' Note: For accurate results, all the file items
        '   have to be present in order to check.  This 
        '   object (the dbinterface) has no validation,
        '   thus, it will check, using only what is entered.
        '   validation should be done outside of this
        '**********************
        Dim MyConn As New OleDbConnection(connectionString)
        Dim MyCmd As OleDbCommand
        Dim DR As OleDbDataReader
        MyConn.Open()
        '****************************
        'check to see if the fileset exists
        '
        'Note: for now, duplicates are fine
        '*******************************************
        Dim tsql As String

        tsql = "Select FilesetID from Filesets where FilesetID = " & argFileSetID.ToString

        MyCmd = New OleDbCommand(tsql, MyConn)
        MyCmd.CommandType = CommandType.Text

        'Execute the database command,
        'setting a datareader to the result
        DR = MyCmd.ExecuteReader()
        If DR.Read Then
            FileSetExists = True
        Else
            FileSetExists = False
        End If
        DR.Close()
        MyConn.Close()

    End Function

    ''' <summary>
    ''' Returns False on any error, including an insert of a FileSetID that already exists.
    ''' </summary>
    Public Function DBFileSet(ByVal argFI As dsv2.ServerFileSet) As Boolean
        '  Inserts records into the filesets table using the object values
        Try

            '****************************
            'Entry point defintion:
            '**********************
            Dim MyConn As New OleDbConnection(connectionString)
            MyConn.Open()
            Dim MyCmd As OleDbCommand

            'insert a FileItem object into the database

            Dim tsql As String
            tsql = "Insert Into filesets (FileSetID, GroupID, Thumbnail, [Name], description, priority, ShouldUpdate, LeaveBehindImage, LeaveBehindURL)"
            tsql = tsql & " VALUES ("

            tsql = tsql & " " & argFI.FileSetID.ToString & ", "
            tsql = tsql & " " & argFI.GroupID.ToString & ", "
            ' Single quotes are doubled so that text values can sit inside quoted SQL literals.
            tsql = tsql & " '" & argFI.Thumbnail.Replace("'", "''") & "', "
            tsql = tsql & " '" & argFI.SetName.Replace("'", "''") & "', "
            tsql = tsql & " '" & argFI.Description.Replace("'", "''") & "', "
            tsql = tsql & " " & argFI.Priority.ToString & ", "
            tsql = tsql & " " & argFI.ShouldUpdate.ToString & ", "
            tsql = tsql & " ?, "
            tsql = tsql & " ?) "

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            ' The two parameters fill the two ? marks in this order: image, then URL.
            MyCmd.Parameters.AddWithValue("@LeaveBehindImage", argFI.LeaveBehindImage.ToString)
            MyCmd.Parameters.AddWithValue("@LeaveBehindURL", argFI.LeaveBehindURL.ToString)
            MyCmd.ExecuteNonQuery()

            MyConn.Close()

            Return True

        Catch
            Return False

        End Try
    End Function

    Public Function ContentFileExists(ByVal argContentID As Integer) As Boolean
        ' Returns a boolean value indicating the existence of the content file in the 
        '  database.

        Dim MyConn As New OleDbConnection(connectionString)
        Dim MyCmd As OleDbCommand
        Dim DR As OleDbDataReader
        MyConn.Open()
        '****************************
        'Check the file for its existence in the database
        '
        '*******************************************
        Dim tsql As String
        tsql = "Select FileID from ContentFiles where FileID = " & argContentID.ToString

        MyCmd = New OleDbCommand(tsql, MyConn)
        MyCmd.CommandType = CommandType.Text

        'Execute the database command,
        'setting a datareader to the result
        DR = MyCmd.ExecuteReader()
        If DR.Read Then
            ContentFileExists = True
        Else
            ContentFileExists = False
        End If
        DR.Close()
        MyConn.Close()
    End Function

    ''' <summary>
    ''' An error returns False, the Boolean default, the same as a link that does not exist.
    ''' </summary>
    Public Function FileLinkFileExists(ByVal argFileSEtID As Integer, ByVal argContentID As Integer) As Boolean
        '  returns a boolean value indicating the existence of the file link in the 
        '  database.

        Dim DR As OleDbDataReader
        Try
            Dim MyConn As New OleDbConnection(connectionString)
            Dim MyCmd As OleDbCommand
            MyConn.Open()
            '****************************
            'Check to see if the filelink exists, fileset and contentid
            '
            '*******************************************
            Dim tsql As String
            tsql = "Select FileSetID from ContentLink where FileSetID = " & argFileSEtID.ToString & " and ContentFileID = " & argContentID.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text

            'Execute the database command,
            'setting a datareader to the result
            DR = MyCmd.ExecuteReader()
            If DR.Read Then
                FileLinkFileExists = True
            Else
                FileLinkFileExists = False
            End If
            DR.Close()
            MyConn.Close()
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Adds or refreshes one content file and links it to argFileSetID. Returns False if any step
    ''' throws.
    ''' </summary>
    Public Function DBContentFile(ByVal argFileSetID As Integer, ByVal argFI As dsv2.ServerContentFile) As Boolean
        ' for now, the content file is copied over, without updating any expirations dates, file name, or other fields - so don't change a file
        '  name and expect the file to be added...it won't be - the only solution is to delete the database and start over.

        'Inserts records into the CONTENTfiles table using the object values
        Dim MyConn As OleDbConnection
        Dim MyCmd As OleDbCommand
        Dim MyCmd2 As OleDbCommand

        Try
            Dim tsql As String

            '****************************
            'Entry point defintion:
            'ArgFI is a maximized contentfile from the  filegroup
            '   

            '**********************
            'see if the file Exists
            If ContentFileExists(argFI.ContentID) Then
                'set it to download again
                MyConn = New OleDbConnection(connectionString)
                MyConn.Open()
                ' An existing file is sent back to status 0 so GetNextFile queues it again, unless
                ' it is at 1 or 4. Statuses 2 and 3 (copy pending, errored out) are requeued. A
                ' file that is NotStarted or Complete keeps its status.
                tsql = "update ContentFiles set status = 0 where status <> 1 and status <> 4 and FileID = " & argFI.ContentID.ToString
                MyCmd = New OleDbCommand(tsql, MyConn)
                MyCmd.CommandType = CommandType.Text
                MyCmd.ExecuteNonQuery()

                ' This runs whatever the status is, so a refreshed file set always carries the
                ' newest expiration date onto a file it already has.
                tsql = "update ContentFiles set ExpirationDate = '" & argFI.ExpirationDate.ToShortDateString & "' where FileID = " & argFI.ContentID.ToString
                MyCmd = New OleDbCommand(tsql, MyConn)
                MyCmd.CommandType = CommandType.Text
                MyCmd.ExecuteNonQuery()

                DBContentFile = True
            Else
                '**************************
                'insert a FileItem object into the database

                MyConn = New OleDbConnection(connectionString)
                MyConn.Open()

                ' Status is not in the column list, so a new row gets the column's default.
                ' GetNextFile only picks the row up if that default is 0.
                tsql = "Insert Into ContentFiles (FileID, DownloadGroupID, OrderInGroup, FileSize, ExpirationDate, FileName)"
                tsql = tsql & " VALUES ("

                tsql = tsql & " " & argFI.ContentID.ToString
                tsql = tsql & ", " & argFI.DownloadGroupID.ToString
                tsql = tsql & ", " & argFI.OrderInGroup.ToString
                tsql = tsql & ", " & argFI.FileSize.ToString
                tsql = tsql & ", '" & argFI.ExpirationDate.ToShortDateString
                tsql = tsql & "', ?)"

                'This is to keep the system from crashing when processing too fast
                Thread.Sleep(250)

                MyCmd = New OleDbCommand(tsql, MyConn)
                MyCmd.CommandType = CommandType.Text
                MyCmd.Parameters.AddWithValue("@FileName", argFI.FileName.Trim)
                MyCmd.ExecuteNonQuery()

            End If

            ' The link is checked apart from the file. A file already stored for one file set
            ' still gets a new ContentLink row when it turns up in another set.
            If FileLinkFileExists(argFileSetID, argFI.ContentID) Then
            Else
                'insert a FileItem object into the database

                tsql = "Insert Into ContentLink (FileSetID, ContentFileID, PlayOrder, AllowControls, SecondaryContentFileID)"
                tsql = tsql & " VALUES ("

                tsql = tsql & " " & argFileSetID.ToString & ", "
                tsql = tsql & " " & argFI.ContentID.ToString & ", "
                tsql = tsql & " " & argFI.Playorder.ToString & ", "
                ' SecondaryContentFileID is always written as 0 here.
                tsql = tsql & " " & argFI.AllowControls.ToString & ", 0)"

                ' This uses the connection opened in whichever branch ran above, so both branches
                ' must leave MyConn open.
                MyCmd2 = New OleDbCommand(tsql, MyConn)
                MyCmd2.CommandType = CommandType.Text
                MyCmd2.ExecuteNonQuery()

            End If

            DBContentFile = True

        Catch
            DBContentFile = False

        End Try

        ' When it is too fast for the system, it crashes
        Try
            MyConn.Close()
        Catch ex As Exception
        End Try


    End Function

    Public Function FileSetFinished(ByVal argFileID As Integer) As Boolean
        'Given a File Item, tell if it is the last file in the fileset to be transferred
        'this would be queried in the copy complete section
        Try

            Dim MyConn As OleDbConnection
            Dim MyCmd As OleDbCommand
            Dim DR As OleDbDataReader
            Dim tsql As String

            '****************************
            '  Find out what fileset the argfileid is part of
            '*******************************************
            Dim locFileSetID As Integer
            ' A file that sits in several file sets is judged only by the highest FileSetID that
            ' holds it.
            locFileSetID = GetFileSetID(argFileID)

            '****************************
            'Once we have the fileset ID, select all the files that belong to it
            ' that are in a status of anything other than complete (meaning they still need to be transfered)
            ' if there are any files not transfered yet, return false
            ' if no files, then we are complete
            '
            MyConn = New OleDbConnection(connectionString)
            MyConn.Open()
            tsql = " SELECT ContentLink.FileSetID, ContentFiles.Status"
            tsql = tsql & " FROM ContentLink INNER JOIN ContentFiles ON ContentLink.ContentFileID = ContentFiles.FileID"
            ' Status 4 is enumFileStatus.Complete. A file set counts as finished when none of its
            ' linked files has another status. A file with no link gives file set 0, which matches
            ' no rows, so the result is True.
            tsql = tsql & " WHERE (((ContentLink.FileSetID)=" & locFileSetID.ToString & ") AND ((ContentFiles.Status)<>4));"
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            DR = MyCmd.ExecuteReader
            If DR.Read Then
                ' we found a file that is not finished tranfering
                FileSetFinished = False
            Else
                'no unfinished files
                FileSetFinished = True
            End If
            DR.Close()
            MyConn.Close()

            '*******************************************
            ' end find out if the fileset has been transfered
            '************************************************
            'return true if no unfinished files

        Catch
            Return False
        End Try
    End Function

    Public Function GetFileSetID(ByVal argFileID As Integer) As Integer
        ' this routine returns the fileset ID given only a file id
        '  this was needed on a call to complete the file copy - the file info does not contain the fileset id - yet.

        Dim MyConn As New OleDbConnection(connectionString)
        Try
            '****************************
            'Entry point defintion:
            'ArgFileID is a acontent file id
            '   It queries the database and returns the highest fileset id it is a member of
            '   This call is to be used only if the argfileid is contained - yet it is not yet officially acknowledged in any fileset.
            '   This means it was acknowledged, but the fileset completes and finishes the file name.
            '   
            '******************************************

            Dim MyCmd As OleDbCommand
            Dim DR As OleDbDataReader
            MyConn.Open()
            '****************************
            'query the highest fileset id that contains the file
            '
            '*******************************************
            Dim tsql As String
            ' When the file has no link, Max returns one row holding a null. GetInt32 then throws,
            ' and the Catch closes the connection and returns 0.
            tsql = " select Max(FileSetID) as MaxID from ContentLink where ContentFileID = " & argFileID.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text

            'Execute the database command,
            'setting a datareader to the result
            DR = MyCmd.ExecuteReader()
            If DR.Read Then
                '***************************
                'the one and only fileset id for the add
                GetFileSetID = DR.GetInt32(DR.GetOrdinal("MaxID"))

            Else
                GetFileSetID = 0

            End If
            DR.Close()
            MyConn.Close()
        Catch
            MyConn.Close()
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The database file dalrivelex.dsd is expected in the folder of the running module. The module
    ''' file name is cut from its full path, so ...\agent.exe becomes ...\ and the name is appended.
    ''' </summary>
    Public Sub New()
        'Constructor
        'set the connection string for the Jet access db
        Dim m As [Module]
        m = [Assembly].GetExecutingAssembly().GetModules()(0)
        Dim strPath As String = m.FullyQualifiedName.Replace(m.Name, "")

        connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & strPath & "dalrivelex.dsd;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
    End Sub


    Public Sub CheckDalriVelChannels(ByVal argChannelID As Integer, ByVal argGroupName As String, ByVal argGroupImage As String, ByVal enabled As Boolean)

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()

        'Note: this has to be in a Try because of potential duplicates,
        '  or primary key violations
        Try
            Dim MyCmd As OleDbCommand
            Dim MyCmd2 As OleDbCommand
            Dim DR As OleDbDataReader

            '****************************
            'First check to see if the channel record exists in the database already
            ' if yes, update
            ' if no, insert
            '*******************************************
            Dim tsql As String

            tsql = "select GroupID from FileGroups where GroupID = " & argChannelID.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text

            '******************************
            'Execute the database command,
            'setting a datareader to the result
            DR = MyCmd.ExecuteReader()

            '  read what comes back - 
            '  if the record is not found, then the next value is false, indicating
            '  the insert type of query must be used
            Dim locInsertRecord As Boolean
            ' No row means the channel is new, so it is inserted. Otherwise the existing row is
            ' updated in place, with enabled rewritten as 1 or 0.
            If DR.Read = False Then
                locInsertRecord = True
            Else
                locInsertRecord = False
            End If

            DR.Close()

            '****************************
            'we now have determined whether or not to do an locinsertrecord (= true) or updaterecord (locinsertrecord = false) statement
            '*******************************************


            If locInsertRecord Then
                tsql = "Insert Into FileGroups (GroupID, GroupName, GroupImage, enabled) VALUES "
                tsql = tsql & " (" & argChannelID.ToString & ", ?, ?, " & IIf(enabled, "1", "0") & ")"
                MyCmd2 = New OleDbCommand(tsql, MyConn)
                MyCmd2.CommandType = CommandType.Text
                ' The name, then the image, must match the ? order in both the insert and the
                ' update.
                MyCmd2.Parameters.AddWithValue("@GroupName", argGroupName.Trim)
                MyCmd2.Parameters.AddWithValue("@GroupImage", argGroupImage.Trim)
                MyCmd2.ExecuteNonQuery()
            Else
                tsql = "Update FileGroups SET GroupName = ?, GroupImage = ?, enabled = " & IIf(enabled, "1", "0")
                tsql = tsql & " WHERE GroupID = " & argChannelID.ToString & ""
                MyCmd2 = New OleDbCommand(tsql, MyConn)
                MyCmd2.CommandType = CommandType.Text
                MyCmd2.Parameters.AddWithValue("@GroupName", argGroupName.Trim)
                MyCmd2.Parameters.AddWithValue("@GroupImage", argGroupImage.Trim)
                MyCmd2.ExecuteNonQuery()
            End If
            MyConn.Close()
            MyConn = Nothing
        Catch ex As Exception

        End Try

        Try
            MyConn.Close()

        Catch ex As Exception
        End Try
    End Sub


    Public Sub DeleteChannelSubscriptions(ByVal argChannelID As Integer)

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()

        'Note: this has to be in a Try because of potential duplicates,
        '  or primary key violations
        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String
            tsql = "delete from FileGroups where GroupID = " & argChannelID.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()
            MyConn.Close()
            MyConn = Nothing
        Catch ex As Exception
        End Try

        Try
            MyConn.Close()

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Each step has its own Try and connection, so a failed step does not stop the ones after it.
    ''' </summary>
    Public Sub DeleteContentforNonExistentDalriVels(ByVal argChannelID As Integer)

        '  NOTE! This sub is called 
        '  when you stop processing a channel
        '  to make sure you don't take away files and fileset information
        '  from DALRIVELS THAT YOU PROCESSED!!!!***************************************

        'This routine deletes all files contained in filesets that are in the
        '  channel specified.
        'The oleexecute command can't run the delete command - so I created this one
        '  as a stopgap measure.
        ' Three steps are needed to delete these records
        '  1. delete from the contentfiles, contentlinks, and filesets records

        '******************************
        ' delete contentfiles
        '**********************
        Try

            Dim MyConn As New OleDbConnection(connectionString)
            MyConn.Open()

            Dim MyCmd As OleDbCommand
            Dim tsql As String

            ' These three deletes must run in this order. Content files are found through
            ' ContentLink joined to Filesets, and links through Filesets. Removing filesets or
            ' links first would leave the earlier steps nothing to match.
            tsql = "DELETE FROM(ContentFiles)"
            tsql = tsql & "WHERE (((ContentFiles.FileID) In (SELECT distinct ContentLink.ContentFileID "
            tsql = tsql & "FROM Filesets INNER JOIN ContentLink ON Filesets.FileSetID = ContentLink.FileSetID "
            tsql = tsql & "WHERE (((Filesets.GroupID)= " & argChannelID.ToString & " )))))"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

            MyConn.Close()
            MyConn = Nothing

        Catch ex As Exception
        End Try

        '********************************
        ' delete contentLink
        '*********************************************

        Try

            Dim MyConn As New OleDbConnection(connectionString)
            MyConn.Open()
            Dim MyCmd As OleDbCommand
            Dim tsql As String

            tsql = "DELETE FROM ContentLink "
            tsql = tsql & "WHERE ContentLink.FileSetID in (Select distinct Filesets.FileSetID FROM Filesets "
            tsql = tsql & "WHERE Filesets.GroupID=" & argChannelID.ToString & ")"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()
            MyConn.Close()
            MyConn = Nothing

        Catch ex As Exception
        End Try

        '******************************************************************
        'This section deletes the 
        'entries in the FileSets table
        '*****************************************************

        ' Now delete the filesets for the channel

        Try

            Dim MyConn As New OleDbConnection(connectionString)
            MyConn.Open()
            Dim MyCmd As OleDbCommand
            Dim tsql As String

            tsql = "DELETE FROM (FileSets) "
            tsql = tsql & "WHERE (FileSets.GroupID) = " & argChannelID.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

            MyConn.Close()
            MyConn = Nothing

        Catch ex As Exception
        End Try
    End Sub

    Public Sub CreateGlobalTable()

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()


        ' Just clear out the table

        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String
            ' The drop throws when the table does not exist, and that is caught, so the create
            ' below runs either way. Every stored GLOBALS row is lost.
            tsql = "DROP TABLE GLOBALS"
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

        Catch ex As Exception
        End Try

        ' Create the table again

        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String

            tsql = "Create Table GLOBALS (DalriVelID Int Not Null, DalriVelGUID Char(50) Not Null, DalriVelName Char(50) Not Null, ChannelLowerBound Int Not Null, ChannelUpperBound Int, Primary Key(DalriVelID))"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

            MyConn.Close()

        Catch
        End Try
    End Sub

    Public Sub InsertGlobalTable(ByVal argDalriVelID As Integer, ByVal argDalriVelName As String, ByVal argDalriVelGUID As String, ByVal argChannelLower As Integer, ByVal argChannelUpper As Integer)
        'Given information, it inserts the information into thedatabase

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()
        Try
            Dim MyCmd As OleDbCommand

            Dim tsql As String
            tsql = "INSERT INTO GLOBALS "
            tsql = tsql & "(DalriVelID, DalriVelName, DalriVelGUID, ChannelLowerBound, ChannelUpperBound) "
            tsql = tsql & "VALUES (" & argDalriVelID.ToString & ", ?, ?, " & argChannelLower.ToString & "," & argChannelUpper.ToString & ")"
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            ' A Nothing name or GUID becomes an empty string, because both columns are Not Null.
            ' The parameter order follows the column list: name first, then GUID.
            MyCmd.Parameters.AddWithValue("@DalriVelName", If(argDalriVelName, ""))
            MyCmd.Parameters.AddWithValue("@DalriVelGUID", If(argDalriVelGUID, ""))
            MyCmd.ExecuteNonQuery()

            MyConn.Close()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the channel of a file through ContentLink and Filesets.
    ''' </summary>
    Public Function GetChannelFromFileID(ByVal argFileID As Integer) As Integer

        '  This function takes a file id and returns the channel (group) id
        '  of the fileset that contains it
        Try

            Dim MyConn As New OleDbConnection(connectionString)
            Dim MyCmd As OleDbCommand
            Dim DR As OleDbDataReader


            MyConn.Open()
            Dim tsql As String

            ' When a file belongs to several file sets, the first row read decides the channel.
            ' Row order is not specified. No match gives 0.
            tsql = "SELECT Filesets.GroupID FROM(Filesets) "
            tsql = tsql & "WHERE (((Filesets.FileSetID) In (SELECT distinct ContentLink.FileSetID FROM ContentFiles " & _
                "INNER JOIN ContentLink ON ContentFiles.FileID = ContentLink.ContentFileID " & _
                "WHERE (((ContentFiles.FileID)=" & argFileID.ToString & ")))))"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text

            'execute the command
            DR = MyCmd.ExecuteReader()
            If DR.Read Then
                'return the channel id
                GetChannelFromFileID = DR.GetInt32(DR.GetOrdinal("GroupID"))
            Else
                GetChannelFromFileID = 0
            End If

            'close connection (must close datareader first


            DR.Close()
            MyConn.Close()

        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Maps a channel to the GLOBALS row whose bounds enclose it.
    ''' </summary>
    Public Function GetDalriVelIDFromChannelID(ByVal argChannelID As Integer) As Integer
        'This function takes a channel id and turns it into a dalrivelid
        Try

            Dim MyConn As New OleDbConnection(connectionString)
            Dim MyCmd As OleDbCommand
            Dim DR As OleDbDataReader


            MyConn.Open()
            Dim tsql As String

            tsql = "SELECT DalriVelID FROM (Globals) "
            ' Both bounds are exclusive. With lower 100 and upper 200, channel 150 matches, but
            ' channels 100 and 200 return 0. A row whose ChannelUpperBound is null never matches.
            tsql = tsql & "WHERE (((GLOBALS.ChannelLowerBound)<" & argChannelID.ToString & ") AND ((GLOBALS.ChannelUpperBound)>" & argChannelID.ToString & "))"
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text

            'execute the command
            DR = MyCmd.ExecuteReader()
            If DR.Read Then
                'return the dalrivel id
                GetDalriVelIDFromChannelID = DR.GetInt32(DR.GetOrdinal("DalriVelID"))
            Else
                GetDalriVelIDFromChannelID = 0
            End If

            'close connection (must close datareader first


            DR.Close()
            MyConn.Close()

        Catch
            Return 0
        End Try
    End Function

    Public Function GetDalriVelGUIDFromChannelID(ByVal argChannelID As Integer) As String
        'This function takes a channel id and turns it into a dalrivel GUID
        Try

            Dim MyConn As New OleDbConnection(connectionString)
            Dim MyCmd As OleDbCommand
            Dim DR As OleDbDataReader


            MyConn.Open()
            Dim tsql As String

            tsql = "SELECT DalriVelGUID FROM (Globals) "
            ' This uses the same exclusive bounds as GetDalriVelIDFromChannelID. A channel with no
            ' match gives the string "0", not Nothing.
            tsql = tsql & "WHERE (((GLOBALS.ChannelLowerBound)<" & argChannelID.ToString & ") AND ((GLOBALS.ChannelUpperBound)>" & argChannelID.ToString & "))"
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text

            'execute the command
            DR = MyCmd.ExecuteReader()
            If DR.Read Then
                'return the GUID
                GetDalriVelGUIDFromChannelID = DR.GetString(DR.GetOrdinal("DalriVelGUID"))
            Else
                GetDalriVelGUIDFromChannelID = "0"
            End If

            'close connection (must close datareader first


            DR.Close()
            MyConn.Close()

        Catch
            Return "0"
        End Try
    End Function


    ''' <summary>
    ''' Each Create method throws inside its Try when the table already exists, and leaves the
    ''' database unchanged.
    ''' </summary>
    Public Sub CreateClickTable()

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()


        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String

            tsql = "Create Table CLICKS (ClicksID Int Identity Not Null, DalriVelID Int Not Null, FileSetID Integer Not Null, ClickDate datetime, Primary Key(ClicksID))"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

        Catch
        End Try
        MyConn.Close()
    End Sub

    Public Sub DeleteFileGroups(ByVal argGroupid As Integer)
        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()
        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String


            tsql = "Delete from FileGroups where groupid = " & argGroupid.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()
            MyConn.Close()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Adds or drops one column. For ADD, a default fill value is chosen by type.
    ''' </summary>
    Public Sub ModifyTable(ByVal argTablename As String, ByVal argColumnName As String, ByVal argColumnTypeandSize As String, ByVal argAddDelete As String)


        '  Modify table adds or deletes columns to a database
        '
        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()

        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String
            ' Both the action and the type must match exactly in upper case. Any other type given
            ' with ADD does nothing.
            If argAddDelete = "ADD" Then
                If argColumnTypeandSize = "INT" Then
                    tsql = "ALTER TABLE " & argTablename & " ADD " & argColumnName & " " & argColumnTypeandSize & " DEFAULT 0"
                    MyCmd = New OleDbCommand(tsql, MyConn)
                    MyCmd.CommandType = CommandType.Text
                    MyCmd.ExecuteNonQuery()
                    ' This sets every row still holding null, so rows from before the column
                    ' existed carry the same value as the default.
                    tsql = "UPDATE " & argTablename & " SET " & argColumnName & " = 0 where " & argColumnName & " is null"
                    MyCmd = New OleDbCommand(tsql, MyConn)
                    MyCmd.CommandType = CommandType.Text
                    MyCmd.ExecuteNonQuery()
                End If
                If argColumnTypeandSize = "TEXT" Then
                    tsql = "ALTER TABLE " & argTablename & " ADD " & argColumnName & " " & argColumnTypeandSize & " DEFAULT 'NONE'"
                    MyCmd = New OleDbCommand(tsql, MyConn)
                    MyCmd.CommandType = CommandType.Text
                    MyCmd.ExecuteNonQuery()
                    tsql = "UPDATE " & argTablename & " SET " & argColumnName & " = 'NONE' where " & argColumnName & " is null"
                    MyCmd = New OleDbCommand(tsql, MyConn)
                    MyCmd.CommandType = CommandType.Text
                    MyCmd.ExecuteNonQuery()
                End If
                If argColumnTypeandSize = "DATETIME" Then
                    tsql = "ALTER TABLE " & argTablename & " ADD " & argColumnName & " " & argColumnTypeandSize & " DEFAULT '1/1/2099'"
                    MyCmd = New OleDbCommand(tsql, MyConn)
                    MyCmd.CommandType = CommandType.Text
                    MyCmd.ExecuteNonQuery()
                    tsql = "UPDATE " & argTablename & " SET " & argColumnName & " = '1/1/2099' where " & argColumnName & " is null"
                    MyCmd = New OleDbCommand(tsql, MyConn)
                    MyCmd.CommandType = CommandType.Text
                    MyCmd.ExecuteNonQuery()
                End If


            End If
            ' The column is dropped with its data. Errors, such as a missing column, are
            ' swallowed.
            If argAddDelete = "DELETE" Then
                tsql = "ALTER TABLE " & argTablename & " DROP COLUMN " & argColumnName & ""
                MyCmd = New OleDbCommand(tsql, MyConn)
                MyCmd.CommandType = CommandType.Text
                MyCmd.ExecuteNonQuery()
            End If
        Catch

        End Try
        'Close the database
        MyConn.Close()

    End Sub

    ''' <summary>
    ''' Runs any statement that returns no rows. Errors are swallowed.
    ''' </summary>
    Public Sub OLESQLEXECUTE(ByVal argSQLText As String)
        '  ** to be used only for quick (read updater) queries of doom!!!!
        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()

        Try
            Dim MyCmd As OleDbCommand
            MyCmd = New OleDbCommand(argSQLText, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()
            MyConn.Close()
        Catch

        End Try
    End Sub

    Public Sub CreateErrorTable()

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()


        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String
            'I thought if the access table was like the sql one, you could get away with it
            '  but no, far too different - had to recode - but easy task
            tsql = "Create Table ERRORS (ErrorID Int Identity Not Null, DalriVelID Int Not Null, SystemID Integer Not Null, ErrorText Varchar(255) Not Null, ErrorDate datetime, Primary Key(ErrorID))"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

        Catch
        End Try
        MyConn.Close()
    End Sub
    Public Sub CreateTimeTable()

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()

        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String
            tsql = "Create Table DALRIVELTIME (CurrentTime datetime, IndexValue int)"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

            ' This seeds the single row that UpdateCurrentTime updates. If the table already
            ' exists, the create throws and this insert is skipped.
            tsql = "INSERT INTO DALRIVELTIME (IndexValue, CurrentTime) VALUES (1,'1/1/2099')"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

        Catch
        End Try
        MyConn.Close()
    End Sub
    Public Sub CreateGenderTable()

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()


        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String

            tsql = "Create Table GENDER (DalriVelID int, Gender VarChar(10))"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

        Catch
        End Try
        MyConn.Close()
    End Sub
    Public Sub CreateAgeTable()

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()


        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String

            tsql = "Create Table AGE (DalriVelID int, YearofBirth int)"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

        Catch
        End Try
        MyConn.Close()
    End Sub

    Public Sub CreateUserInfoTable()

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()


        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String

            tsql = "Create Table USERINFO (DalriVelID int, QuestionID int, [Value] VarChar(50), Uploaded int)"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

        Catch
        End Try
        MyConn.Close()
    End Sub

    Public Sub CreatePlayTable()

        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()


        Try
            Dim MyCmd As OleDbCommand
            Dim tsql As String

            tsql = "Create Table PLAYFILESET (PlayID Int Identity Not Null, FileSetID int, NumPlays int)"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()

        Catch
        End Try
        MyConn.Close()
    End Sub
    Public Sub AddError(ByVal argsystemID As Integer, ByVal argDalriVelID As Integer, ByVal argErrorText As String)
        'Given information, it inserts the information into thedatabase


        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()
        Dim MyCmd As OleDbCommand

        Dim tsql As String
        ' ErrorDate is written from Now in the machine's current date format. ErrorID is filled by
        ' the Identity column.
        tsql = "INSERT INTO ERRORS (SystemID, DalriVelID, ErrorText, ErrorDate) VALUES (" & argsystemID.ToString & "," & _
            argDalriVelID.ToString & ",?,'" & Now.ToString & "')"

        MyCmd = New OleDbCommand(tsql, MyConn)
        MyCmd.Parameters.AddWithValue("@ErrorText", argErrorText.ToString)
        Try
            MyCmd.ExecuteNonQuery()
        Finally
            MyConn.Close()
        End Try

    End Sub

    Public Sub SetCopyPendingtoPending()
        ' finds all the files with copy pending as a status
        ' and sets their status back to downloading-not started
        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()


        Try
            Dim MyCmd As OleDbCommand

            Dim tsql As String
            ' Status 2 is FileCopyPending. Setting it back to 0 puts those files back in the
            ' GetNextFile queue.
            tsql = "UPDATE CONTENTFILES SET STATUS = 0 WHERE STATUS = 2"

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try

        MyConn.Close()
    End Sub

    ''' <summary>
    ''' True when the recorded size and argFileSize differ by less than one packet.
    ''' </summary>
    Public Function DoesFileSizeMatchDB(ByVal argFileID As Integer, ByVal argFileSize As Integer) As Boolean
        'This code checks the file size to see if it registered
        ' if there is a problem, it returns a false for that length
        Try

            ' HowBigisFileinDB returns 0 for an unknown file or on error. An unknown file
            ' therefore only matches when argFileSize is below 4000.
            If HowBigisFileinDB(argFileID) = argFileSize Then
                Return True
            Else
                Try
                    Dim isitinRangeLength As Integer
                    isitinRangeLength = HowBigisFileinDB(argFileID) - argFileSize
                    ' The tolerance equals the 4000-byte PacketSize set in GetNextFile, so a size
                    ' that is off by less than one packet still counts as a match. For example, a
                    ' recorded 10000 against a received 6500 gives 3500, which returns True.
                    ' Against 6000 it gives 4000, which returns False.
                    If Math.Abs(isitinRangeLength) < 4000 Then
                        Return True
                    Else
                        Return False
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch
            Return False
        End Try
    End Function

    Public Function HowBigisFileinDB(ByVal argFileID As Integer) As Integer
        'Given a file id, it returns the file size recorded in the database
        Try

            Dim MyConn As New OleDbConnection(connectionString)
            Dim MyCmd As OleDbCommand
            Dim DR As OleDbDataReader


            MyConn.Open()
            Dim tsql As String

            tsql = "SELECT * from contentfiles where fileid = " & argFileID.ToString & " "
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text

            'execute the command
            DR = MyCmd.ExecuteReader()
            ' If no row is found or an error occurs, the function returns 0, the Integer default.
            If DR.Read Then
                'return the file size
                HowBigisFileinDB = DR.GetInt32(DR.GetOrdinal("filesize"))
            End If

            'close connection (must close datareader first


            DR.Close()
            MyConn.Close()

        Catch
        End Try
    End Function
    Public Function WhatisDalriVelTime() As DateTime
        'this function returns the time in the dalrivel
        Try

            Dim MyConn As New OleDbConnection(connectionString)
            Dim MyCmd As OleDbCommand
            Dim DR As OleDbDataReader


            MyConn.Open()
            Dim tsql As String

            tsql = "SELECT * from DALRIVELTIME"
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text

            'execute the command
            DR = MyCmd.ExecuteReader()
            If DR.Read Then
                'return the stored time
                WhatisDalriVelTime = DR.GetDateTime(DR.GetOrdinal("currenttime"))
            Else
                ' An empty table gives 1/1/2000. An error gives the default DateTime, because the
                ' Catch assigns nothing.
                WhatisDalriVelTime = CDate("1/1/2000")
            End If

            'close connection (must close datareader first


            DR.Close()
            MyConn.Close()

        Catch
        End Try
    End Function

    ''' <summary>
    ''' True means the statement ran, even if no row matched the file ID.
    ''' </summary>
    Public Function UpdateDownloadAttempts(ByVal argfileid As Integer, ByVal argdownloadattempts As Integer) As Boolean
        Dim MyConn As New OleDbConnection(connectionString)
        MyConn.Open()


        ' UpdateDownloadAttempts = True... if the command works.
        ' UpdateDownloadAttempts = false, if the command fails
        Try
            Dim MyCmd As OleDbCommand

            Dim tsql As String
            tsql = "UPDATE CONTENTFILES SET DownloadAttempts = " & argdownloadattempts.ToString & " WHERE fileid = " & argfileid.ToString & ""

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.ExecuteNonQuery()
            UpdateDownloadAttempts = True
        Catch ex As Exception
            UpdateDownloadAttempts = False
        End Try

        MyConn.Close()
    End Function

    ''' <summary>
    ''' Returns 0 for an unknown file and on error.
    ''' </summary>
    Public Function GetDownloadAttempts(ByVal argFileID As Integer) As Integer
        ' Given the fileid, this function returns the
        ' number of download attempts recorded for the file
        Try

            Dim MyConn As New OleDbConnection(connectionString)
            Dim MyCmd As OleDbCommand
            Dim DR As OleDbDataReader
            Dim tsql As String


            '****************************
            ' query the ContentFiles table for the downloadattempts value
            '*******************************************
            MyConn.Open()
            tsql = " select downloadattempts from ContentFiles where FileID = " & argFileID.ToString

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            DR = MyCmd.ExecuteReader
            If DR.Read Then
                GetDownloadAttempts = DR.GetInt32(DR.GetOrdinal("downloadattempts"))

            Else
                GetDownloadAttempts = 0

            End If
            DR.Close()
            MyConn.Close()

        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Only a strictly larger new value returns True. With a stored 3, a new 4 gives True, while a
    ''' new 3 or 2 gives False. A file set that is not stored also gives False.
    ''' </summary>
    Public Function ShouldUpdate(ByVal argFileSetiD As Integer, ByVal argNewShouldUpdateValue As Integer) As Boolean
        ' Given the fileset iD and a value, this function compares the given value
        ' to the existing record in the fileset table
        ' The purpose is to determine whether or not the filesetID must be updated
        ' because the fileset has been updated.

        Try

            '****************************
            'Entry Point Definition
            ' Query FileSets table
            ' if there is data, compare the shouldupdate with the one that it going in
            '  if bigger, then the file must be updated - return true below
            '  if equal, return false - don't bother, the data is the same
            '
            '****************************
            Dim MyConn As New OleDbConnection(connectionString)
            Dim MyCmd As OleDbCommand
            Dim DR As OleDbDataReader
            Dim tsql As String


            '****************************
            ' query the Filesets table for the shouldUpdate value
            ' if the filesetid doesn't exist
            '*******************************************
            MyConn.Open()
            tsql = "Select * from filesets where FilesetID= " & argFileSetiD.ToString

            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            DR = MyCmd.ExecuteReader(CommandBehavior.SingleRow)
            Dim locshouldupdateValue As Integer
            If DR.Read Then
                ' read the stored shouldupdate value
                locshouldupdateValue = DR.GetInt32(DR.GetOrdinal("ShouldUpdate"))

            Else
                ShouldUpdate = False
                MyConn.Close()
                Exit Function
            End If

            '*******************************************
            ' compare new value and old value
            '************************************************
            If argNewShouldUpdateValue > locshouldupdateValue Then
                ShouldUpdate = True
            Else
                ShouldUpdate = False
            End If

            MyConn.Close()

            '*******************************************
            ' end compare new value and old value
            '************************************************

        Catch
            Return False
        End Try
    End Function


    Public Function DeleteFileSetandContentLink(ByVal argFilesetID As Integer) As Boolean
        ' deletes the fileset record
        ' and the contentlink records that belong to it
        DeleteFileSetandContentLink = False

        Dim MyConn As OleDbConnection
        Dim MyCmd As OleDbCommand

        '****************************
        'delete the fileset record
        '********************************************************
        Dim tsql As String
        ' If the file set delete fails, the links are left alone and False is returned.
        Try
            MyConn = New OleDbConnection(connectionString)
            MyConn.Open()
            tsql = "delete from filesets where filesetid = " & argFilesetID.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()
            MyConn.Close()

        Catch
            DeleteFileSetandContentLink = False
            Exit Function
        End Try

        '****************************************************
        'delete the contentlink records for the given fileset
        '*********************************************************
        Try
            ' True is returned only when both deletes have run without error.
            MyConn = New OleDbConnection(connectionString)
            MyConn.Open()
            tsql = "delete from contentlink where filesetid = " & argFilesetID.ToString
            MyCmd = New OleDbCommand(tsql, MyConn)
            MyCmd.CommandType = CommandType.Text
            MyCmd.ExecuteNonQuery()
            MyConn.Close()
            DeleteFileSetandContentLink = True
        Catch
            DeleteFileSetandContentLink = False
        End Try


    End Function

End Class
