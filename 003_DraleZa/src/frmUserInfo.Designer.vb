Partial Class frmUserInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RadioMale As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFemale As System.Windows.Forms.RadioButton
    Friend WithEvents butSubmit As System.Windows.Forms.Button
    Friend WithEvents cmbYear As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMonth As System.Windows.Forms.ComboBox
    Friend WithEvents picUserInfo As System.Windows.Forms.PictureBox
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butHelp As System.Windows.Forms.Button
    Friend WithEvents lblBirthday As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.RadioMale = New System.Windows.Forms.RadioButton
        Me.RadioFemale = New System.Windows.Forms.RadioButton
        Me.butSubmit = New System.Windows.Forms.Button
        Me.cmbYear = New System.Windows.Forms.ComboBox
        Me.cmbMonth = New System.Windows.Forms.ComboBox
        Me.picUserInfo = New System.Windows.Forms.PictureBox
        Me.butCancel = New System.Windows.Forms.Button
        Me.butHelp = New System.Windows.Forms.Button
        Me.lblBirthday = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'RadioMale
        '
        Me.RadioMale.BackColor = System.Drawing.Color.Black
        Me.RadioMale.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioMale.ForeColor = System.Drawing.Color.White
        Me.RadioMale.Location = New System.Drawing.Point(64, 152)
        Me.RadioMale.Name = "RadioMale"
        Me.RadioMale.Size = New System.Drawing.Size(63, 24)
        Me.RadioMale.TabIndex = 6
        Me.RadioMale.Text = "Male"
        '
        'RadioFemale
        '
        Me.RadioFemale.BackColor = System.Drawing.Color.Black
        Me.RadioFemale.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioFemale.ForeColor = System.Drawing.Color.White
        Me.RadioFemale.Location = New System.Drawing.Point(160, 152)
        Me.RadioFemale.Name = "RadioFemale"
        Me.RadioFemale.Size = New System.Drawing.Size(63, 24)
        Me.RadioFemale.TabIndex = 5
        Me.RadioFemale.Text = "Female"
        '
        'butSubmit
        '
        Me.butSubmit.BackColor = System.Drawing.Color.White
        Me.butSubmit.Location = New System.Drawing.Point(48, 192)
        Me.butSubmit.Name = "butSubmit"
        Me.butSubmit.Size = New System.Drawing.Size(176, 23)
        Me.butSubmit.TabIndex = 7
        Me.butSubmit.Text = "Activate"
        '
        'cmbYear
        '
        Me.cmbYear.Items.AddRange(New Object() {"1992", "1991", "1990", "1989", "1988", "1987", "1986", "1985", "1984", "1983", "1982", "1981", "1980", "1979", "1978", "1977", "1976", "1975", "1974", "1973", "1972", "1971", "1970", "1969", "1968", "1967", "1966", "1965", "1964", "1963", "1962", "1961", "1960", "1959", "1958", "1957", "1956", "1955", "1954", "1953", "1952", "1951", "1950", "1949", "1948", "1947", "1946", "1945", "1944", "1943", "1942", "1941", "1940"})
        Me.cmbYear.Location = New System.Drawing.Point(136, 104)
        Me.cmbYear.MaxDropDownItems = 21
        Me.cmbYear.Name = "cmbYear"
        Me.cmbYear.Size = New System.Drawing.Size(88, 21)
        Me.cmbYear.TabIndex = 8
        Me.cmbYear.Text = "(year)"
        '
        'cmbMonth
        '
        Me.cmbMonth.Items.AddRange(New Object() {"January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December"})
        Me.cmbMonth.Location = New System.Drawing.Point(48, 104)
        Me.cmbMonth.MaxDropDownItems = 12
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Size = New System.Drawing.Size(88, 21)
        Me.cmbMonth.TabIndex = 9
        Me.cmbMonth.Text = "(month)"
        '
        'picUserInfo
        '
        Me.picUserInfo.BackColor = System.Drawing.Color.Transparent
        Me.picUserInfo.Location = New System.Drawing.Point(0, 0)
        Me.picUserInfo.Name = "picUserInfo"
        Me.picUserInfo.Size = New System.Drawing.Size(300, 57)
        Me.picUserInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picUserInfo.TabIndex = 15
        Me.picUserInfo.TabStop = False
        '
        'butCancel
        '
        Me.butCancel.BackColor = System.Drawing.Color.White
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(152, 224)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.TabIndex = 16
        Me.butCancel.Text = "Cancel"
        '
        'butHelp
        '
        Me.butHelp.BackColor = System.Drawing.Color.White
        Me.butHelp.ForeColor = System.Drawing.Color.Black
        Me.butHelp.Location = New System.Drawing.Point(48, 224)
        Me.butHelp.Name = "butHelp"
        Me.butHelp.TabIndex = 17
        Me.butHelp.Text = "Help"
        '
        'lblBirthday
        '
        Me.lblBirthday.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBirthday.ForeColor = System.Drawing.Color.White
        Me.lblBirthday.Location = New System.Drawing.Point(96, 72)
        Me.lblBirthday.Name = "lblBirthday"
        Me.lblBirthday.Size = New System.Drawing.Size(88, 23)
        Me.lblBirthday.TabIndex = 18
        Me.lblBirthday.Text = "Birthday"
        '
        'frmUserInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Black
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(294, 256)
        Me.Controls.Add(Me.lblBirthday)
        Me.Controls.Add(Me.butHelp)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.picUserInfo)
        Me.Controls.Add(Me.cmbMonth)
        Me.Controls.Add(Me.cmbYear)
        Me.Controls.Add(Me.butSubmit)
        Me.Controls.Add(Me.RadioMale)
        Me.Controls.Add(Me.RadioFemale)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmUserInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "  Create Profile"
        Me.ResumeLayout(False)

    End Sub

End Class
