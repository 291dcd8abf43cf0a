<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Informes_form
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lista_informes = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.fecha_inicio = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.fecha_fin = New System.Windows.Forms.DateTimePicker()
        Me.grupo_opciones = New System.Windows.Forms.GroupBox()
        Me.op_A = New System.Windows.Forms.CheckBox()
        Me.op_B = New System.Windows.Forms.CheckBox()
        Me.op_C = New System.Windows.Forms.CheckBox()
        Me.op_J = New System.Windows.Forms.CheckBox()
        Me.op_E = New System.Windows.Forms.CheckBox()
        Me.op_F = New System.Windows.Forms.CheckBox()
        Me.op_G = New System.Windows.Forms.CheckBox()
        Me.op_H = New System.Windows.Forms.CheckBox()
        Me.op_I = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lista_cc = New System.Windows.Forms.CheckedListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lista_centros = New System.Windows.Forms.CheckedListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lista_asuntos = New System.Windows.Forms.CheckedListBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lista_empleados = New System.Windows.Forms.CheckedListBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.nombre_fichero = New System.Windows.Forms.TextBox()
        Me.generar = New System.Windows.Forms.Button()
        Me.ayuda = New System.Windows.Forms.LinkLabel()
        Me.grupo_opciones.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tipo de informe"
        '
        'lista_informes
        '
        Me.lista_informes.FormattingEnabled = True
        Me.lista_informes.Items.AddRange(New Object() {"Total horas operarios por centro", "Nóminas y finiquitos", "Horas operarios por días", "Resumen de coste por asunto", "Partes con alertas", "Partes pdte revisión", "Ficha empleado", "Control de horas", "Control de horas por asunto"})
        Me.lista_informes.Location = New System.Drawing.Point(12, 30)
        Me.lista_informes.Name = "lista_informes"
        Me.lista_informes.Size = New System.Drawing.Size(220, 160)
        Me.lista_informes.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 200)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Desde"
        '
        'fecha_inicio
        '
        Me.fecha_inicio.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.fecha_inicio.Location = New System.Drawing.Point(12, 216)
        Me.fecha_inicio.Name = "fecha_inicio"
        Me.fecha_inicio.Size = New System.Drawing.Size(105, 20)
        Me.fecha_inicio.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(127, 200)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Hasta"
        '
        'fecha_fin
        '
        Me.fecha_fin.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.fecha_fin.Location = New System.Drawing.Point(127, 216)
        Me.fecha_fin.Name = "fecha_fin"
        Me.fecha_fin.Size = New System.Drawing.Size(105, 20)
        Me.fecha_fin.TabIndex = 5
        '
        'grupo_opciones
        '
        Me.grupo_opciones.Controls.Add(Me.op_A)
        Me.grupo_opciones.Controls.Add(Me.op_B)
        Me.grupo_opciones.Controls.Add(Me.op_C)
        Me.grupo_opciones.Controls.Add(Me.op_J)
        Me.grupo_opciones.Controls.Add(Me.op_E)
        Me.grupo_opciones.Controls.Add(Me.op_F)
        Me.grupo_opciones.Controls.Add(Me.op_G)
        Me.grupo_opciones.Controls.Add(Me.op_H)
        Me.grupo_opciones.Controls.Add(Me.op_I)
        Me.grupo_opciones.Location = New System.Drawing.Point(12, 250)
        Me.grupo_opciones.Name = "grupo_opciones"
        Me.grupo_opciones.Size = New System.Drawing.Size(220, 250)
        Me.grupo_opciones.TabIndex = 6
        Me.grupo_opciones.TabStop = False
        Me.grupo_opciones.Text = "Opciones"
        '
        'op_A
        '
        Me.op_A.AutoSize = True
        Me.op_A.Location = New System.Drawing.Point(10, 22)
        Me.op_A.Name = "op_A"
        Me.op_A.Size = New System.Drawing.Size(180, 17)
        Me.op_A.TabIndex = 0
        Me.op_A.Tag = "A"
        Me.op_A.Text = "Solo contratos en alta"
        Me.op_A.UseVisualStyleBackColor = True
        '
        'op_B
        '
        Me.op_B.AutoSize = True
        Me.op_B.Location = New System.Drawing.Point(10, 47)
        Me.op_B.Name = "op_B"
        Me.op_B.Size = New System.Drawing.Size(180, 17)
        Me.op_B.TabIndex = 1
        Me.op_B.Tag = "B"
        Me.op_B.Text = "Solo bajas (finiquitos)"
        Me.op_B.UseVisualStyleBackColor = True
        '
        'op_C
        '
        Me.op_C.AutoSize = True
        Me.op_C.Location = New System.Drawing.Point(10, 72)
        Me.op_C.Name = "op_C"
        Me.op_C.Size = New System.Drawing.Size(180, 17)
        Me.op_C.TabIndex = 2
        Me.op_C.Tag = "C"
        Me.op_C.Text = "Pestaña de finiquitos"
        Me.op_C.UseVisualStyleBackColor = True
        '
        'op_J
        '
        Me.op_J.AutoSize = True
        Me.op_J.Location = New System.Drawing.Point(10, 97)
        Me.op_J.Name = "op_J"
        Me.op_J.Size = New System.Drawing.Size(180, 17)
        Me.op_J.TabIndex = 3
        Me.op_J.Tag = "J"
        Me.op_J.Text = "Solo empleados con alertas"
        Me.op_J.UseVisualStyleBackColor = True
        '
        'op_E
        '
        Me.op_E.AutoSize = True
        Me.op_E.Location = New System.Drawing.Point(10, 122)
        Me.op_E.Name = "op_E"
        Me.op_E.Size = New System.Drawing.Size(180, 17)
        Me.op_E.TabIndex = 4
        Me.op_E.Tag = "E"
        Me.op_E.Text = "Detalle de horas teóricas"
        Me.op_E.UseVisualStyleBackColor = True
        '
        'op_F
        '
        Me.op_F.AutoSize = True
        Me.op_F.Location = New System.Drawing.Point(10, 147)
        Me.op_F.Name = "op_F"
        Me.op_F.Size = New System.Drawing.Size(180, 17)
        Me.op_F.TabIndex = 5
        Me.op_F.Tag = "F"
        Me.op_F.Text = "Una pestaña por centro"
        Me.op_F.UseVisualStyleBackColor = True
        '
        'op_G
        '
        Me.op_G.AutoSize = True
        Me.op_G.Location = New System.Drawing.Point(10, 172)
        Me.op_G.Name = "op_G"
        Me.op_G.Size = New System.Drawing.Size(180, 17)
        Me.op_G.TabIndex = 6
        Me.op_G.Tag = "G"
        Me.op_G.Text = "Agrupar por empleado"
        Me.op_G.UseVisualStyleBackColor = True
        '
        'op_H
        '
        Me.op_H.AutoSize = True
        Me.op_H.Location = New System.Drawing.Point(10, 197)
        Me.op_H.Name = "op_H"
        Me.op_H.Size = New System.Drawing.Size(180, 17)
        Me.op_H.TabIndex = 7
        Me.op_H.Tag = "H"
        Me.op_H.Text = "Separar por tipo de hora"
        Me.op_H.UseVisualStyleBackColor = True
        '
        'op_I
        '
        Me.op_I.AutoSize = True
        Me.op_I.Location = New System.Drawing.Point(10, 222)
        Me.op_I.Name = "op_I"
        Me.op_I.Size = New System.Drawing.Size(180, 17)
        Me.op_I.TabIndex = 8
        Me.op_I.Tag = "I"
        Me.op_I.Text = "Incluir picajes sin contrato"
        Me.op_I.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(245, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Cuentas de cotización"
        '
        'lista_cc
        '
        Me.lista_cc.CheckOnClick = True
        Me.lista_cc.FormattingEnabled = True
        Me.lista_cc.Location = New System.Drawing.Point(245, 30)
        Me.lista_cc.Name = "lista_cc"
        Me.lista_cc.Size = New System.Drawing.Size(245, 199)
        Me.lista_cc.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(500, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Centros"
        '
        'lista_centros
        '
        Me.lista_centros.CheckOnClick = True
        Me.lista_centros.FormattingEnabled = True
        Me.lista_centros.Location = New System.Drawing.Point(500, 30)
        Me.lista_centros.Name = "lista_centros"
        Me.lista_centros.Size = New System.Drawing.Size(245, 199)
        Me.lista_centros.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(245, 242)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Asuntos"
        '
        'lista_asuntos
        '
        Me.lista_asuntos.CheckOnClick = True
        Me.lista_asuntos.FormattingEnabled = True
        Me.lista_asuntos.Location = New System.Drawing.Point(245, 260)
        Me.lista_asuntos.Name = "lista_asuntos"
        Me.lista_asuntos.Size = New System.Drawing.Size(245, 199)
        Me.lista_asuntos.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(500, 242)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Empleados"
        '
        'lista_empleados
        '
        Me.lista_empleados.CheckOnClick = True
        Me.lista_empleados.FormattingEnabled = True
        Me.lista_empleados.Location = New System.Drawing.Point(500, 260)
        Me.lista_empleados.Name = "lista_empleados"
        Me.lista_empleados.Size = New System.Drawing.Size(245, 199)
        Me.lista_empleados.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(245, 478)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(97, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Nombre del fichero"
        '
        'nombre_fichero
        '
        Me.nombre_fichero.Location = New System.Drawing.Point(245, 494)
        Me.nombre_fichero.Name = "nombre_fichero"
        Me.nombre_fichero.Size = New System.Drawing.Size(300, 20)
        Me.nombre_fichero.TabIndex = 16
        '
        'generar
        '
        Me.generar.Location = New System.Drawing.Point(655, 490)
        Me.generar.Name = "generar"
        Me.generar.Size = New System.Drawing.Size(90, 28)
        Me.generar.TabIndex = 17
        Me.generar.Text = "Generar"
        Me.generar.UseVisualStyleBackColor = True
        '
        'ayuda
        '
        Me.ayuda.AutoSize = True
        Me.ayuda.Location = New System.Drawing.Point(12, 510)
        Me.ayuda.Name = "ayuda"
        Me.ayuda.Size = New System.Drawing.Size(58, 13)
        Me.ayuda.TabIndex = 18
        Me.ayuda.TabStop = True
        Me.ayuda.Text = "Ayuda (F1)"
        '
        'Informes_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 530)
        Me.Controls.Add(Me.ayuda)
        Me.Controls.Add(Me.generar)
        Me.Controls.Add(Me.nombre_fichero)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lista_empleados)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lista_asuntos)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lista_centros)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lista_cc)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.grupo_opciones)
        Me.Controls.Add(Me.fecha_fin)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.fecha_inicio)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lista_informes)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "Informes_form"
        Me.Text = "Informes"
        Me.grupo_opciones.ResumeLayout(False)
        Me.grupo_opciones.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents lista_informes As ListBox
    Friend WithEvents Label2 As Label
    Friend WithEvents fecha_inicio As DateTimePicker
    Friend WithEvents Label3 As Label
    Friend WithEvents fecha_fin As DateTimePicker
    Friend WithEvents grupo_opciones As GroupBox
    Friend WithEvents op_A As CheckBox
    Friend WithEvents op_B As CheckBox
    Friend WithEvents op_C As CheckBox
    Friend WithEvents op_J As CheckBox
    Friend WithEvents op_E As CheckBox
    Friend WithEvents op_F As CheckBox
    Friend WithEvents op_G As CheckBox
    Friend WithEvents op_H As CheckBox
    Friend WithEvents op_I As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents lista_cc As CheckedListBox
    Friend WithEvents Label5 As Label
    Friend WithEvents lista_centros As CheckedListBox
    Friend WithEvents Label6 As Label
    Friend WithEvents lista_asuntos As CheckedListBox
    Friend WithEvents Label7 As Label
    Friend WithEvents lista_empleados As CheckedListBox
    Friend WithEvents Label8 As Label
    Friend WithEvents nombre_fichero As TextBox
    Friend WithEvents generar As Button
    Friend WithEvents ayuda As LinkLabel
End Class
