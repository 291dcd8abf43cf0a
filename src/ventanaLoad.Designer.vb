<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ventanaLoad
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.loader = New CircularProgressBar.CircularProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'loader
        '
        Me.loader.AnimationFunction = WinFormAnimation.KnownAnimationFunctions.Liner
        Me.loader.AnimationSpeed = 300
        Me.loader.BackColor = System.Drawing.Color.Transparent
        Me.loader.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.loader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.loader.InnerColor = System.Drawing.Color.Transparent
        Me.loader.InnerMargin = 2
        Me.loader.InnerWidth = -1
        Me.loader.Location = New System.Drawing.Point(12, 12)
        Me.loader.MarqueeAnimationSpeed = 2000
        Me.loader.Name = "loader"
        Me.loader.OuterColor = System.Drawing.Color.Silver
        Me.loader.OuterMargin = -15
        Me.loader.OuterWidth = 16
        Me.loader.ProgressColor = System.Drawing.Color.Green
        Me.loader.ProgressWidth = 11
        Me.loader.SecondaryFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.loader.Size = New System.Drawing.Size(99, 89)
        Me.loader.StartAngle = 270
        Me.loader.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.loader.SubscriptColor = System.Drawing.Color.FromArgb(CType(CType(166, Byte), Integer), CType(CType(166, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.loader.SubscriptMargin = New System.Windows.Forms.Padding(10, -35, 0, 0)
        Me.loader.SubscriptText = ""
        Me.loader.SuperscriptColor = System.Drawing.Color.FromArgb(CType(CType(166, Byte), Integer), CType(CType(166, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.loader.SuperscriptMargin = New System.Windows.Forms.Padding(2, 2, 0, 0)
        Me.loader.SuperscriptText = ""
        Me.loader.TabIndex = 6
        Me.loader.Text = "Cargando ..."
        Me.loader.TextMargin = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.loader.Value = 1
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'ventanaLoad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(126, 114)
        Me.ControlBox = False
        Me.Controls.Add(Me.loader)
        Me.ForeColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "ventanaLoad"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ventanaLoad"
        Me.TransparencyKey = System.Drawing.SystemColors.Control
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents loader As CircularProgressBar.CircularProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
