Partial Public Class ucSurvey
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

    Friend WithEvents butEnter As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.butEnter = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'butEnter
        '
        Me.butEnter.Location = New System.Drawing.Point(160, 144)
        Me.butEnter.Name = "butEnter"
        Me.butEnter.TabIndex = 2
        Me.butEnter.Text = "Enter"
        Me.Controls.Add(Me.butEnter)
        '
        'ucSurvey
        '
        Me.Name = "ucSurvey"
        Me.Size = New System.Drawing.Size(472, 336)
        Me.ResumeLayout(False)

    End Sub

End Class
