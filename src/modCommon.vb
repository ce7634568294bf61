Option Compare Text
Option Explicit On
Option Strict On

Imports System.IO

Imports OpenNETCF.Win32
Imports HelpEx

Module modCommon
	'Version name for this application.  Update for next versions of apps
	'GENERAL application constants- show up on about page
	Public Const g_cAPP_TITLE As String = "Sol-Luna"
	''' <summary>
	''' Also forms the trial file name used by GetID and SetID.
	''' </summary>
	Public Const g_iPRODUCT_CODE As Int32 = 1522	'Unique id for this registration

	'RESISTRATION CONSTANTS
	Public Const g_iTRIAL_DAYS As Int32 = 7
	Public Const g_cHELP_FNAME As String = "\Windows\SolLunaPPCHelp.htm"
	Public Const g_cHELP_MAIN As String = "#Main_Contents"
	Public Const g_cHELP_RISESET As String = "#SunMoonRiseSet"
	Public Const g_cHELP_MOONPHASE As String = "#MoonPhase"

	'COLOURS CONSTANTS
	Public Const g_iCOLOUR_NONE As Int32 = -1 'Currently not defined (ie: when in setup page)
    Public Const g_iCOLOUR_DEFAULT As Int32 = 0
	Public Const g_iCOLOUR_WHITEBLACK As Int32 = 1
	Public Const g_iCOLOUR_REDBLACK As Int32 = 2
    Public Const g_iCOLOUR_GREENBLACK As Int32 = 3

    'Preset colours
    Public g_clrColourBackGround As Color
    Public g_clrColourForeGround As Color
    Public g_clrColourButton As Color

    Public Const g_cREGKEY As String = "Software\Obvomex\SolLuna"
    Public Const g_cREG_COLOURS As String = "Colours"
    Public Const g_cREG_PRK As String = "PRK"
    Public Const g_cREG_LAT As String = "Lat"
    Public Const g_cREG_LON As String = "Lon"
    Public Const g_cREG_GMT As String = "GMT"
    Public Const g_cREG_DST As String = "DST"
    Public Const g_cREG_TZ As String = "TimeZone"

    'WHAT SCREEN WE ARE DOING
    Public Const g_iFORM_NONE As Int32 = -1
    Public Const g_iFUNC_RISESET As Int32 = 1
	Public Const g_iFUNC_MOONPHASE As Int32 = 2
    Public Const g_iFORM_ABOUT As Int32 = 3
    Public Const g_iFORM_MAIN As Int32 = 4      'When both functions are hidden

    Private m_frmRiseSet As Form
    Private m_frmMoonPhase As Form
    Public g_frmAbout As Form
    Public g_bAppRegistered As Boolean = False

    'Variables to make form functionality easier
    Public g_cApp_Name As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name

    '******************COMMON COLOURS ROUTINES***********************
    'Default application background colours
    Private m_clrDEFAULT_BACKCOLOUR As Color = Color.Ivory
    Private m_clrDEFAULT_FORECOLOUR As Color = Color.Black
    Private m_clrDEFAULT_BUTTON As Color = SystemColors.Control
    'Black and white
    Private m_clrWHITEBLACK_BACKCOLOUR As Color = Color.Black
    Private m_clrWHITEBLACK_FORECOLOUR As Color = Color.White
    Private m_clrWHITEBLACK_BUTTON As Color = Color.FromArgb(96, 96, 96)
    'Red and Black
    Private m_clrREDBLACK_BACKCOLOUR As Color = Color.Black
    Private m_clrREDBLACK_FORECOLOUR As Color = Color.Red
    Private m_clrREDBLACK_BUTTON As Color = Color.FromArgb(96, 0, 0)
    'Green and Black
    Private m_clrGREENBLACK_BACKCOLOUR As Color = Color.Black
    Private m_clrGREENBLACK_FORECOLOUR As Color = Color.Green
    Private m_clrGREENBLACK_BUTTON As Color = Color.FromArgb(0, 64, 0)

    Public g_iColourSelectionIndex As Int32 = g_iCOLOUR_DEFAULT
    Public g_bScreenChanging As Boolean = False


    '*********************************************************************
    'FUNCTION: GoToform
    'PURPOSE: Checks and does all work for switching between forms in app
    '*********************************************************************
    Public Sub GoToForm(ByVal iNewForm As Int32)

        'No change so do not waste time
        If iNewForm = g_iFORM_NONE Then Exit Sub

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' True only while the switch below runs.
        g_bScreenChanging = True

        Select Case iNewForm
            Case g_iFUNC_RISESET    'User selected sun and moon rise set function
                ' Forms are created once and then reused, so their state survives a switch. A form
                ' closed with its close box is disposed, so a new one takes its place.
                If IsNothing(m_frmRiseSet) OrElse m_frmRiseSet.IsDisposed Then m_frmRiseSet = New frmRiseSet
                m_frmRiseSet.Show()
            Case g_iFUNC_MOONPHASE  'User selected moon phase function
                If IsNothing(m_frmMoonPhase) OrElse m_frmMoonPhase.IsDisposed Then m_frmMoonPhase = New frmMoonPhase
                m_frmMoonPhase.Show()
            Case g_iFORM_ABOUT  'User wishes to see about screen
                If IsNothing(g_frmAbout) Then g_frmAbout = New frmAbout
                g_frmAbout.Show()
            Case g_iFORM_MAIN   'User wishes to hide both functions
                ' Hides the forms instead of closing them, so the next GoToForm shows the same
                ' instances again.
                If Not (IsNothing(m_frmRiseSet)) Then m_frmRiseSet.Visible = False
                If Not (IsNothing(m_frmMoonPhase)) Then m_frmMoonPhase.Visible = False
        End Select

        g_bScreenChanging = False
        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

#Region "COMMON COLOUR ROUTINES"
    '***********************************************
    'NAME: SetColours
    'PURPOSE: To set colour scheme for app
    'INPUT: frmCurrent (form current in use)
    '***********************************************
    Public Sub SetColours(ByVal frmCurrent As Form)
        'Setup preset colour schemes
        Select Case g_iColourSelectionIndex
            Case g_iCOLOUR_DEFAULT
                g_clrColourBackGround = m_clrDEFAULT_BACKCOLOUR
                g_clrColourForeGround = m_clrDEFAULT_FORECOLOUR
                g_clrColourButton = m_clrDEFAULT_BUTTON
            Case g_iCOLOUR_WHITEBLACK
                g_clrColourBackGround = m_clrWHITEBLACK_BACKCOLOUR
                g_clrColourForeGround = m_clrWHITEBLACK_FORECOLOUR
                g_clrColourButton = m_clrWHITEBLACK_BUTTON
            Case g_iCOLOUR_REDBLACK
                g_clrColourBackGround = m_clrREDBLACK_BACKCOLOUR
                g_clrColourForeGround = m_clrREDBLACK_FORECOLOUR
                g_clrColourButton = m_clrREDBLACK_BUTTON
            Case g_iCOLOUR_GREENBLACK
                g_clrColourBackGround = m_clrGREENBLACK_BACKCOLOUR
                g_clrColourForeGround = m_clrGREENBLACK_FORECOLOUR
                g_clrColourButton = m_clrGREENBLACK_BUTTON
        End Select

        frmCurrent.BackColor = g_clrColourBackGround

        Dim ctlCurrentCtrl As Control
        Dim ctlSubCtrl As Control

        For Each ctlCurrentCtrl In frmCurrent.Controls
            ctlCurrentCtrl.ForeColor = g_clrColourForeGround
            If TypeOf (ctlCurrentCtrl) Is Button Then
                ctlCurrentCtrl.BackColor = g_clrColourButton
            Else
                ctlCurrentCtrl.BackColor = g_clrColourBackGround
            End If

            'Check for sub controls
            If TypeOf (ctlCurrentCtrl) Is Panel Then
                For Each ctlSubCtrl In ctlCurrentCtrl.Controls
                    ctlSubCtrl.ForeColor = g_clrColourForeGround
                    If TypeOf (ctlSubCtrl) Is Button Then
                        ctlSubCtrl.BackColor = g_clrColourButton
                    Else
                        ctlSubCtrl.BackColor = g_clrColourBackGround
                    End If
                Next ctlSubCtrl
            End If

        Next ctlCurrentCtrl

    End Sub

#End Region
    '***********************************************
    'FUNC: CheckCoordEntry
    'PURPOSE: Checks lat/lon data entered by user
    'INPUT: cLatLon (string signifying which coord we are updating)
    '           cDegMin (string signifying whether user entering degrees or minutes)
    '           cValue (what data user has entered)
    'OUTPUT: String (either Null or error message)
    '***********************************************
    Public Function CheckCoordEntry(ByVal cLatLon As String, ByVal cDegMin As String, ByVal cValue As String) As String

        Dim cErrMessage As String = ""

        Try
            ' Err.Raise throws at once, so only the first failed rule is reported. An empty return
            ' means the entry passed every check.
            If Not IsNumeric(cValue) Then
                Err.Raise(100, , "Entry must be numeric.")
            End If
            Dim dAngle As Double = CDbl(cValue)
            If (dAngle < 0) Then Err.Raise(100, , "Entry must be a positive value.")
            ' Option Compare Text makes these matches, and the Deg/Min cases, case-insensitive.
            ' Any other coordinate name gets only the numeric and sign checks.
            If (cLatLon = g_cREG_LAT) Then
                Select Case cDegMin
                    Case "Deg"
                        If (dAngle > 82) Then Err.Raise(100, , "Value must be between 0 and 82.")
                    Case "Min"
                        ' Minutes must stay below 60, so 59.999 passes and 60 fails.
                        If (dAngle >= 60) Then Err.Raise(100, , "Value must be between 0 and 59.999.")
                End Select
            ElseIf (cLatLon = g_cREG_LON) Then
                Select Case cDegMin
                    Case "Deg"
                        If (dAngle > 180) Then Err.Raise(100, , "Value must be between 0 and 180.")
                    Case "Min"
                        If (dAngle >= 60) Then Err.Raise(100, , "Value must be between 0 and 59.999.")
                End Select
            End If

        Catch ex As Exception
            cErrMessage = ex.Message
        End Try

        CheckCoordEntry = cErrMessage

    End Function


    '*********************************************
    'FUNCTION: CalcJD
    'PURPOSE: To calculate the Julian day number for a date
    '********************************************
    Public Function CalcJD(ByVal dtDate As Date) As Double

        Dim A As Int32
            Dim B As Int32

            Dim iYear As Int32 = dtDate.Year
            Dim iMonth As Int32 = dtDate.Month
            Dim iDay As Int32 = dtDate.Day

            ' January and February count as months 13 and 14 of the previous year, so the leap day
            ' falls at the end of the counted year.
            If (iMonth <= 2) Then
                iYear -= 1
                iMonth += 12
            End If

            ' Fix truncates toward zero, so A is the century number; B is the Gregorian leap-year
            ' correction. For year 1999, A = 19 and B = 2 - 19 + 4 = -13.
            A = CInt(Fix((iYear / 100)))
            B = CInt(Fix(2 - A + Fix(A / 4)))

            'Calculate 0.0 day of year JDAY
            CalcJD = Fix(365.25 * (iYear + 4716)) + Fix(30.6001 * (iMonth + 1)) + _
                    (iDay + B - 1524)

    End Function


    '*********************************************
    'FUNCTION: GetID
    'PURPOSE: To get and check for existence of id and registration
    '              (returns date app first opened for trial purposes)
    '********************************************
   Public Function GetID() As Double

        Dim dRetVal As Double = 0
        Dim cRegFile As String = "\Windows\" & g_iPRODUCT_CODE.ToString & ".dat"

        'Read in id from file
        Dim fReader As StreamReader
        Dim cID As String
        Dim fiFile As New FileInfo(cRegFile)

        If (fiFile.Exists) Then
            'Make sure it is completely valid
            fReader = New StreamReader(cRegFile)
            cID = fReader.ReadLine

            ' A missing, empty or non-numeric first line leaves the result at 0 rather than
            ' raising.
            If IsNumeric(cID) Then
                dRetVal = CDbl(cID)
            End If

            fReader.Close()

        Else
            'If not, start the trial from today
            dRetVal = SetID(Date.Today)

            'Finally see if we have ever run this app before
            Dim rRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(g_cREGKEY, False)
            ' The registry key is created only when the file is absent and the key does not exist
            ' yet. An existing key is left untouched.
            If (rRegKey Is Nothing) Then rRegKey = Registry.CurrentUser.CreateSubKey(g_cREGKEY)
            rRegKey.Close()

        End If

        Return dRetVal

    End Function

    '*********************************************
    'FUNCTION: SetID
    'PURPOSE: To set id for app (start of trial)
    '*********************************************
    Public Function SetID(ByVal dtDate As Date) As Double

        ' Must build the same file name as GetID, or the trial start is written to one file and
        ' read from another.
        Dim cRegFile As String = "\Windows\" & g_iPRODUCT_CODE.ToString & ".dat"

        Dim dID As Double = CalcJD(dtDate)

        'Write out data
        Dim fWriter As New StreamWriter(cRegFile)
		' The value is a whole day number written as plain text, so GetID can read it back with
		' ReadLine and CDbl without a decimal separator.
		fWriter.Write(dID)
		fWriter.Close()

		Return dID

    End Function

End Module
