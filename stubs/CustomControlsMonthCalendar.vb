' Stand-in for the outside CustomControls library's MonthCalendar: a calendar showing as many
' months as fit, with bold days and a range picked with the mouse (a click picks one day,
' dragging or a click with Shift held picks the days in between).

Imports System.Collections.ObjectModel

Namespace CustomControls

    Public Class MonthCalendar
        Inherits Control

        Public ReadOnly Property BoldedDates As New ObservableCollection(Of Date)
        Public ReadOnly Property SelectionRanges As New ObservableCollection(Of SelectionRange)
        ''' <summary>Months moved by each click on an arrow.</summary>
        Public Property ScrollChange As Integer = 1

        Private _minDate As Date = New Date(1753, 1, 1)
        Private _maxDate As Date = New Date(9998, 12, 31)
        Private _viewStart As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
        Private ancla As Date = Date.Today
        Private arrastrando As Boolean

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.Window
            AddHandler BoldedDates.CollectionChanged, Sub() Invalidate()
            AddHandler SelectionRanges.CollectionChanged, Sub() Invalidate()
        End Sub

        Public Property MinDate As Date
            Get
                Return _minDate
            End Get
            Set(value As Date)
                _minDate = value
                Invalidate()
            End Set
        End Property

        Public Property MaxDate As Date
            Get
                Return _maxDate
            End Get
            Set(value As Date)
                _maxDate = value
                Invalidate()
            End Set
        End Property

        ''' <summary>First day of the first month shown.</summary>
        Public Property ViewStart As Date
            Get
                Return _viewStart
            End Get
            Set(value As Date)
                _viewStart = New Date(value.Year, value.Month, 1)
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property SelectionStart As Date
            Get
                Return If(SelectionRanges.Count > 0, SelectionRanges(0).Start, ancla)
            End Get
        End Property

        Public ReadOnly Property SelectionEnd As Date
            Get
                Return If(SelectionRanges.Count > 0, SelectionRanges(0).End, ancla)
            End Get
        End Property

        ' --- Layout: a grid of month blocks, each a title, a row of day names and six weeks.

        Private Function AnchoCelda() As Integer
            Return Font.Height * 2
        End Function

        Private Function AltoCelda() As Integer
            Return Font.Height + 4
        End Function

        Private Function AltoTitulo() As Integer
            Return Font.Height + 8
        End Function

        Private Function TamBloque() As Size
            Return New Size(AnchoCelda() * 7 + 8, AltoTitulo() + AltoCelda() * 7 + 8)
        End Function

        Private Function Columnas() As Integer
            Return Math.Max(1, Width \ TamBloque().Width)
        End Function

        Private Function MesesVisibles() As Integer
            Return Columnas() * Math.Max(1, Height \ TamBloque().Height)
        End Function

        Private Function Bloque(i As Integer) As Rectangle
            Dim t As Size = TamBloque()
            Return New Rectangle((i Mod Columnas()) * t.Width, (i \ Columnas()) * t.Height, t.Width, t.Height)
        End Function

        Private Function FlechaAnterior() As Rectangle
            Return New Rectangle(Bloque(0).X + 4, 2, AltoTitulo() - 4, AltoTitulo() - 4)
        End Function

        Private Function FlechaSiguiente() As Rectangle
            Dim b As Rectangle = Bloque(Math.Min(Columnas(), MesesVisibles()) - 1)
            Return New Rectangle(b.Right - AltoTitulo(), 2, AltoTitulo() - 4, AltoTitulo() - 4)
        End Function

        Private Function Columna(fecha As Date) As Integer
            Return (CInt(fecha.DayOfWeek) - CInt(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek) + 7) Mod 7
        End Function

        Private Function Celda(i As Integer, fecha As Date) As Rectangle
            Dim b As Rectangle = Bloque(i)
            Dim fila As Integer = (Columna(New Date(fecha.Year, fecha.Month, 1)) + fecha.Day - 1) \ 7
            Return New Rectangle(b.X + 4 + Columna(fecha) * AnchoCelda(), b.Y + AltoTitulo() + AltoCelda() * (fila + 1), AnchoCelda(), AltoCelda())
        End Function

        Private Function DiaEn(p As Point) As Date?
            For i As Integer = 0 To MesesVisibles() - 1
                If Bloque(i).Contains(p) Then
                    Dim primero As Date = ViewStart.AddMonths(i)
                    For d As Integer = 0 To Date.DaysInMonth(primero.Year, primero.Month) - 1
                        Dim fecha As Date = primero.AddDays(d)
                        If Celda(i, fecha).Contains(p) AndAlso fecha >= MinDate.Date AndAlso fecha <= MaxDate Then Return fecha
                    Next
                End If
            Next
            Return Nothing
        End Function

        Private Sub Desplazar(meses As Integer)
            Dim inicio As Date = ViewStart.AddMonths(meses)
            Dim ultimo As New Date(MaxDate.Year, MaxDate.Month, 1)
            If inicio.AddMonths(MesesVisibles() - 1) > ultimo Then inicio = ultimo.AddMonths(1 - MesesVisibles())
            If inicio < New Date(MinDate.Year, MinDate.Month, 1) Then inicio = New Date(MinDate.Year, MinDate.Month, 1)
            ViewStart = inicio
        End Sub

        Private Sub Seleccionar(desde As Date, hasta As Date)
            SelectionRanges.Clear()
            SelectionRanges.Add(If(desde <= hasta, New SelectionRange(desde, hasta), New SelectionRange(hasta, desde)))
        End Sub

        ' --- Mouse: MouseDown is raised first, so its handlers can still change ScrollChange.

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            If FlechaAnterior().Contains(e.Location) Then
                Desplazar(-ScrollChange)
            ElseIf FlechaSiguiente().Contains(e.Location) Then
                Desplazar(ScrollChange)
            Else
                Dim fecha As Date? = DiaEn(e.Location)
                If fecha.HasValue Then
                    If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                        Seleccionar(ancla, fecha.Value)
                    Else
                        ancla = fecha.Value
                        Seleccionar(fecha.Value, fecha.Value)
                    End If
                    arrastrando = True
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If arrastrando Then
                Dim fecha As Date? = DiaEn(e.Location)
                If fecha.HasValue Then Seleccionar(ancla, fecha.Value)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            arrastrando = False
            MyBase.OnMouseUp(e)
        End Sub

        ' MouseClick is raised only for clicks that end on a day; the arrows and titles keep theirs.
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            If DiaEn(e.Location).HasValue Then MyBase.OnMouseClick(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim cultura As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
            Dim centrado As New StringFormat(StringFormatFlags.NoWrap) With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            Dim negritas As New HashSet(Of Date)(BoldedDates.Select(Function(f) f.Date))
            Using negrita As New Font(Font, FontStyle.Bold), titulo As New SolidBrush(SystemColors.ActiveCaption),
                  textoTitulo As New SolidBrush(SystemColors.ActiveCaptionText), texto As New SolidBrush(ForeColor),
                  apagado As New SolidBrush(SystemColors.GrayText), marcado As New SolidBrush(SystemColors.Highlight),
                  textoMarcado As New SolidBrush(SystemColors.HighlightText)

                For i As Integer = 0 To MesesVisibles() - 1
                    Dim b As Rectangle = Bloque(i)
                    Dim primero As Date = ViewStart.AddMonths(i)
                    Dim rTitulo As New Rectangle(b.X + 2, b.Y + 2, b.Width - 4, AltoTitulo() - 4)
                    g.FillRectangle(titulo, rTitulo)
                    g.DrawString(cultura.TextInfo.ToTitleCase(primero.ToString("MMMM yyyy", cultura)), negrita, textoTitulo, rTitulo, centrado)

                    For c As Integer = 0 To 6
                        Dim nombre As String = cultura.DateTimeFormat.AbbreviatedDayNames((c + CInt(cultura.DateTimeFormat.FirstDayOfWeek)) Mod 7)
                        g.DrawString(nombre, Font, apagado, New Rectangle(b.X + 4 + c * AnchoCelda(), b.Y + AltoTitulo(), AnchoCelda(), AltoCelda()), centrado)
                    Next

                    For d As Integer = 0 To Date.DaysInMonth(primero.Year, primero.Month) - 1
                        Dim fecha As Date = primero.AddDays(d)
                        Dim r As Rectangle = Celda(i, fecha)
                        Dim pincel As Brush = texto
                        If fecha < MinDate.Date OrElse fecha > MaxDate Then
                            pincel = apagado
                        ElseIf SelectionRanges.Any(Function(s) fecha >= s.Start.Date AndAlso fecha <= s.End.Date) Then
                            g.FillRectangle(marcado, r)
                            pincel = textoMarcado
                        End If
                        g.DrawString(fecha.Day.ToString(), If(negritas.Contains(fecha), negrita, Font), pincel, r, centrado)
                    Next
                Next

                Dim izq As Rectangle = FlechaAnterior(), der As Rectangle = FlechaSiguiente()
                g.FillPolygon(textoTitulo, {New Point(izq.Right - 4, izq.Top + 3), New Point(izq.Right - 4, izq.Bottom - 3), New Point(izq.Left + 4, izq.Top + izq.Height \ 2)})
                g.FillPolygon(textoTitulo, {New Point(der.Left + 4, der.Top + 3), New Point(der.Left + 4, der.Bottom - 3), New Point(der.Right - 4, der.Top + der.Height \ 2)})
            End Using
        End Sub

    End Class

End Namespace
