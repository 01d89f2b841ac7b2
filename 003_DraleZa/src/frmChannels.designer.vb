<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChannels
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdSet As System.Windows.Forms.Button
    Friend WithEvents picSelectChannels As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdSet = New System.Windows.Forms.Button
        Me.picSelectChannels = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'cmdSet
        '
        Me.cmdSet.BackColor = System.Drawing.SystemColors.ControlLight
        Me.cmdSet.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdSet.Location = New System.Drawing.Point(8, 240)
        Me.cmdSet.Name = "cmdSet"
        Me.cmdSet.Size = New System.Drawing.Size(120, 18)
        Me.cmdSet.TabIndex = 13
        Me.cmdSet.Text = "Save and Close"
        '
        'picSelectChannels
        '
        Me.picSelectChannels.BackColor = System.Drawing.Color.Transparent
        Me.picSelectChannels.Location = New System.Drawing.Point(0, 0)
        Me.picSelectChannels.Name = "picSelectChannels"
        Me.picSelectChannels.Size = New System.Drawing.Size(214, 57)
        Me.picSelectChannels.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picSelectChannels.TabIndex = 14
        Me.picSelectChannels.TabStop = False
        '
        'frmChannels
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(210, 266)
        Me.Controls.Add(Me.picSelectChannels)
        Me.Controls.Add(Me.cmdSet)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmChannels"
        Me.Text = "Select Channels"
        Me.ResumeLayout(False)

    End Sub
End Class
