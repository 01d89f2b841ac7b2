''' <summary>
''' Its controls and layout come from InitializeComponent.
''' </summary>
Public Class frmPassword

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
