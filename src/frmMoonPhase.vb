' Shows a six-week calendar of moon phase images for the month picked in cboMonth and the year
' typed in txtYear, and marks new moons, full moons, second full moons ("Blue") and today.
' ShowPhases asks clsEphemeris for the new and full moons of the chosen month and of the months on
' either side, stores them in the three phase arrays and m_dtShown, then invalidates the form.
' Paint rebuilds the whole grid from those fields. m_bSuppress keeps ShowPhases from running while
' the month or year is being changed in code. m_bYearError is refreshed on every year edit and
' stops navigation and drawing until the year is valid.
Option Strict On
Option Explicit On 

Public Class frmMoonPhase

    '---Const Variables ---
    Const m_iTOP As Integer = 51

    '---Other Variables ---
    Private m_iCurrentColourIndex As Integer = -1 ' (Not to be confused with Global)
    ''' <summary>
    ''' Starts True so that setting cboMonth.SelectedIndex in Load does not run ShowPhases before
    ''' txtYear holds a year. Load clears it once both values are in place. The month buttons also
    ''' set it around a December/January wrap.
    ''' </summary>
    Private m_bSuppress As Boolean = True
    ''' <summary>
    ''' Recomputed by txtYear_TextChanged on every edit. CheckYear, ChangeYear, ShowPhases and Paint
    ''' all read it before doing any work.
    ''' </summary>
    Private m_bYearError As Boolean = False
    ''' <summary>
    ''' Lets the 1700–2300 caution message appear once. It is shown again only after a year inside
    ''' that range has been checked.
    ''' </summary>
    Private m_bWarningMsgShown As Boolean = False
    ''' <summary>
    ''' Up to three phases (indices 0 to 2) for the month before the shown one. Paint looks only at
    ''' the last filled entry, because at most six leading days of that month appear in the grid.
    ''' </summary>
    Private m_audtPrevPhases(2) As clsEphemeris.Phase
    ''' <summary>
    ''' Phases for the shown month. Paint walks them in array order while the dates advance, so the
    ''' entries are expected in ascending date order.
    ''' </summary>
    Private m_audtCurrPhases(2) As clsEphemeris.Phase
    ''' <summary>
    ''' Phases for the month after the shown one. Paint checks only entry 0, so at most one marker
    ''' appears among the trailing days.
    ''' </summary>
    Private m_audtNextPhases(2) As clsEphemeris.Phase
    ''' <summary>
    ''' Number of filled entries returned by GetNewFullMoon. Paint reads index count - 1, so it must
    ''' be at least 1 for the leading days to be checked. A count of 3 whose last entry is full is
    ''' drawn as "Blue".
    ''' </summary>
    Private m_iPrevPhaseCount As Integer
    Private m_iCurrPhaseCount As Integer
    Private m_iNextPhaseCount As Integer
    ''' <summary>
    ''' The 1st of the month whose phases ShowPhases gathered. Paint draws this month.
    ''' </summary>
    Private m_dtShown As Date

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Form "

    ''' <summary>
    ''' Order matters here. The month is set while m_bSuppress is still True, then the year text is
    ''' set, and only after that are suppression cleared and ShowPhases called.
    ''' </summary>
    Private Sub frmMoonPhase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '---Set Title ---
        Me.Text = "Sol-Luna"

        '---Set Heights ---
        Dim iHeight As Integer = cboMonth.Height
        ' Matching the combo height keeps the highlight frames drawn in Paint the same height
        ' across all six controls.
        butMonthPrev.Height = iHeight
        butMonthNext.Height = iHeight
        butYearPrev.Height = iHeight
        butYearNext.Height = iHeight
        txtYear.Height = iHeight

        '---Set Initial Values ---
        cboMonth.SelectedIndex = Date.Today.Month - 1
        ' Setting the text raises TextChanged, which sets m_bYearError before ShowPhases reads it.
        txtYear.Text = Date.Today.Year.ToString
        m_bSuppress = False

        '---Show Moon Phases ---
        ShowPhases()

    End Sub

    ''' <summary>
    ''' Colours are reapplied only when the global scheme changed since this form was last active.
    ''' The help context is reset on every activation.
    ''' </summary>
    Private Sub frmMoonPhase_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If m_iCurrentColourIndex <> g_iColourSelectionIndex Then

            'NOTE: (This statement is also required here because the global colour index may be changed by other form)
            m_iCurrentColourIndex = g_iColourSelectionIndex

            '---Set colours ---
            SetColours(Me)

        End If

        '---Set Help Context ---
        HelpEx.SetHelp(g_cHELP_FNAME & g_cHELP_MOONPHASE)

    End Sub

    ''' <summary>
    ''' Draws three things in order: the heading underline, the control highlight frames, and the
    ''' 7-column by 6-row calendar.
    ''' </summary>
    Private Sub frmMoonPhase_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

#Region " Draw line under heading "
        Dim clrPen As New Pen(g_clrColourForeGround)
        e.Graphics.DrawLine(clrPen, lblHeading.Left, lblHeading.Top + lblHeading.Height, lblHeading.Left + lblHeading.Width, lblHeading.Top + lblHeading.Height)
#End Region

#Region " Hilight selection "
        clrPen = New Pen(g_clrColourButton)
        ' Frames are drawn only for a non-default colour scheme. Choose is 1-based and returns
        ' Object, which is why CType is needed under Option Strict.
        If (g_iColourSelectionIndex <> g_iCOLOUR_DEFAULT) Then
            Dim iControlIndex As Integer
            For iControlIndex = 1 To 6
                Dim ctl As Control = CType(Choose(iControlIndex, butMonthPrev, cboMonth, butMonthNext, butYearPrev, txtYear, butYearNext), Control)
                e.Graphics.DrawRectangle(clrPen, ctl.Left - 1, ctl.Top - 1, ctl.Width + 1, ctl.Height + 1)
            Next
        End If
#End Region

#Region " Draw calendar "

        ' While the year is invalid the calendar is not drawn. The region that CheckYear
        ' invalidates is therefore left blank.
        If (m_bYearError = False) Then

            '---Dimensions ---
            Dim iTop As Integer = m_iTOP
            ' Centres a grid of 7 boxes of 33 pixels plus one border pixel (232 pixels). A form
            ' 240 wide gives CInt(8 / 2) = 4. CInt rounds halves to even, so 241 wide gives
            ' CInt(4.5) = 4.
            Dim iLeft As Integer = CInt((Me.Width - (33 * 7 + 1)) / 2)
            Const BOXWIDTH As Integer = (33)

            '---Draw calendar headings ---
            Dim cLabel As String
            Dim fntLabel As New Font("Microsoft Sans Serif", 9, FontStyle.Regular)
            Dim clrBrush As New SolidBrush(g_clrColourForeGround)
            Dim iCount As Integer
            Dim iCount2 As Integer
            Dim fSize As SizeF
            Dim g As Graphics = e.Graphics
            Dim iXPos As Integer
            Dim iYPos As Integer
            With g
                For iCount = 0 To 6
                    cLabel = CStr(Choose(iCount + 1, "Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat"))
                    fSize = .MeasureString(cLabel, fntLabel)
                    iXPos = iLeft + iCount * BOXWIDTH
                    ' Centres each weekday label in its column. For a label measuring 25 pixels
                    ' the offset is (33 - 25) / 2 = 4.
                    .DrawString(cLabel, fntLabel, clrBrush, iXPos + (BOXWIDTH - fSize.Width) / 2, iTop)
                Next
            End With

            '---Define calendar variables ---
            iTop = iTop + 15
            Const MOONHEIGHT As Integer = 33
            Dim iBottom As Integer = iTop + (6 * BOXWIDTH)
            ' The grid is the month that the phases were gathered for, not a year typed since.
            Dim dtStart As Date = m_dtShown
            ' DayOfWeek counts Sunday as 0, so subtracting it moves back to the Sunday on or
            ' before the 1st. A 1st falling on Wednesday (3) starts the grid 3 days earlier. Six
            ' weeks (42 cells) always cover the at most 6 leading days plus 31 month days.
            If dtStart.DayOfWeek <> DayOfWeek.Sunday Then
                dtStart = dtStart.AddDays(-dtStart.DayOfWeek)
            End If
            ' dtMin is the 1st and dtMax the last day of the shown month. For February, 1 March
            ' minus one day gives the 28th or 29th.
            Dim dtMin As Date = m_dtShown
            Dim dtMax As Date = dtMin.AddMonths(1)
            dtMax = dtMax.AddDays(-1)
            ' These flags record which part of the grid the previous cell was in, so the small
            ' font and brush are rebuilt only when that changes. The bEnd flags stop the
            ' neighbouring-month phase checks once their date has been passed or drawn.
            Dim bIsCurrMonth As Boolean = False
            Dim bIsPrevMonth As Boolean = False
            Dim bIsNextMonth As Boolean = False
            Dim bEndPrevMonth As Boolean = False
            Dim bEndNextMonth As Boolean = False
            Dim oEphemeris As New clsEphemeris
            ' Index of the next unmatched entry in m_audtCurrPhases.
            Dim iCurrIndex As Integer = 0
            ' Nothing is 1 January of year 1. Its month or year differs from the first cell's,
            ' which forces the first SetMoonPhaseMonthYear call.
            Dim dtLastSetDate As Date = Nothing
            Dim bPrintPhase As Boolean = False
            Dim cImage As String = Nothing

            '---Draw calendar ---
            Dim iPhaseAngle As Integer
            For iCount = 0 To 5
                iYPos = iTop + iCount * BOXWIDTH + 1
                For iCount2 = 0 To 6
                    iXPos = iLeft + iCount2 * BOXWIDTH + 1
                    ' The ephemeris is reset only when the walk crosses into a new month, at most
                    ' three times per paint. GetMoonPhase then takes just the day number within
                    ' that month.
                    If (dtLastSetDate.Month <> dtStart.Month) Or (dtLastSetDate.Year <> dtStart.Year) Then
                        oEphemeris.SetMoonPhaseMonthYear = dtStart
                        dtLastSetDate = dtStart
                    End If
                    ' Each image covers 12 degrees centred on the number in its name. An angle of
                    ' 100 falls in 91–102 and gives m096.gif. Both 0–6 and 355–360 wrap to
                    ' m000.gif.
                    iPhaseAngle = oEphemeris.GetMoonPhase(dtStart.Day)
                    Select Case iPhaseAngle
                        Case 0 To 6, 355 To 360
                            cImage = "m000.gif"
                        Case 7 To 18
                            cImage = "m012.gif"
                        Case 19 To 30
                            cImage = "m024.gif"
                        Case 31 To 42
                            cImage = "m036.gif"
                        Case 43 To 54
                            cImage = "m048.gif"
                        Case 55 To 66
                            cImage = "m060.gif"
                        Case 67 To 78
                            cImage = "m072.gif"
                        Case 79 To 90
                            cImage = "m084.gif"
                        Case 91 To 102
                            cImage = "m096.gif"
                        Case 103 To 114
                            cImage = "m108.gif"
                        Case 115 To 126
                            cImage = "m120.gif"
                        Case 127 To 138
                            cImage = "m132.gif"
                        Case 139 To 150
                            cImage = "m144.gif"
                        Case 151 To 162
                            cImage = "m156.gif"
                        Case 163 To 174
                            cImage = "m168.gif"
                        Case 175 To 186
                            cImage = "m180.gif"
                        Case 187 To 198
                            cImage = "m192.gif"
                        Case 199 To 210
                            cImage = "m204.gif"
                        Case 211 To 222
                            cImage = "m216.gif"
                        Case 223 To 234
                            cImage = "m228.gif"
                        Case 235 To 246
                            cImage = "m240.gif"
                        Case 247 To 258
                            cImage = "m252.gif"
                        Case 259 To 270
                            cImage = "m264.gif"
                        Case 271 To 282
                            cImage = "m276.gif"
                        Case 283 To 294
                            cImage = "m288.gif"
                        Case 295 To 306
                            cImage = "m300.gif"
                        Case 307 To 318
                            cImage = "m312.gif"
                        Case 319 To 330
                            cImage = "m324.gif"
                        Case 331 To 342
                            cImage = "m336.gif"
                        Case 343 To 354
                            cImage = "m348.gif"
                    End Select
                    ' The image is an embedded resource named with the application name, a dot and
                    ' the file name. Using disposes the stream and bitmap after each cell is drawn
                    ' at the cell's top-left corner.
                    Using oStream As IO.Stream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(g_cApp_Name & "." & cImage), bitImage As New Bitmap(oStream)
                        g.DrawImage(bitImage, iXPos, iYPos)
                    End Using
                    ' Days outside the shown month are drawn in the button colour and days inside
                    ' it in white, all at 7 points. A new font and brush are created only when a
                    ' flag is False, which means the section changed or a marker just cleared the
                    ' flag.
                    Select Case dtStart
                        Case Is < dtMin

                            If bIsPrevMonth = False Then

                                fntLabel = New Font("Microsoft Sans Serif", 7, FontStyle.Regular)
                                clrBrush = New SolidBrush(g_clrColourButton)
                                bIsPrevMonth = True
                                bIsCurrMonth = False
                                bIsNextMonth = False

                            End If

                        Case Is > dtMax

                            If bIsNextMonth = False Then

                                fntLabel = New Font("Microsoft Sans Serif", 7, FontStyle.Regular)
                                clrBrush = New SolidBrush(g_clrColourButton)
                                bIsPrevMonth = False
                                bIsCurrMonth = False
                                bIsNextMonth = True

                            End If

                        Case Else

                            If bIsCurrMonth = False Then

                                fntLabel = New Font("Microsoft Sans Serif", 7, FontStyle.Regular)
                                clrBrush = New SolidBrush(Color.White)
                                bIsPrevMonth = False
                                bIsCurrMonth = True
                                bIsNextMonth = False

                            End If

                    End Select
                    g.DrawString(dtStart.Day.ToString, fntLabel, clrBrush, iXPos + 1, iYPos)
                    Dim cPhase As String
                    ' Only the previous month's last phase can land in the at most six leading
                    ' days. Once its date is behind the current cell, or it has been drawn, it is
                    ' not checked again.
                    If bIsPrevMonth Then
                        If bEndPrevMonth = False Then
                            If m_audtPrevPhases(m_iPrevPhaseCount - 1).dtDate < dtStart Then
                                bEndPrevMonth = True
                            ElseIf m_audtPrevPhases(m_iPrevPhaseCount - 1).dtDate = dtStart Then
                                ' A list of three entries ending in a full moon means the month
                                ' held two full moons. That second one is labelled "Blue".
                                If m_audtPrevPhases(m_iPrevPhaseCount - 1).iPhase = clsEphemeris.NewFull.iFull Then
                                    If m_iPrevPhaseCount = 3 Then
                                        'Blue moon
                                        cPhase = "Blue"
                                        clrBrush = New SolidBrush(Color.Blue)
                                        clrPen = New Pen(Color.DeepSkyBlue)
                                    Else
                                        'Full moon
                                        cPhase = "Full"
                                        clrBrush = New SolidBrush(Color.Black)
                                        clrPen = New Pen(Color.Yellow)
                                    End If
                                Else
                                    'New moon
                                    cPhase = "New"
                                    clrBrush = New SolidBrush(Color.White)
                                    clrPen = New Pen(Color.LightGreen)
                                End If
                                ' Clearing the section flag makes the next cell rebuild its
                                ' day-number font and brush, which this marker has just replaced.
                                bIsPrevMonth = False
                                bEndPrevMonth = True
                                bPrintPhase = True
                            End If
                        End If
                    ElseIf bIsCurrMonth Then
                        ' Entries are consumed in order. The index advances only when a cell's
                        ' date equals the entry's date.
                        If iCurrIndex < m_iCurrPhaseCount Then
                            If m_audtCurrPhases(iCurrIndex).dtDate = dtStart Then
                                If m_audtCurrPhases(iCurrIndex).iPhase = clsEphemeris.NewFull.iFull Then
                                    ' The third entry being full means two full moons in the
                                    ' month, so it is labelled "Blue".
                                    If iCurrIndex = 2 Then
                                        'Blue moon
                                        cPhase = "Blue"
                                        clrBrush = New SolidBrush(Color.Blue)
                                        clrPen = New Pen(Color.DeepSkyBlue)
                                    Else
                                        'Full moon
                                        cPhase = "Full"
                                        clrBrush = New SolidBrush(Color.Black)
                                        clrPen = New Pen(Color.Yellow)
                                    End If
                                Else
                                    'New moon
                                    cPhase = "New"
                                    clrBrush = New SolidBrush(Color.White)
                                    clrPen = New Pen(Color.LightGreen)
                                End If
                                bPrintPhase = True
                                iCurrIndex += 1
                                ' Cleared for the same reason as the previous-month marker: the
                                ' next cell must rebuild its font and brush.
                                bIsCurrMonth = False
                            End If
                        End If
                    ElseIf bIsNextMonth Then
                        If bEndNextMonth = False Then
                            ' Only the first phase of the next month is matched. A first entry
                            ' dated before the current cell ends the search for the rest of the
                            ' grid.
                            If m_audtNextPhases(0).dtDate < dtStart Then
                                bEndNextMonth = True
                            ElseIf m_audtNextPhases(0).dtDate = dtStart Then
                                If m_audtNextPhases(0).iPhase = clsEphemeris.NewFull.iFull Then
                                    'Full moon
                                    cPhase = "Full"
                                    clrBrush = New SolidBrush(Color.Black)
                                    clrPen = New Pen(Color.Yellow)
                                Else
                                    'New moon
                                    cPhase = "New"
                                    clrBrush = New SolidBrush(Color.White)
                                    clrPen = New Pen(Color.LightGreen)
                                End If
                                bIsNextMonth = False
                                bEndNextMonth = True
                                bPrintPhase = True
                            End If
                        End If
                    End If

                    ' The phase name is centred in the 33 by 33 box. Two nested rectangles form a
                    ' 2-pixel frame: the outer one spans iXPos - 1 to iXPos + 32, and the inner
                    ' one iXPos to iXPos + 31.
                    If bPrintPhase Then

                        '---Draw new moon/full moon marking ---
                        fntLabel = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
                        fSize = g.MeasureString(cPhase, fntLabel)
                        g.DrawString(cPhase, fntLabel, clrBrush, iXPos + (BOXWIDTH - fSize.Width) / 2, iYPos + (MOONHEIGHT - fSize.Height) / 2)
                        g.DrawRectangle(clrPen, iXPos - 1, iYPos - 1, BOXWIDTH, MOONHEIGHT)
                        g.DrawRectangle(clrPen, iXPos, iYPos, BOXWIDTH - 2, MOONHEIGHT - 2)

                    End If

                    ' Today's frame reuses the outer rectangle, so on a phase day it recolours
                    ' only the outer ring of the phase frame.
                    If (dtStart = Date.Today) Then

                        '---Show current date ---
                        clrPen = New Pen(Color.Tomato)
                        g.DrawRectangle(clrPen, iXPos - 1, iYPos - 1, BOXWIDTH, MOONHEIGHT)
                        ' "Today" is written only when no phase label took the box. Clearing the
                        ' flags then makes the next cell rebuild its font and brush.
                        If bPrintPhase = False Then
                            cLabel = "Today"
                            fntLabel = New Font("Microsoft Sans Serif", 7, FontStyle.Bold)
                            clrBrush = New SolidBrush(Color.OrangeRed)
                            fSize = g.MeasureString(cLabel, fntLabel)
                            g.DrawString(cLabel, fntLabel, clrBrush, iXPos + (BOXWIDTH - fSize.Width) / 2, iYPos + (MOONHEIGHT - fSize.Height) / 2)
                            bIsPrevMonth = False
                            bIsCurrMonth = False
                            bIsNextMonth = False
                        End If

                    End If

                    ' Reset per cell so that a marker is drawn only on the cell that matched.
                    bPrintPhase = False

                    dtStart = dtStart.AddDays(1)

                Next
            Next

            oEphemeris = Nothing
            g = Nothing

        End If

#End Region

    End Sub

#End Region

#Region " Controls "

#Region " Buttons "

    ''' <summary>
    ''' CheckYear runs first so an invalid year shows its message and blocks the move. Going back
    ''' from January suppresses the combo event while December is selected, so ShowPhases is not run
    ''' with the old year. ChangeYear(-1) then moves the year back and calls ShowPhases once. Other
    ''' months trigger ShowPhases through SelectedIndexChanged.
    ''' </summary>
    Private Sub butMonthPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMonthPrev.Click

        CheckYear()

        If (m_bYearError = False) Then
            Dim iValue As Integer = cboMonth.SelectedIndex - 1
            If iValue < 0 Then
                iValue = 11
                m_bSuppress = True
                cboMonth.SelectedIndex = iValue
                m_bSuppress = False
                ChangeYear(-1)
            Else
                cboMonth.SelectedIndex = iValue
            End If

        End If

    End Sub

    ''' <summary>
    ''' Mirrors the previous-month button. Going forward from December selects January under
    ''' suppression, then ChangeYear(1) moves the year forward and shows the phases once.
    ''' </summary>
    Private Sub butMonthNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMonthNext.Click

        CheckYear()

        If (m_bYearError = False) Then
            Dim iValue As Integer = cboMonth.SelectedIndex + 1
            If iValue > 11 Then
                iValue = 0
                m_bSuppress = True
                cboMonth.SelectedIndex = iValue
                m_bSuppress = False
                ChangeYear(1)
            Else
                cboMonth.SelectedIndex = iValue
            End If
        End If

    End Sub

    ''' <summary>
    ''' ChangeYear validates the year itself, so these buttons call it directly.
    ''' </summary>
    Private Sub butYearPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butYearPrev.Click

        ChangeYear(-1)

    End Sub

    Private Sub butYearNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butYearNext.Click

        ChangeYear(1)

    End Sub

