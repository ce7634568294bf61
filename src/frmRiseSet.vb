' Shows sun rise, transit and set, civil, nautical and astronomical twilight, and moon rise and
' set for a chosen date and location. Load restores latitude, longitude, GMT, DST and time zone
' from the current user's registry key, and Deactivate writes them back in the same signed-degree
' and text formats. DoCalc checks the entries, gets solar noon and each rise/set pair from
' clsEphemeris, and turns them into HHMM labels through MakeString and ParseTime. The shared
' m_bSuppress flag stops change handlers from recalculating, and hides DoCalc's error box, during
' load, while the date drop-down is open, and while a hemisphere change recalculates. Option
' Compare Text makes every string test here ignore case, so "s" counts as "S".
Option Compare Text
Option Explicit On 

Imports OpenNETCF.Win32
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.WindowsCE.Forms

Public Class frmRiseSet

#Region " constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The picker takes the placeholder label's place and size. The add must come before the
        ' remove, because both lines reach the container through the label's Parent, and a removed
        ' control no longer has that parent.
        ctlDatePicker = New SolLuna.DateTimePickerControl.DatePicker
        ctlDatePicker.Location = lblDatePicker.Location
        ctlDatePicker.Size = lblDatePicker.Size
        lblDatePicker.Parent.Controls.Add(ctlDatePicker)
        lblDatePicker.Parent.Controls.Remove(lblDatePicker)

    End Sub

    Private WithEvents ctlDatePicker As SolLuna.DateTimePickerControl.DatePicker

    ''' <summary>
    ''' The last colour selection passed to SetColours. Activated compares it with
    ''' g_iColourSelectionIndex and recolours only when they differ, so -1 forces a first pass
    ''' unless the index is itself -1.
    ''' </summary>
    Private m_iCurrentColourIndex As Integer = -1
    ''' <summary>
    ''' Starts True so that the events raised while Load fills the controls do not run DoCalc; Load
    ''' sets it False just before its single calculation.
    ''' </summary>
    Private m_bSuppress As Boolean = True

#End Region

#Region " form load "

    Private Sub frmRiseSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strTmp As String
        Dim dValue As Double
        Dim dMins As Double

        Const iDEFAULT_ZONE As Integer = 17

        Me.Text = "Sol-Luna"

        Dim registryKey As RegistryKey = Registry.CurrentUser.CreateSubKey(g_cREGKEY)

        ' Stored as signed decimal degrees and split into a hemisphere, whole degrees and
        ' fractional minutes: for example "-33.5" gives index 1, "33" and "30".
        strTmp = registryKey.GetValue(g_cREG_LAT, "0")
        dValue = CDbl(strTmp)
        cboLatNS.SelectedIndex = IIf(dValue >= 0, 0, 1)
        dValue = Math.Abs(dValue)
        dMins = (dValue - Fix(dValue)) * 60
        txtLatDeg.Text = Fix(dValue).ToString
        txtLatMin.Text = dMins.ToString

        strTmp = registryKey.GetValue(g_cREG_LON, "0")
        dValue = CDbl(strTmp)
        ' The test is reversed from latitude: a negative longitude selects index 0, and zero or
        ' positive selects index 1.
        cboLonEW.SelectedIndex = IIf(dValue < 0, 0, 1)
        dValue = Math.Abs(dValue)
        dMins = (dValue - Fix(dValue)) * 60
        txtLonDeg.Text = Fix(dValue).ToString
        txtLonMin.Text = dMins.ToString

        strTmp = registryKey.GetValue(g_cREG_GMT, "True")
        chkGMT.Checked = (strTmp = "True")
        ' While m_bSuppress is still True this only enables or disables the DST and time zone
        ' controls, with no recalculation.
        SetGMT()

        strTmp = registryKey.GetValue(g_cREG_DST, "False")
        chkDST.Checked = (strTmp = "True")

        ' The zone is stored as the item's display text and found by text match. If the search
        ' falls through, the For counter ends at Count and the default index 17 is used; an empty
        ' value also uses 17.
        strTmp = registryKey.GetValue(g_cREG_TZ, "")
        Dim iIndex As Integer = iDEFAULT_ZONE
        If strTmp <> "" Then
            For iIndex = 0 To cboTimeZone.Items.Count - 1
                If cboTimeZone.Items.Item(iIndex) = strTmp Then Exit For
            Next iIndex
            If iIndex = cboTimeZone.Items.Count Then iIndex = iDEFAULT_ZONE
        End If
        ' This raises SelectedIndexChanged, which records the index but does not recalculate while
        ' suppressed.
        cboTimeZone.SelectedIndex = iIndex

        registryKey.Close()

        With ctlDatePicker
            .DateFormat = DateTimePickerControl.DateTimePickerFormat.Medium
            .ForeColor = g_clrColourForeGround
            .BackColor = g_clrColourBackGround
            ' Set while suppressed, so the ValueChanged handler does not run DoCalc.
            .Value = Date.Today
        End With

        txtLatDeg.Height = cboLatNS.Height
        txtLatMin.Height = cboLatNS.Height
        txtLonDeg.Height = cboLonEW.Height
        txtLonMin.Height = cboLonEW.Height

        ' Clearing the flag first lets this one calculation, after every input is filled, show a
        ' validation message.
        m_bSuppress = False
        DoCalc()

    End Sub

#End Region

#Region " form activate "

    Private Sub frmRiseSet_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If m_iCurrentColourIndex <> g_iColourSelectionIndex Then
            m_iCurrentColourIndex = g_iColourSelectionIndex
            SetColours(Me)
        End If

        HelpEx.SetHelp(g_cHELP_FNAME & g_cHELP_RISESET)

    End Sub

#End Region

#Region " form deactivate "

    Private Sub frmRiseSet_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' Non-numeric degrees save 0, and non-numeric minutes are ignored. For example, 0 degrees
        ' 7.5 minutes W saves -0.125, which Load splits back the same way.
        Dim dLatValue As Double = 0
        Dim dLonValue As Double = 0

        If IsNumeric(txtLatDeg.Text) Then
            dLatValue = CDbl(txtLatDeg.Text)
            If IsNumeric(txtLatMin.Text) Then
                dLatValue = dLatValue + CDbl(txtLatMin.Text) / 60
            End If
        End If
        If IsNumeric(txtLonDeg.Text) Then
            dLonValue = CDbl(txtLonDeg.Text)
            If IsNumeric(txtLonMin.Text) Then
                dLonValue = dLonValue + CDbl(txtLonMin.Text) / 60
            End If
        End If

        If cboLatNS.Text = "S" Then dLatValue = -dLatValue
        If cboLonEW.Text = "W" Then dLonValue = -dLonValue

        Dim registryKey As RegistryKey = Registry.CurrentUser.CreateSubKey(g_cREGKEY)

        With registryKey
            .SetValue(g_cREG_LAT, dLatValue.ToString)
            .SetValue(g_cREG_LON, dLonValue.ToString)
            ' Booleans are written as the strings "True"/"False", matching the comparisons Load
            ' makes.
            .SetValue(g_cREG_GMT, IIf(chkGMT.Checked, "True", "False"))
            .SetValue(g_cREG_DST, IIf(chkDST.Checked, "True", "False"))
            ' The zone is saved as text rather than index, so Load can find it by name.
            .SetValue(g_cREG_TZ, cboTimeZone.Text)
            .Close()
        End With

    End Sub

#End Region

#Region " paint "

    Private Sub frmRiseSet_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim penLine As New Pen(g_clrColourForeGround)

        With lblHeading
            e.Graphics.DrawLine(penLine, .Left, .Top + .Height, .Left + .Width, .Top + .Height)
        End With

        penLine.Dispose()
        penLine = New Pen(g_clrColourButton)
        ' Two separator rules at fixed heights 126 and 230, drawn in the button colour with a new
        ' pen after the first pen is disposed.
        e.Graphics.DrawLine(penLine, lblHeading.Left, 126, lblHeading.Left + lblHeading.Width, 126)
        e.Graphics.DrawLine(penLine, lblHeading.Left, 230, lblHeading.Left + lblHeading.Width, 230)

        ' With a non-default colour scheme, every non-label control gets a one-pixel outline just
        ' outside its bounds.
        If g_iColourSelectionIndex <> g_iCOLOUR_DEFAULT Then
            Dim ctl As Control
            For Each ctl In Me.Controls
                If TypeOf (ctl) IsNot Label Then
                    With ctl
                        e.Graphics.DrawRectangle(penLine, (.Left - 1), (.Top - 1), (.Width + 1), (.Height + 1))
                    End With
                End If
            Next
        End If
        penLine.Dispose()
    End Sub

#End Region

#Region " menu stuff "

    Private Sub mnuCalcs_MoonPhase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCalcs_MoonPhase.Click
        modCommon.GoToForm(g_iFUNC_MOONPHASE)
    End Sub
    Private Sub mnuCalcs_Home_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCalcs_Home.Click
        modCommon.GoToForm(g_iFORM_MAIN)
    End Sub
    Private Sub mnuCalcs_About_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCalcs_About.Click
        modCommon.GoToForm(g_iFORM_ABOUT)
    End Sub

#End Region

#Region " nav buttons "

    Private Sub butPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPrev.Click
        ' No calculation is made here; any update comes through the ctlDatePicker_ValueChanged
        ' handler.
        ctlDatePicker.Value = ctlDatePicker.Value.AddDays(-1)
    End Sub

    Private Sub butNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNext.Click
        ctlDatePicker.Value = ctlDatePicker.Value.AddDays(1)
    End Sub

#End Region

#Region " make calcs "

    ''' <summary>
    ''' Blanks every result label, both before each calculation and when coordinates are edited, so
    ''' results from other inputs never remain on screen.
    ''' </summary>
    Private Sub ClearResults()
        lblSunRise.Text = ""
        lblSunTransit.Text = ""
        lblSunSet.Text = ""
        lblStartCivil.Text = ""
        lblEndCivil.Text = ""
        lblStartNaut.Text = ""
        lblEndNaut.Text = ""
        lblStartAstro.Text = ""
        lblEndAstro.Text = ""
        lblMoonCaption1.Text = ""
        lblMoonCaption2.Text = ""
        lblMoonCaption3.Text = ""
        lblMoonCaption4.Text = ""
        lblMoonRiseSet1.Text = ""
        lblMoonRiseSet2.Text = ""
        lblMoonRiseSet3.Text = ""
        lblMoonRiseSet4.Text = ""
    End Sub

    Private Sub butCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCalc.Click
        DoCalc()
    End Sub

    ''' <summary>
    ''' Returns True only when every label was filled without an exception. Err.Raise throws, so
    ''' each validation failure lands in the Catch with its text as ex.Message, shown only when
    ''' m_bSuppress is False.
    ''' </summary>
    Private Function DoCalc() As Boolean
        Dim cMsg As String = ""
        Dim bReturn As Boolean = False

        Try
            ClearResults()

            Dim ephem As New clsEphemeris
            Dim iSpace As Integer

            ephem.DST = chkDST.Checked
            ' The offset is the zone text before the first space. For a text like "+10 abc", InStr
            ' gives 4 and Substring(0, 3) gives "+10". A text with no space makes the length -1,
            ' which throws into the Catch.
            iSpace = InStr(cboTimeZone.Text, " ")
            ephem.TimeZone = CDbl(cboTimeZone.Text.Substring(0, iSpace - 1))
            ephem.ReturnUTC = chkGMT.Checked

            ' A non-empty message from CheckCoordEntry aborts the calculation. Checks run in a
            ' fixed order: hemisphere, degrees, then minutes, for latitude and then longitude.
            If cboLatNS.SelectedIndex = -1 Then Err.Raise(100, , "Lat N/S: " & vbCrLf & "A selection is required.")
            cMsg = CheckCoordEntry(g_cREG_LAT, "Deg", txtLatDeg.Text)
            If cMsg <> "" Then Err.Raise(100, , "Lat Degrees: " & vbCrLf & cMsg)
            cMsg = CheckCoordEntry(g_cREG_LAT, "Min", txtLatMin.Text)
            If cMsg <> "" Then Err.Raise(100, , "Lat Minutes: " & vbCrLf & cMsg)

            If cboLonEW.SelectedIndex = -1 Then Err.Raise(100, , "Origin Lon E/W: " & vbCrLf & "A selection is required.")
            cMsg = CheckCoordEntry(g_cREG_LON, "Deg", txtLonDeg.Text)
            If cMsg <> "" Then Err.Raise(100, , "Lon Degrees: " & vbCrLf & cMsg)
            cMsg = CheckCoordEntry(g_cREG_LON, "Min", txtLonMin.Text)
            If cMsg <> "" Then Err.Raise(100, , "Lon Minutes: " & vbCrLf & cMsg)

            ' Both values can be converted safely only after the checks above; the result is
            ' signed decimal degrees, negative for S and W.
            Dim dLat As Double = CDbl(txtLatDeg.Text) + CDbl(txtLatMin.Text) / 60
            If cboLatNS.Text = "S" Then dLat = -dLat
            Dim dLon As Double = CDbl(txtLonDeg.Text) + CDbl(txtLonMin.Text) / 60
            If cboLonEW.Text = "W" Then dLon = -dLon

            Dim bDayChange As Boolean = False
            Dim dtDay As Date
            ' Solar noon comes back in hours. Outside 0 to 24 it falls on the neighbouring day, so
            ' it is recomputed for that day and then wrapped. For example, 24.28 on the second
            ' call becomes 0.28, which ParseTime shows as "0017".
            Dim dSunNoon As Double = ephem.GetSolarNoon(dLon, ctlDatePicker.Value)

            If dSunNoon >= 24 Then
                dtDay = DateAdd("d", -1, ctlDatePicker.Value)
                bDayChange = True
            ElseIf dSunNoon < 0 Then
                dtDay = DateAdd("d", +1, ctlDatePicker.Value)
                bDayChange = True
            End If

            If bDayChange Then
                ' The shifted date is used only for noon; every GetRiseSet call below still uses
                ' the picker's date.
                dSunNoon = ephem.GetSolarNoon(dLon, dtDay)
            End If

            If dSunNoon >= 24 Then
                dSunNoon -= 24
            ElseIf dSunNoon < 0 Then
                dSunNoon += 24
            End If
            Dim hm As HrsMins = ParseTime(dSunNoon)
            lblSunTransit.Text = Format(hm.dHrs, "00") & Format(hm.dMins, "00")

            ' dSunNoon is passed to MakeString as the divide between a morning rise and an evening
            ' set.
            Dim udtRiseSet As clsEphemeris.RiseSetTimes = ephem.GetRiseSet(clsEphemeris.ReturnType.SunRiseSet, dLat, dLon, ctlDatePicker.Value)
            Dim udtDStrg As DualString = MakeString(clsEphemeris.ReturnType.SunRiseSet, dSunNoon, udtRiseSet)
            lblSunRise.Text = udtDStrg.cRise
            lblSunSet.Text = udtDStrg.cSet

            udtRiseSet = ephem.GetRiseSet(clsEphemeris.ReturnType.CivilTwilight, dLat, dLon, ctlDatePicker.Value)
            udtDStrg = MakeString(clsEphemeris.ReturnType.CivilTwilight, dSunNoon, udtRiseSet)
            lblStartCivil.Text = udtDStrg.cRise
            lblEndCivil.Text = udtDStrg.cSet

            udtRiseSet = ephem.GetRiseSet(clsEphemeris.ReturnType.NauticalTwilight, dLat, dLon, ctlDatePicker.Value)
            udtDStrg = MakeString(clsEphemeris.ReturnType.NauticalTwilight, dSunNoon, udtRiseSet)
            lblStartNaut.Text = udtDStrg.cRise
            lblEndNaut.Text = udtDStrg.cSet

            udtRiseSet = ephem.GetRiseSet(clsEphemeris.ReturnType.AstroTwilight, dLat, dLon, ctlDatePicker.Value)
            udtDStrg = MakeString(clsEphemeris.ReturnType.AstroTwilight, dSunNoon, udtRiseSet)
            lblStartAstro.Text = udtDStrg.cRise
            lblEndAstro.Text = udtDStrg.cSet

            Dim bPrevRiseLater As Boolean
            udtRiseSet = ephem.GetRiseSet(clsEphemeris.ReturnType.MoonRiseSet, dLat, dLon, ctlDatePicker.Value)
            ' The moon uses sentinel times: -3 means down all day and -2 means up all day. Each
            ' status branch tests its own day: dPrevRise for slot 1, dDateRise for slots 2 and
            ' 3, dNextRise for slot 4. Slot 1 shows whichever of the previous day's rise or set
            ' came later, and a -1 on either side picks the other one.
            If udtRiseSet.dPrevRise = -3 Then
                lblMoonCaption1.Text = ""
                lblMoonRiseSet1.Text = "Down"
            ElseIf udtRiseSet.dPrevRise = -2 Then
                lblMoonCaption1.Text = ""
                lblMoonRiseSet1.Text = "Up"
            Else
                If udtRiseSet.dPrevRise = -1 Then
                    bPrevRiseLater = False
                ElseIf udtRiseSet.dPrevSet = -1 Then
                    bPrevRiseLater = True
                ElseIf udtRiseSet.dPrevSet < udtRiseSet.dPrevRise Then
                    bPrevRiseLater = True
                Else
                    bPrevRiseLater = False
                End If
                If bPrevRiseLater Then
                    lblMoonCaption1.Text = "Rise"
                    hm = ParseTime(udtRiseSet.dPrevRise)
                Else
                    lblMoonCaption1.Text = "Set"
                    hm = ParseTime(udtRiseSet.dPrevSet)
                End If
                ' A -1 sentinel parses to negative hours and shows "----". The trailing "-" marks
                ' an event from the day before.
                lblMoonRiseSet1.Text = IIf(hm.dHrs >= 0, Format(hm.dHrs, "00") & Format(hm.dMins, "00") & "-", "----")
            End If

            If udtRiseSet.dDateRise = -3 Then
                lblMoonCaption2.Text = ""
                lblMoonRiseSet2.Text = "Down"
                lblMoonCaption3.Text = ""
                lblMoonRiseSet3.Text = "Down"
            ElseIf udtRiseSet.dDateRise = -2 Then
                lblMoonCaption2.Text = ""
                lblMoonRiseSet2.Text = "Up"
                lblMoonCaption3.Text = ""
                lblMoonRiseSet3.Text = "Up"
            ElseIf bPrevRiseLater Then
                lblMoonCaption2.Text = "Set"
                hm = ParseTime(udtRiseSet.dDateSet)
                lblMoonRiseSet2.Text = IIf(hm.dHrs >= 0, Format(hm.dHrs, "00") & Format(hm.dMins, "00"), "----")
                lblMoonCaption3.Text = "Rise"
                hm = ParseTime(udtRiseSet.dDateRise)
                lblMoonRiseSet3.Text = IIf(hm.dHrs >= 0, Format(hm.dHrs, "00") & Format(hm.dMins, "00"), "----")
            Else
                lblMoonCaption2.Text = "Rise"
                hm = ParseTime(udtRiseSet.dDateRise)
                lblMoonRiseSet2.Text = IIf(hm.dHrs >= 0, Format(hm.dHrs, "00") & Format(hm.dMins, "00"), "----")
                lblMoonCaption3.Text = "Set"
                hm = ParseTime(udtRiseSet.dDateSet)
                lblMoonRiseSet3.Text = IIf(hm.dHrs >= 0, Format(hm.dHrs, "00") & Format(hm.dMins, "00"), "----")
            End If

            Dim bNextRiseLater As Boolean
            If udtRiseSet.dNextRise = -3 Then
                lblMoonCaption4.Text = ""
                lblMoonRiseSet4.Text = "Down"
            ElseIf udtRiseSet.dNextRise = -2 Then
                lblMoonCaption4.Text = ""
                lblMoonRiseSet4.Text = "Up"
            Else
                ' Slot 4 shows the next day's first event. If today's last event is a rise, that
                ' first event is the next set; a -1 on either of today's values picks the other
                ' case.
                If udtRiseSet.dDateRise = -1 Then
                    bNextRiseLater = False
                ElseIf udtRiseSet.dDateSet = -1 Then
                    bNextRiseLater = True
                ElseIf udtRiseSet.dDateSet < udtRiseSet.dDateRise Then
                    bNextRiseLater = True
                Else
                    bNextRiseLater = False
                End If
                If bNextRiseLater Then
                    lblMoonCaption4.Text = "Set"
                    hm = ParseTime(udtRiseSet.dNextSet)
                Else
                    lblMoonCaption4.Text = "Rise"
                    hm = ParseTime(udtRiseSet.dNextRise)
                End If
                ' The trailing "+" marks an event on the following day.
                lblMoonRiseSet4.Text = IIf(hm.dHrs >= 0, Format(hm.dHrs, "00") & Format(hm.dMins, "00") & "+", "----")
            End If

            ephem = Nothing
            bReturn = True

        Catch ex As Exception
            If Not m_bSuppress Then MessageBox.Show(ex.Message, Me.Text)
        End Try

        Return bReturn

    End Function

    Private Structure DualString
        Public cRise As String
        Public cSet As String
    End Structure

    Private Structure HrsMins
        Public dHrs As Double
        Public dMins As Double
    End Structure

    ''' <summary>
    ''' Choose counts from 1 on the enum's numeric value: values 1 and 5 give Up/Down and 2 to 4
    ''' give Bright/Dark. A negative rise or set time is a status sentinel: -1 none, -2 above all
    ''' day, -3 below all day.
    ''' </summary>
    Private Function MakeString(ByVal iReturnType As clsEphemeris.ReturnType, ByVal dNoon As Double, ByVal udtRiseSet As clsEphemeris.RiseSetTimes) As DualString
        Dim bProcessRise As Boolean = False
        Dim bProcessSet As Boolean = False

        Dim cAMPM_Rise As String
        Dim cAMPM_Set As String
        Dim dRise As Double
        Dim dSet As Double

        Dim udtDStrg As DualString

        If udtRiseSet.dDateRise = -2 Then
            udtDStrg.cRise = Choose(iReturnType, "Up", "Bright", "Bright", "Bright", "Up")
        ElseIf udtRiseSet.dDateRise = -3 Then
            udtDStrg.cRise = Choose(iReturnType, "Down", "Dark", "Dark", "Dark", "Down")
        ElseIf udtRiseSet.dDateRise > dNoon Or udtRiseSet.dDateRise = -1 Then
            Select Case udtRiseSet.dPrevRise
                Case -1
                    udtDStrg.cRise = "----"
                Case -2
                    udtDStrg.cRise = Choose(iReturnType, "Up", "Bright", "Bright", "Bright", "Up")
                Case -3
                    udtDStrg.cRise = Choose(iReturnType, "Down", "Dark", "Dark", "Dark", "Down")
                Case Else
                    dRise = udtRiseSet.dPrevRise
                    cAMPM_Rise = "-"
                    bProcessRise = True
            End Select
        Else
            dRise = udtRiseSet.dDateRise
            cAMPM_Rise = ""
            bProcessRise = True
        End If

        If udtRiseSet.dDateSet = -2 Then
            udtDStrg.cSet = Choose(iReturnType, "Up", "Bright", "Bright", "Bright", "Up")
        ElseIf udtRiseSet.dDateSet = -3 Then
            udtDStrg.cSet = Choose(iReturnType, "Down", "Dark", "Dark", "Dark", "Down")
        Else
            ' In the same way, a set before noon or no set today shows the next day's set with a
            ' "+" suffix.
            If udtRiseSet.dDateSet < dNoon Or udtRiseSet.dDateSet = -1 Then
                Select Case udtRiseSet.dNextSet
                    Case -1
                        udtDStrg.cSet = "----"
                    Case -2
                        udtDStrg.cSet = Choose(iReturnType, "Up", "Bright", "Bright", "Bright", "Up")
                    Case -3
                        udtDStrg.cSet = Choose(iReturnType, "Down", "Dark", "Dark", "Dark", "Down")
                    Case Else
                        dSet = udtRiseSet.dNextSet
                        cAMPM_Set = "+"
                        bProcessSet = True
                End Select
            Else
                dSet = udtRiseSet.dDateSet
                cAMPM_Set = ""
                bProcessSet = True
            End If

            If bProcessRise Then
                Dim HMRise As HrsMins = ParseTime(dRise)
                udtDStrg.cRise = Format(HMRise.dHrs, "00") & Format(HMRise.dMins, "00")
                ' A time that rounds to "0000" gets no suffix. For example, 23.9999 carries to 24
                ' and wraps to 0 in ParseTime.
                If udtDStrg.cRise <> "0000" Then udtDStrg.cRise &= cAMPM_Rise
            End If

            If bProcessSet Then
                Dim HMSet As HrsMins = ParseTime(dSet)
                udtDStrg.cSet = Format(HMSet.dHrs, "00") & Format(HMSet.dMins, "00")
                If udtDStrg.cSet <> "0000" Then udtDStrg.cSet &= cAMPM_Set
            End If
        End If

        Return udtDStrg

    End Function

    ''' <summary>
    ''' Hours are truncated and minutes rounded, and a rounded 60 carries into the hour. For
    ''' example, 6.9999 gives 6 and 59.994, which round to 60 and so become 7:00, while 23.9999
    ''' wraps to 0:00.
    ''' </summary>
    Private Function ParseTime(ByVal dValue As Double) As HrsMins
        Dim hm As HrsMins

        hm.dHrs = Fix(dValue)
        hm.dMins = Math.Round((dValue - hm.dHrs) * 60)
        If hm.dMins = 60 Then
            hm.dHrs += 1
            hm.dMins = 0
            If hm.dHrs = 24 Then hm.dHrs = 0
        End If
        ParseTime = hm

    End Function

