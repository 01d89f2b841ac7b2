' Shows an options dialog with a single "Audio Alert" checkbox whose state is stored in the
' registry for the DalriVelID passed to the constructor. The constructor stores the caller's IDs,
' connection string and colors before InitializeComponent runs. Load builds the checkbox in code,
' reads its starting state from the registry, and stacks picture, checkbox and Set button with
' 20-pixel gaps, then sizes the form to fit. cmdSet_Click writes the checkbox state back and
' closes the form, so it depends on Load having stored the checkbox in chkalert.
Imports System.ComponentModel
Public Class frmOptions
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal argconnectionstring As String, ByVal argmingroupid As Integer, ByVal argmaxgroupid As Integer, ByVal argBackColor As System.Drawing.Color, ByVal argTextColor As System.Drawing.Color, ByVal argDalriVelID As Integer)
        MyBase.New()

        'store passed args
        mingroupid = argmingroupid
        maxgroupid = argmaxgroupid
        MPBackColor = argBackColor
        ConnectionString = argconnectionstring
        TextColor = argTextColor
        DalriVelID = argDalriVelID

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Property DalriVelID() As Integer
        Get
            DalriVelID = mDalriVelID
        End Get
        Set(ByVal Value As Integer)
            mDalriVelID = Value
        End Set
    End Property
    Public Property ConnectionString() As String
        Get
            ConnectionString = mvarConnectionString
        End Get
        Set(ByVal Value As String)
            mvarConnectionString = Value
        End Set
    End Property
    Public Property MPBackColor() As System.Drawing.Color
        Get
            MPBackColor = mvarMPBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mvarMPBackColor = Value
        End Set
    End Property
    Public Property TextColor() As System.Drawing.Color
        Get
            TextColor = mvarTextColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mvarTextColor = Value
        End Set
    End Property

    Public Property maxgroupid() As Integer
        Get
            maxgroupid = mvarmaxgroupid
        End Get
        Set(ByVal Value As Integer)
            mvarmaxgroupid = Value
        End Set
    End Property

    Public Property mingroupid() As Integer
        Get
            mingroupid = mvarmingroupid
        End Get
        Set(ByVal Value As Integer)
            mvarmingroupid = Value
        End Set
    End Property
    Dim mvarmaxgroupid As Integer
    Dim mvarmingroupid As Integer
    Dim mvarMPBackColor As Color
    Dim mvarTextColor As Color

    Dim FileGroups() As FileGroup
    Dim mvarConnectionString As String

    Private mDalriVelID As Integer

    Dim collectionofcb As New Collection
    ''' <summary>
    ''' Both branches write to the same key and value name; only the stored number differs, 1 when
    ''' the box is checked and 0 when it is not.
    ''' </summary>
    Private Sub cmdSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSet.Click
        If chkalert.Checked = True Then
            Dim adjreg1 As New dsRegistry
            ' Writes AlertEnabled as 1 or 0 under HKCU\Software\DalriVel\<DalriVelID>, so each
            ' site keeps its own setting; the form closes either way.
            adjreg1.SetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & DalriVelID.ToString, "AlertEnabled", 1)
        Else
            Dim adjreg As New dsRegistry
            adjreg.SetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & DalriVelID.ToString, "AlertEnabled", 0)

        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Holds the checkbox made in Load, because the Set handler has no other reference to it.
    ''' </summary>
    Dim chkalert As CheckBox
    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Width = 300
        Me.BackColor = MPBackColor
        Try
            ' The image path is relative to the startup folder; if the file cannot be loaded, the
            ' picture is hidden, but its Height is still used for the layout below.
            picOptions.Image = New Bitmap(Application.StartupPath & "/images/picoptions.jpg")
        Catch ex As Exception
            picOptions.Visible = False
        End Try
        picOptions.Top = 0
        picOptions.Left = 0
        picOptions.Width = Me.Width
        ' This centers the button horizontally. For example, with the form width 300 and button
        ' width 75: Int(150) - Int(37.5) = 150 - 37 = 113.
        cmdSet.Left = Int(Me.Width / 2) - Int(cmdSet.Width / 2)
        Dim lasttop As Integer
        lasttop = 0
        lasttop = picOptions.Height + 20

        Dim chk As New CheckBox

        Dim adjreg As New dsRegistry

        ' A stored value of 1 checks the box; any other number leaves it unchecked.
        Dim alertstate As Long = CType(adjreg.GetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & DalriVelID.ToString, "AlertEnabled"), Long)
        Try
            If alertstate = 1 Then
                chk.Checked = True
            Else
                chk.Checked = False
            End If
        Catch ee As Exception
            chk.Checked = False
        End Try
        chk.Top = lasttop
        chk.Text = "Audio Alert"
        chk.BringToFront()
        chk.Visible = True
        chk.Width = Me.Width - 10
        chk.Height = 20
        chk.Left = 10
        chk.AccessibleRole = AccessibleRole.Default
        ' Each control is placed below the previous one. For example, with picture height 100, the
        ' checkbox top is 120 and lasttop becomes 160; a button 23 high then sits at 160, and the
        ' form height becomes 203 + 20 = 223.
        chk.Tag = 1
        chk.ForeColor = TextColor
        Me.Controls.Add(chk)
        chkalert = chk
        lasttop = lasttop + chk.Height + 20


        cmdSet.Top = lasttop
        cmdSet.Visible = True
        lasttop = lasttop + cmdSet.Height + 20
        ' The form height is set last, after every control has been placed, so it fits the
        ' finished stack plus a 20-pixel bottom margin.
        Me.Height = lasttop + 20
    End Sub

End Class
