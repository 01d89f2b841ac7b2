Imports AxSHDocVw

Public Class ucWebBrowser

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Dim B As New AxWebBrowser

    Private Sub ucWebBrowser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The browser is added at Load. Its height is copied once, so later resizes are not
        ' followed.
        Me.Controls.Add(B)
        B.Left = 0
        B.Top = 0
        B.Resizable = True
        B.Height = Me.Height
    End Sub
End Class
