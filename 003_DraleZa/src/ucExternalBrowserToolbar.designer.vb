Partial Class ucExternalBrowserToolbar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents picRight As System.Windows.Forms.PictureBox
    Friend WithEvents picLeft As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picRight = New System.Windows.Forms.PictureBox
        Me.picLeft = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'picRight
        '
        Me.picRight.Location = New System.Drawing.Point(448, 16)
        Me.picRight.Name = "picRight"
        Me.picRight.TabIndex = 0
        Me.picRight.TabStop = False
        '
        'picLeft
        '
        Me.picLeft.Location = New System.Drawing.Point(232, 16)
        Me.picLeft.Name = "picLeft"
        Me.picLeft.TabIndex = 1
        Me.picLeft.TabStop = False
        '
        'ucExternalBrowserToolbar
        '
        Me.Controls.Add(Me.picLeft)
        Me.Controls.Add(Me.picRight)
        Me.Name = "ucExternalBrowserToolbar"
        Me.Size = New System.Drawing.Size(800, 88)
        Me.ResumeLayout(False)

    End Sub

End Class
