''' <summary>
''' Builds a vertical channel menu from database groups: one 18-pixel header per group, with the
''' selected group's file sets expanded beneath its header as thumbnails, name links and delete
''' buttons. On Load, LoadFileGroups fills FileGroups from the FileGroups table within mingroupid to
''' maxgroupid. The Resize handler then calls DisplayGroups, which rebuilds every control from
''' scratch on each call. Header, arrow and delete clicks change the shared state CurGroup,
''' ChannelIndex and DontShowMMSpacer, then redraw through DisplayGroups with a window sized by
''' howmanyvideostodisplay. Thumbnail and name clicks hand the matching FileSet to CallingControl,
''' which must be assigned first, and log the click through DbInterface.
''' </summary>
Public Class mediaMenu

    ''' <summary>
    ''' Copies the database, group-range, paging and color settings into fields before
    ''' InitializeComponent; Load and DisplayGroups read them later, so they must hold the wanted
    ''' values before the form loads.
    ''' </summary>
    Public Sub New(ByVal argApplicationStartup As String, ByVal argconnectionstring As String, ByVal argmingroupid As Integer, ByVal argmaxgroupid As Integer, ByVal argmaxsetsperchannel As Integer, ByVal argMMBackColor As Color, ByVal argMMTextandBoxColor As Color, ByVal argDalriVelID As Integer, ByVal argChannelNewColor As Color)
        MyBase.New()
        Me.StartupPath = argApplicationStartup
        Me.ConnectionString = argconnectionstring
        Me.mingroupid = argmingroupid
        Me.maxgroupid = argmaxgroupid
        Me.maxsetsperchannel = argmaxsetsperchannel
        Me.MMBackColor = argMMBackColor
        Me.MMTextandBoxColor = argMMTextandBoxColor
        Me.DalriVelID = argDalriVelID
        Me.ChannelNewColor = argChannelNewColor

        InitializeComponent()

    End Sub
    Dim mvarStartupPath As String
    Dim mvarDalriVelID As Integer
    Dim mvarmaxgroupid As Integer
    Dim mvarmingroupid As Integer
    Dim mvarmaxsetsperchannel As Integer
    Dim mvarConnectionString As String
    Dim mLastError As Integer
    Dim mLastErrorDesc As String
    Private mvarMMBackColor As Color
    Private mvarMMTextandBoxColor As Color
    Private mvarChannelNewColor As Color
    Dim mmheight As Integer
    Public Property ChannelNewColor() As Color
        Get
            ChannelNewColor = mvarChannelNewColor
        End Get
        Set(ByVal Value As Color)
            mvarChannelNewColor = Value
        End Set
    End Property
    Public Property MMTextandBoxColor() As Color
        Get
            MMTextandBoxColor = mvarMMTextandBoxColor
        End Get
        Set(ByVal Value As Color)
            mvarMMTextandBoxColor = Value
        End Set
    End Property

    Public Property MMBackColor() As Color
        Get
            MMBackColor = mvarMMBackColor
        End Get
        Set(ByVal Value As Color)
            mvarMMBackColor = Value
        End Set
    End Property

    Public Property LastErrorDesc() As String
        Get
            LastErrorDesc = mLastErrorDesc
        End Get
        Set(ByVal Value As String)
            mLastErrorDesc = Value
        End Set
    End Property

    Public Property [LastError]() As Integer
        Get
            [LastError] = mLastError
        End Get
        Set(ByVal Value As Integer)
            mLastError = Value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            ConnectionString = mvarConnectionString
        End Get
        Set(ByVal Value As String)
            mvarConnectionString = Value
        End Set
    End Property

    Public Property StartupPath() As String
        Get
            StartupPath = mvarStartupPath
        End Get
        Set(ByVal Value As String)
            mvarStartupPath = Value
        End Set
    End Property

    Public Property maxsetsperchannel() As Integer
        Get
            maxsetsperchannel = mvarmaxsetsperchannel
        End Get
        Set(ByVal Value As Integer)
            mvarmaxsetsperchannel = Value
        End Set
    End Property

    Public Property maxgroupid() As Integer
        Get
            maxgroupid = mvarmaxgroupid
        End Get
        Set(ByVal Value As Integer)
            mvarmaxgroupid = Value
        End Set
    End Property

    Public Property mingroupid() As Integer
        Get
            mingroupid = mvarmingroupid
        End Get
        Set(ByVal Value As Integer)
            mvarmingroupid = Value
        End Set
    End Property

    Public Property DalriVelID() As Integer
        Get
            DalriVelID = mvarDalriVelID
        End Get
        Set(ByVal Value As Integer)
            mvarDalriVelID = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds one loaded FileGroup per enabled group row, in GroupID order; while it is Nothing,
    ''' DisplayGroups draws nothing.
    ''' </summary>
    Dim FileGroups() As FileGroup
    ''' <summary>
    ''' Stores a GroupID, not an index into FileGroups; DisplayGroups expands the group whose
    ''' GroupID equals it, and the click handlers search for it by ID.
    ''' </summary>
    Dim CurGroup As Integer
    ''' <summary>
    ''' Index of the first file set shown in the expanded group; arrow clicks move it by one, and
    ''' header clicks and deletes reset it to 0.
    ''' </summary>
    Dim ChannelIndex As Integer
    Dim mCallingControl As ucMediaPlayer
    ''' <summary>
    ''' Set while DisplayGroups walks the expanded group's sets, and read by DownArrowClick to stop
    ''' scrolling at the last full page.
    ''' </summary>
    Dim ChannelFileSetsUpperBound As Integer
    ''' <summary>
    ''' Starts False, so the spacer image fills the empty area below the headers; the first header
    ''' or label click sets it True and nothing here resets it.
    ''' </summary>
    Dim DontShowMMSpacer As Boolean
  
    Public Property CallingControl() As ucMediaPlayer
        Get

            CallingControl = mCallingControl
        End Get
        Set(ByVal Value As ucMediaPlayer)
            mCallingControl = Value
        End Set
    End Property

  
    ''' <summary>
    ''' Groups are loaded before the forced redraw so that it has data; any failure, including a
    ''' database error, is absorbed and leaves only the back color showing.
    ''' </summary>
    Private Sub mediaMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = Me.MMBackColor
        Try
            ChannelIndex = 0
            LoadFileGroups(0, 4)

            If Not FileGroups Is Nothing Then
                ' GroupID 2 is expanded first if any group was read; if no loaded group has that
                ' ID, every header is drawn collapsed.
                CurGroup = 2
            End If

            Dim gte As New System.EventArgs
            ' Calling the Resize handler directly performs the first DisplayGroups pass, with
            ' ChannelIndex 0.
            mediaMenu_Resize(Me, gte)

        Catch ex As Exception
        End Try
    End Sub
    Private Sub LinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Rebuilds the whole menu: it snapshots the existing controls, adds fresh headers and, for the
    ''' expanded group, the sets at positions argStartIndex to argEndIndex inclusive, and only then
    ''' removes and disposes the snapshot. The running value i is the next free Y position and j is
    ''' the zero-based index of the group being drawn.
    ''' </summary>
    Private Sub DisplayGroups(ByVal argStartIndex As Integer, ByVal argEndIndex As Integer)
        If FileGroups Is Nothing Then Exit Sub
        Dim mControl As Control
        Dim mFileGroup As FileGroup

        Dim i As Integer = 0
        Dim j As Integer = 0
        ' The snapshot must be taken before anything is added, or the new controls would be
        ' removed at the end along with the old ones.
        Dim MyCollection As New Collection
        For Each mControl In Me.Controls
            MyCollection.Add(mControl)
        Next
        Dim myDBInterface As New DbInterface(Me.ConnectionString)
        For Each mFileGroup In FileGroups

            Dim PB1 As New PictureBox

            ' A database error while checking a group is treated as having no new videos.
            GrouphasNewVideos = False
            Try
                If myDBInterface.CheckforNewVideoStatusforGroup(mFileGroup.GroupID) Then
                    GrouphasNewVideos = True
                End If
            Catch ex As Exception
                GrouphasNewVideos = False
            End Try

            Try
                If GrouphasNewVideos Then
                    PB1.Image = New Bitmap(Me.StartupPath & "/images/Channel.jpg")
                Else
                    PB1.Image = New Bitmap(Me.StartupPath & "/images/Channel.jpg")
                End If
            Catch ex As Exception
                PB1.Image = New Bitmap(Me.StartupPath & "/images/Channel.jpg")
            End Try


            Dim mobj As Object
            mobj = myDBInterface.HowManyVideosInGroup(mFileGroup.GroupID)
            ' Each header is 18 pixels tall and as wide as the menu; its Tag carries the GroupID
            ' that PictureBoxClick copies into CurGroup.
            PB1.Top = i
            PB1.SizeMode = PictureBoxSizeMode.StretchImage
            PB1.Width = Me.Width
            PB1.Height = 18
            PB1.Tag = mFileGroup.GroupID
            AddHandler PB1.Click, AddressOf Me.PictureBoxClick
            AddHandler PB1.MouseHover, AddressOf Me.PictureBoxMouseOver
            i = i + PB1.Height
            Me.Controls.Add(PB1)
            PB1.BringToFront()


            Dim LL1 As New Label

            ' The label sits 2 pixels inside the header; groups with new videos get the " - NEW!"
            ' suffix and ChannelNewColor, others dark gray text.
            If GrouphasNewVideos Then
                LL1.Text = mFileGroup.GroupName & " - NEW!"
            Else
                LL1.Text = mFileGroup.GroupName
            End If
            If GrouphasNewVideos Then
                LL1.ForeColor = Me.ChannelNewColor
            Else
                LL1.ForeColor = System.Drawing.ColorTranslator.FromHtml("#333333")

            End If
            LL1.BackColor = System.Drawing.ColorTranslator.FromHtml("#c2c2c2")

            LL1.Top = PB1.Top + 2
            LL1.Height = PB1.Height - 4
            LL1.Left = PB1.Left + 2
            LL1.Width = PB1.Width - 4
            LL1.Visible = True
            LL1.Tag = mFileGroup.GroupID
            LL1.Font = New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
            LL1.TextAlign = ContentAlignment.TopLeft
            AddHandler LL1.Click, AddressOf Me.LabelBoxClick
            AddHandler LL1.MouseHover, AddressOf Me.ChannelLabelMouseOver
            AddHandler LL1.MouseHover, AddressOf Me.ChannelLabelMouseOver
            Me.Controls.Add(LL1)
            LL1.BringToFront()
            If argStartIndex <> 0 Then

            End If
            ' Only the expanded group gets its sets drawn. The arrows appear only when the set
            ' array's upper bound exceeds maxsetsperchannel: with maxsetsperchannel 4, five sets
            ' (upper bound 4) show none and six sets (upper bound 5) show both.
            If CurGroup = mFileGroup.GroupID Then
                If Not mFileGroup.FileSets Is Nothing Then

                    If mFileGroup.FileSets.GetUpperBound(0) > maxsetsperchannel Then
                        Dim UPArrow As New PictureBox

                        UPArrow.Image = New Bitmap(Me.StartupPath & "/images/navup.png")

                        ' The up arrow is a 14-pixel strip directly under the expanded header.
                        UPArrow.Top = i
                        UPArrow.SizeMode = PictureBoxSizeMode.StretchImage
                        UPArrow.Width = Me.Width
                        UPArrow.Height = 14
                        UPArrow.Tag = 1
                        AddHandler UPArrow.Click, AddressOf Me.UpArrowClick
                        i = i + UPArrow.Height
                        Me.Controls.Add(UPArrow)
                        UPArrow.BringToFront()
                    End If


                    Dim jj As Integer = 0
                    Dim mFileset As FileSet
                    For Each mFileset In mFileGroup.FileSets

                        ChannelFileSetsUpperBound = mFileGroup.FileSets.GetUpperBound(0)

                        ' Sets are counted by position jj, including ones named NONE, which take
                        ' an index but are neither drawn nor given space. Example: argStartIndex 2
                        ' and argEndIndex 5 draw positions 2 to 5, and the loop ends when jj
                        ' reaches 6.
                        If jj >= argStartIndex And jj <= argEndIndex Then
                            Try
                            Catch ex As Exception
                            End Try

                            If mFileset.Name.ToUpper.Trim <> "NONE" Then

                                Dim PB2 As New PictureBox

                                Try
                                    ' A failed status query marks the set as not new.
                                    If myDBInterface.CheckforNewVideoStatus(mFileset.FileSetID) Then
                                        VideoisNew = True
                                    Else
                                        VideoisNew = False
                                    End If
                                Catch ex As Exception
                                    VideoisNew = False
                                End Try

                                ' Image fallback chain: new sets try the thumbnail name with -NEW
                                ' appended, then Thumb.jpg-NEW; other sets try the thumbnail, then
                                ' Thumb.jpg. If the last fallback also fails, the exception leaves
                                ' DisplayGroups.
                                Try
                                    If VideoisNew Then
                                        Try
                                            PB2.Image = New Bitmap(Me.StartupPath & "/images/" & mFileset.Thumbnail & "-NEW")
                                        Catch ex As Exception
                                            PB2.Image = New Bitmap(Me.StartupPath & "/images/" & "Thumb.jpg-NEW")

                                        End Try
                                    Else
                                        PB2.Image = New Bitmap(Me.StartupPath & "/images/" & mFileset.Thumbnail)
                                    End If


                                Catch ex As Exception
                                    If VideoisNew Then
                                        PB2.Image = New Bitmap(Me.StartupPath & "/images/" & "Thumb.jpg-NEW")
                                    Else
                                        PB2.Image = New Bitmap(Me.StartupPath & "/images/" & "Thumb.jpg")
                                    End If
                                End Try


                                ' Each row is a 70x50 thumbnail at x 5, placed 10 pixels below i;
                                ' i then advances by 55, so rows step 55 pixels apart.
                                PB2.Top = i + 10
                                PB2.Height = 50
                                PB2.Left = 5
                                PB2.Tag = mFileset.FileSetID
                                PB2.Width = 70
                                PB2.SizeMode = PictureBoxSizeMode.StretchImage
                                AddHandler PB2.Click, AddressOf Me.ThumbnailClick
                                AddHandler PB2.MouseHover, AddressOf Me.ThumbnailOver
                                Me.Controls.Add(PB2)

                                ' The name link starts at x 85, 10 pixels right of the thumbnail,
                                ' and its Tag holds the FileSetID that LinkClick looks up.
                                Dim LL2 As New LinkLabel

                                LL2.Text = mFileset.Name
                                LL2.Top = PB2.Top + 2
                                LL2.Height = PB2.Height - 5
                                LL2.Left = PB2.Width + PB2.Left + 10
                                LL2.Width = 80
                                LL2.Tag = mFileset.FileSetID
                                LL2.VisitedLinkColor = Me.MMTextandBoxColor
                                LL2.LinkColor = Me.MMTextandBoxColor
                                LL2.ActiveLinkColor = System.Drawing.Color.Gray
                                LL2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
                                LL2.TextAlign = ContentAlignment.MiddleLeft
                                LL2.Visible = True
                                AddHandler LL2.Click, AddressOf Me.LinkClick
                                Me.Controls.Add(LL2)

                                ' Three 2-pixel strips in MMTextandBoxColor draw the top, left and
                                ' bottom edges of a box that starts at x 80 and ends 5 pixels
                                ' short of the right edge; in a 200-pixel menu the strips run from
                                ' 80 to 195.
                                Dim PBBetween As New PictureBox
                                PBBetween.BackColor = Me.MMTextandBoxColor
                                PBBetween.Left = PB2.Left + PB2.Width + 5
                                PBBetween.Top = PB2.Top
                                PBBetween.Width = Me.Width - 5 - PBBetween.Left
                                PBBetween.Height = 2
                                PBBetween.BringToFront()
                                Me.Controls.Add(PBBetween)


                                Dim PBLR As New PictureBox
                                PBLR.BackColor = MMTextandBoxColor
                                PBLR.Left = PB2.Left + PB2.Width + 5
                                PBLR.Top = PB2.Top
                                PBLR.Width = 2
                                PBLR.Height = PB2.Height
                                PBLR.BringToFront()
                                Me.Controls.Add(PBLR)


                                ' A 10x10 delete button sits in the box's top-right corner, just
                                ' under the top strip. In a 200-pixel menu its left edge is 80 +
                                ' 115 - 10 = 185. A missing del.jpg leaves it blank but still
                                ' clickable.
                                Dim PBDelete As New PictureBox


                                Try
                                    PBDelete.Image = New Bitmap(Me.StartupPath & "/images/del.jpg")
                                Catch ex As Exception

                                End Try


                                PBDelete.Height = 10
                                PBDelete.Width = 10
                                PBDelete.Top = PBBetween.Top + PBBetween.Height + 1
                                PBDelete.Left = PBLR.Left + PBBetween.Width - 10
                                PBDelete.Tag = mFileset.FileSetID
                                PBDelete.BringToFront()

                                AddHandler PBDelete.Click, AddressOf Me.PBDeleteClick

                                Me.Controls.Add(PBDelete)


                                Dim PBUD As New PictureBox
                                PBUD.BackColor = MMTextandBoxColor
                                PBUD.Left = PB2.Left + PB2.Width + 5
                                PBUD.Top = PB2.Top + PB2.Height - 2
                                PBUD.Width = Me.Width - 5 - PBUD.Left
                                PBUD.Height = 2
                                Me.Controls.Add(PBUD)
                                PBUD.BringToFront()
                                i = i + PB2.Height + 5
                            End If
                        End If
                        If jj > argEndIndex Then Exit For
                        jj = jj + 1
                    Next

                    ' The down arrow's position comes from the count of groups after this one, not
                    ' from i, placing it 14 pixels above where the remaining headers begin.
                    If mFileGroup.FileSets.GetUpperBound(0) > maxsetsperchannel Then
                        Dim DownArrow As New PictureBox

                        DownArrow.Image = New Bitmap(Me.StartupPath & "/images/navdn.png")
                        ' Example: six groups (upper bound 5), expanded group at j 1 and menu
                        ' height 400; the four later headers need 72 pixels, so the arrow goes at
                        ' 400 - 72 - 14 = 314.
                        DownArrow.Top = Me.Height - (FileGroups.GetUpperBound(0) - j) * 18 - 14
                        DownArrow.SizeMode = PictureBoxSizeMode.StretchImage
                        DownArrow.Width = Me.Width
                        DownArrow.Height = 14
                        DownArrow.Tag = 1
                        AddHandler DownArrow.Click, AddressOf Me.DownArrowClick
                        i = i + DownArrow.Height

                        Me.Controls.Add(DownArrow)
                        DownArrow.BringToFront()
                    End If

                End If

                ' After the expanded group, i jumps so that the remaining headers stack against
                ' the bottom edge; in the same example i becomes 328 and the headers sit at 328,
                ' 346, 364 and 382, the last ending at 400.
                i = Me.Height - (FileGroups.GetUpperBound(0) - j) * 18
            End If
            j = j + 1
        Next

        ' The old controls and their images are disposed only now, after the replacements have
        ' been added.
        For Each mControl In MyCollection
            Me.Controls.Remove(mControl)
            If TypeOf mControl Is PictureBox AndAlso CType(mControl, PictureBox).Image IsNot Nothing Then CType(mControl, PictureBox).Image.Dispose()
            mControl.Dispose()
        Next

        ' The spacer fills from the bottom of the last header to the bottom of the menu: with six
        ' groups, Top is 5*18 + 18 = 108 and Height is Me.Height - 108. A missing image is
        ' ignored.
        If DontShowMMSpacer = False Then
            Try
                Dim MM As New PictureBox

                MM.Image = New Bitmap(Me.StartupPath & "/images/mmspacer.jpg")
                MM.Top = FileGroups.GetUpperBound(0) * 18 + 18
                MM.SizeMode = PictureBoxSizeMode.StretchImage
                MM.Width = Me.Width
                MM.Height = Me.Height - FileGroups.GetUpperBound(0) * 18 - 18
                MM.Tag = 1
                Me.Controls.Add(MM)
                MM.BringToFront()
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reads the enabled GroupIDs between mingroupid and maxgroupid inclusive, in ascending order,
    ''' and stores a loaded FileGroup for each row, starting at slot argStartIndex and growing the
    ''' array by one per row with ReDim Preserve. With no rows the array keeps its previous
    ''' contents. The connection is closed in Finally, and an exception from the query or a group
    ''' load still reaches the caller.
    ''' </summary>
    Private Sub LoadFileGroups(ByVal argStartIndex As Integer, ByVal argEndIndex As Integer)
        Dim mySQLConnection As New System.Data.OleDb.OleDbConnection(Me.ConnectionString)
        mySQLConnection.Open()
        Dim mySQLCommand As System.Data.OleDb.OleDbCommand
        Dim myDataReader As System.Data.OleDb.OleDbDataReader
        Dim sqlselect As String

        ' The bounds are integer settings concatenated into the SQL text.
        sqlselect = "SELECT GroupID FROM FileGroups where GroupID >= " & Me.mingroupid.ToString & " and GroupID <= " & Me.maxgroupid.ToString & " and enabled = 1 order by GroupID "
        Try
            mySQLCommand = New System.Data.OleDb.OleDbCommand(sqlselect, mySQLConnection)
            myDataReader = mySQLCommand.ExecuteReader()


            Dim CurCount As Integer

            CurCount = argStartIndex
            Do While myDataReader.Read
                ReDim Preserve FileGroups(CurCount)
                Dim myFileGroup As New FileGroup


                myFileGroup.LoadFileGroup(myDataReader.GetInt32(myDataReader.GetOrdinal("GroupID")), 0, 2, Me.StartupPath)
                FileGroups(CurCount) = myFileGroup
                CurCount = CurCount + 1
            Loop

            myDataReader.Close()
        Finally
            mySQLConnection.Close()
        End Try
    End Sub

    Private Sub PictureBoxMouseOver(ByVal sender As Object, ByVal e As System.EventArgs)
        Cursor.Current = Cursors.Hand
    End Sub

    ''' <summary>
    ''' Expands the group whose GroupID is in the clicked header's Tag, converted late-bound to
    ''' Integer, and starts at its first set; the spacer is switched off for good.
    ''' </summary>
    Private Sub PictureBoxClick(ByVal sender As Object, ByVal e As System.EventArgs)
        DontShowMMSpacer = True

        Dim mPictureBoxChannel As System.Windows.Forms.PictureBox
        mPictureBoxChannel = CType(sender, System.Windows.Forms.PictureBox)
        Me.CurGroup = mPictureBoxChannel.Tag
        Me.ChannelIndex = 0
        DisplayGroups(ChannelIndex, ChannelIndex + howmanyvideostodisplay)

    End Sub

    Private Sub ChannelLabelMouseOver(ByVal sender As Object, ByVal e As System.EventArgs)
        Cursor.Current = Cursors.Hand
    End Sub

    ''' <summary>
    ''' Same steps as PictureBoxClick, for the label laid over a header, whose Tag holds the same
    ''' GroupID.
    ''' </summary>
    Private Sub LabelBoxClick(ByVal sender As Object, ByVal e As System.EventArgs)
        DontShowMMSpacer = True

        Dim mLabelChannel As System.Windows.Forms.Label
        mLabelChannel = CType(sender, System.Windows.Forms.Label)
        Me.CurGroup = mLabelChannel.Tag
        Me.ChannelIndex = 0
        DisplayGroups(ChannelIndex, ChannelIndex + howmanyvideostodisplay)

    End Sub

    ''' <summary>
    ''' Scrolls up one set and stops at 0; the menu is redrawn even when the index did not change.
    ''' </summary>
    Private Sub UpArrowClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ChannelIndex > 0 Then
            Me.ChannelIndex = ChannelIndex - 1
        End If
        DisplayGroups(ChannelIndex, ChannelIndex + howmanyvideostodisplay)

    End Sub

    ''' <summary>
    ''' Scrolls down one set while more remain: with ChannelFileSetsUpperBound 9 and
    ''' maxsetsperchannel 4, the index stops at 5.
    ''' </summary>
    Private Sub DownArrowClick(ByVal sender As Object, ByVal e As System.EventArgs)

        If Me.ChannelIndex < ChannelFileSetsUpperBound - maxsetsperchannel Then
            Me.ChannelIndex = ChannelIndex + 1
        End If

        DisplayGroups(ChannelIndex, ChannelIndex + howmanyvideostodisplay)

    End Sub

    Private Sub ThumbnailOver(ByVal sender As Object, ByVal e As System.EventArgs)
        Cursor.Current = Cursors.Hand
    End Sub

    ''' <summary>
    ''' Matches the thumbnail's Tag against the sets of the group whose ID is CurGroup, hands the
    ''' first match to CallingControl with LastPlayingIndex 0, and logs the click with DalriVelID
    ''' and the current time. A logging failure is ignored, and any other exception is absorbed by
    ''' the outer Catch, so the click then does nothing.
    ''' </summary>
    Private Sub ThumbnailClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim mPictureBoxThumb As System.Windows.Forms.PictureBox
            mPictureBoxThumb = CType(sender, System.Windows.Forms.PictureBox)


            Dim mfileGroup As FileGroup

            For Each mfileGroup In Me.FileGroups
                If mfileGroup.GroupID = Me.CurGroup Then
                    Dim mFileset As FileSet
                    For Each mFileset In mfileGroup.FileSets
                        If mFileset.FileSetID = mPictureBoxThumb.Tag Then
                            Me.CallingControl.picStartup.Visible = False
                            Me.CallingControl.LoadMediaPlayers(mFileset)
                            Me.CallingControl.LeaveBehindID = mFileset.FileSetID
                            Me.CallingControl.LastPlayingIndex = 0
                            Try
                                Dim myDBInterface As New DbInterface(Me.ConnectionString)
                                myDBInterface.AddClicktoDB(mFileset.FileSetID, Me.DalriVelID, Now)
                            Catch ex As Exception
                            End Try
                            Exit Sub
                        End If
                    Next
                End If
            Next


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Every resize rebuilds the menu, because header, strip and spacer sizes depend on Me.Width
    ''' and Me.Height.
    ''' </summary>
    Private Sub mediaMenu_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        DisplayGroups(ChannelIndex, ChannelIndex + howmanyvideostodisplay)
    End Sub

    ''' <summary>
    ''' Asks for confirmation by set name. On Yes it removes the set from every group, deletes its
    ''' files under the application's startup path and deletes its content link, then reloads
    ''' FileGroups from slot 0, resets the scroll and redraws. A failure in any of these calls is
    ''' absorbed and skips the reload.
    ''' </summary>
    Private Sub PBDeleteClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim PB2 As System.Windows.Forms.PictureBox
            PB2 = CType(sender, System.Windows.Forms.PictureBox)

            Dim mfileGroup As FileGroup
            For Each mfileGroup In Me.FileGroups
                If mfileGroup.GroupID = Me.CurGroup Then
                    Dim mFileset As FileSet
                    For Each mFileset In mfileGroup.FileSets
                        If mFileset.FileSetID = PB2.Tag Then
                            Dim myanswer
                            myanswer = MsgBox("Are you sure you want to permanently delete " & mFileset.Name & "?", MsgBoxStyle.YesNo, "Delete Video")
                            If myanswer = MsgBoxResult.No Then Exit Sub
                            If myanswer = MsgBoxResult.Yes Then
                                Dim myDBInterface As New DbInterface(Me.ConnectionString)
                                myDBInterface.RemoveFileSetFromAllGroups(CType(PB2.Tag, Integer))
                                myDBInterface.DeleteFilesForFileSet(PB2.Tag, Application.StartupPath)
                                myDBInterface.DeleteContentLink(PB2.Tag)


                            End If

                            LoadFileGroups(0, 2)
                            ChannelIndex = 0
                            DisplayGroups(ChannelIndex, ChannelIndex + howmanyvideostodisplay)

                        End If
                    Next

                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Matches the link's Tag against the expanded group's sets; a failure anywhere outside the
    ''' logging call is absorbed by the outer Catch.
    ''' </summary>
    Private Sub LinkClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim mLinkLabelThumb As System.Windows.Forms.LinkLabel
            mLinkLabelThumb = CType(sender, System.Windows.Forms.LinkLabel)


            Dim mfileGroup As FileGroup
            For Each mfileGroup In Me.FileGroups
                If mfileGroup.GroupID = Me.CurGroup Then
                    Dim mFileset As FileSet
                    For Each mFileset In mfileGroup.FileSets
                        ' Runs the same steps as ThumbnailClick: hide the startup picture, load
                        ' the set, record its ID, restart at index 0, then log the click with
                        ' DalriVelID and the local time.
                        If mFileset.FileSetID = mLinkLabelThumb.Tag Then
                            Me.CallingControl.picStartup.Visible = False
                            Me.CallingControl.LoadMediaPlayers(mFileset)
                            Me.CallingControl.LeaveBehindID = mFileset.FileSetID
                            Me.CallingControl.LastPlayingIndex = 0

                            Try
                                Dim myDBInterface As New DbInterface(Me.ConnectionString)
                                myDBInterface.AddClicktoDB(mFileset.FileSetID, Me.DalriVelID, Now)
                            Catch ex As Exception

                            End Try
                            Exit Sub
                        End If
                    Next
                End If

            Next

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Free height for set rows: the menu height minus 18 pixels per active channel in the group
    ''' range, minus fixed margins of 28 and 50. A database error counts zero channels. Example:
    ''' height 400 with 5 channels gives 400 - 90 - 28 - 50 = 232; a short menu can give a negative
    ''' value.
    ''' </summary>
    Private Function howmuchopenspace() As Integer
        Dim myDBInterface As New DbInterface(Me.ConnectionString)
        Dim activechannels As Integer

        Try
            activechannels = myDBInterface.HowManyActiveChannels(Me.mingroupid, Me.maxgroupid)

        Catch ex As Exception
            activechannels = 0
        End Try

        Dim Eachch As Integer
        Eachch = 18

        Dim openspace As Integer

        openspace = Me.Height - activechannels * Eachch - 28 - 50

        Return openspace


    End Function

    ''' <summary>
    ''' Divides the open space by 60 pixels per set; the Double is converted to Integer on return,
    ''' rounding to the nearest whole number with halves going to even. Callers add it to
    ''' ChannelIndex as an inclusive end index, so 232 / 60 = 3.87 gives 4 and DisplayGroups(0, 4)
    ''' draws up to five sets; a negative result puts the end before the start, and no sets are
    ''' drawn.
    ''' </summary>
    Private Function howmanyvideostodisplay() As Integer
        Dim openspace As Integer
        openspace = howmuchopenspace()

        Dim spacepervideo As Double
        spacepervideo = 60
        Dim videostodisplay As Double

        videostodisplay = openspace / spacepervideo

        Return videostodisplay


    End Function

End Class
