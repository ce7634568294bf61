''' <summary>
''' One test a job, through the program's own start, menus, buttons and handlers.
''' </summary>
<Collection("App")>
Public Class JobTests

    ''' <summary>
    ''' Settings key under the current user. The scratch folder, and with it the registry under the
    ''' scratch HOME, is wiped once per run and not per test, so whatever one test leaves here is
    ''' still there for the next test.
    ''' </summary>
    Private Const m_cREGKEY As String = "Software\Obvomex\SolLuna"

    <Fact>
    Public Sub StartWritesTheTrialAndAsksToRegister()
        Ui.Run(Sub()
                   Dim lstSeen As List(Of String) = Nothing
                   ' StartMain answers the trial message box with No. lstSeen.Single also asserts
                   ' that exactly one message box appeared during startup.
                   Dim frm As frmMain = Ui.StartMain(DialogResult.No, lstSeen)
                   Assert.StartsWith("You have 7 days remaining", lstSeen.Single)
                   ' The first start writes today's Julian day number as the trial start. GetID
                   ' reads it back from the trial file in the current working folder.
                   Assert.Equal(CalcJD(Date.Today), GetID())
                   Assert.True(frm.mnuCalcs.Enabled)
                   Assert.False(frm.txtProdKey.Visible)
                   frm.Close()

                   ' On a second start the trial is still running. Answering Yes opens the key
                   ' entry with its Later button and disables the calculations menu until the user
                   ' registers or defers.
                   frm = Ui.StartMain(DialogResult.Yes)
                   Assert.True(frm.txtProdKey.Visible)
                   Assert.True(frm.butRegLater.Visible)
                   Assert.False(frm.mnuCalcs.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub StartAfterTheTrialShowsOnlyTheProductKey()
        ' An 8-day-old trial start, in a folder of its own.
        Ui.InOwnFolder("expired", Sub()
                                      ' Written on the test thread before the program starts. A
                                      ' start eight days back lies past the seven-day trial, so
                                      ' startup reads an expired trial from this folder's own
                                      ' file.
                                      SetID(Date.Today.AddDays(-8))
                                      Ui.Run(Sub()
                                                 Dim lstSeen As List(Of String) = Nothing
                                                 Dim frm As frmMain = Ui.StartMain(DialogResult.OK, lstSeen)
                                                 Assert.Contains("Your trial period has now expired", lstSeen.Single)
                                                 Assert.True(frm.txtProdKey.Visible)
                                                 ' With the trial over, the Later button is hidden,
                                                 ' which leaves the product key as the only way
                                                 ' forward.
                                                 Assert.False(frm.butRegLater.Visible)
                                                 Assert.False(frm.mnuCalcs.Enabled)
                                             End Sub)
                                  End Sub)
    End Sub

    <Fact>
    Public Sub RegisterRefusesAnInvalidKeyAndLaterReturns()
        Ui.Run(Sub()
                   Dim frm As frmMain = Ui.StartMain(DialogResult.Yes)
                   ' A 26-character key keeps Register disabled.
                   frm.txtProdKey.Text = "111111-111111-111111-11111"
                   Assert.False(frm.butRegister.Enabled)
                   ' At 27 characters Register is enabled, even with a space where a dash would
                   ' be. The button therefore goes by what this text passes, not by the full key
                   ' shape.
                   frm.txtProdKey.Text = "111111-111111 111111-111111"
                   Assert.True(frm.butRegister.Enabled)

                   ' Answer restarts the answering timer and hands back a new list, so only the
                   ' boxes raised by the click below are collected.
                   Dim lstSeen As List(Of String) = Ui.Answer(DialogResult.OK)
                   frm.butRegister.PerformClick()
                   Assert.Equal({"Registration Key is invalid."}, lstSeen)
                   ' A refused key leaves no PRK value under the settings key.
                   Assert.Null(Registry.CurrentUser.OpenSubKey(m_cREGKEY).GetValue("PRK"))

                   ' Later takes the program back into the trial: the key entry is hidden and the
                   ' calculations menu is enabled again.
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
                       ' A second user of the machine has the trial start but no settings key yet:
                       ' Rise/Set opens and a colour is kept all the same.
                       Registry.CurrentUser.DeleteSubKeyTree(m_cREGKEY)
                       frm.mnuCalcs_RiseSet.PerformClick()
                       Ui.OpenForm(Of frmRiseSet)()
                       ' Deleted a second time so that choosing a colour also starts with no
                       ' settings key.
                       Registry.CurrentUser.DeleteSubKeyTree(m_cREGKEY)
                       frm.mnuSettings_Color_RB.PerformClick()
                       Assert.True(frm.mnuSettings_Color_RB.Checked)
                       Assert.False(frm.mnuSettings_Color_BW.Checked)
                       Assert.Equal(Color.Black, frm.BackColor)
                       Assert.Equal(Color.Red, frm.lblDesc.ForeColor)
                       ' The colour choice is kept under Colours as the text "2", which a new
                       ' start reads back.
                       Assert.Equal("2", Registry.CurrentUser.OpenSubKey(m_cREGKEY).GetValue("Colours"))
                       frm.Close()

                       frm = Ui.StartMain(DialogResult.No)
                       Assert.True(frm.mnuSettings_Color_RB.Checked)
                       Assert.Equal(Color.Black, frm.BackColor)
                       ' The other screens take on the kept colours when they open, not just the
                       ' main screen.
                       frm.mnuCalcs_MoonPhase.PerformClick()
                       Dim frmPhase As frmMoonPhase = Ui.OpenForm(Of frmMoonPhase)()
                       Assert.Equal(Color.Black, frmPhase.BackColor)
                       Assert.Equal(Color.Red, frmPhase.lblHeading.ForeColor)
                   Finally
                       ' Goes back to black and white even if an assertion fails, because the
                       ' registry carries over into the later tests of the run.
                       frm.mnuSettings_Color_BW.PerformClick()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub RiseSetComputesAndKeepsThePlace()
        Ui.Run(Sub()
                   ' 51° 30' N, 0° 7' W, 21 Jun 2024, GMT.
                   Dim frm As frmRiseSet = Ui.OpenRiseSet("51", "30", "W", "0", "7")
                   Dim frmHome As frmMain = Application.OpenForms.OfType(Of frmMain).Single
                   ' The date is set straight on the DatePicker, with no popup involved.
                   frm.Controls.OfType(Of DatePicker).Single.Value = #6/21/2024#
                   frm.butCalc.PerformClick()
                   ' Times appear as four-digit hhmm text in GMT, because chkGMT was checked.
                   Assert.Equal({"0343", "1202", "2021"}, {frm.lblSunRise.Text, frm.lblSunTransit.Text, frm.lblSunSet.Text})
                   ' Both astronomical twilight labels read "Bright" and show no time.
                   Assert.Equal({"0255", "2109", "0141", "2224", "Bright", "Bright"}, {frm.lblStartCivil.Text, frm.lblEndCivil.Text, frm.lblStartNaut.Text, frm.lblEndNaut.Text, frm.lblStartAstro.Text, frm.lblEndAstro.Text})
                   ' The moon row holds four caption and time pairs. The first and last times
                   ' carry "-" and "+" suffixes as part of their label text.
                   Assert.Equal({"Rise", "1934-", "Set", "0224", "Rise", "2044", "Set", "0315+"}, {frm.lblMoonCaption1.Text, frm.lblMoonRiseSet1.Text, frm.lblMoonCaption2.Text, frm.lblMoonRiseSet2.Text, frm.lblMoonCaption3.Text, frm.lblMoonRiseSet3.Text, frm.lblMoonCaption4.Text, frm.lblMoonRiseSet4.Text})

                   ' Leaving the screen saves the place, even with no settings key yet, and a new
                   ' screen loads it.
                   frm.chkGMT.Checked = False
                   frm.chkDST.Checked = True
                   ' Entry 16 of the zone list is "+1 Paris", as the reload checks below.
                   frm.cboTimeZone.SelectedIndex = 16
                   ' Removing the key means the save on leaving must create it again.
                   Registry.CurrentUser.DeleteSubKeyTree(m_cREGKEY)
                   ' The home window is activated and then waited on, so Rise/Set is left through
                   ' activation before it is closed.
                   frmHome.Activate()
                   Ui.WaitActive(frmHome)
                   frm.Close()
                   frmHome.mnuCalcs_RiseSet.PerformClick()
                   frm = Ui.OpenForm(Of frmRiseSet)()
                   Assert.Equal({"N", "51", "W", "0"}, {frm.cboLatNS.Text, frm.txtLatDeg.Text, frm.cboLonEW.Text, frm.txtLonDeg.Text})
                   ' The minutes are compared as numbers to six decimals, because the reloaded
                   ' text need not read exactly "30".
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
                   ' The results are still empty, because no calculation has run yet.
                   frm.txtLatMin.Text = "0"
                   Assert.Equal("", frm.lblSunRise.Text)

                   ' A real X click at (10, 5) of the picker opens the popup, which is a child of
                   ' the form itself.
                   Ui.Click(ctlPicker, New Point(10, 5))
                   Dim ctlPopup As DayPickerPopup = frm.Controls.OfType(Of DayPickerPopup).Single
                   Assert.True(ctlPopup.Visible)
                   ' Scans every pixel of the popup, row by row, for the first point whose HitTest
                   ' is a day cell holding the wanted date.
                   Dim ptDay As Point = Enumerable.Range(0, ctlPopup.Width * ctlPopup.Height).
                       Select(Function(i) New Point(i Mod ctlPopup.Width, i \ ctlPopup.Width)).
                       First(Function(pt) ctlPopup.HitTest(pt).HitArea = MonthCalendar.HitArea.Date AndAlso ctlPopup.HitTest(pt).Time.Date = #6/24/2024#)
                   ' Clicking 3 px inside the found corner lands inside the cell rather than on
                   ' its edge. Choosing a day hides the popup (OnDateSelected), updates the picker
                   ' and fills the results.
                   Ui.Click(ctlPopup, ptDay + New Size(3, 3))
                   Assert.False(ctlPopup.Visible)
                   Assert.Equal(#6/24/2024#, ctlPicker.Value)
                   Assert.NotEqual("", frm.lblSunRise.Text)

                   ' Prev and Next each move the picker by one day.
                   frm.butPrev.PerformClick()
                   Assert.Equal(#6/23/2024#, ctlPicker.Value)
                   frm.butNext.PerformClick()
                   frm.butNext.PerformClick()
                   Assert.Equal(#6/25/2024#, ctlPicker.Value)
               End Sub)
    End Sub

    ''' <summary>
    ''' The colour of the frame that marks a calendar day (row and column from the top left).
    ''' </summary>
    Private Function MarkColour(ByVal frm As frmMoonPhase, ByVal iRow As Integer, ByVal iCol As Integer) As Color
        ' The grid is seven 33-px columns plus a 1-px line, centred on the form: iLeft = (Width -
        ' 232) / 2. For example, a width of 240 gives iLeft 4.
        Dim iLeft As Integer = CInt((frm.Width - (33 * 7 + 1)) / 2)
        ' Samples the cell's left frame 16 px below its top, with rows 33 px apart under the
        ' heading offsets. For example, at width 240, row 2 and column 3 give (103, 148).
        Return Ui.Paint(frm).GetPixel(iLeft + iCol * 33, 51 + 15 + iRow * 33 + 16)
    End Function

    <Fact>
    Public Sub MoonPhaseMarksTheMonthAndMoves()
        Ui.Run(Sub()
                   Ui.StartMain(DialogResult.No).mnuCalcs_MoonPhase.PerformClick()
                   Dim frm As frmMoonPhase = Ui.OpenForm(Of frmMoonPhase)()
                   Dim dtToday As Date = Date.Today
                   ' The cell index is the weekday of the month's first day (Sunday = 0) plus the
                   ' day minus 1. For example, a month starting on Wednesday (3) puts day 10 at
                   ' index 12, which is row 1, column 5.
                   Dim iToday As Integer = New Date(dtToday.Year, dtToday.Month, 1).DayOfWeek + dtToday.Day - 1
                   ' Today's cell is framed in Tomato.
                   Assert.Equal(Color.Tomato.ToArgb, MarkColour(frm, iToday \ 7, iToday Mod 7).ToArgb)

                   ' August 2023: full on the 1st, new on the 16th, and a blue moon on the 31st.
                   frm.cboMonth.SelectedIndex = 7
                   frm.txtYear.Text = "2023"
                   ' Refresh redraws the grid for the chosen month and year.
                   frm.mnuRefresh.PerformClick()
                   ' The frame colours mark the phase: Yellow for the full moon, LightGreen for
                   ' the new moon, and DeepSkyBlue for the second full moon of the month.
                   Assert.Equal(Color.Yellow.ToArgb, MarkColour(frm, 0, 2).ToArgb)
                   Assert.Equal(Color.LightGreen.ToArgb, MarkColour(frm, 2, 3).ToArgb)
                   Assert.Equal(Color.DeepSkyBlue.ToArgb, MarkColour(frm, 4, 4).ToArgb)

                   frm.cboMonth.SelectedIndex = 11
                   ' Next from the twelfth month wraps to the first month and raises the year by
                   ' one.
                   frm.butMonthNext.PerformClick()
                   Assert.Equal({"Jan", "2024"}, {frm.cboMonth.Text, frm.txtYear.Text})
                   frm.butMonthPrev.PerformClick()
                   Assert.Equal({"Dec", "2023"}, {frm.cboMonth.Text, frm.txtYear.Text})
                   ' Stepping the year keeps the month and redraws the grid.
                   frm.butYearNext.PerformClick()
                   Assert.Equal("2024", frm.txtYear.Text)
                   ' December 2024: new moon on Sunday the 1st.
                   Assert.Equal(Color.LightGreen.ToArgb, MarkColour(frm, 0, 0).ToArgb)
                   ' A year typed but not yet shown leaves the grid with the phases drawn on it.
                   frm.txtYear.Text = "2025"
                   ' Typing a year alone does not redraw the grid; it keeps the phases of the
                   ' month last shown.
                   Assert.Equal(Color.LightGreen.ToArgb, MarkColour(frm, 0, 0).ToArgb)
               End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndSerialNumber()
        Ui.Run(Sub()
                   Dim frmHome As frmMain = Ui.StartMain(DialogResult.No)
                   frmHome.mnuCalcs_About.PerformClick()
                   Dim frm As frmAbout = Ui.OpenForm(Of frmAbout)()
                   Assert.StartsWith("Version 1.0.", frm.lblVersion.Text)
                   Assert.Equal("Serial Num: (Not registered)", frm.lblSerialNum.Text)
                   frm.Close()

                   ' The settings key is opened writable so that a product key can be planted
                   ' directly.
                   Dim oKey As RegistryKey = Registry.CurrentUser.OpenSubKey(m_cREGKEY, True)
                   oKey.SetValue("PRK", "111111-111111-111111-111111")
                   Try
                       frmHome.mnuCalcs_About.PerformClick()
                       ' Only the shape of the serial number is checked, since it is derived from
                       ' the planted key.
                       Assert.Matches("^Serial Num: 1522-\d{5}-\d{3}-\d{8}$", Ui.OpenForm(Of frmAbout)().lblSerialNum.Text)
                   Finally
                       ' Removed even on failure, so later tests still see an unregistered
                       ' program.
                       oKey.DeleteValue("PRK")
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub HomeHidesTheScreensAndKeepsThem()
        Ui.Run(Sub()
                   Dim frmHome As frmMain = Ui.StartMain(DialogResult.No)
                   frmHome.mnuCalcs_RiseSet.PerformClick()
                   Dim frmRise As frmRiseSet = Ui.OpenForm(Of frmRiseSet)()
                   frmRise.txtLatDeg.Text = "12"
                   frmRise.mnuCalcs_MoonPhase.PerformClick()
                   Dim frmPhase As frmMoonPhase = Ui.OpenForm(Of frmMoonPhase)()
                   frmPhase.cboMonth.SelectedIndex = 0
                   ' Home hides the screens instead of closing them.
                   frmPhase.mnuCalcs_Home.PerformClick()
                   Assert.False(frmRise.Visible)
                   Assert.False(frmPhase.Visible)

                   frmHome.mnuCalcs_RiseSet.PerformClick()
                   ' Reopening hands back the same instance with its entries intact.
                   Assert.Same(frmRise, Ui.OpenForm(Of frmRiseSet)())
                   Assert.True(frmRise.Visible)
                   Assert.Equal("12", frmRise.txtLatDeg.Text)
                   frmHome.mnuCalcs_MoonPhase.PerformClick()
                   Assert.Same(frmPhase, Ui.OpenForm(Of frmMoonPhase)())
                   Assert.Equal("Jan", frmPhase.cboMonth.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub F1OpensEachScreensHelp()
        Dim cViewer As String = IO.Path.Combine(AppFixture.g_cScratch, "viewer.sh")
        Dim cShown As String = IO.Path.Combine(AppFixture.g_cScratch, "shown.txt")
        ' The viewer is a shell script that appends its first argument, the help target, to
        ' shown.txt. MONO_HELP_VIEWER points Help.ShowHelp at it.
        IO.File.WriteAllText(cViewer, "#!/bin/sh" & vbLf & "echo ""$1"" >> " & cShown & vbLf)
        Process.Start("chmod", "+x " & cViewer).WaitForExit()
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", cViewer)
        Dim lstShown As New List(Of String)
        ' Sends a real F1, then pumps messages for up to five seconds until shown.txt has one more
        ' line than already seen. This is needed because the viewer writes from a separate
        ' process.
        Dim PressF1 As Action = Sub()
                                    Ui.XDoTool("key F1")
                                    Dim dtEnd As Date = Now.AddSeconds(5)
                                    Do Until (IO.File.Exists(cShown) AndAlso IO.File.ReadAllLines(cShown).Length > lstShown.Count) OrElse Now > dtEnd
                                        Ui.Pump(50)
                                    Loop
                                    ' The whole file is reloaded, so lstShown always mirrors every
                                    ' target written so far.
                                    If IO.File.Exists(cShown) Then lstShown = IO.File.ReadAllLines(cShown).ToList
                                End Sub
        Ui.Run(Sub()
                   Dim frmHome As frmMain = Ui.StartMain(DialogResult.No)
                   PressF1()
                   frmHome.mnuCalcs_RiseSet.PerformClick()
                   Ui.OpenForm(Of frmRiseSet)()
                   PressF1()
                   frmHome.mnuCalcs_MoonPhase.PerformClick()
                   Ui.OpenForm(Of frmMoonPhase)()
                   PressF1()
               End Sub)
        ' Runs on the test thread after Ui.Run returns. Each screen has its own anchor, and its
        ' backslashes have become the platform separator.
        Assert.Equal({"/Windows/SolLunaPPCHelp.htm#Main_Contents", "/Windows/SolLunaPPCHelp.htm#SunMoonRiseSet", "/Windows/SolLunaPPCHelp.htm#MoonPhase"}, lstShown)
    End Sub

End Class
