' User control that resizes itself to its parent form and adds a centered white title label along
' the top when it loads. The connection string passed to the constructor is kept in a backing
' field and exposed through a property.
Partial Public Class ucSurvey
    Inherits System.Windows.Forms.UserControl

    Public Sub New(ByVal argconnectionstring As String)
        MyBase.New()

        ConnectionString = argconnectionstring

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Dim mvarConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return mvarConnectionString
        End Get
        Set(ByVal Value As String)
            mvarConnectionString = Value
        End Set
    End Property

    Private Sub ucSurvey_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Adds a label along the top of the form.
        Dim mylbl As New Label
        ' The control must already sit on a form when it loads, because its size is copied from
        ' ParentForm.
        Me.Width = Me.ParentForm.Width
        Me.Height = Me.ParentForm.Height
        Me.Controls.Add(mylbl)
        mylbl.Top = 20
        ' Width minus 40 with Left at 20 leaves a 20-pixel margin on each side, so an 800-wide
        ' control gets a label spanning 20 to 780.
        mylbl.Width = Me.Width - 40
        mylbl.Left = 20
        mylbl.Text = "DalriVel Survey"
        mylbl.ForeColor = Color.White
        mylbl.TextAlign = ContentAlignment.MiddleCenter
        ' The size is given in pixels, not points, so the text height does not change with display
        ' DPI.
        mylbl.Font = New Font("Arial", 25, FontStyle.Bold, GraphicsUnit.Pixel)

    End Sub
    Private Sub LoadSurvey()

    End Sub
    Private Sub CMBAddItems(ByVal argCombo As ComboBox, ByVal argText As String, ByVal argValue As Integer)
        Dim myitem As New KeyValuePair(Of String, Integer)(argText, argValue)
        ' DisplayMember "Key" makes the list show the text, while each item stays a pair whose
        ' Value holds the integer.
        argCombo.DisplayMember = "Key"
        argCombo.Items.Add(myitem)
    End Sub

    Private Sub butEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butEnter.Click
        EnterSurveyInfo()
    End Sub
    Private Sub EnterSurveyInfo()
        Dim myuser As New net.dalrivel.reporter.JaldeLia.JaldeLia

    End Sub
End Class
