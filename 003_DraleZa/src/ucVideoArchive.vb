' Shows a video archive in a user control that holds its database connection string, which the
' constructor sets before InitializeComponent runs. On load it fills TreeView1 with a fixed root
' node and three children. LoadAllVideos reads enabled file group IDs from 401 through 495 over
' OleDb and builds a FileGroup for each, in ascending ID order. DisPlayArchive then turns that
' array into stacked labels, so it shows nothing unless LoadAllVideos has run first and found
' rows.
Imports System.Data

Public Class ucVideoArchive
    Private mvarConnectionString As String
    Public Property ConnectionString() As String
        Get
            ConnectionString = mvarConnectionString
        End Get
        Set(ByVal Value As String)
            mvarConnectionString = Value
        End Set
    End Property

    Private FileGroupsArchive() As FileGroup


    Public Sub New(ByVal argConnectionString As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        ConnectionString = argConnectionString
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim CurGroup As Integer
    Dim ChannelIndex As Integer
    Private Sub ucVideoArchive_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ndTemp As TreeNode

        ndTemp = TreeView1.Nodes.Add("Dana")
        ndTemp.Nodes.Add("PAT")
        ndTemp.Nodes.Add("PAT1")
        ndTemp.Nodes.Add("PAT2")

    End Sub
    ''' <summary>
    ''' The connection opens before the Try, so an open failure propagates with nothing to close;
    ''' once it is open, Finally closes it even if the reader or LoadFileGroup throws. ReDim
    ''' Preserve grows the array by one slot per row, so with no rows FileGroupsArchive stays
    ''' Nothing.
    ''' </summary>
    Private Sub LoadAllVideos()

        Dim conAllVideos As New OleDb.OleDbConnection(ConnectionString)
        conAllVideos.Open()
        Dim strSQLAllVideosText As String = "SELECT GroupID FROM FileGroups where GroupID >= 401 and GroupID <= 495 and enabled = 1 order by GroupID "

        Try
            Dim cmdGetAllVideos As New OleDb.OleDbCommand(strSQLAllVideosText, conAllVideos)
            Dim rdrAllVideos As OleDb.OleDbDataReader = cmdGetAllVideos.ExecuteReader()

            Dim i As Integer = 0
            Do While rdrAllVideos.Read()
                ReDim Preserve FileGroupsArchive(i)
                Dim fg As New FileGroup
                fg.LoadFileGroup(rdrAllVideos.GetInt32(rdrAllVideos.GetOrdinal("GroupID")), 0, 2, Application.StartupPath)
                FileGroupsArchive(i) = fg


                i = i + 1
            Loop
            rdrAllVideos.Close()
        Finally
            conAllVideos.Close()
        End Try

    End Sub
    Private Sub DisPlayArchive()
        If FileGroupsArchive Is Nothing Then
            Exit Sub
        End If
        Dim i As Integer

        ' Group headers, each followed by its sets' labels, stack 20 pixels apart from Top 0, and
        ' each is 15 high, leaving a 5-pixel gap.
        For Each fg As FileGroup In FileGroupsArchive
            ' For each file group add a file group header
            Dim lb As New Label
            lb.Text = fg.GroupName
            lb.BackColor = System.Drawing.ColorTranslator.FromHtml("#c2c2c2")
            lb.Top = i
            lb.Height = 15
            lb.Left = 20
            lb.Width = 200
            lb.Visible = True
            lb.Tag = fg.GroupID
            lb.Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
            lb.TextAlign = ContentAlignment.TopLeft
            Me.Controls.Add(lb)
            lb.BringToFront()
            Dim x As Integer
            If Not fg.FileSets Is Nothing Then
                x = 0
                For Each set1 As FileSet In fg.FileSets
                    Dim lb1 As New Label
                    lb1.Text = set1.Name & " - " & set1.GroupID.ToString
                    ' Set labels step 20 pixels below their group's header.
                    i = i + 20
                    lb1.Top = i
                    lb1.Height = 15
                    lb1.Left = 20
                    lb1.Width = 200
                    lb1.Visible = True
                    ' Set labels carry the group's GroupID in Tag, not the set's, so header and
                    ' set labels both map back to their group.
                    lb1.Tag = fg.GroupID
                    lb1.Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
                    lb1.TextAlign = ContentAlignment.TopLeft
                    Me.Controls.Add(lb1)
                    lb1.BringToFront()
                    x = x + 20
                Next
            End If
            ' Moves past the group's last label, so a group with sets at 20 and 40 is followed by
            ' the next header at 60, and a group with no sets by a header at 20.
            i = i + 20
        Next


    End Sub

End Class
