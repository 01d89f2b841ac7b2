' Collects a gender and a birth month and year for one DalriVel ID and stores them through
' DbInterface, using an HKCU "Registered" value as the first-run marker. On load, a nonzero stored
' value closes the form at once with the continue flag set; otherwise 0 is written and the
' controls are laid out. Submit checks an HKLM "AccumValue" as the online test, validates the
' selections, then makes three AddUserInfo calls over the calling control's connection string, and
' sets Registered to 1 only after all three succeed. CallingControl must be assigned before Submit
' or Help is used, since both dereference it.
Option Explicit On 

Imports Microsoft.Win32
Imports System.ComponentModel

''' <summary>
''' First-run profile dialog. Any close while CanOpenDalriVel is False ends the whole application, so
''' every path that lets the program continue must set the flag before closing.
''' </summary>
Public Class frmUserInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DalriVelID keys the registry path Software\DalriVel\&lt;id&gt;, so each ID keeps its own
    ''' Registered flag.
    ''' </summary>
    Public Sub New(ByVal argDalriVelID As Integer)
        MyBase.New()

        DalriVelID = argDalriVelID

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private mvarDalriVelID As Integer
    Private mvarCallingControl As ucMediaPlayer
    ''' <summary>
    ''' Starts False in Load and becomes True when the ID is already registered, when any database
    ''' write fails, or after a full successful submit.
    ''' </summary>
    Private CanOpenDalriVel As Boolean

    Public Property DalriVelID() As Integer
        Get
            ' Used when retrieving value of a property, on the right
            ' side of an assignment.
            ' Syntax: Debug.Print X.DalriVelID
            DalriVelID = mvarDalriVelID
        End Get
        Set(ByVal Value As Integer)
            ' Used when assigning a value to the property, on the left
            ' side of an assignment.
            ' Syntax: X.DalriVelID = 5
            mvarDalriVelID = Value
        End Set
    End Property

    Public Property CallingControl() As ucMediaPlayer
        Get
            ' Used when retrieving value of a property, on the right
            ' side of an assignment.
            ' Syntax: Debug.Print X.CallingControl
            CallingControl = mvarCallingControl
        End Get
        Set(ByVal Value As ucMediaPlayer)
            ' Used when assigning a value to the property, on the left
            ' side of an assignment.
            ' Syntax: X.CallingControl = Y
            mvarCallingControl = Value
        End Set
    End Property

    Private Sub frmUserInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CanOpenDalriVel = False
        resizeme()

        Dim regInfo As dsRegistry = New dsRegistry
        Dim registered As Long = regInfo.GetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & DalriVelID.ToString, "Registered")

        ' Any nonzero stored value counts as registered; otherwise 0 is written explicitly, so a
        ' failed or abandoned submit leaves the same marker.
        If registered = 0 Then
            regInfo.SetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & DalriVelID.ToString, "Registered", 0)
        Else
            ' The flag must be True before Close, because the Closing handler ends the application
            ' while it is False.
            CanOpenDalriVel = True
            Me.Close()
        End If
        ' This still runs after Me.Close in the registered branch, because Close does not return
        ' from Load.
        Try
            picUserInfo.Image = New Bitmap(Application.StartupPath & "/images/picUserInfo.jpg")
        Catch ex As Exception
            'File most likely doesn't exist
            picUserInfo.Visible = False
        End Try
    End Sub
    ''' <summary>
    ''' Centers each control pair on the form's horizontal midpoint: with a width of 300 the
    ''' midpoint is 150, so the 80-wide month box spans 70 to 150 and the year box starts at 150.
    ''' Rows are stacked with a 10-pixel gap below the birthday label.
    ''' </summary>
    Private Sub resizeme()
        lblBirthday.Left = (Me.Width / 2) - (lblBirthday.Width / 2)
        cmbMonth.Top = lblBirthday.Top + lblBirthday.Height + 10
        cmbYear.Top = cmbMonth.Top

        cmbMonth.Width = 80
        cmbYear.Width = cmbMonth.Width

        cmbMonth.Left = (Me.Width / 2) - cmbMonth.Width
        cmbYear.Left = (Me.Width / 2)


        RadioMale.Width = 63
        RadioFemale.Width = RadioMale.Width
        RadioMale.Left = (Me.Width / 2) - RadioMale.Width
        RadioFemale.Left = (Me.Width / 2)

        RadioMale.Top = cmbYear.Top + cmbYear.Height + 10
        RadioFemale.Top = RadioMale.Top

        butSubmit.Width = 160
        butSubmit.Top = RadioMale.Top + RadioMale.Height + 10
        butSubmit.Left = (Me.Width / 2) - (butSubmit.Width / 2)
        ' Help sits under Submit at the same left edge; Cancel shares Help's row, but its
        ' horizontal position is left unchanged.
        butHelp.Top = butSubmit.Top + butSubmit.Height + 10
        butHelp.Left = butSubmit.Left
        butCancel.Top = butHelp.Top
    End Sub

    Private Sub butSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        ' Male maps to 2 and Female to 1; with neither checked it stays 0, but the gender check
        ' further down rejects that case before anything is stored.
        Dim infomodel As Integer

        If RadioMale.Checked Then
            infomodel = 2
        End If
        If RadioFemale.Checked Then
            infomodel = 1
        End If

        'check for connectivity:
        Dim accumVal As Integer = GetRegStringLocalMachine("Software\DalriVel", "AccumValue")
        ' A missing key or value returns 0 from GetRegStringLocalMachine, so it is treated the
        ' same as offline.
        If accumVal = 0 Then
            MsgBox("You need to be online to Activate", MsgBoxStyle.OKOnly, "Offline")
            Exit Sub
        End If

        ' Checks run in order: online, month, year, then gender, and the first failure shows its
        ' message and returns with the form still open.
        If cmbMonth.SelectedItem Is Nothing Then
            MsgBox("Please select a month.", MsgBoxStyle.OKOnly, "Select Month")
            Exit Sub
        End If
        Try
        Catch ex As Exception
            MsgBox("Error submitting: " & Err.Description)
            Exit Sub
        End Try
        If cmbYear.SelectedItem Is Nothing Then
            MsgBox("Please select a year.", MsgBoxStyle.OKOnly, "Select Year")
            Exit Sub
        End If
        Dim dbInt As DbInterface
        Try
        Catch ex As Exception
            MsgBox("Error submitting: " & Err.Description)
            Exit Sub
        End Try

        If RadioMale.Checked = True Or RadioFemale.Checked = True Then
            ' Uses CallingControl's connection string, so CallingControl must be set by the caller
            ' before Submit.
            dbInt = New DbInterface(CallingControl.ConnectionString)
            Try
                ' Each write has its own handler. On failure, Registered stays 0 and the flag goes
                ' True, so the form stays open and a later close does not end the application.
                ' Values written by earlier calls are not removed.
                dbInt.AddUserInfo(DalriVelID, net.dalrivel.reporter.DraleZa.eUserInfoModel.infoGender, infomodel.ToString)
            Catch ex As Exception
                MsgBox("Error Registering.  You will be prompted again next time you open", MsgBoxStyle.OKOnly, "Error")
                Dim regInfoCatch As dsRegistry = New dsRegistry
                regInfoCatch.SetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & DalriVelID.ToString, "Registered", 0)
                CanOpenDalriVel = True
                Exit Sub
            End Try
            Try
                ' SelectedIndex is zero-based, so the third list item is stored as "3". The year
                ' is stored as the selected item's text.
                dbInt.AddUserInfo(DalriVelID, net.dalrivel.reporter.DraleZa.eUserInfoModel.infoBdayMonth, (cmbMonth.SelectedIndex + 1).ToString)
            Catch ex As Exception
                MsgBox("Error Registering.  You will be prompted again next time you open", MsgBoxStyle.OKOnly, "Error")
                Dim regInfoCatch As dsRegistry = New dsRegistry
                regInfoCatch.SetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & DalriVelID.ToString, "Registered", 0)
                CanOpenDalriVel = True
                Exit Sub
            End Try
            Try
                dbInt.AddUserInfo(DalriVelID, net.dalrivel.reporter.DraleZa.eUserInfoModel.infoBdayYear, cmbYear.SelectedItem.ToString)
            Catch ex As Exception
                MsgBox("Error Registering.  You will be prompted again next time you open", MsgBoxStyle.OKOnly, "Error")
                Dim regInfoCatch As dsRegistry = New dsRegistry
                regInfoCatch.SetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & DalriVelID.ToString, "Registered", 0)
                CanOpenDalriVel = True
                Exit Sub
            End Try

            ' Set before Close so the Closing handler lets the application continue.
            CanOpenDalriVel = True
            Dim regInfo As dsRegistry = New dsRegistry
            regInfo.SetRegistryValue(dsRegistry.Hive.HKEY_CURRENT_USER, "Software\DalriVel\" & DalriVelID.ToString, "Registered", 1)
            Me.Close()
        Else
            MsgBox("Please select gender.", MsgBoxStyle.OKOnly, "Select Gender")
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Has no return type, so it returns Object: the integer 0 when the key or value is absent,
    ''' otherwise the value's string form.
    ''' </summary>
    Public Function GetRegStringLocalMachine(ByVal argKey As String, ByVal argValueName As String)
        Dim regKey As RegistryKey
        Dim Ret
        regKey = Microsoft.Win32.Registry.LocalMachine
        regKey = regKey.OpenSubKey(argKey)
        If regKey Is Nothing Then
            Return 0
        Else
            Ret = regKey.GetValue(argValueName)
            regKey.Close()
            If Ret Is Nothing Then
                Return 0
            End If
            Return Ret.ToString
        End If

    End Function

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        CancelRegistration()

    End Sub

    ''' <summary>
    ''' This also runs on every Me.Close, so the CanOpenDalriVel flag decides whether the application
    ''' exits.
    ''' </summary>
    Private Sub frmUserInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The handler never sets e.Cancel, so the close always completes, and this only decides
        ' whether the whole application exits as well.
        CancelRegistration()

    End Sub
    ''' <summary>
    ''' Cancel runs this too, but once the flag is True after a failed write, Cancel does nothing:
    ''' it neither exits nor closes the form.
    ''' </summary>
    Private Sub CancelRegistration()
        If CanOpenDalriVel = False Then
            Application.Exit()
        End If
    End Sub
    ''' <summary>
    ''' Shows help.htm from the startup folder in a modal browser with a 620 by 450 minimum size.
    ''' Taking the icon from CallingControl.ParentForm requires the control to be set and hosted on
    ''' a form.
    ''' </summary>
    Private Sub butHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butHelp.Click
        Dim myBrowser As frmExternalBrowser
        myBrowser = New frmExternalBrowser(Color.Black)
        myBrowser.Height = 450
        myBrowser.Width = 620
        myBrowser.MinHeight = 450
        myBrowser.MinWidth = 620
        myBrowser.Icon = CallingControl.ParentForm.Icon
        myBrowser.StartPage = Application.StartupPath & "\help.htm"
        myBrowser.StartPosition = FormStartPosition.CenterScreen
        myBrowser.ShowDialog()
    End Sub

End Class