#End Region

    ''' <summary>
    ''' Suppressed during Load and during month wraps, where ShowPhases is called later with the
    ''' final month and year.
    ''' </summary>
    Private Sub cboMonth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMonth.SelectedIndexChanged

        If m_bSuppress = False Then
            ShowPhases()
        End If

    End Sub

    Private Sub txtYear_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYear.TextChanged

        ' While this flag is set, Paint skips the calendar and the navigation buttons refuse to
        ' move. Only whole positive years below 9999 pass, since the month after December 9999 is
        ' beyond the last Date.
        Dim iYear As Integer
        ' NumberStyles.None rejects signs, spaces and separators. "2024" passes, while "-5", "
        ' 2024" and "2,024" set the error flag.
        m_bYearError = Not (Integer.TryParse(txtYear.Text, Globalization.NumberStyles.None, Nothing, iYear) AndAlso iYear > 0 AndAlso iYear < 9999)

    End Sub

    Private Sub txtYear_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYear.GotFocus

        ' The input panel is turned on only while the year box has focus. The other handlers turn
        ' it off.
        inpSIP.Enabled = True

    End Sub

    ''' <summary>
    ''' While m_bSuppress is set, as during mnuRefresh, nothing happens here, so the year is not
    ''' checked twice.
    ''' </summary>
    Private Sub txtYear_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYear.LostFocus

        If (m_bSuppress = False) Then

            '---Turn SIP off (So that user can see menu) ---
            inpSIP.Enabled = False

            '---Check year ---
            CheckYear()

        End If

    End Sub

