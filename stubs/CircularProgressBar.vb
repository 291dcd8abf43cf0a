' Stand-in for the outside CircularProgressBar and WinFormAnimation libraries: a round
' progress bar that draws its value as an arc with its text in the middle.

Imports System.Drawing.Drawing2D

Namespace WinFormAnimation

    Public Enum KnownAnimationFunctions
        Liner
    End Enum

End Namespace

Namespace CircularProgressBar

    Public Class CircularProgressBar
        Inherits ProgressBar

        ' Animation and super/subscript settings are kept as given; the value is drawn at once.
        Public Property AnimationFunction As WinFormAnimation.KnownAnimationFunctions
        Public Property AnimationSpeed As Integer
        Public Property InnerColor As Color
        Public Property InnerMargin As Integer
        Public Property InnerWidth As Integer
        Public Property OuterColor As Color = Color.Gray
        Public Property OuterMargin As Integer
        Public Property OuterWidth As Integer = 10
        Public Property ProgressColor As Color = Color.Green
        Public Property ProgressWidth As Integer = 10
        Public Property SecondaryFont As Font
        Public Property StartAngle As Integer = 270
        Public Property SubscriptColor As Color
        Public Property SubscriptMargin As Padding
        Public Property SubscriptText As String = ""
        Public Property SuperscriptColor As Color
        Public Property SuperscriptMargin As Padding
        Public Property SuperscriptText As String = ""
        Public Property TextMargin As Padding

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        ' The base bar repaints only the strip a new value changes; the whole circle is redrawn.
        Public Shadows Property Value As Integer
            Get
                Return MyBase.Value
            End Get
            Set(value As Integer)
                MyBase.Value = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            ' The base bar may already have drawn itself; the background covers it.
            OnPaintBackground(e)

            Dim lado As Integer = Math.Min(Width, Height) - Math.Max(OuterWidth, ProgressWidth) - 2
            If lado < 4 Then Return
            Dim circulo As New Rectangle((Width - lado) \ 2, (Height - lado) \ 2, lado, lado)

            If InnerColor.A > 0 Then
                Using interior As New SolidBrush(InnerColor)
                    g.FillEllipse(interior, circulo)
                End Using
            End If
            Using exterior As New Pen(OuterColor, OuterWidth)
                g.DrawEllipse(exterior, circulo)
            End Using

            Dim rango As Integer = Maximum - Minimum
            If rango > 0 AndAlso Value > Minimum Then
                Using progreso As New Pen(ProgressColor, ProgressWidth)
                    g.DrawArc(progreso, circulo, StartAngle, CSng(360.0 * (Value - Minimum) / rango))
                End Using
            End If

            Dim zonaTexto As New Rectangle(circulo.X + TextMargin.Left, circulo.Y + TextMargin.Top,
                                           circulo.Width - TextMargin.Horizontal, circulo.Height - TextMargin.Vertical)
            Using formato As New StringFormat()
                formato.Alignment = StringAlignment.Center
                formato.LineAlignment = StringAlignment.Center
                Using pincel As New SolidBrush(ForeColor)
                    ' Only Text is drawn, in Font. SuperscriptText, SubscriptText, SecondaryFont
                    ' and the margins other than TextMargin are never painted here, while the
                    ' library's control draws the superscript and subscript texts beside the
                    ' value.
                    g.DrawString(Text, Font, pincel, zonaTexto, formato)
                End Using
            End Using
        End Sub

    End Class

End Namespace
