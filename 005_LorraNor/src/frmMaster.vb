Option Strict On
Option Explicit On 

Public Class frmMaster
    Inherits System.Windows.Forms.Form

    ' ********************************************************************************
    Private H As New ucLorroriaHeader
    ''' <summary>
    ''' Field initializers run after MyBase.New but before the constructor body. MP therefore gets
    ''' the gConnectionString value from Globals, not the one assigned in New.
    ''' </summary>
    Public MP As New DraleZa.ucMediaPlayer(Application.StartupPath, gConnectionString, dsafilename, gMinGroupID, gMaxGroupID, gMaxSetsPerChannel, gMPBackColor, gMMBackColor, gMMTextandBoxColor, gShowEditChannels, gShowFullScreen, gShowStop, gDalrivelID, CType(gBrowserToolbarBackColor, System.Drawing.Color), CType(gChannelNewColor, System.Drawing.Color))
    Private B As New AxSHDocVw.AxWebBrowser
    Private CurAddressBar As System.Windows.Forms.TextBox

    Public Sub New()
        MyBase.New()

        gConnectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & Application.StartupPath + "\..\binex\dalrivelEX.dsd;Jet OLEDB:Database Password=DATABASE_PASSWORD"

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    <System.STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmMaster())
    End Sub

#Region " Form and Controls Events "

    ' ********************************************************************************
    Private Sub frmMaster_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pr As New DraleZa.DSProcesses

        ' A count above 1 means another instance is running besides this one. End stops the
        ' process at once, so no Closing or Closed events run.
        If pr.IsProcessRunning("Lorroria DalriVel") > 1 Then
            MsgBox("This DalriVel is already running.")
            End
        End If

        ' <--- Set Window Height Before Loading Controls --->
        If gOpenMaximized = True Then
            ' The size is set before any controls are added. Each change raises Resize, which at
            ' this point only touches controls that already exist as fields or designer controls.
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.Height = gTotalHeight
            Me.Width = gTotalWidth
        End If

        gConnectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & Application.StartupPath + "\..\binex\dalrivelEX.dsd;Jet OLEDB:Database Password=DATABASE_PASSWORD"

        Try
            ' <--- Add Controls to Form --->
            ' First, color the Record I.C.O.N.

            Dim icnMngr As New DraleZa.IconManager()
            icnMngr.MyGUID = gGUID
            icnMngr.DalriVelID = gDalrivelID
            icnMngr.TargetValue = 1
            icnMngr.ChangeIcon()
            Dim dbInterface As New DraleZa.DbInterface(gConnectionString)
            ' A True result means files are missing. The flag is only ever set here, never
            ' cleared.
            If dbInterface.CheckforRequiredFiles(gRequiredGroupID) = True Then
                MissingRequiredFiles = True
            End If
            If MissingRequiredFiles = True Then
                ' If Forced Scan hasn't found the required files, Display Error Message:
                Me.picMissingRequired.Visible = True
                ' The image covers the whole form. It was added to Controls first in
                ' InitializeComponent, so it sits above everything added later.
                Me.picMissingRequired.Height = Me.Height
                Me.picMissingRequired.Width = Me.Width
                Me.B.Visible = True
            Else
                Me.picMissingRequired.Visible = False
                ' Channel IDs must stay within gMinGroupID..gMaxGroupID (401..498). The REQUIRED
                ' group uses gRequiredGroupID (499), just outside that range.
                dbInterface.AddFileGroups(401, "Music Videos", "MusicVideos.jpg", 1)
                dbInterface.AddFileGroups(402, "D-12 Recording Studio", "d12recordingstudio.jpg", 1)
                dbInterface.AddFileGroups(403, "Lose Yourself", "LoseYourself.jpg", 1)
                dbInterface.AddFileGroups(404, "Live Perfomances", "Live-Perfomances.jpg", 1)
                dbInterface.AddFileGroups(495, "The Latest", "TheLatest.jpg", 1)

                ' This group has to be last!!!  It's const is checked via code and not just added via db
                ' but I'm not going to do away with it (it's nicer if it's listed in the db).. Just remember
                ' to make it the last row.
                dbInterface.AddFileGroups(gRequiredGroupID, "REQUIRED", "REQUIRED", 1)


                ' <--- Add Controls to Form --->
                ' First, Add ucLorroriaHeader Form
                H.CallingForm = Me
                ' second, add browser
                B.Visible = False
                ' HandleNav writes to CurAddressBar, which the Nav methods below assign whenever
                ' they show the browser.
                AddHandler B.NavigateComplete2, AddressOf HandleNav
                ' Third, add the media player
                Me.Controls.Add(H)
                ' If adding the player fails, the error is swallowed. The form carries on with
                ' only the header and browser.
                Try
                    Me.Controls.Add(MP)
                Catch ex As Exception

                End Try

                ' Added in this order, the header lies above the player, and the player lies above
                ' the browser.
                Me.Controls.Add(B)

                ' <--- Set Initial Control Properties --->
                ' Earlier Resize events fired before these controls were on the form, so layout is
                ' applied once more now.
                frmMaster_Resize(Me, New System.EventArgs)
            End If
        Catch
            MsgBox(Err.Description)
        End Try

    End Sub

    ' ********************************************************************************
    Private Sub HandleNav(ByVal sender As System.Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NavigateComplete2Event)
        ' The Navigate has been completed
        ' Move the cursor to the begining of the addressbar text
        CurAddressBar.Text = B.LocationURL
        ' This only clears the selection. The caret stays where it was.
        CurAddressBar.SelectionLength = 0
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ' ********************************************************************************
    Private Sub frmMaster_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The sub-steps depend on each other. ResizeMP reads H.Height, and ResizeB reads MP.Top
        ' and MP.Left, so the header must be sized first and the browser last.
        Me.picMissingRequired.Height = Me.Height
        Me.picMissingRequired.Width = Me.Width
        'resize the top and bottom bars
        'Format the B
        ResizeHeader()

        ' RESIZE the Media Player
        ResizeMP()
        ' resize the B
        ResizeB()

    End Sub


    ' ********************************************************************************
    Private Sub ResizeB()
        ' set top and left
        B.Top = 120
        B.Left = 0
        ' With the defaults, 800 - 5 - 5 = 790 wide and 600 - 118 - 15 = 467 high.
        B.Width = Me.Width - Me.MP.Left - 5
        B.Height = Me.Height - Me.MP.Top - 15
    End Sub


    ' ********************************************************************************
    Private Sub ResizeHeader()
        ' MASTER HEADER
        H.Width = Me.Width
        ' With the default of 118, the player starts at Top = 118.
        H.Height = Globals.gTopBarHeight

    End Sub


    ' ********************************************************************************
    Private Sub ResizeMP()
        ' set top and left
        Me.MP.Top = Me.H.Height
        Me.MP.Left = 5
        ' With the defaults, this is 800 - 20 = 780.
        Me.MP.Width = Me.Width - 20
        ' The rest of the client area below the header.
        Me.MP.Height = Me.ClientSize.Height - Me.MP.Top
    End Sub

    ' ********************************************************************************
    Public Sub NavigateToPage(ByVal nav As DraleZa.NavHistory.NavItem, ByRef argAddressBar As System.Windows.Forms.TextBox)

        ' Browser shows the URL in the address bar, and Link leaves the bar empty. Any other type
        ' switches back to the player without stopping the browser.
        If nav.NavType = DraleZa.NavHistory.NavTypeEnum.Browser Then
            ' Navigate to the given web page
            ' This will ciew the B
            'First Stop the player to free up memory
            Me.MP.StopPlayers()
            Me.B.Visible = True
            Me.MP.Visible = False
            ' This lets the visibility switch paint before navigation starts.
            System.Windows.Forms.Application.DoEvents()
            Me.B.Navigate(nav.URL)
            ' The box is kept so HandleNav can update it once loading finishes.
            CurAddressBar = argAddressBar

            argAddressBar.Text = nav.URL
            argAddressBar.SelectionLength = 0
        ElseIf nav.NavType = DraleZa.NavHistory.NavTypeEnum.Link Then
            'Navigates to FHH Viewing Page
            'First Stop the player to free up memory
            Me.MP.StopPlayers()
            Me.B.Visible = True
            Me.MP.Visible = False
            System.Windows.Forms.Application.DoEvents()
            Me.B.Navigate(nav.URL)
            CurAddressBar = argAddressBar
            argAddressBar.Text = ""
            argAddressBar.SelectionLength = 0
        Else
            ' Set to the Media Player
            Me.B.Visible = False
            Me.MP.Visible = True
        End If

    End Sub

    Public Sub NavBack(ByRef argAddressBar As System.Windows.Forms.TextBox)
        'Navigate in the B back
        Try
            Me.B.Visible = True
            Me.MP.Visible = False
            ' If there is no earlier page, the control raises an error. The empty Catch ignores it
            ' and leaves the browser showing.
            Me.B.GoBack()
            CurAddressBar = argAddressBar
            ' GoBack returns before the page loads, so this can still be the old URL. HandleNav
            ' rewrites it on completion.
            argAddressBar.Text = B.LocationURL
            argAddressBar.SelectionLength = 0
            System.Windows.Forms.Application.DoEvents()
        Catch

        End Try
    End Sub


    Public Sub NavForward(ByRef argAddressBar As System.Windows.Forms.TextBox)
        ' Navigate in the B forward
        Try
            Me.B.Visible = True
            Me.MP.Visible = False
            Me.B.GoForward()
            CurAddressBar = argAddressBar
            argAddressBar.Text = Me.B.LocationURL
            argAddressBar.SelectionLength = 0
            System.Windows.Forms.Application.DoEvents()
        Catch
        End Try
    End Sub

    Public Sub NavStop(ByRef argAddressBar As System.Windows.Forms.TextBox)
        Try
            ' Stop the player or stop navigating
            If Me.MP.Visible = True Then
                Me.MP.StopPlayers()
                System.Windows.Forms.Application.DoEvents()
            Else
                Me.B.Stop()
                CurAddressBar = argAddressBar
                argAddressBar.Text = Me.B.LocationURL
                argAddressBar.SelectionLength = 0
                System.Windows.Forms.Application.DoEvents()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub NavRefresh()
        Try
            ' Refresh the requested page from the Server
            Me.B.Visible = True
            Me.MP.Visible = False
            ' This always switches to the browser, even if the player was showing.
            Me.B.Refresh2()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub picMissingRequired_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMissingRequired.Click

    End Sub

#End Region

End Class
