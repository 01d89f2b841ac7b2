' Stand-in for the Internet Explorer ActiveX control (AxSHDocVw.AxWebBrowser). It renders
' nothing: it keeps the history and LocationURL and raises NavigateComplete2 as the real
' control does, so the code that hosts it runs unchanged.
Imports System.Runtime.InteropServices

Namespace AxSHDocVw

    Public Class DWebBrowserEvents2_NavigateComplete2Event
        Public pDisp As Object
        Public URL As Object

        Public Sub New(ByVal pDisp As Object, ByVal URL As Object)
            Me.pDisp = pDisp
            Me.URL = URL
        End Sub
    End Class

    Public Delegate Sub DWebBrowserEvents2_NavigateComplete2EventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NavigateComplete2Event)

    Public Class AxWebBrowser
        Inherits Control

        Private ReadOnly history As New List(Of String)
        Private position As Integer = -1

        Public Event NavigateComplete2 As DWebBrowserEvents2_NavigateComplete2EventHandler

        Public Property Resizable As Boolean

        Public ReadOnly Property LocationURL As String
            Get
                If position < 0 Then Return ""
                Return history(position)
            End Get
        End Property

        Public Sub Navigate(ByVal URL As String)
            ' A new page drops the forward history, as a browser does.
            If position < history.Count - 1 Then history.RemoveRange(position + 1, history.Count - position - 1)
            history.Add(URL)
            position = history.Count - 1
            Completed(URL)
        End Sub

        ' As in the real control, a navigation completes after the call that started it returns
        ' (here at once, on the UI thread); before the control has a window, within the call.
        Private Sub Completed(ByVal URL As String)
            Dim raise As Action = Sub() RaiseEvent NavigateComplete2(Me, New DWebBrowserEvents2_NavigateComplete2Event(Me, URL))
            If IsHandleCreated Then BeginInvoke(raise) Else raise()
        End Sub

        Public Sub GoBack()
            MoveInHistory(-1)
        End Sub

        Public Sub GoForward()
            MoveInHistory(1)
        End Sub

        Private Sub MoveInHistory(ByVal steps As Integer)
            ' The real control fails with E_FAIL when there is no page in that direction.
            If position + steps < 0 OrElse position + steps >= history.Count Then
                Throw New COMException("Unspecified error", &H80004005)
            End If
            position += steps
            Completed(history(position))
        End Sub

        ' Navigation completes at once here, so there is never a load to stop.
        Public Sub [Stop]()
        End Sub

        ' Reloading shows the same page again; the history does not change.
        Public Overrides Sub Refresh()
            MyBase.Refresh()
        End Sub

        Public Sub Refresh2()
            Refresh()
        End Sub
    End Class

End Namespace
