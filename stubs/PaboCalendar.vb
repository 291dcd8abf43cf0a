' Stand-in for the outside Pabo.Calendar library: a control that draws one month, asks its
' owner through DayQueryInfo how to colour each day and reports clicked days with DayClick.

Imports System.Globalization

Namespace Pabo.Calendar

    Public Enum mcSelectionMode
        One
    End Enum

    Public Class MonthCalendar
        Inherits Control

        Public Event DayQueryInfo As EventHandler(Of DayQueryInfoEventArgs)
        Public Event DayClick As EventHandler(Of DayClickEventArgs)

        Public ReadOnly Property ActiveMonth As ActiveMonth
        Public ReadOnly Property Header As New Header
        Public ReadOnly Property Footer As New Footer
        Public ReadOnly Property Month As New Month
        Public ReadOnly Property Weekdays As New Weekday
        Public ReadOnly Property Weeknumbers As New Weeknumber
        Public Property Culture As CultureInfo = CultureInfo.CurrentCulture
        ' Footer, Weeknumbers, ImageList, SelectionMode and the Show/Select flags are kept as
        ' given; this calendar has no footer, week numbers, images or trailing days to draw.
        Public Property ImageList As ImageList
        Public Property MinDate As Date = New Date(1753, 1, 1)
        Public Property MaxDate As Date = New Date(9998, 12, 31)
        Public Property SelectionMode As mcSelectionMode
        Public Property SelectTrailingDates As Boolean
        Public Property ShowFooter As Boolean
        Public Property ShowToday As Boolean
        Public Property ShowTrailingDates As Boolean

        Private seleccionado As Date = Date.MinValue

        Public Sub New()
            ActiveMonth = New ActiveMonth(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        ''' <summary>Forgets what DayQueryInfo said and asks again for every day.</summary>
        Public Sub ResetDateInfo()
            Invalidate()
        End Sub

        Private Function PrimerDia() As Date
            Return New Date(ActiveMonth.Year, ActiveMonth.Month, 1)
        End Function

        Private Function AltoCabecera() As Integer
            Return Header.Font.Height + 6
        End Function

        Private Function AltoDiasSemana() As Integer
            Return Weekdays.Font.Height + 4
        End Function

        ' Column of a date in its week, counting from the culture's first day of the week.
        Private Function Columna(fecha As Date) As Integer
            Return (CInt(fecha.DayOfWeek) - CInt(Culture.DateTimeFormat.FirstDayOfWeek) + 7) Mod 7
        End Function

        Private Function Celda(fecha As Date) As Rectangle
            Dim ancho As Single = Width / 7.0F
            Dim arriba As Integer = AltoCabecera() + AltoDiasSemana()
            Dim alto As Single = (Height - arriba) / 6.0F
            Dim fila As Integer = (Columna(PrimerDia()) + fecha.Day - 1) \ 7
            Dim col As Integer = Columna(fecha)
            Return Rectangle.Round(New RectangleF(col * ancho, arriba + fila * alto, ancho, alto))
        End Function

        Private Function DiaEn(p As Point) As Date?
            Dim primero As Date = PrimerDia()
            For d As Integer = 0 To Date.DaysInMonth(primero.Year, primero.Month) - 1
                Dim fecha As Date = primero.AddDays(d)
                If Celda(fecha).Contains(p) Then Return fecha
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim primero As Date = PrimerDia()
            Dim centrado As New StringFormat(StringFormatFlags.NoWrap) With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}

            Dim cabecera As New Rectangle(0, 0, Width, AltoCabecera())
            Using fondo As New SolidBrush(Header.BackColor1), texto As New SolidBrush(Header.TextColor)
                g.FillRectangle(fondo, cabecera)
                g.DrawString(Culture.TextInfo.ToTitleCase(primero.ToString("MMMM yyyy", Culture)), Header.Font, texto, cabecera, centrado)
            End Using

            Dim ancho As Single = Width / 7.0F
            Dim nombres As String() = Culture.DateTimeFormat.AbbreviatedDayNames
            Using texto As New SolidBrush(ForeColor)
                For c As Integer = 0 To 6
                    Dim nombre As String = nombres((c + CInt(Culture.DateTimeFormat.FirstDayOfWeek)) Mod 7)
                    g.DrawString(nombre, Weekdays.Font, texto, New RectangleF(c * ancho, cabecera.Bottom, ancho, AltoDiasSemana()), centrado)
                Next
            End Using

            For d As Integer = 0 To Date.DaysInMonth(primero.Year, primero.Month) - 1
                Dim fecha As Date = primero.AddDays(d)
                Dim info As New DateItem
                Dim args As New DayQueryInfoEventArgs(fecha, info)
                RaiseEvent DayQueryInfo(Me, args)

                Dim colorFondo As Color = Color.Empty
                Dim colorTexto As Color = ForeColor
                Dim negrita As Boolean = False
                If fecha.DayOfWeek = DayOfWeek.Saturday OrElse fecha.DayOfWeek = DayOfWeek.Sunday Then
                    colorFondo = Month.Colors.Weekend.BackColor1
                End If
                If args.OwnerDraw Then
                    If Not info.BackColor1.IsEmpty Then colorFondo = info.BackColor1
                    If Not info.DateColor.IsEmpty Then colorTexto = info.DateColor
                    negrita = info.BoldedDate
                End If

                Dim r As Rectangle = Celda(fecha)
                If Not colorFondo.IsEmpty Then
                    Using fondo As New SolidBrush(colorFondo)
                        g.FillRectangle(fondo, r)
                    End Using
                End If
                If fecha = seleccionado Then
                    Using fondo As New SolidBrush(Month.Colors.Selected.BackColor), borde As New Pen(Month.Colors.Selected.Border)
                        g.FillRectangle(fondo, r)
                        g.DrawRectangle(borde, r.X, r.Y, r.Width - 1, r.Height - 1)
                    End Using
                End If
                Using fuente As New Font(Month.DateFont, If(negrita, FontStyle.Bold, FontStyle.Regular)), texto As New SolidBrush(colorTexto)
                    g.DrawString(fecha.Day.ToString(), fuente, texto, r, centrado)
                End Using
            Next
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim fecha As Date? = DiaEn(e.Location)
            If fecha.HasValue AndAlso fecha.Value >= MinDate.Date AndAlso fecha.Value <= MaxDate Then
                seleccionado = fecha.Value
                RaiseEvent DayClick(Me, New DayClickEventArgs(fecha.Value.ToShortDateString()))
                Invalidate()
            End If
        End Sub

    End Class

    Public Class ActiveMonth
        Private ReadOnly calendario As MonthCalendar
        Private _month As Integer = Date.Today.Month
        Private _year As Integer = Date.Today.Year

        Friend Sub New(calendario As MonthCalendar)
            Me.calendario = calendario
        End Sub

        Public Property Month As Integer
            Get
                Return _month
            End Get
            Set(value As Integer)
                _month = value
                calendario.Invalidate()
            End Set
        End Property

        Public Property Year As Integer
            Get
                Return _year
            End Get
            Set(value As Integer)
                _year = value
                calendario.Invalidate()
            End Set
        End Property
    End Class

    Public Class Header
        Public Property BackColor1 As Color = SystemColors.ActiveCaption
        Public Property Font As Font = Control.DefaultFont
        ''' <summary>
        ''' Kept as given and never read: the header draws only the month title, so no
        ''' month-changing arrows appear here, unlike Pabo.Calendar, which shows month selectors in
        ''' its header when this is true.
        ''' </summary>
        Public Property MonthSelectors As Boolean
        Public Property TextColor As Color = SystemColors.ActiveCaptionText
    End Class

    Public Class Footer
        Public Property Font As Font = Control.DefaultFont
    End Class

    Public Class Weekday
        Public Property Font As Font = Control.DefaultFont
    End Class

    Public Class Weeknumber
        Public Property Font As Font = Control.DefaultFont
    End Class

    Public Class Month
        Public ReadOnly Property Colors As New MonthColors
        Public Property BackgroundImage As Image
        Public Property DateFont As Font = Control.DefaultFont
        Public Property TextFont As Font = Control.DefaultFont
    End Class

    Public Class MonthColors
        Public ReadOnly Property Selected As New SelectedColors
        Public ReadOnly Property Weekend As New WeekendColors
    End Class

    Public Class SelectedColors
        Public Property BackColor As Color = SystemColors.Highlight
        Public Property Border As Color = SystemColors.HotTrack
    End Class

    Public Class WeekendColors
        Public Property BackColor1 As Color = Color.Empty
    End Class

    ''' <summary>How one day is drawn, as the DayQueryInfo handler leaves it.</summary>
    Public Class DateItem
        Public Property BackColor1 As Color = Color.Empty
        Public Property DateColor As Color = Color.Empty
        Public Property BoldedDate As Boolean
    End Class

    Public Class DayQueryInfoEventArgs
        Inherits EventArgs

        Public ReadOnly Property [Date] As Date
        Public ReadOnly Property Info As DateItem
        ''' <summary>True when the day is to be drawn with what the handler put in Info.</summary>
        Public Property OwnerDraw As Boolean

        Public Sub New(fecha As Date, info As DateItem)
            [Date] = fecha
            Me.Info = info
        End Sub
    End Class

    Public Class DayClickEventArgs
        Inherits EventArgs

        ''' <summary>The clicked day as a short date in the current culture.</summary>
        Public ReadOnly Property [Date] As String

        Public Sub New(fecha As String)
            [Date] = fecha
        End Sub
    End Class

End Namespace
