''' <summary>
''' RunInstaller(True) lets installer tools find and run this class during setup and removal.
''' </summary>
<System.ComponentModel.RunInstallerAttribute(True)> Public Class Installer1
    Inherits System.Configuration.Install.Installer

#Region " Component Designer generated code "

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    ''' <summary>
    ''' The desktop icons are refreshed before the files are installed.
    ''' </summary>
    Private Sub Installer1_BeforeInstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.BeforeInstall
        Dim r As New DraleZa.Registry
        r.RefreshDesktopIcons()
    End Sub

    ''' <summary>
    ''' The refresh runs after removal is finished, so the desktop no longer shows the removed icon.
    ''' </summary>
    Private Sub Installer1_AfterUninstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.AfterUninstall
        Dim r As New DraleZa.Registry
        r.RefreshDesktopIcons()
    End Sub
End Class
