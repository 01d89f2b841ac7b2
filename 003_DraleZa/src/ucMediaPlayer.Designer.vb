Partial Class ucMediaPlayer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pic5by2 As System.Windows.Forms.PictureBox
    Friend WithEvents pic5by4 As System.Windows.Forms.PictureBox
    Friend WithEvents pic1by5 As System.Windows.Forms.PictureBox
    Friend WithEvents pic5by5 As System.Windows.Forms.PictureBox
    Friend WithEvents pic2by5 As System.Windows.Forms.PictureBox
    Friend WithEvents pic4by5 As System.Windows.Forms.PictureBox
    Friend WithEvents pic3by5 As System.Windows.Forms.PictureBox
    Friend WithEvents pic5by1 As System.Windows.Forms.PictureBox
    Friend WithEvents pic1by1 As System.Windows.Forms.PictureBox
    Friend WithEvents pic4by1 As System.Windows.Forms.PictureBox
    Friend WithEvents pic3by1 As System.Windows.Forms.PictureBox
    Friend WithEvents pic5by3 As System.Windows.Forms.PictureBox
    Friend WithEvents pic1by3 As System.Windows.Forms.PictureBox
    Friend WithEvents pic1by2 As System.Windows.Forms.PictureBox
    Friend WithEvents pic1by4 As System.Windows.Forms.PictureBox
    Friend WithEvents pic2by1 As System.Windows.Forms.PictureBox
    Friend WithEvents picDrawer1 As System.Windows.Forms.PictureBox
    Friend WithEvents picDrawer5 As System.Windows.Forms.PictureBox
    Friend WithEvents picEditChannels As System.Windows.Forms.PictureBox
    Friend WithEvents picFullscreen As System.Windows.Forms.PictureBox
    Friend WithEvents picFullScreenOver As System.Windows.Forms.PictureBox
    Friend WithEvents picStartup As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents picDrawer3 As System.Windows.Forms.PictureBox
    Friend WithEvents picEditChannelsOver As System.Windows.Forms.PictureBox
    Friend WithEvents picOptions As System.Windows.Forms.PictureBox
    Friend WithEvents picOptionsOver As System.Windows.Forms.PictureBox
    Friend WithEvents picRW As System.Windows.Forms.PictureBox
    Friend WithEvents picRWOver As System.Windows.Forms.PictureBox
    Friend WithEvents picPlay As System.Windows.Forms.PictureBox
    Friend WithEvents picPlayOver As System.Windows.Forms.PictureBox
    Friend WithEvents picPauseOver As System.Windows.Forms.PictureBox
    Friend WithEvents picPause As System.Windows.Forms.PictureBox
    Friend WithEvents picFFOver As System.Windows.Forms.PictureBox
    Friend WithEvents picFF As System.Windows.Forms.PictureBox
    Friend WithEvents picRWDown As System.Windows.Forms.PictureBox
    Friend WithEvents picFullScreenDown As System.Windows.Forms.PictureBox
    Friend WithEvents picPlayDown As System.Windows.Forms.PictureBox
    Friend WithEvents picPauseDown As System.Windows.Forms.PictureBox
    Friend WithEvents picFFDown As System.Windows.Forms.PictureBox
    Friend WithEvents picPlayHolder As System.Windows.Forms.PictureBox
    Friend WithEvents picPauseHolder As System.Windows.Forms.PictureBox
    Friend WithEvents picFullscreenHolder As System.Windows.Forms.PictureBox
    Friend WithEvents picArchive As System.Windows.Forms.PictureBox
    Friend WithEvents picSurvey As System.Windows.Forms.PictureBox
    Friend WithEvents picFFHolder As System.Windows.Forms.PictureBox
    Friend WithEvents picRWHolder As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucMediaPlayer))
        Me.pic5by2 = New System.Windows.Forms.PictureBox()
        Me.pic5by4 = New System.Windows.Forms.PictureBox()
        Me.pic1by5 = New System.Windows.Forms.PictureBox()
        Me.pic5by5 = New System.Windows.Forms.PictureBox()
        Me.pic2by5 = New System.Windows.Forms.PictureBox()
        Me.pic4by5 = New System.Windows.Forms.PictureBox()
        Me.pic3by5 = New System.Windows.Forms.PictureBox()
        Me.pic5by1 = New System.Windows.Forms.PictureBox()
        Me.pic1by1 = New System.Windows.Forms.PictureBox()
        Me.pic4by1 = New System.Windows.Forms.PictureBox()
        Me.pic3by1 = New System.Windows.Forms.PictureBox()
        Me.pic5by3 = New System.Windows.Forms.PictureBox()
        Me.pic1by3 = New System.Windows.Forms.PictureBox()
        Me.pic1by2 = New System.Windows.Forms.PictureBox()
        Me.pic1by4 = New System.Windows.Forms.PictureBox()
        Me.pic2by1 = New System.Windows.Forms.PictureBox()
        Me.picDrawer1 = New System.Windows.Forms.PictureBox()
        Me.picDrawer5 = New System.Windows.Forms.PictureBox()
        Me.picEditChannels = New System.Windows.Forms.PictureBox()
        Me.picFullscreen = New System.Windows.Forms.PictureBox()
        Me.picRWDown = New System.Windows.Forms.PictureBox()
        Me.picFullScreenOver = New System.Windows.Forms.PictureBox()
        Me.picRW = New System.Windows.Forms.PictureBox()
        Me.picFullScreenDown = New System.Windows.Forms.PictureBox()
        Me.picRWOver = New System.Windows.Forms.PictureBox()
        Me.picStartup = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picDrawer3 = New System.Windows.Forms.PictureBox()
        Me.picEditChannelsOver = New System.Windows.Forms.PictureBox()
        Me.picOptions = New System.Windows.Forms.PictureBox()
        Me.picOptionsOver = New System.Windows.Forms.PictureBox()
        Me.picPlay = New System.Windows.Forms.PictureBox()
        Me.picPlayDown = New System.Windows.Forms.PictureBox()
        Me.picPlayOver = New System.Windows.Forms.PictureBox()
        Me.picPauseOver = New System.Windows.Forms.PictureBox()
        Me.picPauseDown = New System.Windows.Forms.PictureBox()
        Me.picPause = New System.Windows.Forms.PictureBox()
        Me.picFFOver = New System.Windows.Forms.PictureBox()
        Me.picFFDown = New System.Windows.Forms.PictureBox()
        Me.picFF = New System.Windows.Forms.PictureBox()
        Me.picPlayHolder = New System.Windows.Forms.PictureBox()
        Me.picPauseHolder = New System.Windows.Forms.PictureBox()
        Me.picFullscreenHolder = New System.Windows.Forms.PictureBox()
        Me.picArchive = New System.Windows.Forms.PictureBox()
        Me.picSurvey = New System.Windows.Forms.PictureBox()
        Me.picFFHolder = New System.Windows.Forms.PictureBox()
        Me.picRWHolder = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'pic5by2
        '
        Me.pic5by2.BackColor = System.Drawing.Color.Transparent
        Me.pic5by2.Image = CType(resources.GetObject("pic5by2.Image"), System.Drawing.Image)
        Me.pic5by2.Location = New System.Drawing.Point(360, 448)
        Me.pic5by2.Name = "pic5by2"
        Me.pic5by2.Size = New System.Drawing.Size(70, 48)
        Me.pic5by2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic5by2.TabIndex = 31
        Me.pic5by2.TabStop = False
        '
        'pic5by4
        '
        Me.pic5by4.BackColor = System.Drawing.Color.Transparent
        Me.pic5by4.Image = CType(resources.GetObject("pic5by4.Image"), System.Drawing.Image)
        Me.pic5by4.Location = New System.Drawing.Point(792, 448)
        Me.pic5by4.Name = "pic5by4"
        Me.pic5by4.Size = New System.Drawing.Size(70, 48)
        Me.pic5by4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic5by4.TabIndex = 30
        Me.pic5by4.TabStop = False
        '
        'pic1by5
        '
        Me.pic1by5.BackColor = System.Drawing.Color.Transparent
        Me.pic1by5.Image = CType(resources.GetObject("pic1by5.Image"), System.Drawing.Image)
        Me.pic1by5.Location = New System.Drawing.Point(864, 16)
        Me.pic1by5.Name = "pic1by5"
        Me.pic1by5.Size = New System.Drawing.Size(48, 40)
        Me.pic1by5.TabIndex = 29
        Me.pic1by5.TabStop = False
        '
        'pic5by5
        '
        Me.pic5by5.BackColor = System.Drawing.Color.Transparent
        Me.pic5by5.Image = CType(resources.GetObject("pic5by5.Image"), System.Drawing.Image)
        Me.pic5by5.Location = New System.Drawing.Point(872, 448)
        Me.pic5by5.Name = "pic5by5"
        Me.pic5by5.Size = New System.Drawing.Size(64, 50)
        Me.pic5by5.TabIndex = 28
        Me.pic5by5.TabStop = False
        '
        'pic2by5
        '
        Me.pic2by5.BackColor = System.Drawing.Color.Transparent
        Me.pic2by5.Image = CType(resources.GetObject("pic2by5.Image"), System.Drawing.Image)
        Me.pic2by5.Location = New System.Drawing.Point(872, 72)
        Me.pic2by5.Name = "pic2by5"
        Me.pic2by5.Size = New System.Drawing.Size(56, 56)
        Me.pic2by5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic2by5.TabIndex = 27
        Me.pic2by5.TabStop = False
        '
        'pic4by5
        '
        Me.pic4by5.BackColor = System.Drawing.Color.Transparent
        Me.pic4by5.Image = CType(resources.GetObject("pic4by5.Image"), System.Drawing.Image)
        Me.pic4by5.Location = New System.Drawing.Point(872, 368)
        Me.pic4by5.Name = "pic4by5"
        Me.pic4by5.Size = New System.Drawing.Size(48, 64)
        Me.pic4by5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic4by5.TabIndex = 26
        Me.pic4by5.TabStop = False
        '
        'pic3by5
        '
        Me.pic3by5.BackColor = System.Drawing.Color.Transparent
        Me.pic3by5.Image = CType(resources.GetObject("pic3by5.Image"), System.Drawing.Image)
        Me.pic3by5.Location = New System.Drawing.Point(872, 152)
        Me.pic3by5.Name = "pic3by5"
        Me.pic3by5.Size = New System.Drawing.Size(48, 184)
        Me.pic3by5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic3by5.TabIndex = 25
        Me.pic3by5.TabStop = False
        '
        'pic5by1
        '
        Me.pic5by1.BackColor = System.Drawing.Color.Transparent
        Me.pic5by1.Image = CType(resources.GetObject("pic5by1.Image"), System.Drawing.Image)
        Me.pic5by1.Location = New System.Drawing.Point(288, 432)
        Me.pic5by1.Name = "pic5by1"
        Me.pic5by1.Size = New System.Drawing.Size(56, 72)
        Me.pic5by1.TabIndex = 24
        Me.pic5by1.TabStop = False
        '
        'pic1by1
        '
        Me.pic1by1.BackColor = System.Drawing.Color.Transparent
        Me.pic1by1.Image = CType(resources.GetObject("pic1by1.Image"), System.Drawing.Image)
        Me.pic1by1.Location = New System.Drawing.Point(288, 16)
        Me.pic1by1.Name = "pic1by1"
        Me.pic1by1.Size = New System.Drawing.Size(72, 48)
        Me.pic1by1.TabIndex = 23
        Me.pic1by1.TabStop = False
        '
        'pic4by1
        '
        Me.pic4by1.BackColor = System.Drawing.Color.Transparent
        Me.pic4by1.Image = CType(resources.GetObject("pic4by1.Image"), System.Drawing.Image)
        Me.pic4by1.Location = New System.Drawing.Point(288, 352)
        Me.pic4by1.Name = "pic4by1"
        Me.pic4by1.Size = New System.Drawing.Size(56, 56)
        Me.pic4by1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic4by1.TabIndex = 22
        Me.pic4by1.TabStop = False
        '
        'pic3by1
        '
        Me.pic3by1.BackColor = System.Drawing.Color.Transparent
        Me.pic3by1.Image = CType(resources.GetObject("pic3by1.Image"), System.Drawing.Image)
        Me.pic3by1.Location = New System.Drawing.Point(288, 160)
        Me.pic3by1.Name = "pic3by1"
        Me.pic3by1.Size = New System.Drawing.Size(56, 136)
        Me.pic3by1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic3by1.TabIndex = 21
        Me.pic3by1.TabStop = False
        '
        'pic5by3
        '
        Me.pic5by3.BackColor = System.Drawing.Color.Transparent
        Me.pic5by3.Image = CType(resources.GetObject("pic5by3.Image"), System.Drawing.Image)
        Me.pic5by3.Location = New System.Drawing.Point(440, 448)
        Me.pic5by3.Name = "pic5by3"
        Me.pic5by3.Size = New System.Drawing.Size(342, 50)
        Me.pic5by3.TabIndex = 20
        Me.pic5by3.TabStop = False
        '
        'pic1by3
        '
        Me.pic1by3.BackColor = System.Drawing.Color.Transparent
        Me.pic1by3.Image = CType(resources.GetObject("pic1by3.Image"), System.Drawing.Image)
        Me.pic1by3.Location = New System.Drawing.Point(512, 16)
        Me.pic1by3.Name = "pic1by3"
        Me.pic1by3.Size = New System.Drawing.Size(192, 41)
        Me.pic1by3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic1by3.TabIndex = 19
        Me.pic1by3.TabStop = False
        '
        'pic1by2
        '
        Me.pic1by2.BackColor = System.Drawing.Color.Transparent
        Me.pic1by2.Image = CType(resources.GetObject("pic1by2.Image"), System.Drawing.Image)
        Me.pic1by2.Location = New System.Drawing.Point(360, 16)
        Me.pic1by2.Name = "pic1by2"
        Me.pic1by2.Size = New System.Drawing.Size(123, 41)
        Me.pic1by2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic1by2.TabIndex = 18
        Me.pic1by2.TabStop = False
        '
        'pic1by4
        '
        Me.pic1by4.BackColor = System.Drawing.Color.Transparent
        Me.pic1by4.Image = CType(resources.GetObject("pic1by4.Image"), System.Drawing.Image)
        Me.pic1by4.Location = New System.Drawing.Point(728, 16)
        Me.pic1by4.Name = "pic1by4"
        Me.pic1by4.Size = New System.Drawing.Size(123, 41)
        Me.pic1by4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic1by4.TabIndex = 17
        Me.pic1by4.TabStop = False
        '
        'pic2by1
        '
        Me.pic2by1.BackColor = System.Drawing.Color.Transparent
        Me.pic2by1.Image = CType(resources.GetObject("pic2by1.Image"), System.Drawing.Image)
        Me.pic2by1.Location = New System.Drawing.Point(288, 72)
        Me.pic2by1.Name = "pic2by1"
        Me.pic2by1.Size = New System.Drawing.Size(56, 48)
        Me.pic2by1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic2by1.TabIndex = 16
        Me.pic2by1.TabStop = False
        '
        'picDrawer1
        '
        Me.picDrawer1.BackColor = System.Drawing.Color.Transparent
        Me.picDrawer1.Image = CType(resources.GetObject("picDrawer1.Image"), System.Drawing.Image)
        Me.picDrawer1.Location = New System.Drawing.Point(16, 0)
        Me.picDrawer1.Name = "picDrawer1"
        Me.picDrawer1.Size = New System.Drawing.Size(264, 88)
        Me.picDrawer1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picDrawer1.TabIndex = 32
        Me.picDrawer1.TabStop = False
        '
        'picDrawer5
        '
        Me.picDrawer5.BackColor = System.Drawing.Color.Transparent
        Me.picDrawer5.Image = CType(resources.GetObject("picDrawer5.Image"), System.Drawing.Image)
        Me.picDrawer5.Location = New System.Drawing.Point(24, 480)
        Me.picDrawer5.Name = "picDrawer5"
        Me.picDrawer5.Size = New System.Drawing.Size(248, 14)
        Me.picDrawer5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picDrawer5.TabIndex = 36
        Me.picDrawer5.TabStop = False
        '
        'picEditChannels
        '
        Me.picEditChannels.Image = CType(resources.GetObject("picEditChannels.Image"), System.Drawing.Image)
        Me.picEditChannels.Location = New System.Drawing.Point(184, 544)
        Me.picEditChannels.Name = "picEditChannels"
        Me.picEditChannels.Size = New System.Drawing.Size(98, 13)
        Me.picEditChannels.TabIndex = 39
        Me.picEditChannels.TabStop = False
        '
        'picFullscreen
        '
        Me.picFullscreen.BackColor = System.Drawing.Color.Transparent
        Me.picFullscreen.Image = CType(resources.GetObject("picFullscreen.Image"), System.Drawing.Image)
        Me.picFullscreen.Location = New System.Drawing.Point(624, 536)
        Me.picFullscreen.Name = "picFullscreen"
        Me.picFullscreen.Size = New System.Drawing.Size(72, 15)
        Me.picFullscreen.TabIndex = 40
        Me.picFullscreen.TabStop = False
        '
        'picRWDown
        '
        Me.picRWDown.BackColor = System.Drawing.Color.Transparent
        Me.picRWDown.Image = CType(resources.GetObject("picRWDown.Image"), System.Drawing.Image)
        Me.picRWDown.Location = New System.Drawing.Point(560, 560)
        Me.picRWDown.Name = "picRWDown"
        Me.picRWDown.Size = New System.Drawing.Size(21, 15)
        Me.picRWDown.TabIndex = 41
        Me.picRWDown.TabStop = False
        '
        'picFullScreenOver
        '
        Me.picFullScreenOver.BackColor = System.Drawing.Color.Transparent
        Me.picFullScreenOver.Image = CType(resources.GetObject("picFullScreenOver.Image"), System.Drawing.Image)
        Me.picFullScreenOver.Location = New System.Drawing.Point(624, 584)
        Me.picFullScreenOver.Name = "picFullScreenOver"
        Me.picFullScreenOver.Size = New System.Drawing.Size(72, 15)
        Me.picFullScreenOver.TabIndex = 42
        Me.picFullScreenOver.TabStop = False
        Me.picFullScreenOver.Visible = False
        '
        'picRW
        '
        Me.picRW.BackColor = System.Drawing.Color.Transparent
        Me.picRW.Image = CType(resources.GetObject("picRW.Image"), System.Drawing.Image)
        Me.picRW.Location = New System.Drawing.Point(560, 536)
        Me.picRW.Name = "picRW"
        Me.picRW.Size = New System.Drawing.Size(21, 15)
        Me.picRW.TabIndex = 43
        Me.picRW.TabStop = False
        Me.picRW.Visible = False
        '
        'picFullScreenDown
        '
        Me.picFullScreenDown.BackColor = System.Drawing.Color.Transparent
        Me.picFullScreenDown.Image = CType(resources.GetObject("picFullScreenDown.Image"), System.Drawing.Image)
        Me.picFullScreenDown.Location = New System.Drawing.Point(624, 560)
        Me.picFullScreenDown.Name = "picFullScreenDown"
        Me.picFullScreenDown.Size = New System.Drawing.Size(72, 15)
        Me.picFullScreenDown.TabIndex = 44
        Me.picFullScreenDown.TabStop = False
        Me.picFullScreenDown.Visible = False
        '
        'picRWOver
        '
        Me.picRWOver.BackColor = System.Drawing.Color.Transparent
        Me.picRWOver.Image = CType(resources.GetObject("picRWOver.Image"), System.Drawing.Image)
        Me.picRWOver.Location = New System.Drawing.Point(560, 584)
        Me.picRWOver.Name = "picRWOver"
        Me.picRWOver.Size = New System.Drawing.Size(21, 15)
        Me.picRWOver.TabIndex = 45
        Me.picRWOver.TabStop = False
        Me.picRWOver.Visible = False
        '
        'picStartup
        '
        Me.picStartup.BackColor = System.Drawing.Color.Transparent
        Me.picStartup.Location = New System.Drawing.Point(432, 120)
        Me.picStartup.Name = "picStartup"
        Me.picStartup.Size = New System.Drawing.Size(304, 232)
        Me.picStartup.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picStartup.TabIndex = 46
        Me.picStartup.TabStop = False
        '
        'picDrawer3
        '
        Me.picDrawer3.BackColor = System.Drawing.Color.Black
        Me.picDrawer3.Image = CType(resources.GetObject("picDrawer3.Image"), System.Drawing.Image)
        Me.picDrawer3.Location = New System.Drawing.Point(24, 112)
        Me.picDrawer3.Name = "picDrawer3"
        Me.picDrawer3.Size = New System.Drawing.Size(248, 352)
        Me.picDrawer3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picDrawer3.TabIndex = 35
        Me.picDrawer3.TabStop = False
        '
        'picEditChannelsOver
        '
        Me.picEditChannelsOver.Image = CType(resources.GetObject("picEditChannelsOver.Image"), System.Drawing.Image)
        Me.picEditChannelsOver.Location = New System.Drawing.Point(184, 568)
        Me.picEditChannelsOver.Name = "picEditChannelsOver"
        Me.picEditChannelsOver.Size = New System.Drawing.Size(98, 13)
        Me.picEditChannelsOver.TabIndex = 47
        Me.picEditChannelsOver.TabStop = False
        '
        'picOptions
        '
        Me.picOptions.Image = CType(resources.GetObject("picOptions.Image"), System.Drawing.Image)
        Me.picOptions.Location = New System.Drawing.Point(48, 536)
        Me.picOptions.Name = "picOptions"
        Me.picOptions.Size = New System.Drawing.Size(104, 16)
        Me.picOptions.TabIndex = 48
        Me.picOptions.TabStop = False
        '
        'picOptionsOver
        '
        Me.picOptionsOver.Image = CType(resources.GetObject("picOptionsOver.Image"), System.Drawing.Image)
        Me.picOptionsOver.Location = New System.Drawing.Point(48, 560)
        Me.picOptionsOver.Name = "picOptionsOver"
        Me.picOptionsOver.Size = New System.Drawing.Size(104, 16)
        Me.picOptionsOver.TabIndex = 49
        Me.picOptionsOver.TabStop = False
        '
        'picPlay
        '
        Me.picPlay.BackColor = System.Drawing.Color.Transparent
        Me.picPlay.Image = CType(resources.GetObject("picPlay.Image"), System.Drawing.Image)
        Me.picPlay.Location = New System.Drawing.Point(496, 536)
        Me.picPlay.Name = "picPlay"
        Me.picPlay.Size = New System.Drawing.Size(21, 15)
        Me.picPlay.TabIndex = 50
        Me.picPlay.TabStop = False
        Me.picPlay.Visible = False
        '
        'picPlayDown
        '
        Me.picPlayDown.BackColor = System.Drawing.Color.Transparent
        Me.picPlayDown.Image = CType(resources.GetObject("picPlayDown.Image"), System.Drawing.Image)
        Me.picPlayDown.Location = New System.Drawing.Point(496, 560)
        Me.picPlayDown.Name = "picPlayDown"
        Me.picPlayDown.Size = New System.Drawing.Size(21, 15)
        Me.picPlayDown.TabIndex = 51
        Me.picPlayDown.TabStop = False
        Me.picPlayDown.Visible = False
        '
        'picPlayOver
        '
        Me.picPlayOver.BackColor = System.Drawing.Color.Transparent
        Me.picPlayOver.Image = CType(resources.GetObject("picPlayOver.Image"), System.Drawing.Image)
        Me.picPlayOver.Location = New System.Drawing.Point(496, 584)
        Me.picPlayOver.Name = "picPlayOver"
        Me.picPlayOver.Size = New System.Drawing.Size(21, 15)
        Me.picPlayOver.TabIndex = 52
        Me.picPlayOver.TabStop = False
        Me.picPlayOver.Visible = False
        '
        'picPauseOver
        '
        Me.picPauseOver.BackColor = System.Drawing.Color.Transparent
        Me.picPauseOver.Image = CType(resources.GetObject("picPauseOver.Image"), System.Drawing.Image)
        Me.picPauseOver.Location = New System.Drawing.Point(432, 584)
        Me.picPauseOver.Name = "picPauseOver"
        Me.picPauseOver.Size = New System.Drawing.Size(21, 15)
        Me.picPauseOver.TabIndex = 55
        Me.picPauseOver.TabStop = False
        Me.picPauseOver.Visible = False
        '
        'picPauseDown
        '
        Me.picPauseDown.BackColor = System.Drawing.Color.Transparent
        Me.picPauseDown.Image = CType(resources.GetObject("picPauseDown.Image"), System.Drawing.Image)
        Me.picPauseDown.Location = New System.Drawing.Point(432, 560)
        Me.picPauseDown.Name = "picPauseDown"
        Me.picPauseDown.Size = New System.Drawing.Size(21, 15)
        Me.picPauseDown.TabIndex = 54
        Me.picPauseDown.TabStop = False
        Me.picPauseDown.Visible = False
        '
        'picPause
        '
        Me.picPause.BackColor = System.Drawing.Color.Transparent
        Me.picPause.Image = CType(resources.GetObject("picPause.Image"), System.Drawing.Image)
        Me.picPause.Location = New System.Drawing.Point(432, 536)
        Me.picPause.Name = "picPause"
        Me.picPause.Size = New System.Drawing.Size(21, 15)
        Me.picPause.TabIndex = 53
        Me.picPause.TabStop = False
        Me.picPause.Visible = False
        '
        'picFFOver
        '
        Me.picFFOver.BackColor = System.Drawing.Color.Transparent
        Me.picFFOver.Image = CType(resources.GetObject("picFFOver.Image"), System.Drawing.Image)
        Me.picFFOver.Location = New System.Drawing.Point(368, 584)
        Me.picFFOver.Name = "picFFOver"
        Me.picFFOver.Size = New System.Drawing.Size(21, 15)
        Me.picFFOver.TabIndex = 58
        Me.picFFOver.TabStop = False
        Me.picFFOver.Visible = False
        '
        'picFFDown
        '
        Me.picFFDown.BackColor = System.Drawing.Color.Transparent
        Me.picFFDown.Image = CType(resources.GetObject("picFFDown.Image"), System.Drawing.Image)
        Me.picFFDown.Location = New System.Drawing.Point(368, 560)
        Me.picFFDown.Name = "picFFDown"
        Me.picFFDown.Size = New System.Drawing.Size(21, 15)
        Me.picFFDown.TabIndex = 57
        Me.picFFDown.TabStop = False
        Me.picFFDown.Visible = False
        '
        'picFF
        '
        Me.picFF.BackColor = System.Drawing.Color.Transparent
        Me.picFF.Image = CType(resources.GetObject("picFF.Image"), System.Drawing.Image)
        Me.picFF.Location = New System.Drawing.Point(368, 536)
        Me.picFF.Name = "picFF"
        Me.picFF.Size = New System.Drawing.Size(21, 15)
        Me.picFF.TabIndex = 56
        Me.picFF.TabStop = False
        Me.picFF.Visible = False
        '
        'picPlayHolder
        '
        Me.picPlayHolder.BackColor = System.Drawing.Color.Transparent
        Me.picPlayHolder.Image = CType(resources.GetObject("picPlayHolder.Image"), System.Drawing.Image)
        Me.picPlayHolder.Location = New System.Drawing.Point(496, 512)
        Me.picPlayHolder.Name = "picPlayHolder"
        Me.picPlayHolder.Size = New System.Drawing.Size(21, 15)
        Me.picPlayHolder.TabIndex = 59
        Me.picPlayHolder.TabStop = False
        Me.picPlayHolder.Visible = False
        '
        'picPauseHolder
        '
        Me.picPauseHolder.BackColor = System.Drawing.Color.Transparent
        Me.picPauseHolder.Image = CType(resources.GetObject("picPauseHolder.Image"), System.Drawing.Image)
        Me.picPauseHolder.Location = New System.Drawing.Point(432, 512)
        Me.picPauseHolder.Name = "picPauseHolder"
        Me.picPauseHolder.Size = New System.Drawing.Size(21, 15)
        Me.picPauseHolder.TabIndex = 60
        Me.picPauseHolder.TabStop = False
        Me.picPauseHolder.Visible = False
        '
        'picFullscreenHolder
        '
        Me.picFullscreenHolder.BackColor = System.Drawing.Color.Transparent
        Me.picFullscreenHolder.Image = CType(resources.GetObject("picFullscreenHolder.Image"), System.Drawing.Image)
        Me.picFullscreenHolder.Location = New System.Drawing.Point(624, 512)
        Me.picFullscreenHolder.Name = "picFullscreenHolder"
        Me.picFullscreenHolder.Size = New System.Drawing.Size(72, 15)
        Me.picFullscreenHolder.TabIndex = 61
        Me.picFullscreenHolder.TabStop = False
        '
        'picArchive
        '
        Me.picArchive.BackColor = System.Drawing.Color.Transparent
        Me.picArchive.Image = CType(resources.GetObject("picArchive.Image"), System.Drawing.Image)
        Me.picArchive.Location = New System.Drawing.Point(312, 600)
        Me.picArchive.Name = "picArchive"
        Me.picArchive.Size = New System.Drawing.Size(21, 15)
        Me.picArchive.TabIndex = 62
        Me.picArchive.TabStop = False
        Me.picArchive.Visible = False
        '
        'picSurvey
        '
        Me.picSurvey.BackColor = System.Drawing.Color.Transparent
        Me.picSurvey.Image = CType(resources.GetObject("picSurvey.Image"), System.Drawing.Image)
        Me.picSurvey.Location = New System.Drawing.Point(264, 600)
        Me.picSurvey.Name = "picSurvey"
        Me.picSurvey.Size = New System.Drawing.Size(21, 15)
        Me.picSurvey.TabIndex = 63
        Me.picSurvey.TabStop = False
        Me.picSurvey.Visible = False
        '
        'picFFHolder
        '
        Me.picFFHolder.BackColor = System.Drawing.Color.Transparent
        Me.picFFHolder.Image = CType(resources.GetObject("picFFHolder.Image"), System.Drawing.Image)
        Me.picFFHolder.Location = New System.Drawing.Point(368, 512)
        Me.picFFHolder.Name = "picFFHolder"
        Me.picFFHolder.Size = New System.Drawing.Size(21, 15)
        Me.picFFHolder.TabIndex = 64
        Me.picFFHolder.TabStop = False
        Me.picFFHolder.Visible = False
        '
        'picRWHolder
        '
        Me.picRWHolder.BackColor = System.Drawing.Color.Transparent
        Me.picRWHolder.Image = CType(resources.GetObject("picRWHolder.Image"), System.Drawing.Image)
        Me.picRWHolder.Location = New System.Drawing.Point(560, 512)
        Me.picRWHolder.Name = "picRWHolder"
        Me.picRWHolder.Size = New System.Drawing.Size(21, 15)
        Me.picRWHolder.TabIndex = 65
        Me.picRWHolder.TabStop = False
        Me.picRWHolder.Visible = False
        '
        'ucMediaPlayer
        '
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.picRWHolder)
        Me.Controls.Add(Me.picFFHolder)
        Me.Controls.Add(Me.picSurvey)
        Me.Controls.Add(Me.picArchive)
        Me.Controls.Add(Me.picFullscreenHolder)
        Me.Controls.Add(Me.picPauseHolder)
        Me.Controls.Add(Me.picPlayHolder)
        Me.Controls.Add(Me.picFFOver)
        Me.Controls.Add(Me.picFFDown)
        Me.Controls.Add(Me.picFF)
        Me.Controls.Add(Me.picPauseOver)
        Me.Controls.Add(Me.picPauseDown)
        Me.Controls.Add(Me.picPause)
        Me.Controls.Add(Me.picPlayOver)
        Me.Controls.Add(Me.picPlayDown)
        Me.Controls.Add(Me.picPlay)
        Me.Controls.Add(Me.picOptionsOver)
        Me.Controls.Add(Me.picOptions)
        Me.Controls.Add(Me.picEditChannelsOver)
        Me.Controls.Add(Me.picStartup)
        Me.Controls.Add(Me.picRWOver)
        Me.Controls.Add(Me.picFullScreenDown)
        Me.Controls.Add(Me.picRW)
        Me.Controls.Add(Me.picFullScreenOver)
        Me.Controls.Add(Me.picRWDown)
        Me.Controls.Add(Me.picFullscreen)
        Me.Controls.Add(Me.picEditChannels)
        Me.Controls.Add(Me.pic2by1)
        Me.Controls.Add(Me.pic3by1)
        Me.Controls.Add(Me.picDrawer5)
        Me.Controls.Add(Me.picDrawer3)
        Me.Controls.Add(Me.picDrawer1)
        Me.Controls.Add(Me.pic5by2)
        Me.Controls.Add(Me.pic5by4)
        Me.Controls.Add(Me.pic1by5)
        Me.Controls.Add(Me.pic5by5)
        Me.Controls.Add(Me.pic2by5)
        Me.Controls.Add(Me.pic4by5)
        Me.Controls.Add(Me.pic3by5)
        Me.Controls.Add(Me.pic5by1)
        Me.Controls.Add(Me.pic1by1)
        Me.Controls.Add(Me.pic4by1)
        Me.Controls.Add(Me.pic5by3)
        Me.Controls.Add(Me.pic1by3)
        Me.Controls.Add(Me.pic1by2)
        Me.Controls.Add(Me.pic1by4)
        Me.Name = "ucMediaPlayer"
        Me.Size = New System.Drawing.Size(1040, 640)
        Me.ResumeLayout(False)

    End Sub

End Class
