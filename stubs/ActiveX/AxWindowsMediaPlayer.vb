' Stand-in for the Windows Media Player ActiveX control (AxWMPLib.AxWindowsMediaPlayer and the
' WMPLib types it hands out). It renders and plays nothing: it keeps the playlist, the current
' media and the play state, and raises PlayStateChange whenever a call changes that state.

Namespace WMPLib

    Public Enum WMPPlayState
        wmppsUndefined = 0
        wmppsStopped = 1
        wmppsPaused = 2
        wmppsPlaying = 3
        wmppsScanForward = 4
        wmppsScanReverse = 5
        wmppsBuffering = 6
        wmppsWaiting = 7
        wmppsMediaEnded = 8
        wmppsTransitioning = 9
        wmppsReady = 10
        wmppsReconnecting = 11
    End Enum

    Public Interface IWMPMedia
        ReadOnly Property sourceURL As String
    End Interface

    Public Interface IWMPPlaylist
        ReadOnly Property count As Integer
        ReadOnly Property Item(ByVal lIndex As Integer) As IWMPMedia
        Sub appendItem(ByVal pIWMPMedia As IWMPMedia)
    End Interface

    Public Interface IWMPPlaylistCollection
        Function newPlaylist(ByVal bstrName As String) As IWMPPlaylist
    End Interface

    Public Interface IWMPControls
        Sub play()
        Sub pause()
        Sub [stop]()
        Sub [next]()
        Sub previous()
    End Interface

End Namespace

Namespace AxWMPLib

    Public Class _WMPOCXEvents_PlayStateChangeEvent
        Public newState As Integer

        Public Sub New(ByVal newState As Integer)
            Me.newState = newState
        End Sub
    End Class

    Public Delegate Sub _WMPOCXEvents_PlayStateChangeEventHandler(ByVal sender As Object, ByVal e As _WMPOCXEvents_PlayStateChangeEvent)

    Public Class AxWindowsMediaPlayer
        Inherits Control
        Implements WMPLib.IWMPPlaylistCollection, WMPLib.IWMPControls

        Private mPlaylist As WMPLib.IWMPPlaylist
        Private mIndex As Integer = -1
        Private mState As WMPLib.WMPPlayState = WMPLib.WMPPlayState.wmppsUndefined

        Public Event PlayStateChange As _WMPOCXEvents_PlayStateChangeEventHandler

        Public Property enableContextMenu As Boolean = True
        Public Property stretchToFit As Boolean
        Public Property uiMode As String = "full"
        Public Property fullScreen As Boolean

        Public ReadOnly Property playState As WMPLib.WMPPlayState
            Get
                Return mState
            End Get
        End Property

        Public ReadOnly Property playlistCollection As WMPLib.IWMPPlaylistCollection
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Ctlcontrols As WMPLib.IWMPControls
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' bstrName is ignored here, so the returned playlist has no name; Windows Media Player
        ''' gives the new playlist that name.
        ''' </summary>
        Public Function newPlaylist(ByVal bstrName As String) As WMPLib.IWMPPlaylist Implements WMPLib.IWMPPlaylistCollection.newPlaylist
            Return New Playlist()
        End Function

        Public Function newMedia(ByVal bstrURL As String) As WMPLib.IWMPMedia
            Return New Media(bstrURL)
        End Function

        ' Setting a playlist stops what plays and makes its first item current.
        Public Property currentPlaylist As WMPLib.IWMPPlaylist
            Get
                Return mPlaylist
            End Get
            Set(ByVal value As WMPLib.IWMPPlaylist)
                ' Windows Media Player, whose settings.autoStart is true by default, starts
                ' playing a newly set playlist. This stub has no such setting and leaves the new
                ' playlist's first item stopped, or the state unchanged, until play is called.
                If mState = WMPLib.WMPPlayState.wmppsPlaying OrElse mState = WMPLib.WMPPlayState.wmppsPaused Then SetState(WMPLib.WMPPlayState.wmppsStopped)
                mPlaylist = value
                mIndex = If(value IsNot Nothing AndAlso value.count > 0, 0, -1)
            End Set
        End Property

        Public ReadOnly Property currentMedia As WMPLib.IWMPMedia
            Get
                If mIndex < 0 Then Return Nothing
                Return mPlaylist.Item(mIndex)
            End Get
        End Property

        Private Sub SetState(ByVal state As WMPLib.WMPPlayState)
            If state = mState Then Return
            mState = state
            RaiseEvent PlayStateChange(Me, New _WMPOCXEvents_PlayStateChangeEvent(state))
        End Sub

        Public Sub play() Implements WMPLib.IWMPControls.play
            ' The state goes to Playing and stays there. Windows Media Player raises MediaEnded
            ' when the item finishes, but this stub never does, so nothing moves on by itself.
            If mIndex >= 0 Then SetState(WMPLib.WMPPlayState.wmppsPlaying)
        End Sub

        Public Sub pause() Implements WMPLib.IWMPControls.pause
            If mState = WMPLib.WMPPlayState.wmppsPlaying Then SetState(WMPLib.WMPPlayState.wmppsPaused)
        End Sub

        Public Sub [stop]() Implements WMPLib.IWMPControls.stop
            If mIndex >= 0 Then SetState(WMPLib.WMPPlayState.wmppsStopped)
        End Sub

        Public Sub [next]() Implements WMPLib.IWMPControls.next
            MoveTo(mIndex + 1)
        End Sub

        Public Sub previous() Implements WMPLib.IWMPControls.previous
            MoveTo(mIndex - 1)
        End Sub

        ' Changing item passes through Transitioning and goes on in the state it had.
        Private Sub MoveTo(ByVal index As Integer)
            If mPlaylist Is Nothing OrElse index < 0 OrElse index >= mPlaylist.count Then Return
            Dim previousState As WMPLib.WMPPlayState = mState
            mIndex = index
            SetState(WMPLib.WMPPlayState.wmppsTransitioning)
            SetState(If(previousState = WMPLib.WMPPlayState.wmppsPlaying, WMPLib.WMPPlayState.wmppsPlaying, WMPLib.WMPPlayState.wmppsStopped))
        End Sub

        Private Class Media
            Implements WMPLib.IWMPMedia

            Private ReadOnly url As String

            Public Sub New(ByVal url As String)
                Me.url = url
            End Sub

            Public ReadOnly Property sourceURL As String Implements WMPLib.IWMPMedia.sourceURL
                Get
                    Return url
                End Get
            End Property
        End Class

        Private Class Playlist
            Implements WMPLib.IWMPPlaylist

            Private ReadOnly items As New List(Of WMPLib.IWMPMedia)

            Public ReadOnly Property count As Integer Implements WMPLib.IWMPPlaylist.count
                Get
                    Return items.Count
                End Get
            End Property

            Public ReadOnly Property Item(ByVal lIndex As Integer) As WMPLib.IWMPMedia Implements WMPLib.IWMPPlaylist.Item
                Get
                    Return items(lIndex)
                End Get
            End Property

            Public Sub appendItem(ByVal pIWMPMedia As WMPLib.IWMPMedia) Implements WMPLib.IWMPPlaylist.appendItem
                items.Add(pIWMPMedia)
            End Sub
        End Class
    End Class

End Namespace
