Partial Class frmMain

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblAppTitle As System.Windows.Forms.Label
    Friend WithEvents mnuSettings_Color_WB As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSettings_Color_GB As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSettings_Color_RB As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCalcs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuCalcs_About As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSettings_Color As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSettings_Color_BW As System.Windows.Forms.MenuItem
    Friend WithEvents inpSIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents lblActivate1 As System.Windows.Forms.Label
    Friend WithEvents lblActivate2 As System.Windows.Forms.Label
    Friend WithEvents mnuCalcs_Register As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblWebSite As System.Windows.Forms.Label
    Friend WithEvents mnuCalcs_RiseSet As System.Windows.Forms.MenuItem
    Friend WithEvents butRegLater As System.Windows.Forms.Button
    Friend WithEvents butRegister As System.Windows.Forms.Button
    Friend WithEvents mnuCalcs_MoonPhase As System.Windows.Forms.MenuItem
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents txtProdKey As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.mnuCalcs = New System.Windows.Forms.MenuItem()
        Me.mnuCalcs_RiseSet = New System.Windows.Forms.MenuItem()
        Me.mnuCalcs_MoonPhase = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuCalcs_Register = New System.Windows.Forms.MenuItem()
        Me.mnuCalcs_About = New System.Windows.Forms.MenuItem()
        Me.mnuSettings = New System.Windows.Forms.MenuItem()
        Me.mnuSettings_Color = New System.Windows.Forms.MenuItem()
        Me.mnuSettings_Color_BW = New System.Windows.Forms.MenuItem()
        Me.mnuSettings_Color_WB = New System.Windows.Forms.MenuItem()
        Me.mnuSettings_Color_RB = New System.Windows.Forms.MenuItem()
        Me.mnuSettings_Color_GB = New System.Windows.Forms.MenuItem()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblWebSite = New System.Windows.Forms.Label()
        Me.lblAppTitle = New System.Windows.Forms.Label()
        Me.inpSIP = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.txtProdKey = New System.Windows.Forms.TextBox()
        Me.butRegister = New System.Windows.Forms.Button()
        Me.lblActivate1 = New System.Windows.Forms.Label()
        Me.lblActivate2 = New System.Windows.Forms.Label()
        Me.butRegLater = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblDesc = New System.Windows.Forms.Label()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.mnuCalcs)
        Me.mnuMain.MenuItems.Add(Me.mnuSettings)
        '
        'mnuCalcs
        '
        Me.mnuCalcs.Enabled = False
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_RiseSet)
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_MoonPhase)
        Me.mnuCalcs.MenuItems.Add(Me.MenuItem1)
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_Register)
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_About)
        Me.mnuCalcs.Text = "Display"
        '
        'mnuCalcs_RiseSet
        '
        Me.mnuCalcs_RiseSet.Text = "Sun/Moon Rise/Set..."
        '
        'mnuCalcs_MoonPhase
        '
        Me.mnuCalcs_MoonPhase.Text = "Moon Phase..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'mnuCalcs_Register
        '
        Me.mnuCalcs_Register.Text = "Register..."
        '
        'mnuCalcs_About
        '
        Me.mnuCalcs_About.Text = "About..."
        '
        'mnuSettings
        '
        Me.mnuSettings.MenuItems.Add(Me.mnuSettings_Color)
        Me.mnuSettings.Text = "Settings"
        '
        'mnuSettings_Color
        '
        Me.mnuSettings_Color.MenuItems.Add(Me.mnuSettings_Color_BW)
        Me.mnuSettings_Color.MenuItems.Add(Me.mnuSettings_Color_WB)
        Me.mnuSettings_Color.MenuItems.Add(Me.mnuSettings_Color_RB)
        Me.mnuSettings_Color.MenuItems.Add(Me.mnuSettings_Color_GB)
        Me.mnuSettings_Color.Text = "Colour"
        '
        'mnuSettings_Color_BW
        '
        Me.mnuSettings_Color_BW.Text = "Default"
        '
        'mnuSettings_Color_WB
        '
        Me.mnuSettings_Color_WB.Text = "White on Black"
        '
        'mnuSettings_Color_RB
        '
        Me.mnuSettings_Color_RB.Text = "Red on Black"
        '
        'mnuSettings_Color_GB
        '
        Me.mnuSettings_Color_GB.Text = "Green on Black"
        '
        'lblCopyright
        '
        Me.lblCopyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblCopyright.Location = New System.Drawing.Point(9, 222)
        Me.lblCopyright.Size = New System.Drawing.Size(222, 15)
        Me.lblCopyright.Text = "Copyright © 2004 Obvomex Inc."
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblWebSite
        '
        Me.lblWebSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lblWebSite.Location = New System.Drawing.Point(3, 252)
        Me.lblWebSite.Size = New System.Drawing.Size(234, 18)
        Me.lblWebSite.Text = "www.obvomex.com/Sol-Luna"
        Me.lblWebSite.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAppTitle
        '
        Me.lblAppTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lblAppTitle.Location = New System.Drawing.Point(12, 6)
        Me.lblAppTitle.Size = New System.Drawing.Size(216, 21)
        Me.lblAppTitle.Text = "Sol-Luna"
        Me.lblAppTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtProdKey
        '
        Me.txtProdKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.txtProdKey.Location = New System.Drawing.Point(21, 165)
        Me.txtProdKey.MaxLength = 27
        Me.txtProdKey.Size = New System.Drawing.Size(198, 21)
        Me.txtProdKey.Text = ""
        Me.txtProdKey.Visible = False
        Me.txtProdKey.WordWrap = False
        '
        'butRegister
        '
        Me.butRegister.Enabled = False
        Me.butRegister.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.butRegister.Location = New System.Drawing.Point(134, 192)
        Me.butRegister.Size = New System.Drawing.Size(66, 24)
        Me.butRegister.Text = "Activate"
        Me.butRegister.Visible = False
        '
        'lblActivate1
        '
        Me.lblActivate1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblActivate1.Location = New System.Drawing.Point(21, 147)
        Me.lblActivate1.Size = New System.Drawing.Size(198, 15)
        Me.lblActivate1.Text = "Enter your Product Key:"
        Me.lblActivate1.Visible = False
        '
        'lblActivate2
        '
        Me.lblActivate2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblActivate2.Location = New System.Drawing.Point(8, 57)
        Me.lblActivate2.Size = New System.Drawing.Size(225, 84)
        Me.lblActivate2.Text = "If you purchased from a retailer, your Product Key is on the label attached to yo" & _
        "ur CD case. If the application was downloaded, return to that site to purchase t" & _
        "his product and get your Product Key."
        Me.lblActivate2.Visible = False
        '
        'butRegLater
        '
        Me.butRegLater.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.butRegLater.Location = New System.Drawing.Point(41, 192)
        Me.butRegLater.Size = New System.Drawing.Size(66, 24)
        Me.butRegLater.Text = "Later"
        Me.butRegLater.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(9, 237)
        Me.Label1.Size = New System.Drawing.Size(222, 15)
        Me.Label1.Text = "All rights reserved."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDesc
        '
        Me.lblDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblDesc.Location = New System.Drawing.Point(12, 27)
        Me.lblDesc.Size = New System.Drawing.Size(216, 18)
        Me.lblDesc.Text = "('Sol': Sun, 'Luna': Moon)"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.butRegLater)
        Me.Controls.Add(Me.lblActivate1)
        Me.Controls.Add(Me.butRegister)
        Me.Controls.Add(Me.txtProdKey)
        Me.Controls.Add(Me.lblAppTitle)
        Me.Controls.Add(Me.lblWebSite)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblActivate2)
        Me.MaximizeBox = False
        Me.Menu = Me.mnuMain
        Me.MinimizeBox = False

    End Sub

#End Region

End Class
