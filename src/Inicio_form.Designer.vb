<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Inicio_form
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
        Me.bt_picaje = New System.Windows.Forms.Button()
        Me.bt_informes = New System.Windows.Forms.Button()
        Me.bt_configuracion = New System.Windows.Forms.Button()
        Me.bt_calendarios = New System.Windows.Forms.Button()
        Me.bt_subcontratas = New System.Windows.Forms.Button()
        Me.bt_informes_generados = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'bt_picaje
        '
        Me.bt_picaje.Location = New System.Drawing.Point(20, 20)
        Me.bt_picaje.Name = "bt_picaje"
        Me.bt_picaje.Size = New System.Drawing.Size(170, 45)
        Me.bt_picaje.TabIndex = 0
        Me.bt_picaje.Text = "Picaje de horas"
        Me.bt_picaje.UseVisualStyleBackColor = True
        '
        'bt_informes
        '
        Me.bt_informes.Location = New System.Drawing.Point(210, 20)
        Me.bt_informes.Name = "bt_informes"
        Me.bt_informes.Size = New System.Drawing.Size(170, 45)
        Me.bt_informes.TabIndex = 1
        Me.bt_informes.Text = "Informes"
        Me.bt_informes.UseVisualStyleBackColor = True
        '
        'bt_configuracion
        '
        Me.bt_configuracion.Location = New System.Drawing.Point(20, 80)
        Me.bt_configuracion.Name = "bt_configuracion"
        Me.bt_configuracion.Size = New System.Drawing.Size(170, 45)
        Me.bt_configuracion.TabIndex = 2
        Me.bt_configuracion.Text = "Configuración"
        Me.bt_configuracion.UseVisualStyleBackColor = True
        '
        'bt_calendarios
        '
        Me.bt_calendarios.Location = New System.Drawing.Point(210, 80)
        Me.bt_calendarios.Name = "bt_calendarios"
        Me.bt_calendarios.Size = New System.Drawing.Size(170, 45)
        Me.bt_calendarios.TabIndex = 3
        Me.bt_calendarios.Text = "Calendarios"
        Me.bt_calendarios.UseVisualStyleBackColor = True
        '
        'bt_subcontratas
        '
        Me.bt_subcontratas.Location = New System.Drawing.Point(20, 140)
        Me.bt_subcontratas.Name = "bt_subcontratas"
        Me.bt_subcontratas.Size = New System.Drawing.Size(170, 45)
        Me.bt_subcontratas.TabIndex = 4
        Me.bt_subcontratas.Text = "Subcontratas"
        Me.bt_subcontratas.UseVisualStyleBackColor = True
        '
        'bt_informes_generados
        '
        Me.bt_informes_generados.Location = New System.Drawing.Point(210, 140)
        Me.bt_informes_generados.Name = "bt_informes_generados"
        Me.bt_informes_generados.Size = New System.Drawing.Size(170, 45)
        Me.bt_informes_generados.TabIndex = 5
        Me.bt_informes_generados.Text = "Informes generados"
        Me.bt_informes_generados.UseVisualStyleBackColor = True
        '
        'Inicio_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 200)
        Me.Controls.Add(Me.bt_picaje)
        Me.Controls.Add(Me.bt_informes)
        Me.Controls.Add(Me.bt_configuracion)
        Me.Controls.Add(Me.bt_calendarios)
        Me.Controls.Add(Me.bt_subcontratas)
        Me.Controls.Add(Me.bt_informes_generados)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "Inicio_form"
        Me.Text = "Control de horas"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents bt_picaje As System.Windows.Forms.Button
    Friend WithEvents bt_informes As System.Windows.Forms.Button
    Friend WithEvents bt_configuracion As System.Windows.Forms.Button
    Friend WithEvents bt_calendarios As System.Windows.Forms.Button
    Friend WithEvents bt_subcontratas As System.Windows.Forms.Button
    Friend WithEvents bt_informes_generados As System.Windows.Forms.Button
End Class
