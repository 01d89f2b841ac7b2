''' <summary>
''' Holds the state of one toolbar button: the PictureBox that shows it, a bitmap for each of its
''' normal, mouse-over and pressed looks, the action it fires, and its position and size. The class
''' only stores these values; swapping bitmaps on mouse events and acting on ButtonAction happen in
''' code that reads the properties.
''' </summary>
Public Class ToolbarItem
    ''' <summary>
    ''' Keeps a reference to the control the button is drawn on; the control itself is created and
    ''' placed elsewhere.
    ''' </summary>
    Private mvarPictureBoxControl As System.Windows.Forms.PictureBox
    Private mvarMouseOverBitmap As System.Drawing.Bitmap
    Private mvarNormalBitmap As System.Drawing.Bitmap
    Private mvarMouseDownBitmap As System.Drawing.Bitmap
    Private mvarButtonAction As ToolbarButtonActionEnum
    Private mvarTop As Integer
    Private mvarLeft As Integer
    Private mvarHeight As Integer
    Private mvarWidth As Integer
    Public Property Width() As Integer
        Get

            Width = mvarWidth

        End Get
        Set(ByVal Val As Integer)

            mvarWidth = Val

        End Set
    End Property
    Public Property Height() As Integer
        Get

            Height = mvarHeight

        End Get
        Set(ByVal Val As Integer)

            mvarHeight = Val

        End Set
    End Property
    ''' <summary>
    ''' Action codes run from 1 to 30, each a distinct value; the names after Chat are aliases that
    ''' reuse earlier values rather than adding new ones.
    ''' </summary>
    Public Enum ToolbarButtonActionEnum

        BrowserBack = 1
        BrowserHome = 2
        BrowserStop = 3
        BrowserForward = 4
        BrowserRefresh = 5
        FoxTV = 6
        FoxStore = 7
        FoxCom = 8
        LanlevexHome = 9
        LanlevexWeb = 10
        LanlevexStore = 11
        PLANWEB = 12
        PLANHOME = 13
        PLANDONATE = 14
        MediaCenterWeb = 15
        MediaCenterHome = 16
        LorroriaHome = 17
        LorroriaWeb = 18
        FenritroFriend = 19
        FenritroHome = 20
        MineDexHome = 21
        MineDexSearch = 22
        MineDexWeb = 23
        LorroriaMail = 24
        GalterenMail = 25
        GalterenWeb = 26
        DSHome = 27
        RamsWeb = 28
        RamsFantasy = 29
        Chat = 30
        ''' <summary>
        ''' NavBack, NavStop, NavFwd and NavRefresh equal the browser actions 1, 3, 4 and 5, while
        ''' NavHome, NavMail and NavWeb equal 17, 24 and 18, so in any comparison an alias and its
        ''' base name are the same value.
        ''' </summary>
        NavBack = BrowserBack
        NavStop = BrowserStop
        NavFwd = BrowserForward
        NavRefresh = BrowserRefresh
        NavHome = LorroriaHome
        NavMail = LorroriaMail
        NavWeb = LorroriaWeb

    End Enum
    Public Property ButtonAction() As ToolbarButtonActionEnum
        Get

            ButtonAction = mvarButtonAction

        End Get
        Set(ByVal Val As ToolbarButtonActionEnum)

            mvarButtonAction = Val

        End Set
    End Property

    ''' <summary>
    ''' Image for while the mouse button is held on the control; NormalBitmap and MouseOverBitmap
    ''' hold the other two looks.
    ''' </summary>
    Public Property MouseDownBitmap() As System.Drawing.Bitmap
        Get

            Return mvarMouseDownBitmap

        End Get
        Set(ByVal Val As System.Drawing.Bitmap)

            mvarMouseDownBitmap = Val

        End Set
    End Property
    Public Property PictureBoxControl() As System.Windows.Forms.PictureBox
        Get

            Return mvarPictureBoxControl

        End Get
        Set(ByVal Val As System.Windows.Forms.PictureBox)

            mvarPictureBoxControl = Val

        End Set
    End Property
    Public Property MouseOverBitmap() As System.Drawing.Bitmap
        Get

            Return mvarMouseOverBitmap

        End Get
        Set(ByVal Val As System.Drawing.Bitmap)

            mvarMouseOverBitmap = Val

        End Set
    End Property
    Public Property NormalBitmap() As System.Drawing.Bitmap
        Get

            Return mvarNormalBitmap

        End Get
        Set(ByVal Val As System.Drawing.Bitmap)

            mvarNormalBitmap = Val

        End Set
    End Property
    ''' <summary>
    ''' Left and Top are separate fields and are not synced with the PictureBox's own position.
    ''' </summary>
    Public Property Left() As Integer
        Get

            Left = mvarLeft

        End Get
        Set(ByVal Val As Integer)

            mvarLeft = Val

        End Set
    End Property
    Public Property Top() As Integer
        Get

            Top = mvarTop

        End Get
        Set(ByVal Val As Integer)

            mvarTop = Val

        End Set
    End Property

End Class
