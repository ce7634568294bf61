Option Strict On
Option Explicit On 

Partial Class frmMoonPhase
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents inpSIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuCalcs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCalcs_RiseSet As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCalcs_MoonPhase As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCalcs_Home As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCalcs_About As System.Windows.Forms.MenuItem
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents butMonthNext As System.Windows.Forms.Button
    Friend WithEvents butMonthPrev As System.Windows.Forms.Button
    Friend WithEvents butYearNext As System.Windows.Forms.Button
    Friend WithEvents butYearPrev As System.Windows.Forms.Button
    Friend WithEvents txtYear As System.Windows.Forms.TextBox
    Friend WithEvents cboMonth As System.Windows.Forms.ComboBox
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.inpSIP = New Microsoft.WindowsCE.Forms.InputPanel
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuCalcs = New System.Windows.Forms.MenuItem
        Me.mnuCalcs_RiseSet = New System.Windows.Forms.MenuItem
        Me.mnuCalcs_MoonPhase = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuCalcs_Home = New System.Windows.Forms.MenuItem
        Me.mnuCalcs_About = New System.Windows.Forms.MenuItem
        Me.mnuRefresh = New System.Windows.Forms.MenuItem
        Me.butMonthNext = New System.Windows.Forms.Button
        Me.butMonthPrev = New System.Windows.Forms.Button
        Me.lblHeading = New System.Windows.Forms.Label
        Me.butYearNext = New System.Windows.Forms.Button
        Me.butYearPrev = New System.Windows.Forms.Button
        Me.txtYear = New System.Windows.Forms.TextBox
        Me.cboMonth = New System.Windows.Forms.ComboBox
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.mnuCalcs)
        Me.mnuMain.MenuItems.Add(Me.mnuRefresh)
        '
        'mnuCalcs
        '
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_RiseSet)
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_MoonPhase)
        Me.mnuCalcs.MenuItems.Add(Me.MenuItem1)
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_Home)
        Me.mnuCalcs.MenuItems.Add(Me.mnuCalcs_About)
        Me.mnuCalcs.Text = "Display"
        '
        'mnuCalcs_RiseSet
        '
        Me.mnuCalcs_RiseSet.Text = "Sun/Moon Rise/Set..."
        '
        'mnuCalcs_MoonPhase
        '
        Me.mnuCalcs_MoonPhase.Checked = True
        Me.mnuCalcs_MoonPhase.Enabled = False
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
        'mnuRefresh
        '
        Me.mnuRefresh.Text = "Refresh"
        '
        'butMonthNext
        '
        Me.butMonthNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.butMonthNext.Location = New System.Drawing.Point(87, 26)
        Me.butMonthNext.Size = New System.Drawing.Size(33, 21)
        Me.butMonthNext.Text = ">"
        '
        'butMonthPrev
        '
        Me.butMonthPrev.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.butMonthPrev.Location = New System.Drawing.Point(9, 26)
        Me.butMonthPrev.Size = New System.Drawing.Size(33, 21)
        Me.butMonthPrev.Text = "<"
        '
        'lblHeading
        '
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblHeading.Location = New System.Drawing.Point(8, 3)
        Me.lblHeading.Size = New System.Drawing.Size(225, 18)
        Me.lblHeading.Text = "Moon Phase"
        Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'butYearNext
        '
        Me.butYearNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.butYearNext.Location = New System.Drawing.Point(198, 26)
        Me.butYearNext.Size = New System.Drawing.Size(33, 21)
        Me.butYearNext.Text = ">"
        '
        'butYearPrev
        '
        Me.butYearPrev.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.butYearPrev.Location = New System.Drawing.Point(129, 26)
        Me.butYearPrev.Size = New System.Drawing.Size(31, 21)
        Me.butYearPrev.Text = "<"
        '
        'txtYear
        '
        Me.txtYear.Location = New System.Drawing.Point(159, 26)
        Me.txtYear.MaxLength = 4
        Me.txtYear.Size = New System.Drawing.Size(41, 20)
        Me.txtYear.Text = ""
        '
        'cboMonth
        '
        Me.cboMonth.Items.Add("Jan")
        Me.cboMonth.Items.Add("Feb")
        Me.cboMonth.Items.Add("Mar")
        Me.cboMonth.Items.Add("Apr")
        Me.cboMonth.Items.Add("May")
        Me.cboMonth.Items.Add("Jun")
        Me.cboMonth.Items.Add("Jul")
        Me.cboMonth.Items.Add("Aug")
        Me.cboMonth.Items.Add("Sep")
        Me.cboMonth.Items.Add("Oct")
        Me.cboMonth.Items.Add("Nov")
        Me.cboMonth.Items.Add("Dec")
        Me.cboMonth.Location = New System.Drawing.Point(41, 26)
        Me.cboMonth.Size = New System.Drawing.Size(48, 21)
        '
        'frmMoonPhase
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.butYearNext)
        Me.Controls.Add(Me.butYearPrev)
        Me.Controls.Add(Me.butMonthNext)
        Me.Controls.Add(Me.butMonthPrev)
        Me.Controls.Add(Me.cboMonth)
        Me.Controls.Add(Me.txtYear)
        Me.Controls.Add(Me.lblHeading)
        Me.MaximizeBox = False
        Me.Menu = Me.mnuMain

    End Sub

End Class