#End Region

#Region " handle changes "

    Private Sub chkGMT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGMT.Click
        SetGMT()
    End Sub

    Private Sub chkDST_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDST.Click
        If m_bSuppress = False Then DoCalc()
    End Sub

    ''' <summary>
    ''' The last zone index handled, starting at 0. A repeat of the same index is skipped so
    ''' reselecting a zone does not recalculate.
    ''' </summary>
    Private m_iPrevTimeZoneIndex As Integer
    Private Sub cboTimeZone_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTimeZone.SelectedIndexChanged
        If m_iPrevTimeZoneIndex = cboTimeZone.SelectedIndex Then Exit Sub
        If m_bSuppress = False Then DoCalc()
        m_iPrevTimeZoneIndex = cboTimeZone.SelectedIndex
    End Sub

    ''' <summary>
    ''' Editing coordinates only clears the results; a new calculation waits for Calc or another
    ''' change, so half-typed values never raise errors.
    ''' </summary>
    Private Sub txtLatLon_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLonMin.TextChanged, txtLonDeg.TextChanged, txtLatMin.TextChanged, txtLatDeg.TextChanged
        If Not m_bSuppress Then
            ClearResults()
        End If
    End Sub

    Private Sub cboLatLon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLonEW.SelectedIndexChanged, cboLatNS.SelectedIndexChanged
        If Not m_bSuppress Then
            ' Suppressing during this DoCalc hides its error box and stops nested handlers from
            ' recalculating. A failure clears any labels that were partly filled.
            m_bSuppress = True
            If Not DoCalc() Then
                ClearResults()
            End If
            m_bSuppress = False
        End If
    End Sub

    Private Sub ctlDatePicker_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlDatePicker.ValueChanged
        If Not m_bSuppress Then DoCalc()
    End Sub

