Option Compare Text

Imports OpenNETCF.Win32
Imports HelpEx

Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmMain)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Data Members "

    Private Enum DisplayMode
        RegisterSkip = 1
        RegisterNoSkip = 2
        Normal = 3
    End Enum

    Private m_bFormLoaded As Boolean = True

#End Region

#Region " Routines "

    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dblID As Double = 0.0R
        Dim bTrialPeriod As Boolean = False

        'Set the window caption
        Me.Text = "Sol-Luna"

        lblAppTitle.Text = "Sol-Luna"

        'First thing we do is check to see if the product is already registered
        Dim oProdKey As RegistryKey
        ' The key is opened read-only. If it is missing, there is no stored key and no colour
        ' setting, so the trial checks run.
        oProdKey = Registry.CurrentUser.OpenSubKey("Software\Obvomex\SolLuna", False)
        If Not IsNothing(oProdKey) Then
            'It is in the registry, so get the value
            Dim cPK As String = CStr(oProdKey.GetValue("PRK", ""))
            If cPK <> "" Then
                'A key exists, so let's check it

                Dim oPKCheck As New clsPKCheck
                Dim bRes As Boolean
                ' The second argument must match the one passed in butRegister_Click, or a key
                ' accepted there would fail here.
                bRes = oPKCheck.CheckProductKey(cPK, 1522)
                If bRes = True Then
                    'Yep - it's valid, so we can stop here...
                    g_bAppRegistered = True

                    'Kill off calc/registration
                    Me.mnuCalcs.MenuItems.Remove(Me.mnuCalcs_Register)

                Else
                    'It's invalid, so allow registration, and set the ID here
                    dblID = GetID()

                    'Run trial period checks
                    bTrialPeriod = True
                End If
                oPKCheck = Nothing
            Else
                'It's invalid, so allow registration, and set the ID here
                dblID = GetID()

                'Run trial period checks
                bTrialPeriod = True
            End If
            'Load Colour Settings while we have the file open
            Dim iColourSelection As Integer = CInt(oProdKey.GetValue("Colours", (0).ToString()))
            ' Only 0 to 3 are kept, matching the four colour menu items. Any other stored value
            ' leaves the index as it was, so the MenuItems lookup below stays in range.
            If (iColourSelection >= 0) And (iColourSelection <= 3) Then g_iColourSelectionIndex = iColourSelection

            oProdKey.Close()

        Else
            dblID = GetID()
            bTrialPeriod = True
        End If

        'Handle colours
        SetColours(Me)
        ' This must come after the range check above, because the index selects one of the four
        ' colour menu items.
        mnuSettings_Color.MenuItems(g_iColourSelectionIndex).Checked = True

        If bTrialPeriod Then
            'You have 7 days in the Trial period
            If dblID = 0 Then dblID = CalcJD(Now.Date) - 7
            ' A zero ID is treated as seven days old, so iDays is 7 and the trial shows as
            ' expired. With an ID three days back, iDays is 3 and iDaysLeft is 4.
            Dim iDays As Long = CLng(CalcJD(Now.Date) - dblID)
            ' A negative count means the stored ID is later than today, such as after the clock
            ' was set back. The ID is reset to today, which gives a full seven days again.
            If iDays < 0 Then
                'Must have hacked this...naughty user! Let's make it believe its a new day
                Dim dtDate As DateTime = Now.Date
                dblID = SetID(dtDate)
                iDays = 0
            End If

            Dim iDaysLeft As Long = 7 - iDays
            If iDaysLeft > 0 Then
                If MessageBox.Show("You have " + iDaysLeft.ToString + " days remaining during your trial period. Do you want to register now?", "Sol-Luna", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    Display(DisplayMode.RegisterSkip)
                Else
                    Display(DisplayMode.Normal)
                End If

            Else
                MessageBox.Show("Thank you for trying Sol-Luna. Your trial period has now expired. We hope that you've found it useful and invite you to purchase your own copy.", "Sol-Luna", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Display(DisplayMode.RegisterNoSkip)
            End If
        Else
            'Registered, so we're good to go
            Display(DisplayMode.Normal)
        End If

        'Hook the help values
        HelpEx.Run(Me)
    End Sub

    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The help target is set on every activation, so help opens at the main contents whenever
        ' this form regains focus.
        HelpEx.SetHelp(g_cHELP_FNAME & g_cHELP_MAIN)
    End Sub

    ''' <summary>
    ''' Switches between the normal screen and the registration controls, then repaints.
    ''' </summary>
    Private Sub Display(ByVal iShowThis As DisplayMode)

        Select Case iShowThis

            Case DisplayMode.Normal
                'Show calculator items

                lblActivate1.Visible = False
                lblActivate2.Visible = False
                txtProdKey.Visible = False
                butRegister.Visible = False
                butRegLater.Visible = False
                ' The Display menu starts disabled, and only this mode enables it, so register
                ' mode reached from Main_Load gives no access to the calculations.
                mnuCalcs.Enabled = True

                ' Paint draws the bitmap only while this is True, and the Invalidate below
                ' repaints with the new setting.
                m_bFormLoaded = True

            Case DisplayMode.RegisterSkip, DisplayMode.RegisterNoSkip
                'Show Register items
                lblActivate1.Visible = True
                lblActivate2.Visible = True

                txtProdKey.Visible = True
                butRegister.Visible = True

                ' Later is offered only in RegisterSkip. After the trial expires, the form stays
                ' in register mode until a valid key is entered.
                butRegLater.Visible = CBool(IIf(iShowThis = DisplayMode.RegisterSkip, True, False))

                m_bFormLoaded = False
        End Select

        Me.Invalidate()

    End Sub

#End Region

#Region " Main Form Menu "

    Private Sub mnuCalcs_About_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCalcs_About.Click
        GoToForm(g_iFORM_ABOUT)
    End Sub

    Private Sub mnuCalcs_RiseSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCalcs_RiseSet.Click
        GoToForm(g_iFUNC_RISESET)
    End Sub

    Private Sub mnuCalcs_MoonPhase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCalcs_MoonPhase.Click
        GoToForm(g_iFUNC_MOONPHASE)
    End Sub

    Private Sub mnuSettings_Color_BW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSettings_Color_BW.Click
        DoColourMenu(g_iCOLOUR_DEFAULT)
    End Sub

    Private Sub mnuSettings_Color_WB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSettings_Color_WB.Click
        DoColourMenu(g_iCOLOUR_WHITEBLACK)
    End Sub

    Private Sub mnuSettings_Color_RB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSettings_Color_RB.Click
        DoColourMenu(g_iCOLOUR_REDBLACK)
    End Sub

    Private Sub mnuSettings_Color_GB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSettings_Color_GB.Click
        DoColourMenu(g_iCOLOUR_GREENBLACK)
    End Sub

    Private Sub DoColourMenu(ByVal iColourIndex As Integer)

        'Set Checkmark
        mnuSettings_Color.MenuItems(g_iColourSelectionIndex).Checked = False
        ' The old item is unchecked before g_iColourSelectionIndex is replaced, because it still
        ' points at the previous choice.
        mnuSettings_Color.MenuItems(iColourIndex).Checked = True

        'Save color selection
        g_iColourSelectionIndex = iColourIndex
        Dim RegCol As RegistryKey = Registry.CurrentUser.CreateSubKey(g_cREGKEY)
        RegCol.SetValue(g_cREG_COLOURS, g_iColourSelectionIndex.ToString())
        RegCol.Close()

        Call SetColours(Me)
        Me.Invalidate()

    End Sub

#End Region

#Region " Form layout "

    'Custom drawing code called in the paint event of the main form
    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint

        Dim p As New Pen(g_clrColourButton)

        'Draw top window
        With lblAppTitle
            ' The frame encloses the title and lblDesc. Here that is x=6, width 228, height
            ' 21+18+1=40.
            e.Graphics.DrawRectangle(p, .Left - 6, .Top - 1, .Width + 12, .Height + lblDesc.Height + 1)
        End With

        'If this is the main form...
        If m_bFormLoaded = True Then

            'Create Button Bitmap
            Dim bmpImage As New Bitmap(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(g_cApp_Name & ".SunMoon.gif"))

            'Set Background colour to Transparent
            Dim iaAttr As New Imaging.ImageAttributes
            ' White pixels are made transparent, so the background shows through around the image.
            iaAttr.SetColorKey(Color.White, Color.White)
            Dim iTop As Integer = Me.lblDesc.Top + Me.lblDesc.Height
            Dim iHeight As Integer = Me.lblCopyright.Top - iTop
            ' The bitmap is centred across the form and vertically between the bottom of lblDesc
            ' and the top of lblCopyright. Here iTop is 27+18=45 and iHeight is 222-45=177.
            Dim rBitmap As New Rectangle(CInt((Me.Width - bmpImage.Width) / 2), CInt(iTop + ((iHeight - bmpImage.Height) / 2)), bmpImage.Width, bmpImage.Height)
            e.Graphics.DrawImage(bmpImage, rBitmap, 0, 0, bmpImage.Width, bmpImage.Height, GraphicsUnit.Pixel, iaAttr)
            bmpImage.Dispose()
            iaAttr.Dispose()
        End If

        ' The frame around the product key box is drawn only for the non-default colour schemes.
        If g_iColourSelectionIndex <> g_iCOLOUR_DEFAULT Then
            'Draw Product Key text box
            With txtProdKey
                If .Visible = True Then
                    e.Graphics.DrawRectangle(p, .Left - 1, .Top - 1, .Width + 1, .Height + 1)
                End If
            End With
        End If
        p.Dispose()
    End Sub

#End Region

#Region " Routines "

    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        'Close HELP file
        HelpEx.Exit()
    End Sub

    Private Sub txtProdKey_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProdKey.GotFocus
        'Show Keyboard
        inpSIP.Enabled = True
    End Sub

    Private Sub txtProdKey_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProdKey.LostFocus
        'Hide Keyboard
        inpSIP.Enabled = False
    End Sub

    Private Sub txtProdKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProdKey.TextChanged

        'Toggle the Activate button on the # of characters (excluding hyphens)
        Dim cTextBox As String = txtProdKey.Text.Replace("-", "")
        cTextBox = cTextBox.Replace(" ", "")
        ' The key needs 24 characters once hyphens and spaces are removed. MaxLength 27 leaves
        ' room for three separators.
        butRegister.Enabled = CBool(IIf(cTextBox.Length = 24, True, False))

    End Sub

    Private Sub butRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butRegister.Click

        'Get the product key from the screen
        Dim cPK As String
        ' Only surrounding spaces are trimmed. Hyphens stay, and the key is checked and stored as
        ' typed.
        cPK = txtProdKey.Text.Trim

        'Make sure the key is OK before saving it to the registry
        Dim oPKCheck As New clsPKCheck
        Dim bRes As Boolean
        bRes = oPKCheck.CheckProductKey(cPK, 1522)

        If bRes = True Then
            'Yes - OK so write the key to the registry and we're golden!
            Dim oProdKey As RegistryKey
            oProdKey = Registry.CurrentUser.OpenSubKey("Software\Obvomex\SolLuna", True)
            oProdKey.SetValue("PRK", cPK)
            oProdKey.Close()

            'Thank them while we're at it...
            MessageBox.Show("Thank you for purchasing Sol-Luna. To receive full technical support, it is required that you register this copy. Please take a moment and go to www.obvomex.com/RegisterProduct.", "Sol-Luna")
            ' After a valid key, Register is no longer needed, as in Main_Load.
            Me.mnuCalcs.MenuItems.Remove(Me.mnuCalcs_Register)

            Call Display(DisplayMode.Normal)

        Else
            MessageBox.Show("Registration Key is invalid.", "Sol-Luna", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

        oPKCheck = Nothing

    End Sub

    Private Sub butRegLater_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butRegLater.Click
        Display(DisplayMode.Normal)
    End Sub

    Private Sub mnuCalcs_Register_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalcs_Register.Click
        m_bFormLoaded = False
        Display(DisplayMode.RegisterSkip)
    End Sub

#End Region

End Class
