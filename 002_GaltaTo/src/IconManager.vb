''' <summary>
''' Holds a GUID, a numeric ID and a target value, and ChangeIcon hands all three to
''' UpdateDesktopIconEX in one call. FileTransfer fills them from database lookups for a finished
''' set and sets TargetValue to 2. RefreshDeskTopOnly simply calls RefreshDeskTop. The two private
''' subs taking a state object have empty bodies.
''' </summary>
Public Class IconManager

#Region "Class Variables"
    Private mMyGUID As String
    Private mDalriVelID As Integer


    Private mTargetValue As Integer
#End Region

#Region "Class Properties"
    Public Property MyGUID() As String
        Set(ByVal Value As String)
            mMyGUID = Value
        End Set
        Get
            Return mMyGUID
        End Get
    End Property
    Public Property DalriVelID() As Integer
        Set(ByVal Value As Integer)
            mDalriVelID = Value
        End Set
        Get
            Return mDalriVelID
        End Get
    End Property
    Public Property TargetValue() As Integer
        Set(ByVal Value As Integer)
            mTargetValue = Value
        End Set
        Get
            Return mTargetValue
        End Get
    End Property

#End Region

#Region "Class Methods"

    Public Sub ChangeIcon()
        UpdateDesktopIconEX(DalriVelID, MyGUID, TargetValue)
    End Sub
    Private Sub BeginChange(ByVal state As Object)

    End Sub

    Public Sub RefreshDeskTopOnly()
        RefreshDeskTop()

    End Sub
    Private Sub LocalRefreshDeskTopOnly(ByVal state As Object)

    End Sub

#End Region

End Class
