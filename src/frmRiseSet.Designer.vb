Partial Class frmRiseSet
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuCalcs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCalcs_Home As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCalcs_About As System.Windows.Forms.MenuItem
    Friend WithEvents inpSIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents butPrev As System.Windows.Forms.Button
    Friend WithEvents butNext As System.Windows.Forms.Button
    Friend WithEvents lblDatePicker As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblMoonCaption1 As System.Windows.Forms.Label
    Friend WithEvents lblMoonCaption2 As System.Windows.Forms.Label
    Friend WithEvents lblMoonRiseSet1 As System.Windows.Forms.Label
    Friend WithEvents lblMoonRiseSet2 As System.Windows.Forms.Label
    Friend WithEvents lblSunSet As System.Windows.Forms.Label
    Friend WithEvents lblSunRise As System.Windows.Forms.Label
    Friend WithEvents lblSet As System.Windows.Forms.Label
    Friend WithEvents lblRise As System.Windows.Forms.Label
    Friend WithEvents lblEndCivil As System.Windows.Forms.Label
    Friend WithEvents lblEndNaut As System.Windows.Forms.Label
    Friend WithEvents lblStartNaut As System.Windows.Forms.Label
    Friend WithEvents lblStartCivil As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblMoonRiseSet4 As System.Windows.Forms.Label
    Friend WithEvents lblMoonRiseSet3 As System.Windows.Forms.Label
    Friend WithEvents lblMoonCaption4 As System.Windows.Forms.Label
    Friend WithEvents lblMoonCaption3 As System.Windows.Forms.Label
    Friend WithEvents lblSunTransit As System.Windows.Forms.Label
    Friend WithEvents lblTransit As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents txtLonMin As System.Windows.Forms.TextBox
    Friend WithEvents cboLonEW As System.Windows.Forms.ComboBox
    Friend WithEvents txtLonDeg As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents txtLatMin As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents cboLatNS As System.Windows.Forms.ComboBox
    Friend WithEvents txtLatDeg As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents chkGMT As System.Windows.Forms.CheckBox
    Friend WithEvents chkDST As System.Windows.Forms.CheckBox
    Friend WithEvents cboTimeZone As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblEnd As System.Windows.Forms.Label
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents butCalc As System.Windows.Forms.Button
    Friend WithEvents lblEndAstro As System.Windows.Forms.Label
    Friend WithEvents lblStartAstro As System.Windows.Forms.Label
    Friend WithEvents mnuCalcs_MoonPhase As System.Windows.Forms.MenuItem

    Private Sub InitializeComponent()
        Me.lblHeading = New System.Windows.Forms.Label
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuCalcs = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuCalcs_MoonPhase = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuCalcs_Home = New System.Windows.Forms.MenuItem
        Me.mnuCalcs_About = New System.Windows.Forms.MenuItem
        Me.inpSIP = New Microsoft.WindowsCE.Forms.InputPanel
        Me.butPrev = New System.Windows.Forms.Button
        Me.butNext = New System.Windows.Forms.Button
        Me.lblDatePicker = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblMoonCaption1 = New System.Windows.Forms.Label
        Me.lblMoonCaption2 = New System.Windows.Forms.Label
        Me.lblMoonRiseSet1 = New System.Windows.Forms.Label
        Me.lblMoonRiseSet2 = New System.Windows.Forms.Label
        Me.lblSunSet = New System.Windows.Forms.Label
        Me.lblSunRise = New System.Windows.Forms.Label
        Me.lblSet = New System.Windows.Forms.Label
        Me.lblRise = New System.Windows.Forms.Label
        Me.lblEndCivil = New System.Windows.Forms.Label
        Me.lblEndNaut = New System.Windows.Forms.Label
        Me.lblStartNaut = New System.Windows.Forms.Label
        Me.lblStartCivil = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblMoonRiseSet4 = New System.Windows.Forms.Label
        Me.lblMoonRiseSet3 = New System.Windows.Forms.Label
        Me.lblMoonCaption4 = New System.Windows.Forms.Label
        Me.lblMoonCaption3 = New System.Windows.Forms.Label
        Me.lblSunTransit = New System.Windows.Forms.Label
        Me.lblTransit = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.txtLonMin = New System.Windows.Forms.TextBox
        Me.cboLonEW = New System.Windows.Forms.ComboBox
        Me.txtLonDeg = New System.Windows.Forms.TextBox
        Me.Label39 = New System.Windows.Forms.Label
        Me.txtLatMin = New System.Windows.Forms.TextBox
        Me.Label40 = New System.Windows.Forms.Label
        Me.cboLatNS = New System.Windows.Forms.ComboBox
        Me.txtLatDeg = New System.Windows.Forms.TextBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.chkGMT = New System.Windows.Forms.CheckBox
        Me.chkDST = New System.Windows.Forms.CheckBox
        Me.cboTimeZone = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblStartAstro = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblEndAstro = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblEnd = New System.Windows.Forms.Label
        Me.lblStart = New System.Windows.Forms.Label
        Me.butCalc = New System.Windows.Forms.Button
        '
        'lblHeading
        '
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblHeading.Location = New System.Drawing.Point(8, 3)
        Me.lblHeading.Size = New System.Drawing.Size(225, 18)
        Me.lblHeading.Text = "Sun / Moon   Rise / Set"
        Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.mnuCalcs)
        '
        'mnuCalcs
        '
        Me.mnuCalcs.MenuItems.Add(Me.MenuItem4)
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_MoonPhase)
        Me.mnuCalcs.MenuItems.Add(Me.MenuItem1)
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_Home)
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_About)
        Me.mnuCalcs.Text = "Display"
        '
        'MenuItem4
        '
        Me.MenuItem4.Checked = True
        Me.MenuItem4.Enabled = False
        Me.MenuItem4.Text = "Sun/Moon Rise/Set..."
        '
        'mnuCalcs_MoonPhase
        '
        Me.mnuCalcs_MoonPhase.Text = "Moon Phase..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'mnuCalcs_Home
        '
        Me.mnuCalcs_Home.Text = "Home..."
        '
        'mnuCalcs_About
        '
        Me.mnuCalcs_About.Text = "About..."
        '
        'butPrev
        '
        Me.butPrev.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.butPrev.Location = New System.Drawing.Point(17, 78)
        Me.butPrev.Size = New System.Drawing.Size(33, 18)
        Me.butPrev.Text = "<"
        '
        'butNext
        '
        Me.butNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.butNext.Location = New System.Drawing.Point(140, 78)
        Me.butNext.Size = New System.Drawing.Size(33, 18)
        Me.butNext.Text = ">"
        '
        'lblDatePicker
        '
        Me.lblDatePicker.Location = New System.Drawing.Point(50, 78)
        Me.lblDatePicker.Size = New System.Drawing.Size(90, 18)
        Me.lblDatePicker.Text = "DatePicker"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(9, 132)
        Me.Label1.Size = New System.Drawing.Size(39, 18)
        Me.Label1.Text = "Sun:"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(9, 234)
        Me.Label2.Size = New System.Drawing.Size(45, 18)
        Me.Label2.Text = "Moon:"
        '
        'lblMoonCaption1
        '
        Me.lblMoonCaption1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblMoonCaption1.Location = New System.Drawing.Point(54, 234)
        Me.lblMoonCaption1.Size = New System.Drawing.Size(42, 15)
        Me.lblMoonCaption1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMoonCaption2
        '
        Me.lblMoonCaption2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblMoonCaption2.Location = New System.Drawing.Point(99, 234)
        Me.lblMoonCaption2.Size = New System.Drawing.Size(42, 15)
        Me.lblMoonCaption2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMoonRiseSet1
        '
        Me.lblMoonRiseSet1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblMoonRiseSet1.Location = New System.Drawing.Point(45, 249)
        Me.lblMoonRiseSet1.Size = New System.Drawing.Size(51, 15)
        Me.lblMoonRiseSet1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMoonRiseSet2
        '
        Me.lblMoonRiseSet2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblMoonRiseSet2.Location = New System.Drawing.Point(99, 249)
        Me.lblMoonRiseSet2.Size = New System.Drawing.Size(42, 15)
        Me.lblMoonRiseSet2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSunSet
        '
        Me.lblSunSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSunSet.Location = New System.Drawing.Point(180, 147)
        Me.lblSunSet.Size = New System.Drawing.Size(57, 15)
        Me.lblSunSet.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSunRise
        '
        Me.lblSunRise.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSunRise.Location = New System.Drawing.Point(54, 147)
        Me.lblSunRise.Size = New System.Drawing.Size(60, 15)
        Me.lblSunRise.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSet
        '
        Me.lblSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblSet.Location = New System.Drawing.Point(180, 132)
        Me.lblSet.Size = New System.Drawing.Size(57, 15)
        Me.lblSet.Text = "Set"
        Me.lblSet.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblRise
        '
        Me.lblRise.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblRise.Location = New System.Drawing.Point(54, 132)
        Me.lblRise.Size = New System.Drawing.Size(60, 15)
        Me.lblRise.Text = "Rise"
        Me.lblRise.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblEndCivil
        '
        Me.lblEndCivil.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblEndCivil.Location = New System.Drawing.Point(180, 183)
        Me.lblEndCivil.Size = New System.Drawing.Size(51, 15)
        Me.lblEndCivil.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblEndNaut
        '
        Me.lblEndNaut.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblEndNaut.Location = New System.Drawing.Point(180, 198)
        Me.lblEndNaut.Size = New System.Drawing.Size(51, 15)
        Me.lblEndNaut.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStartNaut
        '
        Me.lblStartNaut.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblStartNaut.Location = New System.Drawing.Point(126, 198)
        Me.lblStartNaut.Size = New System.Drawing.Size(51, 15)
        Me.lblStartNaut.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStartCivil
        '
        Me.lblStartCivil.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblStartCivil.Location = New System.Drawing.Point(126, 183)
        Me.lblStartCivil.Size = New System.Drawing.Size(51, 15)
        Me.lblStartCivil.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label17.Location = New System.Drawing.Point(27, 198)
        Me.Label17.Size = New System.Drawing.Size(93, 15)
        Me.Label17.Text = "Nautical:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label18.Location = New System.Drawing.Point(87, 183)
        Me.Label18.Size = New System.Drawing.Size(33, 15)
        Me.Label18.Text = "Civil:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMoonRiseSet4
        '
        Me.lblMoonRiseSet4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblMoonRiseSet4.Location = New System.Drawing.Point(189, 249)
        Me.lblMoonRiseSet4.Size = New System.Drawing.Size(51, 15)
        '
        'lblMoonRiseSet3
        '
        Me.lblMoonRiseSet3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblMoonRiseSet3.Location = New System.Drawing.Point(144, 249)
        Me.lblMoonRiseSet3.Size = New System.Drawing.Size(42, 15)
        Me.lblMoonRiseSet3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMoonCaption4
        '
        Me.lblMoonCaption4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblMoonCaption4.Location = New System.Drawing.Point(189, 234)
        Me.lblMoonCaption4.Size = New System.Drawing.Size(42, 15)
        Me.lblMoonCaption4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMoonCaption3
        '
        Me.lblMoonCaption3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblMoonCaption3.Location = New System.Drawing.Point(144, 234)
        Me.lblMoonCaption3.Size = New System.Drawing.Size(42, 15)
        Me.lblMoonCaption3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSunTransit
        '
        Me.lblSunTransit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSunTransit.Location = New System.Drawing.Point(117, 147)
        Me.lblSunTransit.Size = New System.Drawing.Size(60, 15)
        Me.lblSunTransit.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTransit
        '
        Me.lblTransit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblTransit.Location = New System.Drawing.Point(117, 132)
        Me.lblTransit.Size = New System.Drawing.Size(60, 15)
        Me.lblTransit.Text = "Transit"
        Me.lblTransit.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label36
        '
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label36.Location = New System.Drawing.Point(105, 51)
        Me.Label36.Size = New System.Drawing.Size(6, 15)
        Me.Label36.Text = "°"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtLonMin
        '
        Me.txtLonMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.txtLonMin.Location = New System.Drawing.Point(114, 51)
        Me.txtLonMin.MaxLength = 6
        Me.txtLonMin.Size = New System.Drawing.Size(50, 21)
        Me.txtLonMin.Text = ""
        '
        'cboLonEW
        '
        Me.cboLonEW.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cboLonEW.Items.Add("W")
        Me.cboLonEW.Items.Add("E")
        Me.cboLonEW.Location = New System.Drawing.Point(39, 51)
        Me.cboLonEW.Size = New System.Drawing.Size(30, 23)
        '
        'txtLonDeg
        '
        Me.txtLonDeg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.txtLonDeg.Location = New System.Drawing.Point(72, 51)
        Me.txtLonDeg.MaxLength = 3
        Me.txtLonDeg.Size = New System.Drawing.Size(30, 21)
        Me.txtLonDeg.Text = ""
        '
        'Label39
        '
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label39.Location = New System.Drawing.Point(8, 54)
        Me.Label39.Size = New System.Drawing.Size(30, 18)
        Me.Label39.Text = "Lon:"
        '
        'txtLatMin
        '
        Me.txtLatMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.txtLatMin.Location = New System.Drawing.Point(114, 27)
        Me.txtLatMin.MaxLength = 6
        Me.txtLatMin.Size = New System.Drawing.Size(50, 21)
        Me.txtLatMin.Text = ""
        '
        'Label40
        '
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label40.Location = New System.Drawing.Point(105, 27)
        Me.Label40.Size = New System.Drawing.Size(6, 15)
        Me.Label40.Text = "°"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cboLatNS
        '
        Me.cboLatNS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cboLatNS.Items.Add("N")
        Me.cboLatNS.Items.Add("S")
        Me.cboLatNS.Location = New System.Drawing.Point(39, 27)
        Me.cboLatNS.Size = New System.Drawing.Size(30, 23)
        '
        'txtLatDeg
        '
        Me.txtLatDeg.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.txtLatDeg.Location = New System.Drawing.Point(72, 27)
        Me.txtLatDeg.MaxLength = 2
        Me.txtLatDeg.Size = New System.Drawing.Size(30, 21)
        Me.txtLatDeg.Text = ""
        '
        'Label44
        '
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label44.Location = New System.Drawing.Point(8, 30)
        Me.Label44.Size = New System.Drawing.Size(30, 18)
        Me.Label44.Text = "Lat:"
        '
        'chkGMT
        '
        Me.chkGMT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.chkGMT.Location = New System.Drawing.Point(186, 78)
        Me.chkGMT.Size = New System.Drawing.Size(48, 18)
        Me.chkGMT.Text = "GMT"
        '
        'chkDST
        '
        Me.chkDST.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.chkDST.Location = New System.Drawing.Point(186, 102)
        Me.chkDST.Size = New System.Drawing.Size(48, 18)
        Me.chkDST.Text = "DST"
        '
        'cboTimeZone
        '
        Me.cboTimeZone.Items.Add("+12 Auckland, Int'l Date Line")
        Me.cboTimeZone.Items.Add("+11 East Russia")
        Me.cboTimeZone.Items.Add("+10 Sydney")
        Me.cboTimeZone.Items.Add("+9.5 Mid Australia")
        Me.cboTimeZone.Items.Add("+9 Seoul, Tokyo")
        Me.cboTimeZone.Items.Add("+8 Beijing")
        Me.cboTimeZone.Items.Add("+7 Bangkok")
        Me.cboTimeZone.Items.Add("+6.5 Burma")
        Me.cboTimeZone.Items.Add("+6 Dhaka")
        Me.cboTimeZone.Items.Add("+5.5 India")
        Me.cboTimeZone.Items.Add("+5 Islamabad")
        Me.cboTimeZone.Items.Add("+4.5 Afghanistan")
        Me.cboTimeZone.Items.Add("+4 Abu Dhabi")
        Me.cboTimeZone.Items.Add("+3.5 Iran")
        Me.cboTimeZone.Items.Add("+3 Moscow")
        Me.cboTimeZone.Items.Add("+2 Athens")
        Me.cboTimeZone.Items.Add("+1 Paris")
        Me.cboTimeZone.Items.Add("0 London")
        Me.cboTimeZone.Items.Add("-1 Azores")
        Me.cboTimeZone.Items.Add("-2 Mid Atlantic")
        Me.cboTimeZone.Items.Add("-3 Buenos Aires")
        Me.cboTimeZone.Items.Add("-3.5 Newfoundland Time")
        Me.cboTimeZone.Items.Add("-4 Atlantic Time")
        Me.cboTimeZone.Items.Add("-5 Eastern Time")
        Me.cboTimeZone.Items.Add("-6 Central Time")
        Me.cboTimeZone.Items.Add("-7 Mountain Time")
        Me.cboTimeZone.Items.Add("-8 Pacific Time")
        Me.cboTimeZone.Items.Add("-9 Alaska Time")
        Me.cboTimeZone.Items.Add("-10 Hawaii")
        Me.cboTimeZone.Items.Add("-11 Samoa")
        Me.cboTimeZone.Location = New System.Drawing.Point(72, 102)
        Me.cboTimeZone.Size = New System.Drawing.Size(109, 21)
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(0, 105)
        Me.Label5.Size = New System.Drawing.Size(69, 15)
        Me.Label5.Text = "Time Zone:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStartAstro
        '
        Me.lblStartAstro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblStartAstro.Location = New System.Drawing.Point(126, 213)
        Me.lblStartAstro.Size = New System.Drawing.Size(51, 15)
        Me.lblStartAstro.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.Location = New System.Drawing.Point(27, 213)
        Me.Label7.Size = New System.Drawing.Size(93, 15)
        Me.Label7.Text = "Astronomical:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblEndAstro
        '
        Me.lblEndAstro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblEndAstro.Location = New System.Drawing.Point(180, 213)
        Me.lblEndAstro.Size = New System.Drawing.Size(51, 15)
        Me.lblEndAstro.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label11.Location = New System.Drawing.Point(33, 168)
        Me.Label11.Size = New System.Drawing.Size(60, 18)
        Me.Label11.Text = "Twilights:"
        '
        'lblEnd
        '
        Me.lblEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblEnd.Location = New System.Drawing.Point(180, 168)
        Me.lblEnd.Size = New System.Drawing.Size(51, 15)
        Me.lblEnd.Text = "End"
        Me.lblEnd.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStart
        '
        Me.lblStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblStart.Location = New System.Drawing.Point(126, 168)
        Me.lblStart.Size = New System.Drawing.Size(51, 15)
        Me.lblStart.Text = "Start"
        Me.lblStart.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'butCalc
        '
        Me.butCalc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.butCalc.Location = New System.Drawing.Point(168, 36)
        Me.butCalc.Size = New System.Drawing.Size(66, 24)
        Me.butCalc.Text = "Compute"
        '
        'frmRiseSet
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.butCalc)
        Me.Controls.Add(Me.lblEnd)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lblStartAstro)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblEndAstro)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cboTimeZone)
        Me.Controls.Add(Me.chkDST)
        Me.Controls.Add(Me.chkGMT)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.txtLonMin)
        Me.Controls.Add(Me.cboLonEW)
        Me.Controls.Add(Me.txtLonDeg)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.txtLatMin)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.cboLatNS)
        Me.Controls.Add(Me.txtLatDeg)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.lblTransit)
        Me.Controls.Add(Me.lblSunTransit)
        Me.Controls.Add(Me.lblMoonRiseSet4)
        Me.Controls.Add(Me.lblMoonRiseSet3)
        Me.Controls.Add(Me.lblMoonCaption4)
        Me.Controls.Add(Me.lblMoonCaption3)
        Me.Controls.Add(Me.lblStartNaut)
        Me.Controls.Add(Me.lblStartCivil)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.lblEndNaut)
        Me.Controls.Add(Me.lblEndCivil)
        Me.Controls.Add(Me.lblSunSet)
        Me.Controls.Add(Me.lblSunRise)
        Me.Controls.Add(Me.lblSet)
        Me.Controls.Add(Me.lblRise)
        Me.Controls.Add(Me.lblMoonRiseSet2)
        Me.Controls.Add(Me.lblMoonRiseSet1)
        Me.Controls.Add(Me.lblMoonCaption2)
        Me.Controls.Add(Me.lblMoonCaption1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblDatePicker)
        Me.Controls.Add(Me.butNext)
        Me.Controls.Add(Me.butPrev)
        Me.Controls.Add(Me.lblHeading)
        Me.MaximizeBox = False
        Me.Menu = Me.mnuMain

    End Sub

End Class
