''' <summary>
''' The rules and error paths that the jobs rest on, grouped by part.
''' </summary>
<Collection("App")>
Public Class RuleTests

#Region " clsEphemeris "

    <Fact>
    Public Sub SunTimesMatchTheAlmanac()
        ' London, 21 Jun 2024: sunrise 03:43, solar noon 12:02, sunset 20:21 UTC.
        Dim oEphem As New clsEphemeris With {.ReturnUTC = True}
        ' With ReturnUTC set, results are decimal hours in UTC. West longitudes are negative.
        Dim udtSun As clsEphemeris.RiseSetTimes = oEphem.GetRiseSet(clsEphemeris.ReturnType.SunRiseSet, 51.5, -0.12, #6/21/2024#)
        ' 3.70–3.75 h spans about 03:42 to 03:45.
        Assert.InRange(udtSun.dDateRise, 3.7, 3.75)
        ' 20.33–20.38 h spans about 20:20 to 20:23.
        Assert.InRange(udtSun.dDateSet, 20.33, 20.38)
        Assert.InRange(oEphem.GetSolarNoon(-0.12, #6/21/2024#), 12.01, 12.06)
        ' Local time adds the zone and an hour of DST.
        oEphem.ReturnUTC = False
        oEphem.DST = True
        ' Only the DST hour should separate the two sunrises, and the 0.98–1.02 bounds leave room
        ' for rounding.
        Assert.InRange(oEphem.GetRiseSet(clsEphemeris.ReturnType.SunRiseSet, 51.5, -0.12, #6/21/2024#).dDateRise - udtSun.dDateRise, 0.98, 1.02)
    End Sub

    <Fact>
    Public Sub TwilightsComeInOrder()
        Dim oEphem As New clsEphemeris With {.ReturnUTC = True}
        ' Starts are taken for ReturnType 4 down to 1 and ends for 1 up to 4. Requiring each list
        ' to ascend means every higher type begins earlier and ends later than the type below it.
        Dim adStart As Double() = {4, 3, 2, 1}.Select(Function(i) oEphem.GetRiseSet(CType(i, clsEphemeris.ReturnType), 30, 0, #3/20/2024#).dDateRise).ToArray
        Dim adEnd As Double() = {1, 2, 3, 4}.Select(Function(i) oEphem.GetRiseSet(CType(i, clsEphemeris.ReturnType), 30, 0, #3/20/2024#).dDateSet).ToArray
        Assert.Equal(adStart.OrderBy(Function(d) d), adStart)
        Assert.Equal(adEnd.OrderBy(Function(d) d), adEnd)
    End Sub

    <Fact>
    Public Sub MissingEventsGiveTheirSentinels()
        Dim oEphem As New clsEphemeris With {.ReturnUTC = True}
        ' 78° N: the sun never sets at midsummer (-2) and never rises at midwinter (-3).
        Assert.Equal(-2, oEphem.GetRiseSet(clsEphemeris.ReturnType.SunRiseSet, 78, 15, #6/21/2024#).dDateRise)
        Assert.Equal(-3, oEphem.GetRiseSet(clsEphemeris.ReturnType.SunRiseSet, 78, 15, #12/21/2024#).dDateSet)
        ' London, 3 Jan 2024: the moon sets but does not rise (-1).
        Dim udtMoon As clsEphemeris.RiseSetTimes = oEphem.GetRiseSet(clsEphemeris.ReturnType.MoonRiseSet, 51.5, 0, #1/3/2024#)
        Assert.Equal(-1, udtMoon.dDateRise)
        ' The moonset still falls between 11 and 12 hours.
        Assert.InRange(udtMoon.dDateSet, 11, 12)
    End Sub

    <Fact>
    Public Sub NewAndFullMoonsOfAMonth()
        ' January 2024: new moon on the 11th, full moon on the 25th.
        Dim oEphem As New clsEphemeris
        ' The array has room for three phases. GetNewFullMoon fills it ByRef and returns how many
        ' it found.
        Dim audtPhases(2) As clsEphemeris.Phase
        Assert.Equal(2, oEphem.GetNewFullMoon(#1/1/2024#, audtPhases))
        ' Phases come in date order, so this month gives the new moon before the full moon.
        Assert.Equal({CInt(clsEphemeris.NewFull.iNew), CInt(clsEphemeris.NewFull.iFull)}, audtPhases.Take(2).Select(Function(p) p.iPhase))
        Assert.Equal({#1/11/2024#, #1/25/2024#}, audtPhases.Take(2).Select(Function(p) p.dtDate))

        ' SetMoonPhaseMonthYear fixes the month that GetMoonPhase(day) reads. GetMoonPhase returns
        ' the phase angle in degrees.
        oEphem.SetMoonPhaseMonthYear = #1/1/2024#
        ' Adding 12 and wrapping at 360 accepts a new moon within 12° on either side of 0. For
        ' example, 355 becomes 7.
        Assert.InRange((oEphem.GetMoonPhase(11) + 12) Mod 360, 0, 24)
        ' A full moon must lie within 12° of 180.
        Assert.InRange(oEphem.GetMoonPhase(25), 168, 192)
    End Sub

    <Fact>
    Public Sub JulianAndGregorianDaysFollowEachOther()
        ' 4 Oct 1582 is the last Julian day, 15 Oct 1582 the first Gregorian one: the next day.
        Dim oEphem As New clsEphemeris With {.ReturnUTC = True}
        Dim dLast As Double = oEphem.GetRiseSet(clsEphemeris.ReturnType.SunRiseSet, 51.5, 0, #10/4/1582#).dDateRise
        Dim dFirst As Double = oEphem.GetRiseSet(clsEphemeris.ReturnType.SunRiseSet, 51.5, 0, #10/15/1582#).dDateRise
        ' Precision 2 rounds to hundredths: 6.36 and 6.39 hours are about 06:22 and 06:23, two
        ' minutes apart, as on adjacent days.
        Assert.Equal(6.36, dLast, 2)
        Assert.Equal(6.39, dFirst, 2)
    End Sub

#End Region

#Region " frmRiseSet "

    <Fact>
    Public Sub MoonRowTestsEachDayOnItsOwn()
        ' 78° N 15° E, 15 Jan 2024: the moon is down all the day before, then rises and sets.
        Ui.Run(Sub()
                   ' Latitude 78° 0' N and longitude 15° 0' E, through the real screen with GMT
                   ' checked.
                   Dim frm As frmRiseSet = Ui.OpenRiseSet("78", "0", "E", "15", "0")
                   frm.Controls.OfType(Of DatePicker).Single.Value = #1/15/2024#
                   frm.butCalc.PerformClick()
                   ' "Down" takes the first slot, with an empty caption, and the three later times
                   ' follow as Rise, Set, Rise.
                   Assert.Equal({"Down", "1102", "1942", "0938+"}, {frm.lblMoonRiseSet1.Text, frm.lblMoonRiseSet2.Text, frm.lblMoonRiseSet3.Text, frm.lblMoonRiseSet4.Text})
                   Assert.Equal({"", "Rise", "Set", "Rise"}, {frm.lblMoonCaption1.Text, frm.lblMoonCaption2.Text, frm.lblMoonCaption3.Text, frm.lblMoonCaption4.Text})
               End Sub)
    End Sub

    <Fact>
    Public Sub CoordinateEntriesAreChecked()
        ' The numeric check comes first, so text that is not a number fails before any range test.
        Assert.Equal("Entry must be numeric.", CheckCoordEntry("Lat", "Deg", "x1"))
        ' A negative value gets its own message, separate from the range message.
        Assert.Equal("Entry must be a positive value.", CheckCoordEntry("Lon", "Min", "-1"))
        Assert.Equal("Value must be between 0 and 82.", CheckCoordEntry("Lat", "Deg", "83"))
        ' Each bound is inclusive: latitude degrees 0–82, minutes 0–59.999, longitude degrees
        ' 0–180. CheckCoordEntry returns "" for a valid entry.
        Assert.Equal("", CheckCoordEntry("Lat", "Deg", "82"))
        Assert.Equal("Value must be between 0 and 59.999.", CheckCoordEntry("Lat", "Min", "60"))
        Assert.Equal("", CheckCoordEntry("Lat", "Min", "59.999"))
        Assert.Equal("Value must be between 0 and 180.", CheckCoordEntry("Lon", "Deg", "181"))
        Assert.Equal("Value must be between 0 and 59.999.", CheckCoordEntry("Lon", "Min", "60"))
    End Sub

    <Fact>
    Public Sub ComputeNamesTheFieldInError()
        Ui.Run(Sub()
                   Dim frm As frmRiseSet = Ui.OpenRiseSet("51", "0", "E", "0", "0")
                   Dim lstSeen As List(Of String) = Ui.Answer(DialogResult.OK)
                   Dim lstResults As New List(Of String)
                   ' Each text field in turn gets "x", is calculated and is restored, so exactly
                   ' one field is in error on each click.
                   For Each txtField As TextBox In {frm.txtLatDeg, frm.txtLatMin, frm.txtLonDeg, frm.txtLonMin}
                       Dim cKept As String = txtField.Text
                       txtField.Text = "x"
                       frm.butCalc.PerformClick()
                       lstResults.Add(frm.lblSunRise.Text)
                       txtField.Text = cKept
                   Next
                   For Each cboField As ComboBox In {frm.cboLatNS, frm.cboLonEW}
                       ' SelectedIndex -1 clears the selection, and index 0 restores it.
                       cboField.SelectedIndex = -1
                       frm.butCalc.PerformClick()
                       lstResults.Add(frm.lblSunRise.Text)
                       cboField.SelectedIndex = 0
                   Next
                   ' Each message is the field caption, ": ", a line break and the reason,
                   ' collected in the order of the clicks.
                   Assert.Equal({"Lat Degrees: ", "Lat Minutes: ", "Lon Degrees: ", "Lon Minutes: "}.Select(Function(c) c & vbCrLf & "Entry must be numeric.").
                                Concat({"Lat N/S: " & vbCrLf & "A selection is required.", "Origin Lon E/W: " & vbCrLf & "A selection is required."}), lstSeen)
                   ' A failed check leaves the results empty.
                   Assert.All(lstResults, Sub(c) Assert.Equal("", c))
               End Sub)
    End Sub

#End Region

#Region " frmMoonPhase "

    <Fact>
    Public Sub MoonPhaseYearIsChecked()
        Ui.Run(Sub()
                   Ui.StartMain(DialogResult.No).mnuCalcs_MoonPhase.PerformClick()
                   Dim frm As frmMoonPhase = Ui.OpenForm(Of frmMoonPhase)()
                   Dim lstSeen As List(Of String) = Ui.Answer(DialogResult.OK)
                   ' December 9999 has no month after it.
                   frm.cboMonth.SelectedIndex = 11
                   ' These cover non-numeric, negative and fractional years, plus the last month
                   ' of year 9999 with no month after it. Each gives the same message.
                   For Each cYear As String In {"20x4", "-5", "0.5", "9999"}
                       frm.txtYear.Text = cYear
                       frm.mnuRefresh.PerformClick()
                   Next
                   Assert.Equal(Enumerable.Repeat("Year must be a positive numeric value.", 4), lstSeen)
                   ' No calendar: not even the day headings are drawn.
                   Dim bmp As Bitmap = Ui.Paint(frm)
                   ' Ui.Paint draws on a new bitmap whose pixels start fully transparent. An alpha
                   ' of 0 across the whole row therefore means nothing was drawn there.
                   Assert.True(Enumerable.Range(0, bmp.Width).All(Function(x) bmp.GetPixel(x, 58).A = 0))

                   ' Outside 1700-2300 the warning comes once, and again after a return to the range.
                   lstSeen.Clear()
                   ' YearNext steps each typed year by one before showing it: out, out, in, out of
                   ' range. The warning therefore comes for the first year out of range and again
                   ' after the return.
                   For Each cYear As String In {"1650", "1651", "2000", "2350"}
                       frm.txtYear.Text = cYear
                       frm.butYearNext.PerformClick()
                   Next
                   Assert.Equal({"Use dates before 1700 or beyond 2300 with caution.", "Use dates before 1700 or beyond 2300 with caution."}, lstSeen)
               End Sub)
    End Sub

#End Region

#Region " clsPKCheck and modCommon "

    <Fact>
    Public Sub MalformedKeysAreRefused()
        Dim oCheck As New clsPKCheck
        ' Groups of the wrong lengths are refused.
        Assert.False(oCheck.CheckProductKey("ABCDE-2345-6789-ABCDEFGH", 1522))
        ' Even four groups of six are refused with these characters.
        Assert.False(oCheck.CheckProductKey("AB1DEF-234567-89ABCD-EFGHJK", 1522))
        ' A malformed key gives "(Unknown)" rather than a serial number.
        Assert.Equal("(Unknown)", oCheck.GetSerialNumber(1522, "ABCDE-2345"))
    End Sub

    <Fact>
    Public Sub TrialStartIsAJulianDayKeptAsText()
        ' CalcJD returns the integer Julian day number. The 2000 case is the well-known standard
        ' epoch.
        Assert.Equal(2451545, CalcJD(#1/1/2000#))
        ' 31 January days plus 28 more reach the leap day: 2451545 + 59 = 2451604.
        Assert.Equal(2451604, CalcJD(#2/29/2000#))
        Ui.InOwnFolder("roundtrip", Sub()
                                        ' SetID returns the day number that it writes.
                                        Assert.Equal(CalcJD(Date.Today), SetID(Date.Today))
                                        ' The file holds only the number's text. On Unix the
                                        ' backslashes are part of a single file name in the
                                        ' current folder, which InOwnFolder keeps apart.
                                        Assert.Equal(CalcJD(Date.Today).ToString, IO.File.ReadAllText("\Windows\1522.dat"))
                                        ' GetID reads back exactly the day that SetID wrote.
                                        Assert.Equal(CalcJD(Date.Today), GetID())
                                    End Sub)
    End Sub

#End Region

End Class
