Imports SolLuna.DateTimePickerControl

''' <summary>
''' The rules and error paths that the jobs rest on, grouped by part.
''' </summary>
<Collection("App")>
Public Class RuleTests

#Region " clsEphemeris "

    <Fact>
    Public Sub JulianAndGregorianDaysFollowEachOther()
        ' 4 Oct 1582 is the last Julian day, 15 Oct 1582 the first Gregorian one: the next day.
        Dim oEphem As New clsEphemeris With {.ReturnUTC = True}
        Dim dLast As Double = oEphem.GetRiseSet(clsEphemeris.ReturnType.SunRiseSet, 51.5, 0, #10/4/1582#).dDateRise
        Dim dFirst As Double = oEphem.GetRiseSet(clsEphemeris.ReturnType.SunRiseSet, 51.5, 0, #10/15/1582#).dDateRise
        Assert.Equal(6.36, dLast, 2)
        Assert.Equal(6.39, dFirst, 2)
    End Sub

#End Region

#Region " frmRiseSet "

    <Fact>
    Public Sub MoonRowTestsEachDayOnItsOwn()
        ' 78° N 15° E, 15 Jan 2024: the moon is down all the day before, then rises and sets.
        Ui.Run(Sub()
                   Ui.StartMain(DialogResult.No).mnuCalcs_RiseSet.PerformClick()
                   Dim frm As frmRiseSet = Ui.OpenForm(Of frmRiseSet)()
                   frm.cboLatNS.SelectedIndex = 0
                   frm.txtLatDeg.Text = "78"
                   frm.txtLatMin.Text = "0"
                   frm.cboLonEW.SelectedIndex = 1
                   frm.txtLonDeg.Text = "15"
                   frm.txtLonMin.Text = "0"
                   frm.chkGMT.Checked = True
                   frm.Controls.OfType(Of DatePicker).Single.Value = #1/15/2024#
                   frm.butCalc.PerformClick()
                   Assert.Equal({"Down", "1102", "1942", "0938+"}, {frm.lblMoonRiseSet1.Text, frm.lblMoonRiseSet2.Text, frm.lblMoonRiseSet3.Text, frm.lblMoonRiseSet4.Text})
                   Assert.Equal({"", "Rise", "Set", "Rise"}, {frm.lblMoonCaption1.Text, frm.lblMoonCaption2.Text, frm.lblMoonCaption3.Text, frm.lblMoonCaption4.Text})
               End Sub)
    End Sub

#End Region

End Class
