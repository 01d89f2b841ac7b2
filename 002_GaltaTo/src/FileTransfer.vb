Imports GaltaTo.dsv2
Imports System.IO

''' <summary>
''' Downloads one file from the content service in numbered packets on a thread-pool thread. The
''' packets are appended to a temp file, and the transfer resumes from that file's length. When the
''' last, short block arrives, the file is copied to its final place and its status is recorded.
''' </summary>
Public Class FileTransfer

    ''' <summary>
    ''' Describes one file to download: the server's file ID, the final name, the temp path that
    ''' collects packets, and the packet size asked of the server. CurFile must hold one of these
    ''' before InitiateTransfer, because BeginTransfer reads it without checking for Nothing.
    ''' </summary>
    Public Class FileItem
#Region "Class Variables"

        Private mFileID As Integer
        ''' <summary>
        ''' Resolved in CopyFile relative to the directory one level above the assembly's folder.
        ''' </summary>
        Private mFileName As String
        ''' <summary>
        ''' Holds the partial download. Its current length is how a transfer resumes, and CopyFile
        ''' deletes it after a successful copy.
        ''' </summary>
        Private mTempFileName As String
        ''' <summary>
        ''' Sets the bytes asked for per GetFileBlock call. It is also the divisor that turns the
        ''' temp file's length into the next sequence number, so it must be non-zero.
        ''' </summary>
        Private mPacketSize As Integer

#End Region

#Region "Class Properties"

        Public Property PacketSize() As Integer
            Get
                Return mPacketSize
            End Get
            Set(ByVal Value As Integer)
                mPacketSize = Value
            End Set
        End Property
        Public Property FileID() As Integer
            Get
                Return mFileID
            End Get
            Set(ByVal Value As Integer)
                mFileID = Value
            End Set
        End Property
        Public Property FileName() As String
            Get
                Return mFileName
            End Get
            Set(ByVal Value As String)
                mFileName = Value
            End Set
        End Property
        Public Property TempFileName() As String
            Get
                Return mTempFileName
            End Get
            Set(ByVal Value As String)
                mTempFileName = Value
            End Set
        End Property
#End Region

    End Class

    ''' <summary>
    ''' InitiateTransfer starts only from Idle. BeginTransfer sets Transferring once the temp file
    ''' is open and sets Idle again on each exit after that.
    ''' </summary>
    Public Enum enumFileTransferState
        Idle
        Transferring
    End Enum
#Region "Class Variables"

    Private mcurFile As FileItem
    ''' <summary>
    ''' Set by StopTransfer from any thread and cleared by the worker when it honours it. It stays
    ''' set until a transfer loop reads it.
    ''' </summary>
    Private mInterrupt As Boolean
    Private mLastPacketReceived As Integer
    Private mLastPacketAttempted As Integer
    Private mFileTransferState As enumFileTransferState

#End Region

#Region "Class Properties"
    Public Property FileTransferState() As enumFileTransferState
        Get
            Return mFileTransferState
        End Get
        Set(ByVal Value As enumFileTransferState)
            mFileTransferState = Value
        End Set
    End Property
    Private Property Interrupt() As Boolean
        Get
            Return mInterrupt
        End Get
        Set(ByVal Value As Boolean)
            mInterrupt = Value
        End Set
    End Property
    Public Property LastPacketAttempted() As Integer
        Get
            Return mLastPacketAttempted
        End Get
        Set(ByVal Value As Integer)
            mLastPacketAttempted = Value
        End Set
    End Property
    Public Property LastPacketReceived() As Integer
        Get
            Return mLastPacketReceived
        End Get
        Set(ByVal Value As Integer)
            mLastPacketReceived = Value
        End Set
    End Property
    Public Property CurFile() As FileItem
        Get
            Return mcurFile
        End Get
        Set(ByVal Value As FileItem)
            mcurFile = Value
        End Set
    End Property


#End Region

#Region "Public Methods"


    ''' <summary>
    ''' Returns at once and runs the download on a pool thread. Calls are ignored unless the state
    ''' is Idle.
    ''' </summary>
    Public Sub InitiateTransfer()
        If FileTransferState = enumFileTransferState.Idle Then
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf BeginTransfer)
        End If
    End Sub
    Private Sub BeginTransfer(ByVal StateInfo As Object)
        Dim Conn As DbInterface
        Dim miledex As New ccav2
        Dim oFileBlock As dsv2.FileBlock
        Dim tfile As FileStream
        Dim curlength As Long
        Dim curSeqNo As Long
        Dim iWaitCntr As Integer
        Dim boolCopySuccess As Boolean
        Dim boolWrongBlock As Boolean

        Try
            ' OpenWrite opens an existing temp file without truncating it, so earlier packets are
            ' kept. A failure leaves tfile Nothing, and the sub returns without touching the
            ' state.
            tfile = File.OpenWrite(CurFile.TempFileName)
        Catch e As Exception

        End Try

        If tfile Is Nothing Then
            Exit Sub
        End If

        curlength = tfile.Length
        ' Sequence numbers start at 1, and each full packet already on disk counts once. With 2000
        ' bytes on disk and PacketSize 1000, Int(2)+1 gives 3.
        curSeqNo = Int(curlength / CurFile.PacketSize) + 1

        FileTransferState = enumFileTransferState.Transferring


        iWaitCntr = 0
        Try
            ' iWaitCntr stays 0, and Not 0 is -1 (True), so this runs until one of the Exit
            ' statements below.
            Do While Not iWaitCntr

                ' Checked once per packet, so a stop takes effect only between server calls.
                If Interrupt Then
                    ' they have cancelled this....
                    Interrupt = False
                    Exit Do
                End If

                ' Records the number computed on the previous pass, or at start, before it is
                ' recomputed from the file length.
                LastPacketAttempted = curSeqNo
                curSeqNo = Int(tfile.Length / CurFile.PacketSize) + 1
                boolWrongBlock = False
                Try
                    ' Any failure of the call, such as an unreachable server, sets Idle, waits 10
                    ' seconds and closes the file. Bytes already written stay in the temp file for
                    ' the next attempt.
                    oFileBlock = miledex.GetFileBlock(1, CurFile.FileID, curSeqNo, CurFile.PacketSize)
                Catch e As Exception
                    '============== catching web server down error
                    ' for now, just end the transfer (and sleep to avoid endless loop until we figure out what to do longer term. 
                    FileTransferState = enumFileTransferState.Idle
                    Threading.Thread.Sleep(10000)
                    tfile.Close()
                    Exit Sub
                End Try


                ' A block numbered differently from the one asked for is not written. The stream
                ' is closed and the state goes to Idle, with the temp file left as it was.
                If oFileBlock.SeqNo <> curSeqNo Then
                    boolWrongBlock = True
                End If

                '=============== What do you want to do if you have a bad transfer - close the stream
                ' and start over (deleting the file) or just let it go again and hope it got corrected.
                ' or use the packet again.  right now we are leaving this as is.............

                If boolWrongBlock Then
                    Try
                        tfile.Close()
                    Catch
                    End Try
                    FileTransferState = enumFileTransferState.Idle
                    Exit Sub
                End If

                If oFileBlock.PacketSize > 0 Then
                    ' The seek is needed because OpenWrite leaves the position at 0, where writing
                    ' would overwrite the first packet.
                    tfile.Seek(0, SeekOrigin.End)
                    ' Only the block's own PacketSize count of bytes is written, which matters for
                    ' the last, short block.
                    tfile.Write(oFileBlock.FileData, 0, oFileBlock.PacketSize)
                    LastPacketReceived = curSeqNo
                End If

                ' A block shorter than requested marks the end. With PacketSize 1000, a 300-byte
                ' block is written and then this branch runs. If the file is an exact multiple of
                ' 1000, a 0-byte block writes nothing and still ends the loop.
                If oFileBlock.PacketSize < CurFile.PacketSize Then
                    tfile.Close()

                    ' if this file is complete (and we think it's done), check it's file size
                    '    and set boolDownloadComplete accordingly
                    boolCopySuccess = CopyFile()
                    Conn = New DbInterface
                    If boolCopySuccess Then
                        Conn.UpdateFileStatus(CurFile.FileID, DbInterface.enumFileStatus.Complete)
                        ' update icon if we are done
                        If Conn.FileSetFinished(CurFile.FileID) Then
                            ' update icon 
                            Dim intChannelID As Integer
                            intChannelID = Conn.GetChannelFromFileID(CurFile.FileID)

                            Dim im As IconManager
                            im = New IconManager
                            im.MyGUID = RTrim(Conn.GetDalriVelGUIDFromChannelID(intChannelID))
                            im.DalriVelID = Conn.GetDalriVelIDFromChannelID(intChannelID)
                            im.TargetValue = 2
                            im.ChangeIcon()
                        End If
                    Else
                        ' When the copy fails the status becomes FileCopyPending instead of
                        ' Complete, and the icon is left alone.
                        Conn.UpdateFileStatus(CurFile.FileID, DbInterface.enumFileStatus.FileCopyPending)
                    End If
                    Exit Do
                End If


            Loop
        Catch
            ' An IO or database error ends this transfer; the stream is closed below.
        End Try
        Try
            ' Wrapped in Try because the completion path has already closed the stream.
            tfile.Close()
        Catch
        End Try

        FileTransferState = enumFileTransferState.Idle

    End Sub

    Public Sub StopTransfer()
        ' Only raises the flag; the worker stops at its next pass and sets Idle itself.
        Interrupt = True
    End Sub

#End Region

    ''' <summary>
    ''' Copies the finished temp file into the directory above the running assembly's folder, under
    ''' CurFile.FileName, then deletes the temp file. It returns whether the copy succeeded,
    ''' whatever happened to the delete.
    ''' </summary>
    Public Function CopyFile() As Boolean
        Dim intTryCntr As Integer
        Dim boolcopied As Boolean
        Dim strDestination As String
        Dim strMyPath As String
        Dim myAssembly As System.Reflection.Assembly
        Dim myModule As System.Reflection.Module


        myAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        myModule = myAssembly.GetModules()(0)
        ' Removing the module's file name from its full path leaves its folder with a trailing
        ' separator, so appending "../" names the parent.
        strMyPath = myModule.FullyQualifiedName.Replace(myModule.Name, "")

        Dim strBaseDir As String
        Try
            strBaseDir = Path.GetFullPath(strMyPath & "../")
            strDestination = Path.GetFullPath(Path.Combine(strBaseDir, CurFile.FileName))
        Catch
            Return False
        End Try
        ' Rejects a name that resolves to the base itself or outside it, ignoring case. With base
        ' C:\App\, the name ..\x resolves to C:\x, which does not start with the base, so False is
        ' returned.
        If strDestination.Length <= strBaseDir.Length OrElse String.Compare(strDestination, 0, strBaseDir, 0, strBaseDir.Length, True) <> 0 Then
            Return False
        End If
        boolcopied = False
        Do While Not boolcopied
            Try
                ' The counter rises once per failure, so the copy is tried 11 times, one second
                ' apart, before giving up.
                If intTryCntr > 10 Then
                    boolcopied = False
                    Exit Do
                End If
                Microsoft.VisualBasic.FileCopy(CurFile.TempFileName, strDestination)
                boolcopied = True
            Catch
                intTryCntr += 1
                Threading.Thread.Sleep(1000)
            End Try
        Loop
        If boolcopied Then
            intTryCntr = 0
            ' Deletion is likewise tried up to 11 times. If it keeps failing, the temp file
            ' remains but the result is still True.
            Do While intTryCntr < 11
                Try
                    Kill(CurFile.TempFileName)
                Catch
                    intTryCntr += 1
                    Threading.Thread.Sleep(1000)
                    Continue Do
                End Try

                Exit Do
            Loop

        End If

        Return boolcopied

    End Function

End Class
