Partial Class ucLorroriaHeader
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
    Friend WithEvents picAddress As System.Windows.Forms.PictureBox
    Friend WithEvents picGo As System.Windows.Forms.PictureBox
    Friend WithEvents picHelp As System.Windows.Forms.PictureBox
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents picDalriVel As System.Windows.Forms.PictureBox
    Friend WithEvents picAddressButton As System.Windows.Forms.PictureBox
    Friend WithEvents picUpperLeft As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucLorroriaHeader))
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.picAddressButton = New System.Windows.Forms.PictureBox
        Me.picAddress = New System.Windows.Forms.PictureBox
        Me.picGo = New System.Windows.Forms.PictureBox
        Me.picHelp = New System.Windows.Forms.PictureBox
        Me.picDalriVel = New System.Windows.Forms.PictureBox
        Me.picUpperLeft = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'txtAddress
        '
        Me.txtAddress.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.txtAddress.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAddress.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress.ForeColor = System.Drawing.Color.Black
        Me.txtAddress.Location = New System.Drawing.Point(190, 92)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(501, 11)
        Me.txtAddress.TabIndex = 7
        Me.txtAddress.Text = ""
        '
        'picAddressButton
        '
        Me.picAddressButton.BackColor = System.Drawing.Color.Transparent
        Me.picAddressButton.Location = New System.Drawing.Point(104, 72)
        Me.picAddressButton.Name = "picAddressButton"
        Me.picAddressButton.Size = New System.Drawing.Size(80, 35)
        Me.picAddressButton.TabIndex = 14
        Me.picAddressButton.TabStop = False
        '
        'picAddress
        '
        Me.picAddress.BackColor = System.Drawing.Color.Transparent
        Me.picAddress.Location = New System.Drawing.Point(192, 80)
        Me.picAddress.Name = "picAddress"
        Me.picAddress.Size = New System.Drawing.Size(501, 30)
        Me.picAddress.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAddress.TabIndex = 15
        Me.picAddress.TabStop = False
        '
        'picGo
        '
        Me.picGo.BackColor = System.Drawing.Color.Transparent
        Me.picGo.Location = New System.Drawing.Point(504, 16)
        Me.picGo.Name = "picGo"
        Me.picGo.Size = New System.Drawing.Size(52, 30)
        Me.picGo.TabIndex = 16
        Me.picGo.TabStop = False
        '
        'picHelp
        '
        Me.picHelp.BackColor = System.Drawing.Color.Transparent
        Me.picHelp.Location = New System.Drawing.Point(792, 56)
        Me.picHelp.Name = "picHelp"
        Me.picHelp.Size = New System.Drawing.Size(57, 35)
        Me.picHelp.TabIndex = 17
        Me.picHelp.TabStop = False
        '
        'picDalriVel
        '
        Me.picDalriVel.BackColor = System.Drawing.Color.Transparent
        Me.picDalriVel.Image = CType(resources.GetObject("picDalriVel.Image"), System.Drawing.Image)
        Me.picDalriVel.Location = New System.Drawing.Point(648, 8)
        Me.picDalriVel.Name = "picDalriVel"
        Me.picDalriVel.Size = New System.Drawing.Size(97, 34)
        Me.picDalriVel.TabIndex = 19
        Me.picDalriVel.TabStop = False
        '
        'picUpperLeft
        '
        Me.picUpperLeft.BackColor = System.Drawing.Color.Transparent
        Me.picUpperLeft.Location = New System.Drawing.Point(0, 2)
        Me.picUpperLeft.Name = "picUpperLeft"
        Me.picUpperLeft.Size = New System.Drawing.Size(184, 62)
        Me.picUpperLeft.TabIndex = 18
        Me.picUpperLeft.TabStop = False
        '
        'ucLorroriaHeader
        '
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Controls.Add(Me.picHelp)
        Me.Controls.Add(Me.picGo)
        Me.Controls.Add(Me.picAddressButton)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.picUpperLeft)
        Me.Controls.Add(Me.picAddress)
        Me.Controls.Add(Me.picDalriVel)
        Me.Name = "ucLorroriaHeader"
        Me.Size = New System.Drawing.Size(952, 119)
        Me.ResumeLayout(False)

    End Sub
End Class
