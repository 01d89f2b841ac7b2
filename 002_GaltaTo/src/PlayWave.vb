' Windows form that stores a file name through its FileName property; the constructor runs
' InitializeComponent first, and the load handler and PlayTheMedia leave the form unchanged.
Partial Public Class PlayWave
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private mFileName As String
    Property FileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal value As String)
            mFileName = value
        End Set
    End Property

    Private Sub PlayWave_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public Sub PlayTheMedia()

    End Sub
End Class
