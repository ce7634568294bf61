Option Explicit On
Option Strict Off

Partial Class frmAbout
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblHyperlink As System.Windows.Forms.Label
    Friend WithEvents lblAppTitle As System.Windows.Forms.Label
    Friend WithEvents lblSerialNum As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblDesc As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblHyperlink = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.lblAppTitle = New System.Windows.Forms.Label
        Me.lblSerialNum = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblDesc = New System.Windows.Forms.Label
        '
        'lblVersion
        '
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblVersion.Location = New System.Drawing.Point(18, 48)
        Me.lblVersion.Size = New System.Drawing.Size(205, 15)
        Me.lblVersion.Text = "Version 0.0.00000 - Build 0000"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblHyperlink
        '
        Me.lblHyperlink.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lblHyperlink.Location = New System.Drawing.Point(15, 276)
        Me.lblHyperlink.Size = New System.Drawing.Size(211, 18)
        Me.lblHyperlink.Text = "www.obvomex.example/Sol-Luna"
        Me.lblHyperlink.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCopyright
        '
        Me.lblCopyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblCopyright.Location = New System.Drawing.Point(15, 246)
        Me.lblCopyright.Size = New System.Drawing.Size(211, 18)
        Me.lblCopyright.Text = "Copyright © 2004 Obvomex Inc."
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAppTitle
        '
        Me.lblAppTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lblAppTitle.Location = New System.Drawing.Point(12, 6)
        Me.lblAppTitle.Size = New System.Drawing.Size(216, 21)
        Me.lblAppTitle.Text = "Sol-Luna"
        Me.lblAppTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSerialNum
        '
        Me.lblSerialNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblSerialNum.Location = New System.Drawing.Point(5, 63)
        Me.lblSerialNum.Size = New System.Drawing.Size(230, 15)
        Me.lblSerialNum.Text = "Serial Num: 1378-00000-000-00000000"
        Me.lblSerialNum.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(15, 261)
        Me.Label2.Size = New System.Drawing.Size(211, 18)
        Me.Label2.Text = "All rights reserved."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDesc
        '
        Me.lblDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblDesc.Location = New System.Drawing.Point(12, 27)
        Me.lblDesc.Size = New System.Drawing.Size(216, 18)
        Me.lblDesc.Text = "('Sol': Sun, 'Luna': Moon)"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmAbout
        '
        Me.ClientSize = New System.Drawing.Size(240, 293)
        Me.Controls.Add(Me.lblHyperlink)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblSerialNum)
        Me.Controls.Add(Me.lblAppTitle)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblCopyright)
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub

#End Region

End Class
