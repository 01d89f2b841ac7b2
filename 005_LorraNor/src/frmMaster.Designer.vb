Partial Class frmMaster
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

    Friend WithEvents picMissingRequired As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMaster))
        Me.picMissingRequired = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'picMissingRequired
        '
        Me.picMissingRequired.BackColor = System.Drawing.Color.Black
        Me.picMissingRequired.Image = CType(resources.GetObject("picMissingRequired.Image"), System.Drawing.Image)
        Me.picMissingRequired.Location = New System.Drawing.Point(0, 0)
        Me.picMissingRequired.Name = "picMissingRequired"
        Me.picMissingRequired.Size = New System.Drawing.Size(792, 568)
        Me.picMissingRequired.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMissingRequired.TabIndex = 0
        Me.picMissingRequired.TabStop = False
        '
        'frmMaster
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.picMissingRequired)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmMaster"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lorroria DalriVel"
        Me.ResumeLayout(False)

    End Sub

End Class
