' Header control for the main form. On load it builds a seven-button toolbar from
' `DraleZa.Toolbar` items, each drawn by a picture box that swaps between normal, mouse-over and
' pressed bitmaps. Toolbar clicks and the address box are routed to the `frmMaster` held in
' `CallingForm`, or they open separate `frmExternalBrowser` windows. `ResizeTop` lays out the
' fixed-height header and centres the toolbar, and both `Load` and every `Resize` call it. The
' shared state is `TB`: `Load` fills its items and stores each item's picture box, and the mouse
' handlers and `ResizeTop` look items up through it. `CallingForm` must be assigned before any
' navigation click or Enter key.
Option Strict Off
Option Explicit On
Public Class ucLorroriaHeader
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Receives every navigation request. It is never set here, so the owner must assign it before
    ''' the user clicks a toolbar button, clicks Go or presses Enter.
    ''' </summary>
    Private mCallingForm As frmMaster
    ''' <summary>
    ''' Built in `Load`. It stays Nothing if required files are missing, and `ResizeTop` checks for
    ''' that before laying out buttons.
    ''' </summary>
    Private mvarTB As DraleZa.Toolbar

    Public Property CallingForm() As frmMaster
        Get
            Return mCallingForm
        End Get
        Set(ByVal Value As frmMaster)
            mCallingForm = Value
        End Set
    End Property

    Public Property TB() As DraleZa.Toolbar
        Get
            Return mvarTB
        End Get
        Set(ByVal Value As DraleZa.Toolbar)
            mvarTB = Value
        End Set
    End Property

    ''' <summary>
    ''' Resize can fire before `Load` has built the toolbar, which is why `ResizeTop` guards on
    ''' `TB`.
    ''' </summary>
    Private Sub ucLorroriaHeader_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeTop()
    End Sub

    Private Sub ucLorroriaHeader_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When required files are missing, no images are loaded and no toolbar is built, so `TB`
        ' stays Nothing and none of the button handlers are ever attached.
        If Globals.MissingRequiredFiles Then Return

        picHelp.Image = New Bitmap(Application.StartupPath & "/images/pichelp.png")
        picGo.Image = New Bitmap(Application.StartupPath & "/images/picgo.png")
        picAddressButton.Image = New Bitmap(Application.StartupPath & "/images/picaddress.png")
        picAddress.Image = New Bitmap(Application.StartupPath & "/images/picbar.png")
        picUpperLeft.Image = New Bitmap(Application.StartupPath & "/images/picupperleft.png")
        picDalriVel.Image = New Bitmap(Application.StartupPath & "/images/picdalrivel.png")

        TB = New DraleZa.Toolbar
        ' Sizes the item array to indexes 0 to 6, giving seven buttons, and `Preserve` keeps any
        ' existing entries.
        ReDim Preserve TB.ToolBarItems(6)

        Dim ButtonName As String
        Dim ButtonWidth As Integer
        Dim i As Integer
        ' Declared without a type, so it is an Object that starts as Nothing and then accumulates
        ' button widths.
        Dim LeftPosition
        ' Each pass picks the file-name stem, width and action for index i, then loads the three
        ' bitmaps named stem-up, stem-dn and stem-ov from the images folder.
        For i = 0 To 6
            TB.ToolBarItems(i) = New DraleZa.ToolbarItem
            Select Case i
                Case 0
                    ButtonName = "Back"
                    ButtonWidth = 80
                    TB.ToolBarItems(i).ButtonAction = DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavBack
                Case 1
                    ButtonName = "Stop"
                    ButtonWidth = 67
                    TB.ToolBarItems(i).ButtonAction = DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavStop
                Case 2
                    ButtonName = "Forward"
                    ButtonWidth = 67
                    TB.ToolBarItems(i).ButtonAction = DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavFwd
                Case 3
                    ButtonName = "Refresh"
                    ButtonWidth = 67
                    TB.ToolBarItems(i).ButtonAction = DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavRefresh
                ' Case order does not matter, so index 4 is Mail and 5 is Home. Left to right the
                ' buttons run Back, Stop, Forward, Refresh, Mail, Home, Web, and their widths
                ' 80+67*5+80 total 495.
                Case 5
                    ButtonName = "Home"
                    ButtonWidth = 67
                    TB.ToolBarItems(i).ButtonAction = DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavHome
                Case 4
                    ButtonName = "Mail"
                    ButtonWidth = 67
                    TB.ToolBarItems(i).ButtonAction = DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavMail
                Case 6
                    ButtonName = "Web"
                    ButtonWidth = 80
                    TB.ToolBarItems(i).ButtonAction = DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavWeb
            End Select
            TB.ToolBarItems(i).NormalBitmap = New Bitmap(Application.StartupPath & "/images/" & ButtonName & "-up.png")
            TB.ToolBarItems(i).MouseDownBitmap = New Bitmap(Application.StartupPath & "/images/" & ButtonName & "-dn.png")
            TB.ToolBarItems(i).MouseOverBitmap = New Bitmap(Application.StartupPath & "/images/" & ButtonName & "-ov.png")
            TB.ToolBarItems(i).Top = Globals.gToolbarTop
            ' These starting lefts are provisional, because `ResizeTop` at the end of `Load`
            ' recomputes every button's `Left` around the address bar.
            TB.ToolBarItems(i).Left = nToolbarOffset + LeftPosition
            TB.ToolBarItems(i).Width = ButtonWidth
            TB.ToolBarItems(i).Height = Globals.gToolbarHeight
            LeftPosition += TB.ToolBarItems(i).Width
        Next

        Dim j As Integer
        ' Creates one picture box per item and stores it back on the item, so handlers can map a
        ' sender to its item by reference.
        If Not (TB.ToolBarItems Is Nothing) Then
            For j = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
                Dim ThisTBItem As DraleZa.ToolbarItem = TB.ToolBarItems(j)
                Dim PB As New PictureBox
                PB.Name = "PB" & j.ToString
                PB.Top = ThisTBItem.Top
                PB.Left = ThisTBItem.Left
                PB.Image = ThisTBItem.NormalBitmap
                PB.Width = ThisTBItem.Width
                PB.Height = ThisTBItem.Height
                PB.SizeMode = PictureBoxSizeMode.Normal
                ' A transparent background lets the header artwork show around the button images.
                PB.BackColor = System.Drawing.Color.Transparent
                AddHandler PB.MouseEnter, AddressOf PictureBoxMouseEnter
                AddHandler PB.MouseLeave, AddressOf PictureBoxMouseLeave
                AddHandler PB.MouseHover, AddressOf PictureBoxMouseHover
                AddHandler PB.MouseMove, AddressOf PictureBoxMouseMove
                AddHandler PB.MouseDown, AddressOf PictureBoxMouseDown
                AddHandler PB.Click, AddressOf PictureBoxClick
                Me.Controls.Add(PB)
                ' Raised above the designer-placed header images so the buttons stay visible and
                ' clickable.
                PB.BringToFront()
                TB.ToolBarItems(j).PictureBoxControl = PB
            Next
        End If

        ' The first layout with buttons present, since any resize before this point skipped the
        ' toolbar.
        ResizeTop()
    End Sub

    ''' <summary>
    ''' Mouse move and hover both reassert the hand cursor over a button.
    ''' </summary>
    Private Sub PictureBoxMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Cursor.Current = System.Windows.Forms.Cursors.Hand
    End Sub

    Private Sub PictureBoxMouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        Cursor.Current = System.Windows.Forms.Cursors.Hand
    End Sub

    ''' <summary>
    ''' Finds the item whose picture box raised the click and runs its action. Every case exits the
    ''' loop, so at most one action runs per click.
    ''' </summary>
    Private Sub PictureBoxClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim PB As PictureBox = CType(sender, PictureBox)
        Dim j As Integer
        For j = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
            If TB.ToolBarItems(j).PictureBoxControl.Equals(PB) Then
                Select Case TB.ToolBarItems(j).ButtonAction
                    Case (DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavStop)
                        CallingForm.NavStop(txtAddress)
                        Exit For
                    Case (DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavFwd)
                        CallingForm.NavForward(txtAddress)
                        Exit For
                    Case (DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavBack)
                        CallingForm.NavBack(txtAddress)
                        Exit For
                    Case (DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavRefresh)
                        CallingForm.NavRefresh()
                        Exit For
                    Case (DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavWeb)
                        ' Web and Mail each open a separate, non-modal browser window at 760x560
                        ' with a 620x450 minimum, centred on the screen. It borrows the icon from
                        ' `ParentForm`, so the control must be hosted on a form.
                        Dim ExtBrowserForm As New DraleZa.frmExternalBrowser(Globals.gBrowserToolbarBackColor)
                        ExtBrowserForm.Icon = Me.ParentForm.Icon
                        ExtBrowserForm.Height = 560
                        ExtBrowserForm.Width = 760
                        ExtBrowserForm.MinHeight = 450
                        ExtBrowserForm.MinWidth = 620
                        ExtBrowserForm.StartPage = "http://news.portal.example/DSNews/DisPlayStory.aspx?DID=44444"
                        ExtBrowserForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
                        ExtBrowserForm.Show()
                        Exit For
                    Case (DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavMail)
                        Dim ExtBrowserForm As New DraleZa.frmExternalBrowser(Globals.gBrowserToolbarBackColor)
                        ExtBrowserForm.Icon = Me.ParentForm.Icon
                        ExtBrowserForm.Height = 560
                        ExtBrowserForm.Width = 760
                        ExtBrowserForm.MinHeight = 450
                        ExtBrowserForm.MinWidth = 620
                        ExtBrowserForm.StartPage = "http://webmail.client.example/"
                        ExtBrowserForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
                        ExtBrowserForm.Show()
                        Exit For
                    ' Home clears and shows the address box, then navigates with a `navMneName`
                    ' item that carries no URL.
                    Case (DraleZa.ToolbarItem.ToolbarButtonActionEnum.NavHome)
                        txtAddress.Text = ""
                        txtAddress.Visible = True
                        Dim objNavItem As New DraleZa.NavHistory.NavItem
                        objNavItem.NavType = DraleZa.NavHistory.NavTypeEnum.navMneName
                        CallingForm.NavigateToPage(objNavItem, txtAddress)
                        Exit For
                    Case Else
                        Exit For
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the pressed bitmap. No MouseUp handler is attached, so the pressed image stays until
    ''' `MouseLeave` puts back the normal one.
    ''' </summary>
    Private Sub PictureBoxMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim PB As PictureBox = CType(sender, PictureBox)
        Dim j As Integer
        For j = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
            If TB.ToolBarItems(j).PictureBoxControl.Equals(PB) Then
                PB.Image = TB.ToolBarItems(j).MouseDownBitmap
                Cursor.Current = System.Windows.Forms.Cursors.Hand
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the mouse-over bitmap on entry, and `MouseLeave` below undoes this.
    ''' </summary>
    Private Sub PictureBoxMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim PB As PictureBox = CType(sender, PictureBox)
        Dim j As Integer
        For j = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
            If TB.ToolBarItems(j).PictureBoxControl.Equals(PB) Then
                PB.Image = TB.ToolBarItems(j).MouseOverBitmap
                Cursor.Current = System.Windows.Forms.Cursors.Hand
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Restores the normal bitmap and the arrow cursor.
    ''' </summary>
    Private Sub PictureBoxMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim PB As PictureBox = CType(sender, PictureBox)
        Dim j As Integer
        For j = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
            If TB.ToolBarItems(j).PictureBoxControl.Equals(PB) Then
                PB.Image = TB.ToolBarItems(j).NormalBitmap
                Cursor.Current = System.Windows.Forms.Cursors.Arrow
                Exit For
            End If
        Next
    End Sub

    Private Sub txtAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAddress.KeyPress
        ' Character 13 is Enter, so pressing it in the address box acts the same as clicking Go.
        If e.KeyChar = ChrW(13) Then NavigateWeb(txtAddress.Text.Trim)
    End Sub

    Private Sub NavigateWeb(ByVal argURL As String)
        ' Text that trims to empty is ignored, so no navigation is requested.
        If argURL = "" Then Return
        Dim objNavItem As New DraleZa.NavHistory.NavItem
        objNavItem.NavType = DraleZa.NavHistory.NavTypeEnum.navUrl
        objNavItem.URL = argURL
        ' Passes the address box along with a `navUrl` item holding the typed text.
        CallingForm.NavigateToPage(objNavItem, txtAddress)
    End Sub

    Private Sub picGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picGo.Click
        NavigateWeb(txtAddress.Text.Trim)
    End Sub

    Private Sub picHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picHelp.Click
        Dim ExtBrowserForm As New DraleZa.frmExternalBrowser(Globals.gBrowserToolbarBackColor)
        ExtBrowserForm.Icon = Me.ParentForm.Icon
        ExtBrowserForm.Height = 450
        ExtBrowserForm.Width = 620
        ExtBrowserForm.MinHeight = 450
        ExtBrowserForm.MinWidth = 620
        ' Help is a local page in the application folder, shown modally and centred on the parent.
        ExtBrowserForm.StartPage = Application.StartupPath & "\help.htm"
        ExtBrowserForm.StartPosition = FormStartPosition.CenterParent

        ' `ShowDialog` blocks until the window closes, so `Dispose` runs only after the user is
        ' done with it.
        ExtBrowserForm.ShowDialog()
        ExtBrowserForm.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out the header whenever the control is loaded or resized. It pins the height at 118 and
    ''' anchors the corner images, the help and Go buttons and the address bar to the right edge. It
    ''' then centres the toolbar buttons over the address bar.
    ''' </summary>
    Private Sub ResizeTop()
        Me.Height = 118
        picUpperLeft.Top = 0
        picUpperLeft.Height = Me.Height
        picUpperLeft.Left = 0

        ' `Left` is computed from the image's width as it stands at this point, before the width
        ' is set to 122.
        picDalriVel.Left = Me.Width - picDalriVel.Width
        picDalriVel.Top = 0
        picDalriVel.Height = Me.Height
        picDalriVel.Width = 122

        picHelp.Left = CInt(Me.Width - picHelp.Width - picDalriVel.Width / 2 + 10)
        picHelp.Height = 33
        ' Go sits just left of Help with 1 pixel of overlap, and the address bar stretches from
        ' the address button to 1 pixel past Go's left edge.
        picGo.Left = picHelp.Left - picGo.Width + 1
        picGo.Height = picHelp.Height
        picAddress.Height = picHelp.Height
        picAddress.Left = picAddressButton.Left + picAddressButton.Width
        picAddress.Width = (picGo.Left - picAddress.Left) + 1
        ' All bottom-row pieces share a top 5 pixels above the header's bottom edge. With height
        ' 33 that is 118-33-5 = 80.
        picGo.Top = Me.Height - picGo.Height - 5
        picAddressButton.Top = picGo.Top
        picHelp.Top = picGo.Top
        picAddress.Top = picGo.Top
        ' The text box is inset 15 pixels narrower than the bar and 9 pixels lower than it.
        txtAddress.Width = picAddress.Width - 15
        txtAddress.Top = picAddress.Top + 9
        picAddress.Top = picAddressButton.Top

        ' Skipped until `Load` has built `TB`.
        If Not (TB Is Nothing) Then
            Dim i As Integer
            Dim ToolBarTotalWidth As Integer = 0
            For i = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
                ToolBarTotalWidth += TB.ToolBarItems(i).PictureBoxControl.Width
            Next
            ' Centres the 495-pixel toolbar over the address bar and shifts it by the offset. For
            ' a bar 695 wide, (695-495)/2+200 = 300.
            Dim ToolBarLeft As Integer = (picAddress.Width - ToolBarTotalWidth) / 2 + nToolbarOffset
            ' For a very narrow bar the result can go negative. For example, width 0 gives
            ' -247.5+200, stored as -48, which is clamped to 0.
            If ToolBarLeft < 0 Then
                ToolBarLeft = 0
            End If

            ' The total is reset so the second loop can reuse it as the running left offset,
            ' placing the buttons edge to edge from `ToolBarLeft`.
            ToolBarTotalWidth = 0
            For i = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
                TB.ToolBarItems(i).PictureBoxControl.Left = ToolBarLeft + ToolBarTotalWidth
                ToolBarTotalWidth += TB.ToolBarItems(i).PictureBoxControl.Width
            Next
        End If
    End Sub

    ''' <summary>
    ''' Untyped field, initialised before the constructor body runs, so both `Load` and `ResizeTop`
    ''' see 200.
    ''' </summary>
    Private nToolbarOffset = 200
End Class
