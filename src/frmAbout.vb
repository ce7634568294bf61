Option Compare Text
Option Explicit On
Option Strict Off

Imports System.Runtime.InteropServices
Imports System.Reflection
Imports OpenNETCF.Win32
Imports HelpEx


Public Class frmAbout

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Cache for last selection colours so that if the selected colours change, we know to update our background
    Private m_iCurrentColourIndex As Integer = -1

    ''' <summary>
    ''' Fills the labels each time the form loads. The serial number comes from the product key
    ''' saved for the current user, and falls back to "(Not registered)" when there is none.
    ''' </summary>
    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oPKCheck As clsPKCheck
        Dim oRegKey As RegistryKey    'Current Registry Key for current user
        Dim cProductKey As String, cSerialNumber As String

        'Show the app name
        Me.Text = "Sol-Luna"
        lblAppTitle.Text = "Sol-Luna"

        'Check if colours need to be set
        If m_iCurrentColourIndex <> g_iColourSelectionIndex Then
            ' The index starts at -1, so the first load recolours the form. Later loads recolour
            ' only if the global selection has changed since.
            m_iCurrentColourIndex = g_iColourSelectionIndex
            SetColours(Me)
        End If

        'Tell the user what version we are currently running
        Dim objVersion As Version = [Assembly].GetExecutingAssembly().GetName().Version
        ' Revision is shown before Build. For example, assembly version 1.2.345.6789 displays as
        ' "Version 1.2.6789 - Build 345".
        lblVersion.Text = "Version " & objVersion.Major.ToString & _
                          "." & objVersion.Minor.ToString & _
                          "." & objVersion.Revision.ToString & _
                          " - Build " & objVersion.Build.ToString
        objVersion = Nothing

        'Show Serial Number
        cProductKey = ""                             'Keep product key blank in case the user is not or no longer registered, then the Product Key check will be sure to fail
        cSerialNumber = "(Not registered)"
        ' Opened read-only. If the key is missing the result is Nothing, and the "(Not
        ' registered)" text stays.
        oRegKey = Registry.CurrentUser.OpenSubKey("Software\Obvomex\SolLuna", False)
        If Not oRegKey Is Nothing Then
            cProductKey = CStr(oRegKey.GetValue("PRK", ""))
            oRegKey.Close()
            If cProductKey <> "" Then
                oPKCheck = New clsPKCheck
                ' The key's validity is not checked here, so any stored 24-character key yields a
                ' serial. A key of any other length shows "(Unknown)".
                cSerialNumber = oPKCheck.GetSerialNumber(1522, cProductKey)        'The "1522" code should match the PPC code in frmMain.vb
                oPKCheck = Nothing
            End If
        End If
        lblSerialNum.Text = "Serial Num: " & cSerialNumber

        System.Windows.Forms.Cursor.Current = Cursors.Default

        'Set the help file name (this will only be visible if press-and-hold at point other than on a menu item)
        SetHelp(g_cHELP_FNAME & g_cHELP_MAIN)

    End Sub

    Private Sub frmAbout_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim ImageAttributes As Imaging.ImageAttributes
        Dim iHeight As Integer
        Dim bmpImage As Drawing.Bitmap
        Dim pPen As New System.Drawing.Pen(g_clrColourButton)                           'Used for drawing the Box around the Application name (the app name is not drawn by this procedure)


        'Draw a wide box (similar to a text box) around the application name
        With lblAppTitle
            ' The box runs 6 pixels past each side of the title and down over lblDesc, which sits
            ' directly below it. With the designer sizes it spans x 6 to 234 and y 5 to 45.
            e.Graphics.DrawRectangle(pPen, .Left - 6, .Top - 1, .Width + 12, .Height + lblDesc.Height + 1)
        End With

        ' Load image with transparency.
        'source create new bitmap instance from embedded resource
        bmpImage = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(g_cApp_Name & ".SunMoon.gif"))

        ' Create a new ImageAttributes instance and set the transparency colour.
        ImageAttributes = New Imaging.ImageAttributes()
        ' White pixels are skipped, so the picture's white background shows the form colour.
        ImageAttributes.SetColorKey(Color.White, Color.White)

        'Determine area to draw image
        iHeight = lblSerialNum.Top + lblSerialNum.Height
        Dim rc As New Rectangle((Me.Width - bmpImage.Width) / 2, iHeight + (lblCopyright.Top - iHeight - bmpImage.Height) / 2, bmpImage.Width, bmpImage.Height)

        'Display the image
        e.Graphics.DrawImage(bmpImage, rc, 0, 0, bmpImage.Width, bmpImage.Height, GraphicsUnit.Pixel, ImageAttributes)
        bmpImage.Dispose()
        ImageAttributes.Dispose()
        pPen.Dispose()

    End Sub

    Private Sub frmAbout_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Clears the global reference so it no longer points at a closed form.
        g_frmAbout = Nothing
    End Sub

End Class
