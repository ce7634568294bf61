' Shows a date as text in a framed box with a drop-down arrow, and opens a day-picking popup under
' it when clicked. The date itself lives only in the popup: Value reads and writes it there, and
' Text formats it again on each read, so every paint shows the popup's current value. Painting
' goes through an off-screen bitmap that is rebuilt only when the control's size changes. The
' popup's ValueChanged and CloseUp notifications are re-raised as this control's own events. Each
' click raises DropDown or CloseUp according to the popup's visibility afterwards.
Option Compare Text

Namespace DateTimePickerControl


    Public Class DatePicker
        Inherits Control ' System.windows.forms.Control

#Region "Constant Values..."

        Public Class ConstValues
            ''' <summary>
            ''' Width and height in pixels of the arrow triangle; CreateMemoryBitmap places its
            ''' three points from these.
            ''' </summary>
            Public Shared DropArrowSize As Size = New Size(7, 4)

        End Class

#End Region

#Region "Events and Properties..."

    Public Shared ReadOnly Property MaxDateTime() As DateTime
        Get
            Return DateTime.MaxValue
        End Get
    End Property
    Public Shared ReadOnly Property MinDateTime() As DateTime
        Get
            Return DateTime.MinValue
        End Get
    End Property

    Property DateFormat() As DateTimePickerFormat
        Get
            Return (m_format)
        End Get
        Set(ByVal Value As DateTimePickerFormat)
            ' Invalidate forces a repaint because the displayed text is derived from the format at
            ' paint time.
            m_format = Value
            Invalidate()
        End Set
    End Property

    Property Value() As Date
        Get
            Return m_dayPicker.Value
        End Get
        Set(ByVal Value As Date)
            m_dayPicker.Value = Value
        End Set
    End Property

        Public Overrides Property Text() As String
            Get
                ' Text is rebuilt from Value on every read rather than stored, so the string
                ' always matches the popup's current date.
                Select Case m_format
                    Case DateTimePickerFormat.Short
                        Text = Value.ToShortDateString
                    Case DateTimePickerFormat.Medium
                        ' Day without a leading zero, abbreviated month name and four-digit year,
                        ' joined by hyphens; the month names follow the current culture.
                        Text = Format(Value, "d-MMM-yyyy")
                    Case DateTimePickerFormat.Long
                        Text = Value.ToLongDateString
                End Select

            End Get
            Set(ByVal Value As String)

                ' Date.Parse uses the current culture and throws FormatException for text it
                ' cannot read, in which case Value is left unchanged.
                Me.Value = Date.Parse(Value)

            End Set
        End Property

    Public Event DropDown As EventHandler
    Public Event CloseUp As EventHandler
    Public Event ValueChanged As EventHandler
#End Region

#Region "Member Variables"

        ''' <summary>
        ''' Off-screen buffer; m_graphics draws into m_bmp, and the two are replaced together when
        ''' the size changes.
        ''' </summary>
        Private m_bmp As Bitmap
    Private m_graphics As Graphics
    Private m_brushFore As SolidBrush
    Private m_brushDisabled As SolidBrush
    Private m_brushFrame As SolidBrush
    Private m_penFrame As Pen
    Private m_arrowPoints(2) As Point
    Private m_dayPicker As New DayPickerPopup
    Private m_format As DateTimePickerFormat = DateTimePickerFormat.Medium

