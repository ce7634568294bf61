Option Compare Text

Namespace DateTimePickerControl

    ''' <summary>
    ''' The popup calendar that DatePicker opens below itself. It holds the picker's date, raises
    ''' ValueChanged when that date changes, and hides and raises CloseUp when a day is chosen.
    ''' </summary>
    Public Class DayPickerPopup
        Inherits MonthCalendar

#Region "Events and Properties..."

        Public Event ValueChanged As EventHandler
        Public Event CloseUp As EventHandler

        Property Value() As Date
            Get
                Return SelectionStart
            End Get
            Set(ByVal Value As Date)
                SetDate(Value)
            End Set
        End Property

#End Region

        Public Sub New()

            MyBase.New()

            MaxSelectionCount = 1
            Visible = False

        End Sub

        ''' <summary>
        ''' Shows the calendar at (iX, iY) of the form's client area, in front of the other
        ''' controls and in the picker's colours, or hides it.
        ''' </summary>
        Public Sub Display(ByVal bShow As Boolean, ByVal iX As Integer, ByVal iY As Integer, ByVal clrBack As Color, ByVal clrFore As Color)

            If bShow Then
                Location = New Point(iX, iY)
                BackColor = clrBack
                ForeColor = clrFore
                BringToFront()
            End If
            Visible = bShow

        End Sub

        Protected Overrides Sub OnDateChanged(ByVal e As DateRangeEventArgs)
            MyBase.OnDateChanged(e)
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' A day chosen with the mouse or Enter closes the calendar.
        ''' </summary>
        Protected Overrides Sub OnDateSelected(ByVal e As DateRangeEventArgs)
            MyBase.OnDateSelected(e)
            Visible = False
            RaiseEvent CloseUp(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
