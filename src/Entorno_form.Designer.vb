<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Entorno_form
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.rb_produccion = New System.Windows.Forms.RadioButton()
        Me.rb_preproduccion = New System.Windows.Forms.RadioButton()
        Me.aceptar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rb_produccion
        '
        Me.rb_produccion.AutoSize = True
        Me.rb_produccion.Location = New System.Drawing.Point(24, 20)
        Me.rb_produccion.Name = "rb_produccion"
        Me.rb_produccion.Size = New System.Drawing.Size(80, 17)
        Me.rb_produccion.TabIndex = 0
        Me.rb_produccion.Text = "Produccion"
        '
        'rb_preproduccion
        '
        Me.rb_preproduccion.AutoSize = True
        Me.rb_preproduccion.Location = New System.Drawing.Point(24, 46)
        Me.rb_preproduccion.Name = "rb_preproduccion"
        Me.rb_preproduccion.Size = New System.Drawing.Size(93, 17)
        Me.rb_preproduccion.TabIndex = 1
        Me.rb_preproduccion.Text = "Preproduccion"
        '
        'aceptar
        '
        Me.aceptar.Location = New System.Drawing.Point(24, 78)
        Me.aceptar.Name = "aceptar"
        Me.aceptar.Size = New System.Drawing.Size(100, 26)
        Me.aceptar.TabIndex = 2
        Me.aceptar.Text = "Aceptar"
        Me.aceptar.UseVisualStyleBackColor = True
        '
        'Entorno_form
        '
        Me.AcceptButton = Me.aceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(200, 120)
        Me.Controls.Add(Me.rb_produccion)
        Me.Controls.Add(Me.rb_preproduccion)
        Me.Controls.Add(Me.aceptar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Entorno_form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Entorno"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents rb_produccion As System.Windows.Forms.RadioButton
    Friend WithEvents rb_preproduccion As System.Windows.Forms.RadioButton
    Friend WithEvents aceptar As System.Windows.Forms.Button
End Class
