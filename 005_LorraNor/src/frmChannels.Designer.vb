Option Strict On
Option Explicit On

Partial Class frmChannels
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdSet As System.Windows.Forms.Button
    Friend WithEvents chkChannel6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkChannel5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkChannel4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkChannel3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkChannel2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkChannel1 As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdSet = New System.Windows.Forms.Button
        Me.chkChannel6 = New System.Windows.Forms.CheckBox
        Me.chkChannel5 = New System.Windows.Forms.CheckBox
        Me.chkChannel4 = New System.Windows.Forms.CheckBox
        Me.chkChannel3 = New System.Windows.Forms.CheckBox
        Me.chkChannel2 = New System.Windows.Forms.CheckBox
        Me.chkChannel1 = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'cmdSet
        '
        Me.cmdSet.BackColor = System.Drawing.SystemColors.ControlLight
        Me.cmdSet.Location = New System.Drawing.Point(8, 240)
        Me.cmdSet.Name = "cmdSet"
        Me.cmdSet.Size = New System.Drawing.Size(120, 18)
        Me.cmdSet.TabIndex = 13
        Me.cmdSet.Text = "Activate"
        '
        'chkChannel6
        '
        Me.chkChannel6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkChannel6.ForeColor = System.Drawing.Color.White
        Me.chkChannel6.Location = New System.Drawing.Point(16, 198)
        Me.chkChannel6.Name = "chkChannel6"
        Me.chkChannel6.TabIndex = 12
        Me.chkChannel6.Text = "Artist Three"
        Me.chkChannel6.Visible = False
        '
        'chkChannel5
        '
        Me.chkChannel5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkChannel5.ForeColor = System.Drawing.Color.White
        Me.chkChannel5.Location = New System.Drawing.Point(16, 160)
        Me.chkChannel5.Name = "chkChannel5"
        Me.chkChannel5.TabIndex = 11
        Me.chkChannel5.Text = "Artist Two"
        Me.chkChannel5.Visible = False
        '
        'chkChannel4
        '
        Me.chkChannel4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkChannel4.ForeColor = System.Drawing.Color.White
        Me.chkChannel4.Location = New System.Drawing.Point(16, 122)
        Me.chkChannel4.Name = "chkChannel4"
        Me.chkChannel4.TabIndex = 10
        Me.chkChannel4.Text = "Artist One"
        Me.chkChannel4.Visible = False
        '
        'chkChannel3
        '
        Me.chkChannel3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkChannel3.ForeColor = System.Drawing.Color.White
        Me.chkChannel3.Location = New System.Drawing.Point(16, 84)
        Me.chkChannel3.Name = "chkChannel3"
        Me.chkChannel3.TabIndex = 9
        Me.chkChannel3.Text = "Music"
        '
        'chkChannel2
        '
        Me.chkChannel2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkChannel2.ForeColor = System.Drawing.Color.White
        Me.chkChannel2.Location = New System.Drawing.Point(16, 46)
        Me.chkChannel2.Name = "chkChannel2"
        Me.chkChannel2.TabIndex = 8
        Me.chkChannel2.Text = "Movies"
        '
        'chkChannel1
        '
        Me.chkChannel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkChannel1.ForeColor = System.Drawing.Color.White
        Me.chkChannel1.Location = New System.Drawing.Point(16, 8)
        Me.chkChannel1.Name = "chkChannel1"
        Me.chkChannel1.TabIndex = 7
        Me.chkChannel1.Text = "Sports"
        '
        'frmChannels
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(146, 266)
        Me.Controls.Add(Me.cmdSet)
        Me.Controls.Add(Me.chkChannel6)
        Me.Controls.Add(Me.chkChannel5)
        Me.Controls.Add(Me.chkChannel4)
        Me.Controls.Add(Me.chkChannel3)
        Me.Controls.Add(Me.chkChannel2)
        Me.Controls.Add(Me.chkChannel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmChannels"
        Me.Text = "Select Channels"
        Me.ResumeLayout(False)

    End Sub

End Class
