''' <summary>
''' A user control that draws a three-button browser toolbar (Back, Refresh, Forward) from picture
''' boxes, swaps each button's image on mouse enter, press and leave, and passes clicks to the
''' owning browser form. Load builds the Toolbar items, loads their bitmaps from the images folder
''' under the startup path, creates one PictureBox per item with its mouse handlers, then places the
''' left and right end pictures. ResizeMe runs at the end of Load and on every Resize to centre the
''' buttons and pin the right picture. Every handler finds its item by matching the sender against
''' each item's stored PictureBoxControl, and CallingForm must be set before any click, since clicks
''' dispatch through it.
''' </summary>
Public Class ucExternalBrowserToolbar

#Region "Constructor"
    ''' <summary>
    ''' The back colour is assigned before InitializeComponent runs, so a BackColor set inside
    ''' InitializeComponent would replace it.
    ''' </summary>
    Public Sub New(ByVal argToolBarBackColor As System.Drawing.Color)
        BackColor = argToolBarBackColor

        InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' Stays Nothing until Load runs, which is why ResizeMe checks it: Resize can fire before Load.
    ''' </summary>
    Private TB As Toolbar
    Private mvarCallingForm As frmExternalBrowser

    Public Property CallingForm() As frmExternalBrowser
        Get
            CallingForm = mvarCallingForm
        End Get
        Set(ByVal value As frmExternalBrowser)
            mvarCallingForm = value
        End Set
    End Property

    Private Sub ucExternalBrowserToolbar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim iCounter As Integer
        TB = New DraleZa.Toolbar
        ' Upper bound 2 gives three slots, indexes 0 to 2, matching the loop below.
        ReDim Preserve TB.ToolBarItems(2)
        Dim X As Object
        Dim str As String
        Dim ItemWidth As Integer
        Dim iTBItem As Integer

        ' Starting X centres a 255-pixel strip, for example (800 / 2) - 127.5 = 272.5 on an
        ' 800-wide control; the three items are 270 wide in total, and ResizeMe recomputes the
        ' real positions at the end of Load.
        X = (Me.Width / 2) - (255 / 2)
        For iCounter = 0 To 2
            'determine buttons left side locations.  We'll worry about the
            'left picture box placement later
            TB.ToolBarItems(iCounter) = New DraleZa.ToolbarItem

            ' Index order sets left-to-right order, because X grows with each index: 0 is Back, 1
            ' is Refresh, 2 is Forward.
            Select Case iCounter
                Case 0
                    str = "Back"
                    ItemWidth = 90
                    TB.ToolBarItems(iCounter).ButtonAction = ToolbarItem.ToolbarButtonActionEnum.BrowserBack
                Case 2
                    str = "Forward"
                    ItemWidth = 90
                    TB.ToolBarItems(iCounter).ButtonAction = ToolbarItem.ToolbarButtonActionEnum.BrowserForward
                Case 1
                    str = "Refresh"
                    ItemWidth = 90
                    TB.ToolBarItems(iCounter).ButtonAction = ToolbarItem.ToolbarButtonActionEnum.BrowserRefresh
            End Select

            ' Paths follow the pattern images/browser_<name>_<up|dn|ov>.png; if a file is missing,
            ' the Bitmap constructor throws and the rest of Load is skipped.
            TB.ToolBarItems(iCounter).NormalBitmap = New Bitmap(Application.StartupPath & "/images/browser_" & str & "_up.png")
            TB.ToolBarItems(iCounter).MouseDownBitmap = New Bitmap(Application.StartupPath & "/images/browser_" & str & "_dn.png")
            TB.ToolBarItems(iCounter).MouseOverBitmap = New Bitmap(Application.StartupPath & "/images/browser_" & str & "_ov.png")
            TB.ToolBarItems(iCounter).Top = 0
            TB.ToolBarItems(iCounter).Left = X
            TB.ToolBarItems(iCounter).Width = ItemWidth
            TB.ToolBarItems(iCounter).Height = 81
            ' Moving X by each item's width places the buttons edge to edge with no gap.
            X = X + TB.ToolBarItems(iCounter).Width
        Next
        Dim objTBItem As ToolbarItem
        If Not TB.ToolBarItems Is Nothing Then
            For iTBItem = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
                objTBItem = TB.ToolBarItems(iTBItem)
                Dim pb As PictureBox
                pb = New PictureBox
                ' Names come out as PB0, PB1 and PB2, one per item index.
                pb.Name = "PB" & iTBItem.ToString
                pb.Top = objTBItem.Top
                pb.Left = objTBItem.Left
                pb.Image = objTBItem.NormalBitmap
                pb.Width = objTBItem.Width
                pb.Height = objTBItem.Height
                pb.SizeMode = PictureBoxSizeMode.Normal
                pb.BackColor = Color.Transparent
                AddHandler pb.MouseEnter, AddressOf PictureBoxMouseEnter
                AddHandler pb.MouseLeave, AddressOf PictureBoxMouseLeave
                AddHandler pb.MouseHover, AddressOf PictureBoxMouseHover
                AddHandler pb.MouseMove, AddressOf PictureBoxMouseMove
                AddHandler pb.MouseDown, AddressOf PictureBoxMouseDown
                AddHandler pb.Click, AddressOf PictureBoxClick
                Me.Controls.Add(pb)
                ' Brings the buttons above picLeft and picRight, which can overlap them: picLeft
                ' alone covers the first 179 pixels.
                pb.BringToFront()
                ' Storing the box on its item is what lets every mouse handler map a sender back
                ' to its item.
                TB.ToolBarItems(iTBItem).PictureBoxControl = pb
            Next
        End If

        ' The right end picture is 126 wide and pinned to the right edge; ResizeMe keeps it
        ' pinned.
        picRight.Image = New Bitmap(Application.StartupPath & "/images/browser_right.png")
        picRight.Height = 81
        picRight.Width = 126
        picRight.Left = Me.Width - picRight.Width
        picRight.Top = 0

        picLeft.Image = New Bitmap(Application.StartupPath & "/images/browser_left.png")
        picLeft.Height = 81
        picLeft.Width = 179
        picLeft.Left = 0
        picLeft.Top = 0

        ResizeMe()
    End Sub

    ''' <summary>
    ''' Sums the button widths and centres them. For example, Width 600 with three 90-wide boxes
    ''' gives 270, so X = 300 - 135 = 165 and the buttons sit at 165, 255 and 345. When the control
    ''' is narrower than the buttons, X is held at 0.
    ''' </summary>
    Private Sub ResizeMe()
        'anchor the right button to the far right
        picRight.Left = Me.Width - picRight.Width

        'determine width of what we need
        If Not TB Is Nothing Then
            Dim currWidth As Integer
            currWidth = 0
            Dim i As Integer
            For i = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
                currWidth = currWidth + TB.ToolBarItems(i).PictureBoxControl.Width
            Next
            Dim X As Integer
            X = (Me.Width / 2) - (currWidth / 2)
            If X < 0 Then X = 0
            currWidth = 0
            For i = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
                TB.ToolBarItems(i).PictureBoxControl.Left = X
                X = X + TB.ToolBarItems(i).PictureBoxControl.Width
            Next
        End If

    End Sub

    Private Sub PictureBoxMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub PictureBoxMouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Cursor.Current = Cursors.Hand
    End Sub

    ''' <summary>
    ''' Load assigns only Back, Refresh and Forward, so these buttons never reach the Stop branch,
    ''' and the Home branch does nothing.
    ''' </summary>
    Private Sub PictureBoxClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim iPB As Integer
        Dim pb As System.Windows.Forms.PictureBox
        pb = sender

        For iPB = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
            If TB.ToolBarItems(iPB).PictureBoxControl.Equals(pb) Then
                Select Case TB.ToolBarItems(iPB).ButtonAction
                    Case ToolbarItem.ToolbarButtonActionEnum.BrowserStop
                        Me.CallingForm.NavStop()
                    Case ToolbarItem.ToolbarButtonActionEnum.BrowserForward
                        Me.CallingForm.NavForward()
                    Case ToolbarItem.ToolbarButtonActionEnum.BrowserBack
                        Me.CallingForm.NavBack()
                    Case ToolbarItem.ToolbarButtonActionEnum.BrowserRefresh
                        Me.CallingForm.NavRefresh()
                    Case ToolbarItem.ToolbarButtonActionEnum.BrowserHome
                End Select
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' There is no MouseUp handler, so the pressed image stays until MouseLeave puts back the
    ''' normal bitmap.
    ''' </summary>
    Private Sub PictureBoxMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim iPB As Integer
        Dim pb As System.Windows.Forms.PictureBox
        pb = sender

        For iPB = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
            If TB.ToolBarItems(iPB).PictureBoxControl.Equals(pb) Then
                pb.Image = TB.ToolBarItems(iPB).MouseDownBitmap
                Cursor.Current = Cursors.Hand
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Shows the hover bitmap and the hand cursor when the pointer enters a button.
    ''' </summary>
    Private Sub PictureBoxMouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim iPB As Integer
        Dim pb As System.Windows.Forms.PictureBox
        pb = sender

        For iPB = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
            If TB.ToolBarItems(iPB).PictureBoxControl.Equals(pb) Then
                pb.Image = TB.ToolBarItems(iPB).MouseOverBitmap
                Cursor.Current = Cursors.Hand
                Exit For
            End If
        Next

    End Sub
    Private Sub PictureBoxMouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim iPB As Integer
        Dim pb As System.Windows.Forms.PictureBox
        pb = sender

        For iPB = TB.ToolBarItems.GetLowerBound(0) To TB.ToolBarItems.GetUpperBound(0)
            If TB.ToolBarItems(iPB).PictureBoxControl.Equals(pb) Then
                pb.Image = TB.ToolBarItems(iPB).NormalBitmap
                ' Leaving a button restores both the normal bitmap and the arrow cursor.
                Cursor.Current = Cursors.Arrow
                Exit For
            End If
        Next

    End Sub


    Private Sub NavigateWeb(ByVal argURL As String)
        ' An empty URL skips building the navigation item entirely.
        If argURL <> "" Then
            Dim objNavItem As New NavHistory.NavItem
            objNavItem.NavType = NavHistory.NavTypeEnum.BrowserBased
            objNavItem.URL = argURL
        End If
    End Sub

    ''' <summary>
    ''' Re-centres the buttons on every size change, including any that happen before Load, which
    ''' ResizeMe's Nothing check allows for.
    ''' </summary>
    Private Sub ucExternalBrowserToolbar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeMe()
    End Sub
End Class
