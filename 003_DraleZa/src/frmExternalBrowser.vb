' Shows web pages in an ActiveX browser control placed under a toolbar user control, which gets a
' reference back to this form so its buttons can drive navigation. Callers set MinWidth, MinHeight
' and StartPage before the form loads, because Load reads them to set the minimum size and the
' first page. Every load and resize runs ResizeForm, which keeps the form at least at its minimum
' size and lays out both controls. The public Nav methods pass straight to the browser control,
' and all but NavigateToPage swallow any exception it raises.
Option Strict On
Option Explicit On 

Public Class frmExternalBrowser
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal argToolbarBackColor As Color)
        MyBase.New()
        ' The toolbar is built here, before InitializeComponent, so that it gets the caller's
        ' background color; the form's own BackColor is set after the designer code so the
        ' designer's color does not win.
        tb = New ucExternalBrowserToolbar(argToolbarBackColor)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' After InitializeComponent, which sets the designer's color.
        Me.BackColor = argToolbarBackColor
    End Sub

    ''' <summary>
    ''' Created with the form but added to Controls only in Load, together with the toolbar.
    ''' </summary>
    Dim wb As New AxSHDocVw.AxWebBrowser
    Dim tb As ucExternalBrowserToolbar

    Dim mvarStartPage As String
    Dim mvarclienticon As String
    Dim mvarMinWidth As Integer
    Dim mvarMinHeight As Integer
    Public Property MinWidth() As Integer
        Get
            MinWidth = mvarMinWidth
        End Get
        Set(ByVal Value As Integer)
            mvarMinWidth = Value
        End Set
    End Property
    Public Property MinHeight() As Integer
        Get
            MinHeight = mvarMinHeight
        End Get
        Set(ByVal Value As Integer)
            mvarMinHeight = Value
        End Set
    End Property
    Public Property StartPage() As String
        Get
            StartPage = mvarStartPage
        End Get
        Set(ByVal Value As String)
            mvarStartPage = Value
        End Set
    End Property


    Private Sub frmExternalBrowser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Controls.Add(Me.wb)
        Me.Controls.Add(Me.tb)
        ' Uses the MinWidth and MinHeight values set before Load; if they were never set, both are
        ' zero.
        Me.MinimumSize = New Size(Me.MinWidth, Me.MinHeight)
        tb.CallingForm = Me
        wb.Top = tb.Bottom + 2
        ResizeForm()
        ' An empty StartPage skips the first navigation, so the browser opens blank.
        If Not StartPage = "" Then
            wb.Navigate(StartPage)
        End If
    End Sub

    Private Sub ResizeForm()

        If Me.Width < Me.MinWidth Then
            Me.Width = Me.MinWidth
        End If

        If Me.Height < Me.MinHeight Then
            Me.Height = Me.MinHeight
        End If

        ' The browser spans the full form width, and its height is the form height minus the
        ' toolbar height.
        wb.Width = Me.Width
        wb.Height = Me.Height - tb.Height
        tb.Top = 0
        tb.Height = 81
        tb.Width = Me.Width
    End Sub

    ''' <summary>
    ''' Only the URL of the history item is used; the browser itself decides whether the URL is
    ''' valid.
    ''' </summary>
    Public Sub NavigateToPage(ByVal nav As DraleZa.NavHistory.NavItem)
        wb.Navigate(nav.URL)
    End Sub

    Public Sub NavBack()
        Try
            wb.GoBack()
        Catch
        End Try
    End Sub

    Public Sub NavForward()
        Try
            wb.GoForward()
        Catch
        End Try
    End Sub

    Public Sub NavStop()
        Try
            wb.Stop()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub NavRefresh()
        Try
            wb.Refresh2()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmExternalBrowser_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeForm()
    End Sub

End Class
