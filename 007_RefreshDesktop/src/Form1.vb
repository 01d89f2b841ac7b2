Imports System.Runtime.InteropServices
Partial Public Class Form1

    Public Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' End follows, exiting inside Load so the form is never shown.
        ChangeDeskTop()
        End
    End Sub

    <DllImport("shell32.dll")> _
    Private Shared Sub SHChangeNotify(ByVal wEventId As Int32, ByVal uFlags As Int32, ByVal dwItem1 As IntPtr, ByVal dwItem2 As IntPtr)
    End Sub


    Public Sub ChangeDeskTop()
        ' &H8000000 is SHCNE_ASSOCCHANGED, which tells the shell associations changed so icons
        ' refresh.
        SHChangeNotify(&H8000000, 0, IntPtr.Zero, IntPtr.Zero)
    End Sub

End Class
