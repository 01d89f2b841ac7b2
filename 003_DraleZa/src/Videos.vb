Public Class Videos

    ''' <summary>
    ''' InitializeComponent must run here; it sets the half opacity and hides the taskbar entry.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
