''' <summary>
''' Calls RefreshDeskTop directly on the caller's thread, unlike the queued refresh in IconManager.
''' </summary>
Public Class Registry
    Public Sub RefreshDesktopIcons()
        RefreshDeskTop()
    End Sub
End Class
