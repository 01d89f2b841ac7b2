''' <summary>
''' Runs desktop icon work on thread pool threads so the caller returns at once. Callers set
''' DalriVelID, MyGUID and TargetValue, then call ChangeIcon. The worker reads the fields when it
''' runs, not when it is queued, so changing them right after the call can alter what is sent.
''' </summary>
Public Class IconManager
    Private mMyGUID As String
    Private mDalriVelID As Integer
    Private mTargetValue As Integer

    Public Property MyGUID() As String
        Get

            MyGUID = mMyGUID

        End Get
        Set(ByVal Val As String)

            mMyGUID = Val

        End Set
    End Property
    Public Property DalriVelID() As Integer
        Get

            DalriVelID = mDalriVelID

        End Get
        Set(ByVal Val As Integer)

            mDalriVelID = Val

        End Set
    End Property
    Public Property TargetValue() As Integer
        Get

            TargetValue = mTargetValue

        End Get
        Set(ByVal Val As Integer)

            mTargetValue = Val

        End Set
    End Property

    Public Sub ChangeIcon()
        Threading.ThreadPool.QueueUserWorkItem(AddressOf BeginChange)
    End Sub
    Private Sub BeginChange(ByVal state As Object)
        UpdateDesktopIconEX(mDalriVelID, mMyGUID, mTargetValue, 0)

    End Sub


    ''' <summary>
    ''' Queues RefreshDeskTop on the thread pool without reading any of the icon settings.
    ''' </summary>
    Public Sub RefreshDeskTopOnly()


        Threading.ThreadPool.QueueUserWorkItem(AddressOf LocalRefreshDeskTopOnly)

    End Sub
    Private Sub LocalRefreshDeskTopOnly(ByVal state As Object)
        RefreshDeskTop()
    End Sub
End Class