#End Region

#Region " disable sip while selecting date "

    ''' <summary>
    ''' The soft input panel is hidden whenever the menu opens.
    ''' </summary>
    Private Sub mnuCalcs_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalcs.Popup
        inpSIP.Enabled = False
    End Sub

    Private Sub txtLatLon_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLonMin.GotFocus, txtLonDeg.GotFocus, txtLatMin.GotFocus, txtLatDeg.GotFocus
        ' The panel is shown only while a coordinate box has focus, and is left alone while
        ' g_bScreenChanging is set.
        If g_bScreenChanging = False Then inpSIP.Enabled = True
    End Sub

    Private Sub txtLatLon_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLonMin.LostFocus, txtLonDeg.LostFocus, txtLatMin.LostFocus, txtLatDeg.LostFocus
        If g_bScreenChanging = False Then inpSIP.Enabled = False
    End Sub

    Private Sub ctlDatePicker_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlDatePicker.DropDown
        ' Value changes while the calendar is open do not recalculate; CloseUp clears the flag and
        ' runs one calculation for the final date.
        m_bSuppress = True
    End Sub

    Private Sub ctlDatePicker_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlDatePicker.CloseUp
        m_bSuppress = False
        DoCalc()
    End Sub

#End Region

#Region " Set GMT "

    ''' <summary>
    ''' While GMT output is checked, DST and the time zone are disabled, but DoCalc still reads
    ''' their current values and passes them to clsEphemeris along with ReturnUTC.
    ''' </summary>
    Private Sub SetGMT()
        chkDST.Enabled = Not chkGMT.Checked
        cboTimeZone.Enabled = chkDST.Enabled
        If Not m_bSuppress Then DoCalc()
    End Sub

#End Region

End Class
