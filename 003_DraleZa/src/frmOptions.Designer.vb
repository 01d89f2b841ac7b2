Partial Class frmOptions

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

    Friend WithEvents cmdSet As System.Windows.Forms.Button
    Friend WithEvents picOptions As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdSet = New System.Windows.Forms.Button
        Me.picOptions = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'cmdSet
        '
        Me.cmdSet.BackColor = System.Drawing.SystemColors.ControlLight
        Me.cmdSet.Location = New System.Drawing.Point(40, 240)
        Me.cmdSet.Name = "cmdSet"
        Me.cmdSet.Size = New System.Drawing.Size(120, 18)
        Me.cmdSet.TabIndex = 13
        Me.cmdSet.Text = "Save and Close"
        '
        'picOptions
        '
        Me.picOptions.BackColor = System.Drawing.Color.Transparent
        Me.picOptions.Location = New System.Drawing.Point(0, 0)
        Me.picOptions.Name = "picOptions"
        Me.picOptions.Size = New System.Drawing.Size(214, 57)
        Me.picOptions.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picOptions.TabIndex = 14
        Me.picOptions.TabStop = False
        '
        'frmOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(210, 266)
        Me.Controls.Add(Me.picOptions)
        Me.Controls.Add(Me.cmdSet)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmOptions"
        Me.Text = "Options"
        Me.ResumeLayout(False)

    End Sub

End Class