#End Region

    Public Sub New()

        MyBase.New()

        ' The popup raises these itself; the handlers below re-raise them with this control as
        ' sender.
        AddHandler m_dayPicker.CloseUp, AddressOf OnDayPickerCloseUp
        AddHandler m_dayPicker.ValueChanged, AddressOf OnDayPickerValueChanged

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        CreateMemoryBitmap()
        CreateGdiObjects()

        m_graphics.Clear(BackColor)

        ' Center the text vertically
        Dim s As Size = m_graphics.MeasureString(Text, Font).ToSize()

        If Enabled Then
            ' Text starts 4 pixels from the left and is centred vertically: with Height 20 and a
            ' measured height of 13 it is drawn at y = 3.5.
            m_graphics.DrawString(Text, Font, m_brushFore, 4, (Height - s.Height) / 2)
        Else
            m_graphics.DrawString(Text, Font, m_brushDisabled, 4, (Height - s.Height) / 2)
        End If

        ' Draw the dropdown arrow and frame
        m_graphics.FillPolygon(m_brushFrame, m_arrowPoints)
        ' Width - 1 and Height - 1 because DrawRectangle's outline covers one pixel beyond the
        ' given size, which would fall outside the bitmap.
        m_graphics.DrawRectangle(m_penFrame, 0, 0, Width - 1, Height - 1)

        ' Paint the bitmap to the screen
        e.Graphics.DrawImage(m_bmp, 0, 0)

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' Override is to do nothing. As OnPaint will repaint the 
        ' whole client area anyway.
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)

        MyBase.OnMouseDown(e)

        If m_dayPicker.Parent Is Nothing Then
            ' The popup is attached to the top-level control on the first click, so the position
            ' below is computed in that control's client coordinates.
            TopLevelControl.Controls.Add(m_dayPicker)
        End If

        Dim p As New Point(Left, Bottom + 1)
        ' Both screen conversions use the same point, so their difference is the offset between
        ' the parent's and the top-level client origins: with origins at screen (300, 200) and
        ' (100, 50), a control with Left 10 and Bottom 30 gets p = (210, 181).
        p.Offset(Parent.PointToScreen(Parent.Location).X - TopLevelControl.PointToScreen(Parent.Location).X, Parent.PointToScreen(Parent.Location).Y - TopLevelControl.PointToScreen(Parent.Location).Y)

        If p.Y + m_dayPicker.Size.Height > TopLevelControl.ClientRectangle.Height Then
            ' This moves p.Y from Bottom + 1 to Top - popup height - 1, so the popup opens above
            ' the control.
            p.Y -= Height + m_dayPicker.Size.Height + 2

            ' Is it now off the top?
            If p.Y < 0 Then
                ' If there is no room above either, the popup is aligned with the bottom edge of
                ' the client area.
                p.Y = TopLevelControl.ClientRectangle.Height - m_dayPicker.Size.Height
            End If
        End If

        If p.X + m_dayPicker.Size.Width > TopLevelControl.ClientRectangle.Width Then
            p.X = TopLevelControl.ClientRectangle.Width - m_dayPicker.Size.Width
        End If

        ' Pass control's color to the DateTimePickerPopup class
        m_dayPicker.Display(Not m_dayPicker.Visible, p.X, p.Y, BackColor, ForeColor)

        ' Display receives the opposite of the popup's current visibility, and the event chosen
        ' here follows whatever visibility the popup has after that call.
        If m_dayPicker.Visible Then
            RaiseEvent DropDown(Me, EventArgs.Empty)
        Else
            RaiseEvent CloseUp(Me, EventArgs.Empty)
        End If

    End Sub

    Private Sub OnDayPickerCloseUp(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CloseUp(Me, EventArgs.Empty)
    End Sub

    Private Sub OnDayPickerValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Repaint first so the new date is shown, then pass on the popup's own event arguments.
        Invalidate()
        RaiseEvent ValueChanged(Me, e)
    End Sub

#Region "Helper Methods"

    Private Sub CreateMemoryBitmap()

        If (m_bmp Is Nothing) OrElse (m_bmp.Width <> Width) OrElse (m_bmp.Height <> Height) Then
            ' The Graphics is disposed before the bitmap it draws into.
            If Not m_graphics Is Nothing Then m_graphics.Dispose()
            If Not m_bmp Is Nothing Then m_bmp.Dispose()
            m_bmp = New Bitmap(Width, Height)
            m_graphics = Graphics.FromImage(m_bmp)

            ' Points in the little dropdown arrow
            m_arrowPoints(0).X = Width - ConstValues.DropArrowSize.Width - 4
            ' For Width 100 and Height 20 the points are (89, 8), (96, 8) and (93, 12), a downward
            ' triangle 4 pixels from the right edge; CInt rounds halves to even, so 8.5 becomes 8
            ' and 3.5 becomes 4.
            m_arrowPoints(0).Y = CInt((Height - ConstValues.DropArrowSize.Height + 1) / 2)

            m_arrowPoints(1).X = m_arrowPoints(0).X + ConstValues.DropArrowSize.Width
            m_arrowPoints(1).Y = m_arrowPoints(0).Y

            m_arrowPoints(2).X = m_arrowPoints(0).X + CInt(ConstValues.DropArrowSize.Width / 2)
            m_arrowPoints(2).Y = m_arrowPoints(0).Y + ConstValues.DropArrowSize.Height
        End If

    End Sub

    Private Sub CreateGdiObjects()

        ' The frame and disabled colours are system colours read once; only the foreground brush
        ' is rebuilt when ForeColor changes.
        If m_brushFrame Is Nothing Then
            m_brushFrame = New SolidBrush(SystemColors.WindowFrame)
        End If

        If m_penFrame Is Nothing Then
            m_penFrame = New Pen(SystemColors.WindowFrame)
        End If

        If (m_brushFore Is Nothing) OrElse Not m_brushFore.Color.Equals(ForeColor) Then
            If Not m_brushFore Is Nothing Then m_brushFore.Dispose()
            m_brushFore = New SolidBrush(ForeColor)
        End If

        If m_brushDisabled Is Nothing Then
            m_brushDisabled = New SolidBrush(SystemColors.GrayText)
        End If

    End Sub

#End Region

End Class

End Namespace
