' A Windows Forms user control that plays content sets in an embedded Windows Media Player, framed
' by picture-box tiles, with a channel menu (mediaMenu) down the left side. On Load it raises a
' per-ID launch counter and may start a helper program. It then makes sure the user is registered
' and age-checked, saving the result in the registry value MA, and checks the content files
' through DbInterface before picking a startup picture. The public LoadMediaPlayers takes a
' FileSet, builds a playlist of local files or a stream URL and plays it, and MPStateChange swaps
' in a leave-behind image when playback stops or ends. ResizeAll lays out the tiles, the menu, the
' player and the transport buttons, and those buttons act on the shared mediap array, using
' LastPlayingIndex and StreamFlag.
Imports System.Data.OleDb
Imports AxWMPLib
Imports System.IO
Imports DraleZa.net.dalrivel.ageverify

Public Class ucMediaPlayer

#Region " Windows Form Designer generated code "


    ''' <summary>
    ''' Stores every argument before InitializeComponent and builds MM first, so any Resize raised
    ''' while the designer code runs finds MM non-null in positionMM. BackColor starts as the
    ''' toolbar colour, and Load later replaces it with MPBackColor.
    ''' </summary>
    Sub New(ByVal argApplicationStartup As String, ByVal argConnectionString As String, ByVal argdsafilename As String, ByVal argmingroupid As Integer, ByVal argmaxgroupid As Integer, ByVal argmaxsetsperchannel As Integer, ByVal argBackColor As Color, ByVal argMMBackColor As Color, ByVal argMMTextandBoxColor As Color, ByVal argShowEditChannels As Boolean, ByVal argShowFullScreen As Boolean, ByVal argShowStop As Boolean, ByVal argDalriVelID As Integer, ByVal argToolbarBackColor As Color, ByVal argChannelNewColor As Color)
        MyBase.New()
        ' The same menu arguments are also kept in properties, so ReloadMediaMenu can rebuild an
        ' identical mediaMenu later.
        MM = New mediaMenu(argApplicationStartup, argConnectionString, argmingroupid, argmaxgroupid, argmaxsetsperchannel, argMMBackColor, argMMTextandBoxColor, argDalriVelID, argChannelNewColor)
        StartupPath = argApplicationStartup
        ConnectionString = argConnectionString
        dsafilename = argdsafilename
        mingroupid = argmingroupid
        maxgroupid = argmaxgroupid
        MPBackColor = argBackColor
        ShowEditChannels = argShowEditChannels
        ShowFullScreen = argShowFullScreen
        ShowStop = argShowStop
        DalriVelID = argDalriVelID
        Me.BackColor = argToolbarBackColor
        MMBackColor = argMMBackColor
        maxsetsperchannel = argmaxsetsperchannel
        ChannelNewColor = argChannelNewColor
        MMTextandBoxColor = argMMTextandBoxColor
        InitializeComponent()

    End Sub

#End Region

    ' Private Variables used by properties
    Private mvarStartupPath As String
    ''' <summary>
    ''' File name handed to DbInterface.CheckforFilesandReRequest during Load to decide whether the
    ''' content-error picture is shown.
    ''' </summary>
    Private mvardsafilename As String
    Private mvarConnectionString As String
    ''' <summary>
    ''' Holds the LastError property. No shown code writes it other than through that property.
    ''' </summary>
    Dim mLastError As Integer
    Dim mLastErrorDesc As String
    ''' <summary>
    ''' Upper bound of the group id range, passed to the database checks, the channel and options
    ''' dialogs, and mediaMenu.
    ''' </summary>
    Private mvarmaxgroupid As Integer
    Private mvarmingroupid As Integer
    Dim alreadyinplay As Boolean = False
    Private mvarmaxsetsperchannel As Integer
    Private mvarMPBackColor As Color
    Private mvarChannelNewColor As Color
    Private mvarMMTextandBoxColor As Color
    Private mvarMMBackColor As Color
    Private mvarShowEditChannels As Boolean
    Private mvarShowFullScreen As Boolean
    Private mvarShowStop As Boolean
    Private mvarDalriVelID As Integer
    ''' <summary>
    ''' Selects which leave-behind image MPStateChange shows and which URL a click on picStartup
    ''' opens. A value of 0 means none, and Load resets it to 0.
    ''' </summary>
    Private mvarLeaveBehindID As Integer
    ''' <summary>
    ''' Index into mediap. picPause stores the player that was playing, and picPlay and
    ''' picFullscreen act on that index.
    ''' </summary>
    Private mvarLastPlayingIndex As Integer
    ''' <summary>
    ''' Set to True by FullScreenPlayers. It is never reset in this control.
    ''' </summary>
    Private FullScreenFlag As Boolean
    Private IsVideoCommercial As Boolean
    Private mvarmastericon As Icon
    ''' <summary>
    ''' True when the playlist last built by LoadMediaPlayers ended with a stream item (PlayOrder
    ''' 66). It decides whether FF and RW skip playlist items.
    ''' </summary>
    Private StreamFlag As Boolean
    Private mvarCanFFandRW As Boolean
    Public Property CanFFandRW() As Boolean
        Get
            Return mvarCanFFandRW
        End Get
        Set(ByVal Value As Boolean)
            mvarCanFFandRW = Value
        End Set
    End Property
    Public Property mastericon() As Icon
        Get
            Return mvarmastericon
        End Get
        Set(ByVal Value As Icon)
            mvarmastericon = Value
        End Set
    End Property
    Public Property maxsetsperchannel() As Integer
        Get
            Return mvarmaxsetsperchannel
        End Get
        Set(ByVal Value As Integer)
            mvarmaxsetsperchannel = Value
        End Set
    End Property
    ''' <summary>
    ''' Index of the player that Play and Fullscreen act on. The caller must keep it inside the
    ''' bounds of mediap; picPlay and FullScreenPlayers swallow the exception when it is out of
    ''' range.
    ''' </summary>
    Public Property LastPlayingIndex() As Integer
        Get
            Return mvarLastPlayingIndex
        End Get
        Set(ByVal Value As Integer)
            mvarLastPlayingIndex = Value
        End Set
    End Property
    Public Property MMTextandBoxColor() As Color
        Get
            Return mvarMMTextandBoxColor
        End Get
        Set(ByVal Value As Color)
            mvarMMTextandBoxColor = Value
        End Set
    End Property
    Public Property MMBackColor() As Color
        Get
            Return mvarMMBackColor
        End Get
        Set(ByVal Value As Color)
            mvarMMBackColor = Value
        End Set
    End Property


    Public Property ChannelNewColor() As Color
        Get
            Return mvarChannelNewColor
        End Get
        Set(ByVal Value As Color)
            mvarChannelNewColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Set from outside to pick the leave-behind content. Both MPStateChange and picStartup_Click
    ''' look it up through DbInterface.
    ''' </summary>
    Public Property LeaveBehindID() As Integer
        Get
            Return mvarLeaveBehindID
        End Get
        Set(ByVal Value As Integer)
            mvarLeaveBehindID = Value
        End Set
    End Property
    Public Property ShowFullScreen() As Boolean
        Get
            Return mvarShowFullScreen
        End Get
        Set(ByVal Value As Boolean)
            mvarShowFullScreen = Value
        End Set
    End Property

    Public Property DalriVelID() As Integer
        Get
            Return mvarDalriVelID
        End Get
        Set(ByVal Value As Integer)
            mvarDalriVelID = Value
        End Set
    End Property
    Public Property ShowStop() As Boolean
        Get
            Return mvarShowStop
        End Get
        Set(ByVal Value As Boolean)
            mvarShowStop = Value
        End Set
    End Property
    Public Property ShowEditChannels() As Boolean
        Get
            Return mvarShowEditChannels
        End Get
        Set(ByVal Value As Boolean)
            mvarShowEditChannels = Value
        End Set
    End Property
    Public Property MPBackColor() As Color
        Get
            Return mvarMPBackColor
        End Get
        Set(ByVal Value As Color)
            mvarMPBackColor = Value
        End Set
    End Property
    Public Property LastErrorDesc() As String
        Get
            Return mLastErrorDesc
        End Get
        Set(ByVal Value As String)
            mLastErrorDesc = Value
        End Set
    End Property
    Public Property LastError() As Integer
        Get
            Return mLastError
        End Get
        Set(ByVal Value As Integer)
            mLastError = Value
        End Set
    End Property
    Public Property ConnectionString() As String
        Get
            Return mvarConnectionString
        End Get
        Set(ByVal Value As String)
            mvarConnectionString = Value
        End Set
    End Property
    ''' <summary>
    ''' Folder that holds the images subfolder. Its parent folder is where LoadMediaPlayers resolves
    ''' local content file names, and the helper program lives in a binex folder beside it.
    ''' </summary>
    Public Property StartupPath() As String
        Get
            Return mvarStartupPath
        End Get

        Set(ByVal Value As String)
            mvarStartupPath = Value
        End Set
    End Property
    Public Property dsafilename() As String
        Get
            Return mvardsafilename
        End Get

        Set(ByVal Value As String)
            mvardsafilename = Value
        End Set
    End Property
    Public Property maxgroupid() As Integer
        Get
            Return mvarmaxgroupid
        End Get

        Set(ByVal Value As Integer)
            mvarmaxgroupid = Value
        End Set
    End Property
    ''' <summary>
    ''' Lower bound of the group id range, used together with maxgroupid.
    ''' </summary>
    Public Property mingroupid() As Integer
        Get
            Return mvarmingroupid
        End Get

        Set(ByVal Value As Integer)
            mvarmingroupid = Value
        End Set
    End Property


    ''' <summary>
    ''' Player array shared by every transport handler. LoadMediaPlayers and OldLoadMediaPlayers
    ''' both leave it with exactly one element, index 0, which is also the only player whose
    ''' PlayStateChange target is mediap(0).
    ''' </summary>
    Dim mediap() As AxWindowsMediaPlayer
    ''' <summary>
    ''' Web browser control that ResizeAll sizes to the same central area as picStartup.
    ''' </summary>
    Dim wbnews As New AxSHDocVw.AxWebBrowser
    ''' <summary>
    ''' Set to False only while StopPlayers is stopping the players, and back to True afterwards.
    ''' </summary>
    Dim Chaining As Boolean
    Dim Testing As Boolean
    Dim MM As mediaMenu
    ''' <summary>
    ''' Runs once when the control loads. Each step feeds the next: the launch bookkeeping, then
    ''' registration, then the age check, then the content check that chooses the startup picture,
    ''' and finally adding the menu and laying everything out.
    ''' </summary>
    Private Sub ucMediaPlayer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read first: the restart check below skips its periodic launch when testing.
        Testing = IsTesting()
        CheckMILEDEXStatusandRestart()
        Dim dsreg As dsRegistry
        Dim registered As Long
        dsreg = New dsRegistry
        ' A zero value, from a missing or unset Registered entry cast to Long, opens the user-info
        ' dialog modally before anything else is shown.
        registered = CType(dsreg.GetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" + DalriVelID.ToString, "Registered"), Long)
        If registered = 0 Then
            Dim frmui As New frmUserInfo(DalriVelID)
            frmui.CallingControl = Me
            frmui.ShowDialog()
        End If

        ' Only a zero MA value triggers a new check. Any non-zero value already stored is kept as
        ' it is.
        Dim ageverified As Integer = GetAgeFromRegistry()
        If ageverified = 0 Then
            ' Writes 0 before calling the remote check, so if VerifyAge throws, MA stays 0 and the
            ' check runs again on the next load.
            dsreg.SetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" + DalriVelID.ToString, "MA", 0)
            Dim a As New JaldeLia
            Try
                ' The result is saved to MA. LoadMediaPlayers later reads it through
                ' GetAgeFromRegistry and picks the full stream when it is 18 or higher.
                ageverified = a.VerifyAge(DalriVelID, CInt(GetSystemIDFromRegistry))
                dsreg.SetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" + DalriVelID.ToString, "MA", ageverified)
            Catch ex As Exception
                ageverified = 0
            End Try
        End If


        LeaveBehindID = 0
        Dim myDBInterface As New DbInterface(ConnectionString)
        ' Content files are looked for relative to the parent of StartupPath. A True result means
        ' some were missing, and that switches the startup picture to the error image.
        If myDBInterface.CheckforFilesandReRequest(dsafilename, mingroupid, maxgroupid, StartupPath + "\..\") = True Then
            ShowFileMissingImage = True
        Else
            ShowFileMissingImage = False
        End If
        Me.BackColor = MPBackColor


        ' Picks the error image when files are missing, MediaCenter.jpg after more than 2 videos
        ' have been played for this range (3 or more), and the instructions image before that. Any
        ' failure, such as a missing image file or a database error, falls back to
        ' MediaCenter.jpg.
        Try
            If ShowFileMissingImage = True Then

                Me.picStartup.Image = New Bitmap(Me.StartupPath + "/images/ContentError.jpg")
            Else
                If myDBInterface.HowManyVideosPlayedForThisDalriVel(mingroupid, maxgroupid) > 2 Then

                    Me.picStartup.Image = New Bitmap(Me.StartupPath + "/images/MediaCenter.jpg")
                Else
                    Me.picStartup.Image = New Bitmap(Me.StartupPath + "/images/picinstructions.jpg")
                End If
            End If
        Catch ex As Exception
            Me.picStartup.Image = New Bitmap(Me.StartupPath + "/images/MediaCenter.jpg")
        End Try
        Chaining = True
        Me.picEditChannels.Visible = Me.ShowEditChannels
        Me.picFullscreen.Visible = False

        MM.CallingControl = Me
        Try
            ' The menu is added before the explicit resize below, so positionMM places it and
            ' brings it to the front together with the rest of the layout.
            Me.Controls.Add(MM)
        Catch ex As Exception

            Dim errdb As DbInterface
            errdb.AddError(CInt(GetSystemIDFromRegistry()), Me.DalriVelID, Err.Description)
        End Try
        ' Calls the Resize handler directly so the first layout uses the final size and includes
        ' the newly added menu.
        ucMediaPlayer_Resize(Me, New System.EventArgs)
    End Sub
    ''' <summary>
    ''' Keeps a per-ID OpenCount in HKEY_CURRENT_USER, raising it by one on every load, and launches
    ''' the helper program minimized. Every failure is swallowed, so loading goes on regardless of
    ''' how these steps turn out.
    ''' </summary>
    Private Sub CheckMILEDEXStatusandRestart()

        Dim p As New DSProcesses
        Try
            Dim dsreg As New dsRegistry
            Dim openCount As Integer
            ' Worked example: a stored count of 39 becomes 40, and 40 Mod 20 = 0, so the helper is
            ' started on this launch.
            openCount = CType(dsreg.GetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & Me.DalriVelID.ToString & "\", "OpenCount"), Integer)
            Dim newcount As Integer
            newcount = openCount + 1
            dsreg.SetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & Me.DalriVelID.ToString & "\", "OpenCount", newcount)
            Dim flag As Integer
            If Testing = True Then GoTo skipwaiting
            ' Every 20th launch (counts 20, 40, 60 and so on) starts DalriVelRNA.exe, whether or
            ' not the agent is running.
            flag = newcount Mod 20
            If flag = 0 Then
                Shell(Me.StartupPath + "/../binex/DalriVelRNA.exe", AppWinStyle.MinimizedFocus)
            End If
        Catch ex As Exception

        End Try
skipwaiting:
        ' This runs even when the registry step above failed, so the helper is started whenever
        ' IsProcessRunning reports 0 for GaltaTo.
        Try
            ' On a 20th launch when GaltaTo is also not running, both Shell calls run, so the
            ' helper is started twice.
            If p.IsProcessRunning("GaltaTo") = 0 Then
                Shell(Me.StartupPath + "/../binex/DalriVelRNA.exe", AppWinStyle.MinimizedFocus)
            End If

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Testing mode is on only when HKEY_LOCAL_MACHINE holds a Testing value equal to 1. In that
    ''' mode the players show their own UI, and the periodic helper launch is skipped.
    ''' </summary>
    Private Function IsTesting() As Boolean
        Dim dsreg As New dsRegistry
        Dim l As Long
        l = CType(dsreg.GetRegistryValue(dsRegistry.Hive.HKEY_LOCAL_MACHINE, "Software\DalriVel\", "Testing"), Long)
        If l = 1 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Stops every player in mediap. A Nothing array is skipped, so it is harmless before any set
    ''' has been loaded.
    ''' </summary>
    Public Sub StopPlayers()
        Chaining = False
        Dim i As Integer
        If mediap Is Nothing = False Then
            For i = mediap.GetLowerBound(0) To mediap.GetUpperBound(0)

                mediap(i).Ctlcontrols.stop()
            Next
        End If
        Chaining = True
    End Sub
    ''' <summary>
    ''' Switches only the player at the given index to full screen. An index outside mediap raises
    ''' an exception that the Try swallows, so nothing happens.
    ''' </summary>
    Public Sub FullScreenPlayers(ByVal argLastPlayingIndex As Integer)
        FullScreenFlag = True
        If mediap Is Nothing = False Then
            Try
                mediap(argLastPlayingIndex).fullScreen = True
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Builds and starts a playlist from the set. Entries with PlayOrder 0 are left out, and an
    ''' entry with PlayOrder 66 becomes a stream URL instead of a local file. One player is created
    ''' on the first call and reused, after being stopped, on later calls.
    ''' </summary>
    Public Sub LoadMediaPlayers(ByVal argFS As FileSet)


        Dim myURL As String
        StreamFlag = False
        Me.picStartup.Visible = True
        Dim numItems As Integer = 0
        Dim i As Integer
        For i = argFS.ContentFiles.GetLowerBound(0) To argFS.ContentFiles.GetUpperBound(0)
            If argFS.ContentFiles(i).PlayOrder <> 0 Then
                numItems = numItems + 1
            End If
            If argFS.ContentFiles(i).PlayOrder = 66 Then
                StreamFlag = True
            End If
        Next
        ' A set with no playable entries changes nothing apart from showing picStartup.
        If numItems = 0 Then Exit Sub
        If mediap Is Nothing = False Then

            mediap(0).Ctlcontrols.stop()
        Else
            ReDim mediap(0)
            Dim thisPlayer As New AxWindowsMediaPlayer
            ' Places the player inside the frame: it starts just right of and below pic1by1, and
            ' ends at the top of pic5by1 and the left of pic5by5. ResizeAll applies the same
            ' rectangle on every resize.
            thisPlayer.Left = Me.pic1by1.Left + Me.pic1by1.Width
            thisPlayer.Top = Me.pic1by1.Top + Me.pic1by1.Height
            thisPlayer.Height = Me.pic5by1.Top - thisPlayer.Top
            thisPlayer.Width = Me.pic5by5.Left - thisPlayer.Left
            AddHandler thisPlayer.PlayStateChange, AddressOf MPStateChange
            Me.Controls.Add(thisPlayer)

            thisPlayer.enableContextMenu = False
            thisPlayer.stretchToFit = True
            ' In testing mode the player shows its full built-in controls. Otherwise it has no UI,
            ' and only the picture buttons control it.
            If Testing = True Then
                thisPlayer.uiMode = "full"
            Else
                thisPlayer.uiMode = "none"
            End If
            mediap(0) = thisPlayer

        End If
        ' add a custom playlist
        Dim ThisDir As New System.IO.DirectoryInfo(Me.StartupPath)
        ' Local content file names are relative to the parent of StartupPath, so ParentDir must
        ' exist. A root StartupPath would make Parent Nothing.
        Dim ParentDir As System.IO.DirectoryInfo = ThisDir.Parent
        Dim parentDirString As String
        parentDirString = ParentDir.FullName
        ThisDir = Nothing
        ParentDir = Nothing

        Dim pl As WMPLib.IWMPPlaylist
        ' A new playlist named after the set is created on every call.
        pl = mediap(0).playlistCollection.newPlaylist(argFS.Name)
        For i = argFS.ContentFiles.GetLowerBound(0) To argFS.ContentFiles.GetUpperBound(0)
            If argFS.ContentFiles(i).PlayOrder <> 0 Then
                If argFS.ContentFiles(i).PlayOrder = 66 Then
                    Try
                        Dim myASX As String
                        ' StreamFlag is overwritten by every included entry, so its final value
                        ' comes from the last one. Example: entries with PlayOrder 1 then 66 leave
                        ' it True, while 66 then 1 leave it False.
                        StreamFlag = True
                        Dim rAge As Integer = GetAgeFromRegistry()
                        ' Uses the MA value stored during Load. The set id picks the stream file,
                        ' with an alt variant when the value is below 18 (including 0).
                        If rAge >= 18 Then
                            myASX = "http://stream.example/ccav2/dsContent/stream/" & argFS.FileSetID.ToString & ".asx"
                        Else
                            myASX = "http://stream.example/ccav2/dsContent/stream/" & argFS.FileSetID.ToString & "alt.asx"
                        End If
                        myURL = myASX
                        Try
                            ' Group 405 shows the curtain image. Other sets show an image named
                            ' after the set, for example 12.jpg, and fall back to MediaCenter.jpg.
                            If argFS.GroupID = 405 Then
                                'dsaudiocurtain to fix if dsa set but audio is playing and no media transition at start of audio

                                Me.picStartup.Image = New Bitmap(Me.StartupPath + "/images/dsaudiocurtaincall.jpg")
                            Else
                                Me.picStartup.Image = New Bitmap(Me.StartupPath + "/images/" & argFS.FileSetID.ToString & ".jpg")
                            End If
                        Catch ex As Exception
                            Me.picStartup.Image = New Bitmap(Me.StartupPath + "/images/MediaCenter.jpg")
                        End Try

                    Catch ex As Exception
                        MsgBox(Err.Description)
                        Continue For
                    End Try
                Else
                    StreamFlag = False
                    myURL = parentDirString + "\" + argFS.ContentFiles(i).fileName
                End If
                Dim thisMedia As WMPLib.IWMPMedia
                ' myURL keeps the value from the branch above. A skipped stream entry never
                ' reaches this point because of Continue For.
                thisMedia = mediap(0).newMedia(myURL)
                pl.appendItem(thisMedia)
            End If
        Next


        ' The two branches differ only in picStartup visibility: after a stream it stays visible,
        ' and after local files it is hidden behind the playing player.
        If StreamFlag = True Then
            mediap(0).currentPlaylist = pl

            mediap(0).fullScreen = False
            mediap(0).Ctlcontrols.play()
            Me.mediap(0).Visible = True
            Me.picStartup.Visible = True


        Else
            mediap(0).currentPlaylist = pl

            mediap(0).fullScreen = False
            mediap(0).Ctlcontrols.play()
            Me.mediap(0).Visible = True
            Me.picStartup.Visible = False

        End If
    End Sub
    ''' <summary>
    ''' Reads MA under the per-ID key and converts it to Integer. This is the stored result of the
    ''' age check in Load.
    ''' </summary>
    Public Function GetAgeFromRegistry() As Integer
        Dim dsreg As dsRegistry
        Dim ageverified As Integer
        dsreg = New dsRegistry
        ageverified = CType(dsreg.GetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" + DalriVelID.ToString, "MA"), Integer)
        Return ageverified
    End Function
    ''' <summary>
    ''' Older loader. It removes every existing player (stop, unhook, remove from Controls, each in
    ''' its own Try so one failure does not block the rest), then builds a fresh player and plays
    ''' only local files from a playlist named CurList.
    ''' </summary>
    Public Sub OldLoadMediaPlayers(ByVal argFS As FileSet)

        Me.picStartup.Visible = True
        Dim numItems As Integer = 0
        Dim i As Integer
        For i = argFS.ContentFiles.GetLowerBound(0) To argFS.ContentFiles.GetUpperBound(0)
            If argFS.ContentFiles(i).PlayOrder <> 0 Then
                numItems = numItems + 1
            End If
        Next
        If numItems = 0 Then Exit Sub
        Dim playerCycleCount As Integer = numItems
        If mediap Is Nothing = False Then
            For i = mediap.GetLowerBound(0) To mediap.GetUpperBound(0)
                Try
                    mediap(i).Ctlcontrols.stop()
                Catch
                End Try
                Try
                    RemoveHandler mediap(i).PlayStateChange, AddressOf MPStateChange
                Catch
                End Try
                Try
                    Me.Controls.Remove(mediap(i))
                Catch
                End Try
            Next
        End If

        ReDim mediap(playerCycleCount - 1)
        ' The second ReDim replaces the first, so the loop below always creates exactly one
        ' player, whatever numItems is.
        ReDim mediap(0)
        Dim thisPlayer As AxWindowsMediaPlayer
        For i = mediap.GetLowerBound(0) To mediap.GetUpperBound(0)
            thisPlayer = New AxWindowsMediaPlayer
            thisPlayer.Left = Me.pic1by1.Left + Me.pic1by1.Width
            thisPlayer.Top = Me.pic1by1.Top + Me.pic1by1.Height
            thisPlayer.Height = Me.pic5by1.Top - thisPlayer.Top
            thisPlayer.Width = Me.pic5by5.Left - thisPlayer.Left
            AddHandler thisPlayer.PlayStateChange, AddressOf MPStateChange
            Me.Controls.Add(thisPlayer)

            If i > 0 Then

            End If
            thisPlayer.enableContextMenu = False
            thisPlayer.stretchToFit = True
            ' In testing mode this loader uses the mini UI, where LoadMediaPlayers uses full.
            If Testing = True Then
                thisPlayer.uiMode = "mini"
            Else
                thisPlayer.uiMode = "none"
            End If
            mediap(i) = thisPlayer
        Next

        ' add a custom playlist
        Dim ThisDir As New System.IO.DirectoryInfo(Me.StartupPath)
        Dim ParentDir As System.IO.DirectoryInfo = ThisDir.Parent
        Dim parentDirString As String
        parentDirString = ParentDir.FullName
        ThisDir = Nothing
        ParentDir = Nothing

        Dim pl As WMPLib.IWMPPlaylist
        pl = mediap(0).playlistCollection.newPlaylist("CurList")
        For i = argFS.ContentFiles.GetLowerBound(0) To argFS.ContentFiles.GetUpperBound(0)
            If argFS.ContentFiles(i).PlayOrder <> 0 Then
                Dim mystring As String = parentDirString + "\" + argFS.ContentFiles(i).fileName

                Dim thisMedia As WMPLib.IWMPMedia
                thisMedia = mediap(0).newMedia(mystring)
                pl.appendItem(thisMedia)
            End If
        Next
        mediap(0).currentPlaylist = pl

        mediap(0).Ctlcontrols.play()
        Me.mediap(0).Visible = True
        Me.picStartup.Visible = False
    End Sub
    ''' <summary>
    ''' Every resize rebuilds the whole layout, including the menu position and the player
    ''' rectangle.
    ''' </summary>
    Private Sub ucMediaPlayer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeAll()
    End Sub
    ''' <summary>
    ''' Hides the frame tiles, sizes and places them around the control's edges, then shows them
    ''' again. The left 200 pixels (OneMargin) are kept for the drawer and the menu, and the player
    ''' fills the hole inside the frame.
    ''' </summary>
    Private Sub ResizeAll()
        'hide everything
        Me.pic1by1.Visible = False
        Me.pic1by2.Visible = False
        Me.pic1by3.Visible = False
        Me.pic1by4.Visible = False
        Me.pic1by5.Visible = False
        Me.pic2by1.Visible = False
        Me.pic2by5.Visible = False
        Me.pic3by1.Visible = False
        Me.pic3by5.Visible = False
        Me.pic4by1.Visible = False
        Me.pic4by5.Visible = False
        Me.pic5by1.Visible = False
        Me.pic5by2.Visible = False
        Me.pic5by3.Visible = False
        Me.pic5by4.Visible = False
        Me.pic5by5.Visible = False
        'set all sizes

        Dim OneMargin As Integer = 200

        Me.pic1by1.Width = 66
        Me.pic1by1.Height = 41
        Me.pic1by5.Width = 58
        Me.pic1by5.Height = 41

        Me.pic5by1.Width = 66
        Me.pic5by1.Height = 51
        Me.pic5by5.Width = 58
        Me.pic5by5.Height = 51

        Me.pic1by1.Top = 0

        Me.pic1by2.Top = 0

        Me.pic1by3.Top = 0

        Me.pic1by4.Top = 0

        Me.pic1by5.Top = 0

        Me.pic1by2.Height = 41
        Me.pic1by2.Width = 123
        ' pic1by1.Left is read here before it is set to OneMargin further down, so on the very
        ' first call this uses the designer position of pic1by1.
        Me.pic1by2.Left = Me.pic1by1.Left + Me.pic1by1.Width

        Me.pic1by4.Height = 41
        Me.pic1by4.Width = 123

        Me.pic1by3.Height = 41

        Me.pic5by2.Height = 51

        Me.pic5by3.Height = 51

        Me.pic5by4.Height = 51

        Me.pic2by5.Width = 58
        Me.pic3by5.Width = 58
        Me.pic4by5.Width = 58

        Me.pic2by1.Width = 66
        Me.pic3by1.Width = 66
        Me.pic4by1.Width = 66

        Me.pic1by1.Left = OneMargin
        Me.pic2by1.Left = OneMargin
        Me.pic3by1.Left = OneMargin
        Me.pic4by1.Left = OneMargin
        Me.pic5by1.Left = OneMargin

        Me.pic3by1.Height = 207
        Me.pic3by5.Height = 207

        Me.pic1by3.Left = Me.pic1by2.Left + Me.pic1by2.Width
        ' Worked example for Width 1000: 1000 - 200 - 66 - 123 - 123 - 58 + 3 = 433. The +3
        ' matches the -3 overlap given to pic1by4 next.
        Me.pic1by3.Width = Me.Width - OneMargin - Me.pic1by1.Width - Me.pic1by2.Width - Me.pic1by4.Width - Me.pic1by5.Width + 3

        Me.pic1by4.Left = Me.pic1by3.Left + Me.pic1by3.Width - 3
        Me.pic1by4.BringToFront()
        Me.pic1by5.Left = Me.pic1by4.Left + Me.pic1by4.Width

        Me.pic5by3.Width = 342 'about 30%
        ' Worked example for Width 1000: Int((1000 - 200 - 66 - 342 - 58) / 2) + 7 = 167 + 7 =
        ' 174. The two 7-pixel overlaps then place pic5by3 at 433, pic5by4 at 775 and pic5by5 at
        ' 942, so the bottom row ends exactly at 1000.
        Me.pic5by2.Width = Int((Me.Width - OneMargin - Me.pic5by1.Width - Me.pic5by3.Width - Me.pic5by5.Width) / 2) + 7
        Me.pic5by4.Width = Me.pic5by2.Width

        Me.pic5by2.Left = Me.pic5by1.Left + Me.pic5by1.Width
        Me.pic5by3.Left = Me.pic5by2.Left + Me.pic5by2.Width - 7
        Me.pic5by3.BringToFront()
        Me.pic5by4.Left = Me.pic5by3.Left + Me.pic5by3.Width

        Me.pic5by5.Left = Me.pic5by4.Left + Me.pic5by4.Width - 7

        Me.pic5by5.BringToFront()

        'tall

        Me.pic2by5.Left = Me.pic1by5.Left
        Me.pic3by5.Left = Me.pic1by5.Left
        Me.pic4by5.Left = Me.pic1by5.Left

        Me.pic2by1.Height = (Me.Height - Me.pic1by1.Height - Me.pic3by1.Height - Me.pic5by1.Height - 55) / 2 + 4
        Me.pic4by1.Height = Me.Height - Me.pic1by1.Height - Me.pic3by1.Height - Me.pic5by1.Height - 55 - Me.pic2by1.Height
        ' The computed heights above are replaced by a fixed 107 for both the upper and lower side
        ' tiles, and the middle tile takes up the rest.
        Me.pic2by1.Height = 107
        Me.pic4by1.Height = 107
        ' Worked example for Height 700: 700 - 41 - 107 - 107 - 51 - 55 + 5 = 344.
        Me.pic3by1.Height = Me.Height - Me.pic1by1.Height - Me.pic2by1.Height - Me.pic4by1.Height - Me.pic5by1.Height - 55 + 5

        Me.pic2by5.Height = (Me.Height - Me.pic1by5.Height - Me.pic3by5.Height - Me.pic5by5.Height - 55) / 2 + 4
        Me.pic4by5.Height = Me.Height - Me.pic1by5.Height - Me.pic3by5.Height - Me.pic5by5.Height - 55 - Me.pic2by5.Height
        Me.pic2by5.Height = 107
        Me.pic4by5.Height = 107
        Me.pic3by5.Height = Me.Height - Me.pic1by5.Height - Me.pic2by5.Height - Me.pic4by5.Height - Me.pic5by5.Height - 55 + 5

        Me.pic2by1.Top = Me.pic1by1.Top + Me.pic1by1.Height
        ' Int(107 / 50) = 2 pulls each tile up 2 pixels to overlap the one above. For Height 700
        ' the side tops come out as 41, 146, 485 and 590.
        Me.pic3by1.Top = CInt(Me.pic2by1.Top + Me.pic2by1.Height - Int(Me.pic2by1.Height / 50))
        Me.pic4by1.Top = Me.pic3by1.Top + Me.pic3by1.Height - 5
        Me.pic4by1.BringToFront()
        Me.pic5by1.Top = CInt(Me.pic4by1.Top + Me.pic4by1.Height - Int(Me.pic4by1.Height / 50))

        Me.pic2by5.Top = Me.pic1by5.Top + Me.pic1by5.Height
        Me.pic3by5.Top = CInt(Me.pic2by5.Top + Me.pic2by5.Height - Int(Me.pic2by5.Height / 50))
        Me.pic4by5.Top = Me.pic3by5.Top + Me.pic3by5.Height - 5
        Me.pic5by5.Top = CInt(Me.pic4by5.Top + Me.pic4by5.Height - Int(Me.pic4by5.Height / 50))


        Me.pic5by2.Top = Me.pic5by1.Top
        Me.pic5by3.Top = Me.pic5by1.Top
        Me.pic5by4.Top = Me.pic5by1.Top

        ' picStartup and wbnews cover the central area between the side columns, from under the
        ' top row down to the top of the bottom row.
        Me.picStartup.Left = Me.pic2by1.Right
        Me.picStartup.Top = Me.pic1by2.Bottom
        Me.picStartup.Height = Me.pic5by4.Top - Me.picStartup.Top
        Me.picStartup.Width = Me.pic2by5.Left - Me.picStartup.Left
        Me.wbnews.Left = Me.pic2by1.Right
        Me.wbnews.Top = Me.pic1by2.Bottom
        Me.wbnews.Height = Me.pic5by4.Top - Me.wbnews.Top
        Me.wbnews.Width = Me.pic2by5.Left - Me.wbnews.Left

        Dim drawerspacetoedge As Integer = 0
        Dim drawerlefttoedge As Integer = 0
        Dim drawerheight As Integer
        drawerheight = Me.pic5by1.Bottom - Me.pic1by1.Top - 30

        Me.picDrawer1.Left = drawerlefttoedge + 1
        Me.picDrawer3.Left = drawerlefttoedge + 1
        Me.picDrawer5.Left = drawerlefttoedge + 1
        Me.picDrawer1.Width = OneMargin - drawerlefttoedge
        Me.picDrawer3.Width = OneMargin - drawerlefttoedge
        Me.picDrawer5.Width = OneMargin - drawerlefttoedge

        Me.picDrawer1.Height = 41
        Me.picDrawer5.Height = 51
        ' The drawer column is split into a 41-pixel top, a 51-pixel bottom and a middle that
        ' takes Height - 152, so 548 for Height 700.
        Me.picDrawer3.Height = Me.Height - Me.picDrawer1.Height - Me.picDrawer5.Height - 60
        Me.picDrawer1.Top = Me.pic1by1.Top
        Me.picDrawer3.Top = Me.picDrawer1.Top + Me.picDrawer1.Height
        Me.picDrawer5.Top = Me.picDrawer3.Top + Me.picDrawer3.Height - 1
        Me.picEditChannels.Width = 98
        Me.picEditChannels.Height = 13
        ' Worked example: 1 + 200 - 98 - 15 = 88, which puts the button near the lower right of
        ' the bottom drawer piece.
        Me.picEditChannels.Left = Me.picDrawer5.Left + Me.picDrawer5.Width - Me.picEditChannels.Width - 15
        Me.picEditChannels.Top = Me.picDrawer5.Top + Me.picDrawer5.Height - Me.picEditChannels.Height - 25
        Me.picEditChannels.BringToFront()
        Me.picEditChannelsOver.Width = 98
        Me.picEditChannelsOver.Height = 13
        Me.picEditChannelsOver.Left = Me.picDrawer5.Left + Me.picDrawer5.Width - Me.picEditChannels.Width - 15
        Me.picEditChannelsOver.Top = Me.picDrawer5.Top + Me.picDrawer5.Height - Me.picEditChannels.Height - 25
        Me.picEditChannelsOver.Visible = False

        Me.picOptions.Width = 66
        Me.picOptions.Height = 13
        Me.picOptions.Left = Me.picEditChannels.Left - Me.picOptions.Width
        Me.picOptions.Top = Me.picEditChannels.Top
        Me.picOptions.Visible = True
        Me.picOptionsOver.Width = 66
        Me.picOptionsOver.Height = 13
        Me.picOptionsOver.Left = Me.picEditChannels.Left - Me.picOptions.Width
        Me.picOptionsOver.Top = Me.picEditChannels.Top
        Me.picOptionsOver.Visible = False
        ' positionMM depends on the drawer pieces, so it must run after they are laid out.
        positionMM()
        Me.picEditChannels.BringToFront()

        Dim i As Integer
        ' Players follow the same rectangle used when they were created, so the frame and the
        ' video stay aligned after resizing.
        If mediap Is Nothing = False Then
            For i = mediap.GetLowerBound(0) To mediap.GetUpperBound(0)
                Dim thisPlayer As AxWindowsMediaPlayer
                thisPlayer = mediap(i)
                thisPlayer.Left = Me.pic1by1.Left + Me.pic1by1.Width
                thisPlayer.Top = Me.pic1by1.Top + Me.pic1by1.Height
                thisPlayer.Height = Me.pic5by1.Top - thisPlayer.Top
                thisPlayer.Width = Me.pic5by5.Left - thisPlayer.Left
            Next
        End If


        ' The transport buttons run left to right from 75 pixels into pic5by3: Play, Pause, RW,
        ' FF, then Fullscreen 38 pixels further on. Their Over and Down variants sit at the same
        ' spot, hidden, so only their images are used.
        Me.picPlay.Left = Me.pic5by3.Left + 75
        Me.picPlay.Top = Me.pic5by3.Top + 20
        Me.picPlayOver.Left = Me.picPlay.Left
        Me.picPlayDown.Left = Me.picPlay.Left
        Me.picPlayOver.Top = Me.picPlay.Top
        Me.picPlayDown.Top = Me.picPlay.Top
        Me.picPlayOver.Visible = False
        Me.picPlayDown.Visible = False
        Me.picPause.Left = Me.picPlay.Left + Me.picPlay.Width
        Me.picPause.Top = Me.picPlay.Top
        Me.picPauseDown.Left = Me.picPause.Left
        Me.picPauseOver.Left = Me.picPause.Left
        Me.picPauseDown.Top = Me.picPause.Top
        Me.picPauseOver.Top = Me.picPause.Top
        Me.picPauseDown.Visible = False
        Me.picPauseOver.Visible = False
        Me.picRW.Left = Me.picPause.Left + Me.picPause.Width
        Me.picRW.Top = Me.picPlay.Top
        Me.picRWOver.Left = Me.picRW.Left
        Me.picRWDown.Left = Me.picRW.Left
        Me.picRWOver.Top = Me.picRW.Top
        Me.picRWDown.Top = Me.picRW.Top
        Me.picRWOver.Visible = False
        Me.picRWDown.Visible = False
        Me.picFF.Left = Me.picRW.Left + Me.picRW.Width
        Me.picFF.Top = Me.picPlay.Top
        Me.picFFOver.Left = Me.picFF.Left
        Me.picFFDown.Left = Me.picFF.Left
        Me.picFFOver.Top = Me.picFF.Top
        Me.picFFDown.Top = Me.picFF.Top
        Me.picFFOver.Visible = False
        Me.picFFDown.Visible = False
        Me.picFullscreen.Left = Me.picFF.Left + Me.picFF.Width + 38
        Me.picFullscreen.Top = Me.picPlay.Top
        Me.picFullScreenDown.Left = Me.picFullscreen.Left
        Me.picFullScreenOver.Left = Me.picFullscreen.Left
        Me.picFullScreenDown.Top = Me.picFullscreen.Top
        Me.picFullScreenOver.Top = Me.picFullscreen.Top
        Me.picFullScreenDown.Visible = False
        Me.picFullScreenOver.Visible = False
        Me.picPlay.BringToFront()
        Me.picPause.BringToFront()
        Me.picRW.BringToFront()
        Me.picFF.BringToFront()
        Me.picFullscreen.BringToFront()

        Me.picPlay.Visible = True
        Me.picPause.Visible = True

        ' Rewind and fast-forward buttons are shown only for these two DalriVelID values.
        If Me.DalriVelID = 69696 Or Me.DalriVelID = 10991 Then
            Me.picRW.Visible = True
            Me.picFF.Visible = True
        Else
            Me.picRW.Visible = False
            Me.picFF.Visible = False
        End If
        Me.picFullscreen.Visible = True
        ' The Holder boxes stay hidden. They only keep each button's normal image, which is
        ' restored when the mouse leaves.
        Me.picPlayHolder.Visible = False
        Me.picFullscreenHolder.Visible = False
        Me.picPauseHolder.Visible = False


        Me.picArchive.Left = Me.picPause.Left + Me.picPause.Width + 10
        Me.picArchive.Top = Me.picPlay.Top
        Me.picArchive.Visible = False
        Me.picArchive.BringToFront()
        Me.picSurvey.Left = Me.picPause.Left + Me.picPause.Width + 10
        Me.picSurvey.Top = Me.picPlay.Top
        Me.picSurvey.Visible = False
        Me.picSurvey.BringToFront()

        Me.pic1by1.Visible = True
        Me.pic1by2.Visible = True
        Me.pic1by3.Visible = True
        Me.pic1by4.Visible = True
        Me.pic1by5.Visible = True
        Me.pic2by1.Visible = True
        Me.pic2by5.Visible = True
        Me.pic3by1.Visible = True
        Me.pic3by5.Visible = True
        Me.pic4by1.Visible = True
        Me.pic4by5.Visible = True
        Me.pic5by1.Visible = True
        Me.pic5by2.Visible = True
        Me.pic5by3.Visible = True
        Me.pic5by4.Visible = True
        Me.pic5by5.Visible = True

    End Sub
    ''' <summary>
    ''' Sets the menu below the top drawer piece, 20 pixels in from the drawer's left edge. Worked
    ''' example for Height 700: 41 + 548 - 51 + 20 = 558 pixels tall.
    ''' </summary>
    Private Sub positionMM()
        Me.MM.Top = Me.picDrawer1.Top + Me.picDrawer1.Height
        Me.MM.Height = Me.picDrawer1.Height + Me.picDrawer3.Height - Me.picDrawer5.Height + 20
        Me.MM.Left = Me.picDrawer1.Left + 20
        Me.MM.Width = Me.picDrawer1.Width - 20

        Me.MM.BringToFront()
    End Sub
    ''' <summary>
    ''' Reacts to the player reaching the end of its playlist or being stopped by showing the
    ''' leave-behind picture and hiding the player.
    ''' </summary>
    Private Sub MPStateChange(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent)
        ' In VB And binds tighter than Or, so this is Stopped Or (MediaEnded And the current item
        ' is the playlist's last item). A stop always matches, while MediaEnded on an earlier item
        ' does not.
        If e.newState = WMPLib.WMPPlayState.wmppsStopped Or e.newState = WMPLib.WMPPlayState.wmppsMediaEnded And mediap(0).currentMedia.sourceURL = mediap(0).currentPlaylist.Item(mediap(0).currentPlaylist.count - 1).sourceURL Then
            Try
                Dim myDBInterface As New DbInterface(Me.ConnectionString)
                Dim imageFileName As String
                ' A missing image or a database failure lands in the empty Catch, and the player
                ' is still hidden below.
                imageFileName = Trim(myDBInterface.WhatisImageforLeaveBehind(LeaveBehindID))
                Dim oldImage As Image = Me.picStartup.Image
                Me.picStartup.Image = New Bitmap(Me.StartupPath + "/" & imageFileName)
                ' The old bitmap is disposed only after the new one is assigned, so the PictureBox
                ' never holds a disposed image.
                If oldImage IsNot Nothing Then oldImage.Dispose()
                Me.picStartup.Visible = True


            Catch ex As Exception

            End Try

            Me.mediap(0).Visible = False
        End If
    End Sub

    Private Sub picStop_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picRWDown.MouseHover
    End Sub

    Private Sub picStop_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picRWDown.MouseEnter
    End Sub

    Private Sub picStop_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picRWDown.MouseLeave
    End Sub

    ''' <summary>
    ''' Opens the channel editor modally and passes this control as TargetMediaPlayer. ParentForm
    ''' must be set, because its icon is copied.
    ''' </summary>
    Private Sub picEditChannels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picEditChannels.Click
        Dim f As New DraleZa.frmChannels(Me.ConnectionString, Me.mingroupid, Me.maxgroupid, Me.BackColor, System.Drawing.Color.White)
        f.StartPosition = FormStartPosition.CenterScreen
        f.TargetMediaPlayer = Me
        f.Icon = Me.ParentForm.Icon
        f.ShowDialog()
        Return
    End Sub
    ''' <summary>
    ''' Replaces the menu with a fresh mediaMenu built from the stored properties, then repositions
    ''' it.
    ''' </summary>
    Public Sub ReloadMediaMenu()
        Me.Controls.Remove(MM)
        MM = New mediaMenu(StartupPath, ConnectionString, mingroupid, maxgroupid, maxsetsperchannel, MMBackColor, MMTextandBoxColor, DalriVelID, ChannelNewColor)

        MM.CallingControl = Me
        Me.Controls.Add(MM)
        positionMM()
    End Sub

    Private Sub picFullscreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFullscreen.Click
        Try
            FullScreenPlayers(LastPlayingIndex)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Runs on clicks of picRWDown and stops every player.
    ''' </summary>
    Private Sub picStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picRWDown.Click
        Try
            StopPlayers()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Opens the leave-behind URL in a modeless 640x480 browser window. Nothing happens when
    ''' LeaveBehindID is 0 or the database returns the literal NONE.
    ''' </summary>
    Private Sub picStartup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picStartup.Click
        Dim myDBInterface As New DbInterface(Me.ConnectionString)
        If LeaveBehindID = 0 Then Exit Sub
        Dim theURL As String
        theURL = myDBInterface.WhatisURLforLeaveBehind(LeaveBehindID)
        If theURL = "NONE" Then
            Exit Sub
        End If
        Try
            Dim myBrowser As New frmExternalBrowser(Me.BackColor)
            myBrowser.StartPage = theURL
            myBrowser.Width = 640
            myBrowser.Height = 480
            myBrowser.MinWidth = 640
            myBrowser.MinHeight = 480
            myBrowser.Icon = Me.ParentForm.Icon

            myBrowser.StartPosition = FormStartPosition.CenterScreen
            myBrowser.Show()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the options dialog modally, centred on the parent form, for this DalriVelID.
    ''' </summary>
    Private Sub picOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picOptions.Click
        Dim f As New DraleZa.frmOptions(Me.ConnectionString, Me.mingroupid, Me.maxgroupid, Me.BackColor, System.Drawing.Color.White, Me.DalriVelID)
        f.StartPosition = FormStartPosition.CenterParent
        f.Icon = Me.ParentForm.Icon
        f.ShowDialog()
        Return
    End Sub

    ''' <summary>
    ''' When StreamFlag is set, skips each player to the next playlist item. When it is not set, no
    ''' player command is issued.
    ''' </summary>
    Private Sub picFF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFF.Click
        Dim i As Integer
        If StreamFlag = True Then
            If mediap Is Nothing = False Then
                For i = mediap.GetLowerBound(0) To mediap.GetUpperBound(0)

                    mediap(i).Ctlcontrols.next()
                Next
            End If
        Else
            If mediap Is Nothing = False Then
                For i = mediap.GetLowerBound(0) To mediap.GetUpperBound(0)


                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Remembers which player was playing, then pauses all of them, so Play resumes only that
    ''' player.
    ''' </summary>
    Private Sub picPause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPause.Click
        Dim i As Integer
        If mediap Is Nothing = False Then
            For i = mediap.GetLowerBound(0) To mediap.GetUpperBound(0)

                If mediap(i).playState = WMPLib.WMPPlayState.wmppsPlaying Then

                    LastPlayingIndex = i
                End If
                mediap(i).Ctlcontrols.pause()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resumes only the player at LastPlayingIndex. Errors, such as an index out of range, are
    ''' swallowed.
    ''' </summary>
    Private Sub picPlay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPlay.Click
        Try
            If mediap Is Nothing = False Then


                mediap(LastPlayingIndex).Ctlcontrols.play()

            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' When StreamFlag is set, moves each player back to the previous playlist item. When it is not
    ''' set, no player command is issued.
    ''' </summary>
    Private Sub picRW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picRW.Click
        Dim i As Integer
        If StreamFlag = True Then
            If mediap Is Nothing = False Then
                For i = mediap.GetLowerBound(0) To mediap.GetUpperBound(0)

                    mediap(i).Ctlcontrols.previous()
                Next
            End If
        Else
            If mediap Is Nothing = False Then
                For i = mediap.GetLowerBound(0) To mediap.GetUpperBound(0)


                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' The hover handlers copy images out of the hidden Over, Down and Holder boxes. MouseUp
    ''' returns to the Over image because the pointer is still on the button.
    ''' </summary>
    Private Sub picPlay_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPlay.MouseHover
        picPlay.Image = picPlayOver.Image
    End Sub
    Private Sub picPlay_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPlay.MouseLeave
        picPlay.Image = picPlayHolder.Image
    End Sub
    Private Sub picPlay_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPlay.MouseUp
        picPlay.Image = picPlayOver.Image
    End Sub
    Private Sub picPlay_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPlay.MouseDown
        picPlay.Image = picPlayDown.Image
    End Sub
    Private Sub picPause_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPause.MouseHover
        picPause.Image = picPauseOver.Image
    End Sub
    Private Sub picPause_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPause.MouseLeave
        picPause.Image = picPauseHolder.Image
    End Sub
    Private Sub picPause_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPause.MouseUp
        picPause.Image = picPauseOver.Image
    End Sub
    Private Sub picPause_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picPause.MouseDown
        picPause.Image = picPauseDown.Image
    End Sub
    Private Sub picFullscreen_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFullscreen.MouseHover
        picFullscreen.Image = picFullScreenOver.Image
    End Sub
    Private Sub picFullscreen_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFullscreen.MouseLeave
        picFullscreen.Image = picFullscreenHolder.Image
    End Sub
    Private Sub picFullscreen_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picFullscreen.MouseUp
        picFullscreen.Image = picFullScreenOver.Image
    End Sub
    Private Sub picFullscreen_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picFullscreen.MouseDown
        picFullscreen.Image = picFullScreenDown.Image
    End Sub
    ''' <summary>
    ''' Returns True when the DemoGraphics table has any unanswered row for the given id. OleDb
    ''' binds the ? placeholder by position, so the parameter name has no effect. Any failure leaves
    ''' the result at its default of False.
    ''' </summary>
    Private Function ShouldAskQuestions(ByVal argDalriVelID As Integer) As Boolean
        Dim Conn As OleDbConnection
        Try


            'create connection, open 
            Conn = New OleDbConnection(Me.ConnectionString)
            Conn.Open()

            Dim sqlQuestionsStr As String = "SELECT * from DemoGraphics where dalrivelID = ? and answered = 0"
            Dim cmd As New OleDbCommand(sqlQuestionsStr, Conn)
            cmd.Parameters.Add("@dalrivelID", OleDbType.Integer).Value = argDalriVelID
            Dim demographicrowreader As OleDbDataReader = cmd.ExecuteReader()

            If demographicrowreader.HasRows = True Then
                ShouldAskQuestions = True
            Else
                ShouldAskQuestions = False
            End If
        Catch
            Conn.Close()
        End Try
        Conn.Close()
    End Function
    ''' <summary>
    ''' Adds a new archive control over the central area each time it is clicked. Its size comes
    ''' from the picStartup edges, which ResizeAll aligns with pic2by1.Right and pic1by2.Bottom.
    ''' </summary>
    Private Sub picArchive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picArchive.Click
        Dim uc As New ucVideoArchive(Me.ConnectionString)

        Me.Controls.Add(uc)
        uc.Left = Me.pic2by1.Right
        uc.Top = Me.pic1by2.Bottom
        uc.Height = Me.pic5by4.Top - Me.picStartup.Top
        uc.Width = Me.pic2by5.Left - Me.picStartup.Left
        Me.picStartup.Visible = False
        uc.BringToFront()
        uc.BackColor = System.Drawing.Color.Violet
    End Sub

    ''' <summary>
    ''' Adds a new survey control over the same central area as the archive view, sized and shown
    ''' the same way.
    ''' </summary>
    Private Sub picSurvey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSurvey.Click
        Dim uc As New ucSurvey(Me.ConnectionString)
        Me.Controls.Add(uc)
        uc.Left = Me.pic2by1.Right
        uc.Top = Me.pic1by2.Bottom
        uc.Height = Me.pic5by4.Top - Me.picStartup.Top
        uc.Width = Me.pic2by5.Left - Me.picStartup.Left
        Me.picStartup.Visible = False
        uc.BringToFront()
        uc.BackColor = System.Drawing.Color.Violet
    End Sub

    ''' <summary>
    ''' FF and RW use the same image-swapping scheme as Play, Pause and Fullscreen.
    ''' </summary>
    Private Sub picFF_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFF.MouseHover
        picFF.Image = picFFOver.Image
    End Sub
    Private Sub picFF_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFF.MouseLeave
        picFF.Image = picFFHolder.Image
    End Sub
    Private Sub picFF_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picFF.MouseUp
        picFF.Image = picFFOver.Image
    End Sub
    Private Sub picFF_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picFF.MouseDown
        picFF.Image = picFFDown.Image
    End Sub
    Private Sub picRW_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picRW.MouseHover
        picRW.Image = picRWOver.Image
    End Sub
    Private Sub picRW_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picRW.MouseLeave
        picRW.Image = picRWHolder.Image
    End Sub
    Private Sub picRW_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picRW.MouseUp
        picRW.Image = picRWOver.Image
    End Sub
    Private Sub picRW_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picRW.MouseDown
        picRW.Image = picRWDown.Image
    End Sub
End Class
