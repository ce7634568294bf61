Imports SolLuna.DateTimePickerControl
Imports Microsoft.Win32

''' <summary>
''' One test a job, through the program's own start, menus, buttons and handlers.
''' </summary>
<Collection("App")>
Public Class JobTests

    Private Const m_cREGKEY As String = "Software\Obvomex\SolLuna"

    <Fact>
    Public Sub StartWritesTheTrialAndAsksToRegister()
        Ui.Run(Sub()
                   Dim lstSeen As List(Of String) = Nothing
                   Dim frm As frmMain = Ui.StartMain(DialogResult.No, lstSeen)
                   Assert.StartsWith("You have 7 days remaining", lstSeen.Single)
                   Assert.Equal(CalcJD(Date.Today), GetID())
                   Assert.True(frm.mnuCalcs.Enabled)
                   Assert.False(frm.txtProdKey.Visible)
                   frm.Close()

                   frm = Ui.StartMain(DialogResult.Yes)
                   Assert.True(frm.txtProdKey.Visible)
                   Assert.True(frm.butRegLater.Visible)
                   Assert.False(frm.mnuCalcs.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub StartAfterTheTrialShowsOnlyTheProductKey()
        ' An 8-day-old trial start, in a folder of its own.
        Dim cExpired As String = IO.Path.Combine(AppFixture.g_cScratch, "expired")
        IO.Directory.CreateDirectory(cExpired)
        Environment.CurrentDirectory = cExpired
        Try
            SetID(Date.Today.AddDays(-8))
            Ui.Run(Sub()
                       Dim lstSeen As List(Of String) = Nothing
                       Dim frm As frmMain = Ui.StartMain(DialogResult.OK, lstSeen)
                       Assert.Contains("Your trial period has now expired", lstSeen.Single)
                       Assert.True(frm.txtProdKey.Visible)
                       Assert.False(frm.butRegLater.Visible)
                       Assert.False(frm.mnuCalcs.Enabled)
                   End Sub)
        Finally
            Environment.CurrentDirectory = AppFixture.g_cWork
        End Try
    End Sub

    <Fact>
    Public Sub RegisterRefusesAnInvalidKeyAndLaterReturns()
        Ui.Run(Sub()
                   Dim frm As frmMain = Ui.StartMain(DialogResult.Yes)
                   frm.txtProdKey.Text = "111111-111111-111111-11111"
                   Assert.False(frm.butRegister.Enabled)
                   frm.txtProdKey.Text = "111111-111111 111111-111111"
                   Assert.True(frm.butRegister.Enabled)

                   Dim lstSeen As List(Of String) = Ui.Answer(DialogResult.OK)
                   frm.butRegister.PerformClick()
                   Assert.Equal({"Registration Key is invalid."}, lstSeen)
                   Assert.Null(Registry.CurrentUser.OpenSubKey(m_cREGKEY).GetValue("PRK"))

                   frm.butRegLater.PerformClick()
                   Assert.False(frm.txtProdKey.Visible)
                   Assert.True(frm.mnuCalcs.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub ColourIsKeptAndTakenOnByEachScreen()
        Ui.Run(Sub()
                   Dim frm As frmMain = Ui.StartMain(DialogResult.No)
                   Try
                       frm.mnuSettings_Color_RB.PerformClick()
                       Assert.True(frm.mnuSettings_Color_RB.Checked)
                       Assert.False(frm.mnuSettings_Color_BW.Checked)
                       Assert.Equal(Color.Black, frm.BackColor)
                       Assert.Equal(Color.Red, frm.lblDesc.ForeColor)
                       Assert.Equal("2", Registry.CurrentUser.OpenSubKey(m_cREGKEY).GetValue("Colours"))
                       frm.Close()

                       frm = Ui.StartMain(DialogResult.No)
                       Assert.True(frm.mnuSettings_Color_RB.Checked)
                       Assert.Equal(Color.Black, frm.BackColor)
                       frm.mnuCalcs_MoonPhase.PerformClick()
                       Dim frmPhase As frmMoonPhase = Ui.OpenForm(Of frmMoonPhase)()
                       Assert.Equal(Color.Black, frmPhase.BackColor)
                       Assert.Equal(Color.Red, frmPhase.lblHeading.ForeColor)
                   Finally
                       frm.mnuSettings_Color_BW.PerformClick()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub RiseSetComputesAndKeepsThePlace()
        Ui.Run(Sub()
                   Dim frmHome As frmMain = Ui.StartMain(DialogResult.No)
                   frmHome.mnuCalcs_RiseSet.PerformClick()
                   Dim frm As frmRiseSet = Ui.OpenForm(Of frmRiseSet)()
                   ' 51° 30' N, 0° 7' W, 21 Jun 2024, GMT.
                   frm.cboLatNS.SelectedIndex = 0
                   frm.txtLatDeg.Text = "51"
                   frm.txtLatMin.Text = "30"
                   frm.cboLonEW.SelectedIndex = 0
                   frm.txtLonDeg.Text = "0"
                   frm.txtLonMin.Text = "7"
                   frm.chkGMT.Checked = True
                   frm.Controls.OfType(Of DatePicker).Single.Value = #6/21/2024#
                   frm.butCalc.PerformClick()
                   Assert.Equal({"0343", "1202", "2021"}, {frm.lblSunRise.Text, frm.lblSunTransit.Text, frm.lblSunSet.Text})
                   Assert.Equal({"0255", "2109", "0141", "2224", "Bright", "Bright"}, {frm.lblStartCivil.Text, frm.lblEndCivil.Text, frm.lblStartNaut.Text, frm.lblEndNaut.Text, frm.lblStartAstro.Text, frm.lblEndAstro.Text})
                   Assert.Equal({"Rise", "1934-", "Set", "0224", "Rise", "2044", "Set", "0315+"}, {frm.lblMoonCaption1.Text, frm.lblMoonRiseSet1.Text, frm.lblMoonCaption2.Text, frm.lblMoonRiseSet2.Text, frm.lblMoonCaption3.Text, frm.lblMoonRiseSet3.Text, frm.lblMoonCaption4.Text, frm.lblMoonRiseSet4.Text})

                   ' Leaving the screen saves the place, and a new screen loads it.
                   frm.chkGMT.Checked = False
                   frm.chkDST.Checked = True
                   frm.cboTimeZone.SelectedIndex = 16
                   frmHome.Activate()
                   Ui.WaitActive(frmHome)
                   frm.Close()
                   frmHome.mnuCalcs_RiseSet.PerformClick()
                   frm = Ui.OpenForm(Of frmRiseSet)()
                   Assert.Equal({"N", "51", "W", "0"}, {frm.cboLatNS.Text, frm.txtLatDeg.Text, frm.cboLonEW.Text, frm.txtLonDeg.Text})
                   Assert.Equal(30, CDbl(frm.txtLatMin.Text), 6)
                   Assert.Equal(7, CDbl(frm.txtLonMin.Text), 6)
                   Assert.False(frm.chkGMT.Checked)
                   Assert.True(frm.chkDST.Checked)
                   Assert.Equal("+1 Paris", frm.cboTimeZone.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub DatePickerPopsUpAndStepsDays()
        Ui.Run(Sub()
                   Ui.StartMain(DialogResult.No).mnuCalcs_RiseSet.PerformClick()
                   Dim frm As frmRiseSet = Ui.OpenForm(Of frmRiseSet)()
                   Dim ctlPicker As DatePicker = frm.Controls.OfType(Of DatePicker).Single
                   ctlPicker.Value = #6/20/2024#
                   frm.txtLatMin.Text = "0"
                   Assert.Equal("", frm.lblSunRise.Text)

                   Ui.Click(ctlPicker, New Point(10, 5))
                   Dim ctlPopup As DayPickerPopup = frm.Controls.OfType(Of DayPickerPopup).Single
                   Assert.True(ctlPopup.Visible)
                   Dim ptDay As Point = Enumerable.Range(0, ctlPopup.Width * ctlPopup.Height).
                       Select(Function(i) New Point(i Mod ctlPopup.Width, i \ ctlPopup.Width)).
                       First(Function(pt) ctlPopup.HitTest(pt).HitArea = MonthCalendar.HitArea.Date AndAlso ctlPopup.HitTest(pt).Time.Date = #6/24/2024#)
                   Ui.Click(ctlPopup, ptDay + New Size(3, 3))
                   Assert.False(ctlPopup.Visible)
                   Assert.Equal(#6/24/2024#, ctlPicker.Value)
                   Assert.NotEqual("", frm.lblSunRise.Text)

                   frm.butPrev.PerformClick()
                   Assert.Equal(#6/23/2024#, ctlPicker.Value)
                   frm.butNext.PerformClick()
                   frm.butNext.PerformClick()
                   Assert.Equal(#6/25/2024#, ctlPicker.Value)
               End Sub)
    End Sub

End Class