#End Region

#Region " Menu "

    ''' <summary>
    ''' Suppression covers turning off the input panel and the year check, so txtYear_LostFocus does
    ''' not repeat the check. The phases are rebuilt only for a valid year.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click

        m_bSuppress = True

        '---Turn SIP off (So that user can see menu) ---
        inpSIP.Enabled = False

        '---Check year ---
        CheckYear()

        m_bSuppress = False
        If Not m_bYearError Then
            ShowPhases()
        End If

    End Sub

    Private Sub mnuCalcs_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCalcs.Popup

        '---Turn SIP off (So that user can see menu) ---
        inpSIP.Enabled = False

    End Sub

    Private Sub mnuCalcs_RiseSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalcs_RiseSet.Click

        GoToForm(g_iFUNC_RISESET)

    End Sub

    Private Sub mnuCalcs_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalcs_About.Click

        GoToForm(g_iFORM_ABOUT)

    End Sub

    Private Sub mnuCalcs_Home_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalcs_Home.Click

        GoToForm(g_iFORM_MAIN)

    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' On an invalid year this shows the error and repaints only the area below the heading, where
    ''' Paint now skips the calendar. Otherwise CInt is reached only after TextChanged accepted a
    ''' whole number from 1 to 9998. Years outside 1700–2300 get one caution message until an
    ''' in-range year is checked.
    ''' </summary>
    Private Sub CheckYear()

        If (m_bYearError = True) Then
            MessageBox.Show("Year must be a positive numeric value.", "Sol-Luna", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Dim r As New Rectangle(0, m_iTOP, Me.Width, Me.Height - m_iTOP)
            Me.Invalidate(r)
        Else
            Dim iYear As Integer = CInt(txtYear.Text)
            If (iYear < 1700) Or (iYear > 2300) Then
                If (m_bWarningMsgShown = False) Then
                    MessageBox.Show("Use dates before 1700 or beyond 2300 with caution.", "Sol-Luna", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    m_bWarningMsgShown = True
                End If
            Else
                m_bWarningMsgShown = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds iValue to a validated year. Setting the text reruns TextChanged, so stepping 9998
    ''' forward to 9999 or 1 back to 0 sets m_bYearError. ShowPhases then only calls CheckYear to
    ''' show the error.
    ''' </summary>
    Private Sub ChangeYear(ByVal iValue As Integer)

        CheckYear()
        If (m_bYearError = True) Then
            Exit Sub
        End If

        Dim iYear As Integer = CInt(txtYear.Text) + iValue
        txtYear.Text = iYear.ToString
        ShowPhases()

    End Sub

    ''' <summary>
    ''' Builds the 1st of the chosen month from the combo text and the year text, parsed by CDate.
    ''' It stores that date in m_dtShown, fills the current, previous and next phase arrays, then
    ''' invalidates so Paint draws them. For March 2024 the three calls cover March, February and
    ''' April. On an invalid year it only reports the error through CheckYear.
    ''' </summary>
    Private Sub ShowPhases()

        '---Turn SIP off (So that user can see everything) ---
        inpSIP.Enabled = False

        If (m_bYearError = False) Then
            If (m_bSuppress = False) Then
                Dim oEphemeris As New clsEphemeris
                Dim dtCurr As Date = CDate("1-" & cboMonth.Text & "-" & txtYear.Text)
                m_dtShown = dtCurr
                m_iCurrPhaseCount = oEphemeris.GetNewFullMoon(dtCurr, m_audtCurrPhases)
                dtCurr = dtCurr.AddMonths(-1)
                m_iPrevPhaseCount = oEphemeris.GetNewFullMoon(dtCurr, m_audtPrevPhases)
                ' dtCurr is already one month back, so adding two months reaches the month after
                ' the shown one.
                dtCurr = dtCurr.AddMonths(2)
                m_iNextPhaseCount = oEphemeris.GetNewFullMoon(dtCurr, m_audtNextPhases)
                oEphemeris = Nothing
                ' The whole form is invalidated, so the heading line and highlight frames are
                ' redrawn along with the grid.
                Me.Invalidate()
            End If
        Else
            CheckYear()
        End If

    End Sub

#End Region

End Class
