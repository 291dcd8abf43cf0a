Partial Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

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
        Me.TabPicaje = New System.Windows.Forms.TabControl()
        Me.TabPage_datos = New System.Windows.Forms.TabPage()
        Me.TabPage_multiple = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dia = New ControlDeHoras.CampoNumerico()
        Me.lock_day = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.mes = New ControlDeHoras.CampoNumerico()
        Me.lock_month = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ano = New ControlDeHoras.CampoNumerico()
        Me.lock_year = New System.Windows.Forms.Button()
        Me.festivo = New System.Windows.Forms.Label()
        Me.pdteError = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.responsable = New System.Windows.Forms.TextBox()
        Me.block_responsable = New System.Windows.Forms.Button()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.cod_parte = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.grid_partes = New System.Windows.Forms.DataGridView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.empleados = New System.Windows.Forms.TextBox()
        Me.lock_empleado = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.cod_RRHH = New System.Windows.Forms.TextBox()
        Me.jornada = New System.Windows.Forms.Label()
        Me.porcentaje_jornada = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.d_i = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.fecha_contrato = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.cc = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.retribucion = New System.Windows.Forms.TextBox()
        Me.baja = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.tlf_empleado = New System.Windows.Forms.Label()
        Me.email_empleado = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.grid_picaje_dia = New System.Windows.Forms.DataGridView()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.total_convencionales = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.total_otras = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.asunto = New System.Windows.Forms.TextBox()
        Me.lock_asunto = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.subasunto = New System.Windows.Forms.TextBox()
        Me.estado_asunto = New System.Windows.Forms.Label()
        Me.nuevo_asunto = New System.Windows.Forms.Button()
        Me.new_subasunto = New System.Windows.Forms.Button()
        Me.btn_borrar_subasunto = New System.Windows.Forms.Button()
        Me.bt_renombrar_subasunto = New System.Windows.Forms.Button()
        Me.bt_asignar_delegacion = New System.Windows.Forms.Button()
        Me.buscarCerrados = New System.Windows.Forms.CheckBox()
        Me.cargar_emple_subasunto = New System.Windows.Forms.Button()
        Me.cargar_emple_todos_subasuntos = New System.Windows.Forms.Button()
        Me.grupo_informacion = New System.Windows.Forms.GroupBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.nombre_asunto = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.responsable_asunto = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.tlf_responsable = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.email_responsable = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.tipo_asunto_label = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.h_normales = New ControlDeHoras.CampoNumerico()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.h_extras = New ControlDeHoras.CampoNumerico()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.h_festivos = New ControlDeHoras.CampoNumerico()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.h_extras_mantenimiento = New ControlDeHoras.CampoNumerico()
        Me.l = New System.Windows.Forms.Label()
        Me.h_extras_nocturnas = New ControlDeHoras.CampoNumerico()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.h_noct = New ControlDeHoras.CampoNumerico()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.h_incapac = New ControlDeHoras.CampoNumerico()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.h_vacaciones = New ControlDeHoras.CampoNumerico()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.h_compensado = New ControlDeHoras.CampoNumerico()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.h_medico = New ControlDeHoras.CampoNumerico()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.h_altaPrev = New ControlDeHoras.CampoNumerico()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.h_faltaInjust = New ControlDeHoras.CampoNumerico()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.h_sindicales = New ControlDeHoras.CampoNumerico()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.h_permRet = New ControlDeHoras.CampoNumerico()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.h_permNoRet = New ControlDeHoras.CampoNumerico()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.h_extra_fest_mant = New ControlDeHoras.CampoNumerico()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.h_extra_noct_mant = New ControlDeHoras.CampoNumerico()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.h_huelga = New ControlDeHoras.CampoNumerico()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.h_sanciones = New ControlDeHoras.CampoNumerico()
        Me.desbloquear_horas = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.notas = New System.Windows.Forms.RichTextBox()
        Me.pendiente_rev = New System.Windows.Forms.CheckBox()
        Me.guardar = New System.Windows.Forms.Button()
        Me.cancelar = New System.Windows.Forms.Button()
        Me.ver_total = New System.Windows.Forms.Button()
        Me.Importar = New System.Windows.Forms.Button()
        Me.ayuda = New System.Windows.Forms.LinkLabel()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.grid_ult_picaje = New System.Windows.Forms.DataGridView()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.porcentaje = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lista_responsables = New System.Windows.Forms.ListBox()
        Me.lista_autocomplete = New System.Windows.Forms.ListBox()
        Me.lista_asuntos = New System.Windows.Forms.ListBox()
        Me.lista_subasuntos = New System.Windows.Forms.ListBox()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.centro = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.empleado_mult = New System.Windows.Forms.TextBox()
        Me.listado_empleados = New System.Windows.Forms.CheckedListBox()
        Me.info_empleados = New System.Windows.Forms.Label()
        Me.emple_select = New System.Windows.Forms.ListBox()
        Me.total_empleados = New System.Windows.Forms.TextBox()
        Me.limpiar_empleados = New System.Windows.Forms.Button()
        Me.calendario = New CustomControls.MonthCalendar()
        Me.new_calendario = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.listado_fechas = New System.Windows.Forms.ListBox()
        Me.total_fechas = New System.Windows.Forms.TextBox()
        Me.info_fechas = New System.Windows.Forms.Label()
        Me.limpiar_horas = New System.Windows.Forms.Button()
        Me.guardar_mult = New System.Windows.Forms.Button()
        Me.cancel_mult = New System.Windows.Forms.Button()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.ProgressBar2 = New System.Windows.Forms.ToolStripProgressBar()
        Me.porcentaje2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lista_centros = New System.Windows.Forms.ListBox()
        Me.ToolTip_block_dia = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_block_mes = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_block_ano = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_block_empleado = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_block_asunto = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_nuevo_asunto = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_resumen = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_guardar = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_cancelar = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_new_calendario = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_limpiar_lista = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_borrar_subasunto = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_renombrar_subasunto = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip1_asignar_delegacion = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_btn_subasuntoEmpl = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_todosSubasuntosEmpl = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cargaInicial_worker = New System.ComponentModel.BackgroundWorker()
        Me.cargaDatos_worker = New System.ComponentModel.BackgroundWorker()
        Me.tipos_horas_worker = New System.ComponentModel.BackgroundWorker()
        Me.ultimo_picaje_worker = New System.ComponentModel.BackgroundWorker()
        Me.partes_worker = New System.ComponentModel.BackgroundWorker()
        Me.eleccion_empleado_worker = New System.ComponentModel.BackgroundWorker()
        Me.festivo_worker = New System.ComponentModel.BackgroundWorker()
        Me.recalcularEmpleados_worker = New System.ComponentModel.BackgroundWorker()
        Me.cargarPicaje_work = New System.ComponentModel.BackgroundWorker()
        Me.resumen_worker = New System.ComponentModel.BackgroundWorker()
        Me.calendario_worker = New System.ComponentModel.BackgroundWorker()
        Me.loaderResumen_worker = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorkerCola = New System.ComponentModel.BackgroundWorker()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.dia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ano, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grid_partes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grid_picaje_dia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_normales, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_extras, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_festivos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_extras_mantenimiento, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_extras_nocturnas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_noct, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_incapac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_vacaciones, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_compensado, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_medico, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_altaPrev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_faltaInjust, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_sindicales, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_permRet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_permNoRet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_extra_fest_mant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_extra_noct_mant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_huelga, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_sanciones, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grid_ult_picaje, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPicaje.SuspendLayout()
        Me.TabPage_datos.SuspendLayout()
        Me.TabPage_multiple.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grupo_informacion.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabPicaje
        '
        Me.TabPicaje.Controls.Add(Me.TabPage_datos)
        Me.TabPicaje.Controls.Add(Me.TabPage_multiple)
        Me.TabPicaje.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabPicaje.Location = New System.Drawing.Point(0, 0)
        Me.TabPicaje.Name = "TabPicaje"
        Me.TabPicaje.SelectedIndex = 0
        Me.TabPicaje.Size = New System.Drawing.Size(1264, 701)
        '
        'TabPage_datos
        '
        Me.TabPage_datos.Controls.Add(Me.lista_responsables)
        Me.TabPage_datos.Controls.Add(Me.lista_autocomplete)
        Me.TabPage_datos.Controls.Add(Me.lista_asuntos)
        Me.TabPage_datos.Controls.Add(Me.lista_subasuntos)
        Me.TabPage_datos.Controls.Add(Me.Label1)
        Me.TabPage_datos.Controls.Add(Me.dia)
        Me.TabPage_datos.Controls.Add(Me.lock_day)
        Me.TabPage_datos.Controls.Add(Me.Label2)
        Me.TabPage_datos.Controls.Add(Me.mes)
        Me.TabPage_datos.Controls.Add(Me.lock_month)
        Me.TabPage_datos.Controls.Add(Me.Label3)
        Me.TabPage_datos.Controls.Add(Me.ano)
        Me.TabPage_datos.Controls.Add(Me.lock_year)
        Me.TabPage_datos.Controls.Add(Me.festivo)
        Me.TabPage_datos.Controls.Add(Me.pdteError)
        Me.TabPage_datos.Controls.Add(Me.Label41)
        Me.TabPage_datos.Controls.Add(Me.responsable)
        Me.TabPage_datos.Controls.Add(Me.block_responsable)
        Me.TabPage_datos.Controls.Add(Me.Label43)
        Me.TabPage_datos.Controls.Add(Me.cod_parte)
        Me.TabPage_datos.Controls.Add(Me.Label42)
        Me.TabPage_datos.Controls.Add(Me.grid_partes)
        Me.TabPage_datos.Controls.Add(Me.Label4)
        Me.TabPage_datos.Controls.Add(Me.empleados)
        Me.TabPage_datos.Controls.Add(Me.lock_empleado)
        Me.TabPage_datos.Controls.Add(Me.Label28)
        Me.TabPage_datos.Controls.Add(Me.cod_RRHH)
        Me.TabPage_datos.Controls.Add(Me.jornada)
        Me.TabPage_datos.Controls.Add(Me.porcentaje_jornada)
        Me.TabPage_datos.Controls.Add(Me.Label22)
        Me.TabPage_datos.Controls.Add(Me.d_i)
        Me.TabPage_datos.Controls.Add(Me.Label37)
        Me.TabPage_datos.Controls.Add(Me.fecha_contrato)
        Me.TabPage_datos.Controls.Add(Me.Label26)
        Me.TabPage_datos.Controls.Add(Me.cc)
        Me.TabPage_datos.Controls.Add(Me.Label29)
        Me.TabPage_datos.Controls.Add(Me.retribucion)
        Me.TabPage_datos.Controls.Add(Me.baja)
        Me.TabPage_datos.Controls.Add(Me.Label36)
        Me.TabPage_datos.Controls.Add(Me.tlf_empleado)
        Me.TabPage_datos.Controls.Add(Me.email_empleado)
        Me.TabPage_datos.Controls.Add(Me.GroupBox2)
        Me.TabPage_datos.Controls.Add(Me.Label5)
        Me.TabPage_datos.Controls.Add(Me.asunto)
        Me.TabPage_datos.Controls.Add(Me.lock_asunto)
        Me.TabPage_datos.Controls.Add(Me.Label23)
        Me.TabPage_datos.Controls.Add(Me.subasunto)
        Me.TabPage_datos.Controls.Add(Me.estado_asunto)
        Me.TabPage_datos.Controls.Add(Me.nuevo_asunto)
        Me.TabPage_datos.Controls.Add(Me.new_subasunto)
        Me.TabPage_datos.Controls.Add(Me.btn_borrar_subasunto)
        Me.TabPage_datos.Controls.Add(Me.bt_renombrar_subasunto)
        Me.TabPage_datos.Controls.Add(Me.bt_asignar_delegacion)
        Me.TabPage_datos.Controls.Add(Me.buscarCerrados)
        Me.TabPage_datos.Controls.Add(Me.cargar_emple_subasunto)
        Me.TabPage_datos.Controls.Add(Me.cargar_emple_todos_subasuntos)
        Me.TabPage_datos.Controls.Add(Me.grupo_informacion)
        Me.TabPage_datos.Controls.Add(Me.GroupBox1)
        Me.TabPage_datos.Controls.Add(Me.Label19)
        Me.TabPage_datos.Controls.Add(Me.notas)
        Me.TabPage_datos.Controls.Add(Me.pendiente_rev)
        Me.TabPage_datos.Controls.Add(Me.guardar)
        Me.TabPage_datos.Controls.Add(Me.cancelar)
        Me.TabPage_datos.Controls.Add(Me.ver_total)
        Me.TabPage_datos.Controls.Add(Me.Importar)
        Me.TabPage_datos.Controls.Add(Me.ayuda)
        Me.TabPage_datos.Controls.Add(Me.Label33)
        Me.TabPage_datos.Controls.Add(Me.grid_ult_picaje)
        Me.TabPage_datos.Controls.Add(Me.StatusStrip1)
        Me.TabPage_datos.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_datos.Name = "TabPage_datos"
        Me.TabPage_datos.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_datos.Size = New System.Drawing.Size(1256, 675)
        Me.TabPage_datos.Text = "Picaje individual"
        Me.TabPage_datos.UseVisualStyleBackColor = True
        '
        'TabPage_multiple
        '
        Me.TabPage_multiple.Controls.Add(Me.lista_centros)
        Me.TabPage_multiple.Controls.Add(Me.Splitter1)
        Me.TabPage_multiple.Controls.Add(Me.Label24)
        Me.TabPage_multiple.Controls.Add(Me.centro)
        Me.TabPage_multiple.Controls.Add(Me.Label27)
        Me.TabPage_multiple.Controls.Add(Me.empleado_mult)
        Me.TabPage_multiple.Controls.Add(Me.listado_empleados)
        Me.TabPage_multiple.Controls.Add(Me.info_empleados)
        Me.TabPage_multiple.Controls.Add(Me.emple_select)
        Me.TabPage_multiple.Controls.Add(Me.total_empleados)
        Me.TabPage_multiple.Controls.Add(Me.limpiar_empleados)
        Me.TabPage_multiple.Controls.Add(Me.calendario)
        Me.TabPage_multiple.Controls.Add(Me.new_calendario)
        Me.TabPage_multiple.Controls.Add(Me.Label25)
        Me.TabPage_multiple.Controls.Add(Me.listado_fechas)
        Me.TabPage_multiple.Controls.Add(Me.total_fechas)
        Me.TabPage_multiple.Controls.Add(Me.info_fechas)
        Me.TabPage_multiple.Controls.Add(Me.limpiar_horas)
        Me.TabPage_multiple.Controls.Add(Me.guardar_mult)
        Me.TabPage_multiple.Controls.Add(Me.cancel_mult)
        Me.TabPage_multiple.Controls.Add(Me.StatusStrip2)
        Me.TabPage_multiple.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_multiple.Name = "TabPage_multiple"
        Me.TabPage_multiple.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_multiple.Size = New System.Drawing.Size(1256, 675)
        Me.TabPage_multiple.Text = "Picaje múltiple"
        Me.TabPage_multiple.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 13)
        Me.Label1.Text = "Día"
        '
        'dia
        '
        Me.dia.Location = New System.Drawing.Point(40, 12)
        Me.dia.Maximum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.dia.Name = "dia"
        Me.dia.Size = New System.Drawing.Size(45, 20)
        Me.dia.TabIndex = 0
        '
        'lock_day
        '
        Me.lock_day.Image = Global.ControlDeHoras.My.Resources.Resources.candadoAbierto
        Me.lock_day.Location = New System.Drawing.Point(88, 10)
        Me.lock_day.Name = "lock_day"
        Me.lock_day.Size = New System.Drawing.Size(26, 24)
        Me.lock_day.TabStop = False
        Me.lock_day.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(122, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 13)
        Me.Label2.Text = "Mes"
        '
        'mes
        '
        Me.mes.Location = New System.Drawing.Point(155, 12)
        Me.mes.Maximum = New Decimal(New Integer() {13, 0, 0, 0})
        Me.mes.Name = "mes"
        Me.mes.Size = New System.Drawing.Size(45, 20)
        Me.mes.TabIndex = 1
        '
        'lock_month
        '
        Me.lock_month.Image = Global.ControlDeHoras.My.Resources.Resources.candadoAbierto
        Me.lock_month.Location = New System.Drawing.Point(203, 10)
        Me.lock_month.Name = "lock_month"
        Me.lock_month.Size = New System.Drawing.Size(26, 24)
        Me.lock_month.TabStop = False
        Me.lock_month.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(237, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(22, 13)
        Me.Label3.Text = "Año"
        '
        'ano
        '
        Me.ano.Location = New System.Drawing.Point(267, 12)
        Me.ano.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.ano.Name = "ano"
        Me.ano.Size = New System.Drawing.Size(60, 20)
        Me.ano.TabIndex = 2
        '
        'lock_year
        '
        Me.lock_year.Image = Global.ControlDeHoras.My.Resources.Resources.candadoAbierto
        Me.lock_year.Location = New System.Drawing.Point(330, 10)
        Me.lock_year.Name = "lock_year"
        Me.lock_year.Size = New System.Drawing.Size(26, 24)
        Me.lock_year.TabStop = False
        Me.lock_year.UseVisualStyleBackColor = True
        '
        'festivo
        '
        Me.festivo.AutoSize = True
        Me.festivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.festivo.ForeColor = System.Drawing.Color.Red
        Me.festivo.Location = New System.Drawing.Point(370, 15)
        Me.festivo.Name = "festivo"
        Me.festivo.Size = New System.Drawing.Size(10, 13)
        Me.festivo.Text = ""
        '
        'pdteError
        '
        Me.pdteError.AutoSize = False
        Me.pdteError.Location = New System.Drawing.Point(1150, 15)
        Me.pdteError.Name = "pdteError"
        Me.pdteError.Size = New System.Drawing.Size(100, 13)
        Me.pdteError.Text = "Pendientes: 0"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(10, 49)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(70, 13)
        Me.Label41.Text = "Responsable"
        '
        'responsable
        '
        Me.responsable.Location = New System.Drawing.Point(95, 46)
        Me.responsable.Name = "responsable"
        Me.responsable.Size = New System.Drawing.Size(320, 20)
        Me.responsable.TabIndex = 3
        '
        'block_responsable
        '
        Me.block_responsable.Image = Global.ControlDeHoras.My.Resources.Resources.candadoAbierto
        Me.block_responsable.Location = New System.Drawing.Point(418, 44)
        Me.block_responsable.Name = "block_responsable"
        Me.block_responsable.Size = New System.Drawing.Size(26, 24)
        Me.block_responsable.TabStop = False
        Me.block_responsable.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(455, 49)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(34, 13)
        Me.Label43.Text = "Parte"
        '
        'cod_parte
        '
        Me.cod_parte.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cod_parte.Enabled = False
        Me.cod_parte.FormattingEnabled = True
        Me.cod_parte.Location = New System.Drawing.Point(495, 46)
        Me.cod_parte.Name = "cod_parte"
        Me.cod_parte.Size = New System.Drawing.Size(100, 21)
        Me.cod_parte.TabIndex = 4
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(620, 15)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(136, 13)
        Me.Label42.Text = "Partes del responsable"
        '
        'grid_partes
        '
        Me.grid_partes.AllowUserToAddRows = False
        Me.grid_partes.AllowUserToDeleteRows = False
        Me.grid_partes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_partes.Location = New System.Drawing.Point(620, 34)
        Me.grid_partes.Name = "grid_partes"
        Me.grid_partes.ReadOnly = True
        Me.grid_partes.RowHeadersVisible = False
        Me.grid_partes.Size = New System.Drawing.Size(630, 100)
        Me.grid_partes.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 13)
        Me.Label4.Text = "Empleado"
        '
        'empleados
        '
        Me.empleados.Location = New System.Drawing.Point(95, 80)
        Me.empleados.Name = "empleados"
        Me.empleados.Size = New System.Drawing.Size(320, 20)
        Me.empleados.TabIndex = 5
        '
        'lock_empleado
        '
        Me.lock_empleado.Image = Global.ControlDeHoras.My.Resources.Resources.candadoAbierto
        Me.lock_empleado.Location = New System.Drawing.Point(418, 78)
        Me.lock_empleado.Name = "lock_empleado"
        Me.lock_empleado.Size = New System.Drawing.Size(26, 24)
        Me.lock_empleado.TabStop = False
        Me.lock_empleado.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(10, 115)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(58, 13)
        Me.Label28.Text = "Cod. RRHH"
        '
        'cod_RRHH
        '
        Me.cod_RRHH.Location = New System.Drawing.Point(95, 112)
        Me.cod_RRHH.Name = "cod_RRHH"
        Me.cod_RRHH.ReadOnly = True
        Me.cod_RRHH.Size = New System.Drawing.Size(80, 20)
        Me.cod_RRHH.TabStop = False
        '
        'jornada
        '
        Me.jornada.AutoSize = True
        Me.jornada.Location = New System.Drawing.Point(185, 115)
        Me.jornada.Name = "jornada"
        Me.jornada.Size = New System.Drawing.Size(58, 13)
        Me.jornada.Text = "% Jornada"
        '
        'porcentaje_jornada
        '
        Me.porcentaje_jornada.Location = New System.Drawing.Point(250, 112)
        Me.porcentaje_jornada.Name = "porcentaje_jornada"
        Me.porcentaje_jornada.ReadOnly = True
        Me.porcentaje_jornada.Size = New System.Drawing.Size(50, 20)
        Me.porcentaje_jornada.TabStop = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(310, 115)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(22, 13)
        Me.Label22.Text = "D/I"
        '
        'd_i
        '
        Me.d_i.Location = New System.Drawing.Point(335, 112)
        Me.d_i.Name = "d_i"
        Me.d_i.ReadOnly = True
        Me.d_i.Size = New System.Drawing.Size(30, 20)
        Me.d_i.TabStop = False
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(375, 115)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(52, 13)
        Me.Label37.Text = "Contrato"
        '
        'fecha_contrato
        '
        Me.fecha_contrato.AutoSize = True
        Me.fecha_contrato.Location = New System.Drawing.Point(435, 115)
        Me.fecha_contrato.Name = "fecha_contrato"
        Me.fecha_contrato.Size = New System.Drawing.Size(10, 13)
        Me.fecha_contrato.Text = "-"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(10, 143)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(88, 13)
        Me.Label26.Text = "Centro trabajo"
        '
        'cc
        '
        Me.cc.Location = New System.Drawing.Point(95, 140)
        Me.cc.Name = "cc"
        Me.cc.ReadOnly = True
        Me.cc.Size = New System.Drawing.Size(200, 20)
        Me.cc.TabStop = False
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(305, 143)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(70, 13)
        Me.Label29.Text = "Retribución"
        '
        'retribucion
        '
        Me.retribucion.Location = New System.Drawing.Point(380, 140)
        Me.retribucion.Name = "retribucion"
        Me.retribucion.ReadOnly = True
        Me.retribucion.Size = New System.Drawing.Size(80, 20)
        Me.retribucion.TabStop = False
        '
        'baja
        '
        Me.baja.AutoSize = True
        Me.baja.ForeColor = System.Drawing.Color.Red
        Me.baja.Location = New System.Drawing.Point(470, 143)
        Me.baja.Name = "baja"
        Me.baja.Size = New System.Drawing.Size(10, 13)
        Me.baja.Text = ""
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(10, 171)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(76, 13)
        Me.Label36.Text = "Tlf. / Email"
        '
        'tlf_empleado
        '
        Me.tlf_empleado.AutoSize = True
        Me.tlf_empleado.Location = New System.Drawing.Point(95, 171)
        Me.tlf_empleado.Name = "tlf_empleado"
        Me.tlf_empleado.Size = New System.Drawing.Size(10, 13)
        Me.tlf_empleado.Text = "-"
        '
        'email_empleado
        '
        Me.email_empleado.AutoSize = True
        Me.email_empleado.Location = New System.Drawing.Point(200, 171)
        Me.email_empleado.Name = "email_empleado"
        Me.email_empleado.Size = New System.Drawing.Size(10, 13)
        Me.email_empleado.Text = "-"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grid_picaje_dia)
        Me.GroupBox2.Controls.Add(Me.Label39)
        Me.GroupBox2.Controls.Add(Me.total_convencionales)
        Me.GroupBox2.Controls.Add(Me.Label40)
        Me.GroupBox2.Controls.Add(Me.total_otras)
        Me.GroupBox2.Location = New System.Drawing.Point(620, 140)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(630, 150)
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Picajes del día"
        '
        'grid_picaje_dia
        '
        Me.grid_picaje_dia.AllowUserToAddRows = False
        Me.grid_picaje_dia.AllowUserToDeleteRows = False
        Me.grid_picaje_dia.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_picaje_dia.Location = New System.Drawing.Point(8, 18)
        Me.grid_picaje_dia.Name = "grid_picaje_dia"
        Me.grid_picaje_dia.ReadOnly = True
        Me.grid_picaje_dia.RowHeadersVisible = False
        Me.grid_picaje_dia.Size = New System.Drawing.Size(614, 100)
        Me.grid_picaje_dia.TabStop = False
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(8, 126)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(130, 13)
        Me.Label39.Text = "Total convencionales:"
        '
        'total_convencionales
        '
        Me.total_convencionales.AutoSize = False
        Me.total_convencionales.Location = New System.Drawing.Point(140, 126)
        Me.total_convencionales.Name = "total_convencionales"
        Me.total_convencionales.Size = New System.Drawing.Size(60, 13)
        Me.total_convencionales.Text = "-"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(220, 126)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(76, 13)
        Me.Label40.Text = "Total otras:"
        '
        'total_otras
        '
        Me.total_otras.AutoSize = False
        Me.total_otras.Location = New System.Drawing.Point(300, 126)
        Me.total_otras.Name = "total_otras"
        Me.total_otras.Size = New System.Drawing.Size(60, 13)
        Me.total_otras.Text = "-"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 203)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 13)
        Me.Label5.Text = "Asunto"
        '
        'asunto
        '
        Me.asunto.Location = New System.Drawing.Point(95, 200)
        Me.asunto.Name = "asunto"
        Me.asunto.Size = New System.Drawing.Size(200, 20)
        Me.asunto.TabIndex = 6
        '
        'lock_asunto
        '
        Me.lock_asunto.Image = Global.ControlDeHoras.My.Resources.Resources.candadoAbierto
        Me.lock_asunto.Location = New System.Drawing.Point(298, 198)
        Me.lock_asunto.Name = "lock_asunto"
        Me.lock_asunto.Size = New System.Drawing.Size(26, 24)
        Me.lock_asunto.TabStop = False
        Me.lock_asunto.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(335, 203)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(58, 13)
        Me.Label23.Text = "Subasunto"
        '
        'subasunto
        '
        Me.subasunto.Location = New System.Drawing.Point(405, 200)
        Me.subasunto.Name = "subasunto"
        Me.subasunto.Size = New System.Drawing.Size(80, 20)
        Me.subasunto.TabIndex = 7
        '
        'estado_asunto
        '
        Me.estado_asunto.AutoSize = True
        Me.estado_asunto.Location = New System.Drawing.Point(490, 203)
        Me.estado_asunto.Name = "estado_asunto"
        Me.estado_asunto.Size = New System.Drawing.Size(10, 13)
        Me.estado_asunto.Text = ""
        '
        'nuevo_asunto
        '
        Me.nuevo_asunto.Location = New System.Drawing.Point(95, 228)
        Me.nuevo_asunto.Name = "nuevo_asunto"
        Me.nuevo_asunto.Size = New System.Drawing.Size(90, 24)
        Me.nuevo_asunto.TabStop = False
        Me.nuevo_asunto.Text = "Nuevo asunto"
        Me.nuevo_asunto.UseVisualStyleBackColor = True
        '
        'new_subasunto
        '
        Me.new_subasunto.Location = New System.Drawing.Point(190, 228)
        Me.new_subasunto.Name = "new_subasunto"
        Me.new_subasunto.Size = New System.Drawing.Size(105, 24)
        Me.new_subasunto.TabStop = False
        Me.new_subasunto.Text = "Nuevo subasunto"
        Me.new_subasunto.UseVisualStyleBackColor = True
        '
        'btn_borrar_subasunto
        '
        Me.btn_borrar_subasunto.Location = New System.Drawing.Point(300, 228)
        Me.btn_borrar_subasunto.Name = "btn_borrar_subasunto"
        Me.btn_borrar_subasunto.Size = New System.Drawing.Size(105, 24)
        Me.btn_borrar_subasunto.TabStop = False
        Me.btn_borrar_subasunto.Text = "Borrar subasunto"
        Me.btn_borrar_subasunto.UseVisualStyleBackColor = True
        '
        'bt_renombrar_subasunto
        '
        Me.bt_renombrar_subasunto.Location = New System.Drawing.Point(410, 228)
        Me.bt_renombrar_subasunto.Name = "bt_renombrar_subasunto"
        Me.bt_renombrar_subasunto.Size = New System.Drawing.Size(90, 24)
        Me.bt_renombrar_subasunto.TabStop = False
        Me.bt_renombrar_subasunto.Text = "Renombrar"
        Me.bt_renombrar_subasunto.UseVisualStyleBackColor = True
        '
        'bt_asignar_delegacion
        '
        Me.bt_asignar_delegacion.Location = New System.Drawing.Point(505, 228)
        Me.bt_asignar_delegacion.Name = "bt_asignar_delegacion"
        Me.bt_asignar_delegacion.Size = New System.Drawing.Size(90, 24)
        Me.bt_asignar_delegacion.TabStop = False
        Me.bt_asignar_delegacion.Text = "Delegación"
        Me.bt_asignar_delegacion.UseVisualStyleBackColor = True
        '
        'buscarCerrados
        '
        Me.buscarCerrados.AutoSize = True
        Me.buscarCerrados.Location = New System.Drawing.Point(95, 262)
        Me.buscarCerrados.Name = "buscarCerrados"
        Me.buscarCerrados.Size = New System.Drawing.Size(104, 17)
        Me.buscarCerrados.TabStop = False
        Me.buscarCerrados.Text = "Incluir cerrados"
        Me.buscarCerrados.UseVisualStyleBackColor = True
        '
        'cargar_emple_subasunto
        '
        Me.cargar_emple_subasunto.Location = New System.Drawing.Point(230, 258)
        Me.cargar_emple_subasunto.Name = "cargar_emple_subasunto"
        Me.cargar_emple_subasunto.Size = New System.Drawing.Size(170, 24)
        Me.cargar_emple_subasunto.TabStop = False
        Me.cargar_emple_subasunto.Text = "Empleados del subasunto"
        Me.cargar_emple_subasunto.UseVisualStyleBackColor = True
        '
        'cargar_emple_todos_subasuntos
        '
        Me.cargar_emple_todos_subasuntos.Location = New System.Drawing.Point(405, 258)
        Me.cargar_emple_todos_subasuntos.Name = "cargar_emple_todos_subasuntos"
        Me.cargar_emple_todos_subasuntos.Size = New System.Drawing.Size(190, 24)
        Me.cargar_emple_todos_subasuntos.TabStop = False
        Me.cargar_emple_todos_subasuntos.Text = "Empleados de todo el asunto"
        Me.cargar_emple_todos_subasuntos.UseVisualStyleBackColor = True
        '
        'grupo_informacion
        '
        Me.grupo_informacion.Controls.Add(Me.Label30)
        Me.grupo_informacion.Controls.Add(Me.nombre_asunto)
        Me.grupo_informacion.Controls.Add(Me.Label31)
        Me.grupo_informacion.Controls.Add(Me.responsable_asunto)
        Me.grupo_informacion.Controls.Add(Me.Label32)
        Me.grupo_informacion.Controls.Add(Me.tlf_responsable)
        Me.grupo_informacion.Controls.Add(Me.Label34)
        Me.grupo_informacion.Controls.Add(Me.email_responsable)
        Me.grupo_informacion.Controls.Add(Me.Label38)
        Me.grupo_informacion.Controls.Add(Me.tipo_asunto_label)
        Me.grupo_informacion.Location = New System.Drawing.Point(620, 295)
        Me.grupo_informacion.Name = "grupo_informacion"
        Me.grupo_informacion.Size = New System.Drawing.Size(630, 95)
        Me.grupo_informacion.TabStop = False
        Me.grupo_informacion.Text = "Información del asunto"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(10, 20)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(40, 13)
        Me.Label30.Text = "Nombre"
        '
        'nombre_asunto
        '
        Me.nombre_asunto.AutoSize = True
        Me.nombre_asunto.Location = New System.Drawing.Point(90, 20)
        Me.nombre_asunto.Name = "nombre_asunto"
        Me.nombre_asunto.Size = New System.Drawing.Size(10, 13)
        Me.nombre_asunto.Text = "-"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(10, 42)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(70, 13)
        Me.Label31.Text = "Responsable"
        '
        'responsable_asunto
        '
        Me.responsable_asunto.AutoSize = True
        Me.responsable_asunto.Location = New System.Drawing.Point(90, 42)
        Me.responsable_asunto.Name = "responsable_asunto"
        Me.responsable_asunto.Size = New System.Drawing.Size(10, 13)
        Me.responsable_asunto.Text = "-"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(320, 42)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(52, 13)
        Me.Label32.Text = "Teléfono"
        '
        'tlf_responsable
        '
        Me.tlf_responsable.AutoSize = True
        Me.tlf_responsable.Location = New System.Drawing.Point(390, 42)
        Me.tlf_responsable.Name = "tlf_responsable"
        Me.tlf_responsable.Size = New System.Drawing.Size(10, 13)
        Me.tlf_responsable.Text = "-"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(10, 64)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(34, 13)
        Me.Label34.Text = "Email"
        '
        'email_responsable
        '
        Me.email_responsable.AutoSize = True
        Me.email_responsable.Location = New System.Drawing.Point(90, 64)
        Me.email_responsable.Name = "email_responsable"
        Me.email_responsable.Size = New System.Drawing.Size(10, 13)
        Me.email_responsable.Text = "-"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(320, 64)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(28, 13)
        Me.Label38.Text = "Tipo"
        '
        'tipo_asunto_label
        '
        Me.tipo_asunto_label.AutoSize = True
        Me.tipo_asunto_label.Location = New System.Drawing.Point(390, 64)
        Me.tipo_asunto_label.Name = "tipo_asunto_label"
        Me.tipo_asunto_label.Size = New System.Drawing.Size(10, 13)
        Me.tipo_asunto_label.Text = "-"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.h_normales)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.h_extras)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.h_festivos)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.h_extras_mantenimiento)
        Me.GroupBox1.Controls.Add(Me.l)
        Me.GroupBox1.Controls.Add(Me.h_extras_nocturnas)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.h_noct)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.h_incapac)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.h_vacaciones)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.h_compensado)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.h_medico)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.h_altaPrev)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.h_faltaInjust)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.h_sindicales)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.h_permRet)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.h_permNoRet)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.h_extra_fest_mant)
        Me.GroupBox1.Controls.Add(Me.Label35)
        Me.GroupBox1.Controls.Add(Me.h_extra_noct_mant)
        Me.GroupBox1.Controls.Add(Me.Label45)
        Me.GroupBox1.Controls.Add(Me.h_huelga)
        Me.GroupBox1.Controls.Add(Me.Label44)
        Me.GroupBox1.Controls.Add(Me.h_sanciones)
        Me.GroupBox1.Controls.Add(Me.desbloquear_horas)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 295)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 210)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Horas"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 13)
        Me.Label6.Text = "Normales"
        '
        'h_normales
        '
        Me.h_normales.DecimalPlaces = 2
        Me.h_normales.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_normales.Location = New System.Drawing.Point(128, 22)
        Me.h_normales.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_normales.Name = "h_normales"
        Me.h_normales.Size = New System.Drawing.Size(65, 20)
        Me.h_normales.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 51)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 13)
        Me.Label7.Text = "Extras"
        '
        'h_extras
        '
        Me.h_extras.DecimalPlaces = 2
        Me.h_extras.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_extras.Location = New System.Drawing.Point(128, 48)
        Me.h_extras.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_extras.Name = "h_extras"
        Me.h_extras.Size = New System.Drawing.Size(65, 20)
        Me.h_extras.TabIndex = 9
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 77)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.Text = "Festivos"
        '
        'h_festivos
        '
        Me.h_festivos.DecimalPlaces = 2
        Me.h_festivos.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_festivos.Location = New System.Drawing.Point(128, 74)
        Me.h_festivos.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_festivos.Name = "h_festivos"
        Me.h_festivos.Size = New System.Drawing.Size(65, 20)
        Me.h_festivos.TabIndex = 10
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(8, 103)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(124, 13)
        Me.Label21.Text = "Extras mantenimiento"
        '
        'h_extras_mantenimiento
        '
        Me.h_extras_mantenimiento.DecimalPlaces = 2
        Me.h_extras_mantenimiento.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_extras_mantenimiento.Location = New System.Drawing.Point(128, 100)
        Me.h_extras_mantenimiento.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_extras_mantenimiento.Name = "h_extras_mantenimiento"
        Me.h_extras_mantenimiento.Size = New System.Drawing.Size(65, 20)
        Me.h_extras_mantenimiento.TabIndex = 11
        '
        'l
        '
        Me.l.AutoSize = True
        Me.l.Location = New System.Drawing.Point(8, 129)
        Me.l.Name = "l"
        Me.l.Size = New System.Drawing.Size(100, 13)
        Me.l.Text = "Extras nocturnas"
        '
        'h_extras_nocturnas
        '
        Me.h_extras_nocturnas.DecimalPlaces = 2
        Me.h_extras_nocturnas.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_extras_nocturnas.Location = New System.Drawing.Point(128, 126)
        Me.h_extras_nocturnas.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_extras_nocturnas.Name = "h_extras_nocturnas"
        Me.h_extras_nocturnas.Size = New System.Drawing.Size(65, 20)
        Me.h_extras_nocturnas.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 155)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(58, 13)
        Me.Label9.Text = "Nocturnas"
        '
        'h_noct
        '
        Me.h_noct.DecimalPlaces = 2
        Me.h_noct.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_noct.Location = New System.Drawing.Point(128, 152)
        Me.h_noct.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_noct.Name = "h_noct"
        Me.h_noct.Size = New System.Drawing.Size(65, 20)
        Me.h_noct.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 181)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(124, 13)
        Me.Label10.Text = "Incapacidad temporal"
        '
        'h_incapac
        '
        Me.h_incapac.DecimalPlaces = 2
        Me.h_incapac.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_incapac.Location = New System.Drawing.Point(128, 178)
        Me.h_incapac.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_incapac.Name = "h_incapac"
        Me.h_incapac.Size = New System.Drawing.Size(65, 20)
        Me.h_incapac.TabIndex = 14
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(205, 25)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 13)
        Me.Label11.Text = "Vacaciones"
        '
        'h_vacaciones
        '
        Me.h_vacaciones.DecimalPlaces = 2
        Me.h_vacaciones.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_vacaciones.Location = New System.Drawing.Point(325, 22)
        Me.h_vacaciones.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_vacaciones.Name = "h_vacaciones"
        Me.h_vacaciones.Size = New System.Drawing.Size(65, 20)
        Me.h_vacaciones.TabIndex = 15
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(205, 51)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(118, 13)
        Me.Label12.Text = "Descanso compensado"
        '
        'h_compensado
        '
        Me.h_compensado.DecimalPlaces = 2
        Me.h_compensado.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_compensado.Location = New System.Drawing.Point(325, 48)
        Me.h_compensado.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_compensado.Name = "h_compensado"
        Me.h_compensado.Size = New System.Drawing.Size(65, 20)
        Me.h_compensado.TabIndex = 16
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(205, 77)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(94, 13)
        Me.Label13.Text = "Consulta médica"
        '
        'h_medico
        '
        Me.h_medico.DecimalPlaces = 2
        Me.h_medico.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_medico.Location = New System.Drawing.Point(325, 74)
        Me.h_medico.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_medico.Name = "h_medico"
        Me.h_medico.Size = New System.Drawing.Size(65, 20)
        Me.h_medico.TabIndex = 17
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(205, 103)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(70, 13)
        Me.Label14.Text = "Alta previa"
        '
        'h_altaPrev
        '
        Me.h_altaPrev.DecimalPlaces = 2
        Me.h_altaPrev.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_altaPrev.Location = New System.Drawing.Point(325, 100)
        Me.h_altaPrev.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_altaPrev.Name = "h_altaPrev"
        Me.h_altaPrev.Size = New System.Drawing.Size(65, 20)
        Me.h_altaPrev.TabIndex = 18
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(205, 129)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(118, 13)
        Me.Label15.Text = "Falta injustificada"
        '
        'h_faltaInjust
        '
        Me.h_faltaInjust.DecimalPlaces = 2
        Me.h_faltaInjust.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_faltaInjust.Location = New System.Drawing.Point(325, 126)
        Me.h_faltaInjust.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_faltaInjust.Name = "h_faltaInjust"
        Me.h_faltaInjust.Size = New System.Drawing.Size(65, 20)
        Me.h_faltaInjust.TabIndex = 19
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(205, 155)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 13)
        Me.Label16.Text = "Sindicales"
        '
        'h_sindicales
        '
        Me.h_sindicales.DecimalPlaces = 2
        Me.h_sindicales.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_sindicales.Location = New System.Drawing.Point(325, 152)
        Me.h_sindicales.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_sindicales.Name = "h_sindicales"
        Me.h_sindicales.Size = New System.Drawing.Size(65, 20)
        Me.h_sindicales.TabIndex = 20
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(205, 181)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(112, 13)
        Me.Label17.Text = "Permiso retribuido"
        '
        'h_permRet
        '
        Me.h_permRet.DecimalPlaces = 2
        Me.h_permRet.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_permRet.Location = New System.Drawing.Point(325, 178)
        Me.h_permRet.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_permRet.Name = "h_permRet"
        Me.h_permRet.Size = New System.Drawing.Size(65, 20)
        Me.h_permRet.TabIndex = 21
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(402, 25)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(130, 13)
        Me.Label18.Text = "Permiso no retribuido"
        '
        'h_permNoRet
        '
        Me.h_permNoRet.DecimalPlaces = 2
        Me.h_permNoRet.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_permNoRet.Location = New System.Drawing.Point(522, 22)
        Me.h_permNoRet.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_permNoRet.Name = "h_permNoRet"
        Me.h_permNoRet.Size = New System.Drawing.Size(65, 20)
        Me.h_permNoRet.TabIndex = 22
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(402, 51)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(112, 13)
        Me.Label20.Text = "Extras fest. mant."
        '
        'h_extra_fest_mant
        '
        Me.h_extra_fest_mant.DecimalPlaces = 2
        Me.h_extra_fest_mant.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_extra_fest_mant.Location = New System.Drawing.Point(522, 48)
        Me.h_extra_fest_mant.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_extra_fest_mant.Name = "h_extra_fest_mant"
        Me.h_extra_fest_mant.Size = New System.Drawing.Size(65, 20)
        Me.h_extra_fest_mant.TabIndex = 23
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(402, 77)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(112, 13)
        Me.Label35.Text = "Extras noct. mant."
        '
        'h_extra_noct_mant
        '
        Me.h_extra_noct_mant.DecimalPlaces = 2
        Me.h_extra_noct_mant.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_extra_noct_mant.Location = New System.Drawing.Point(522, 74)
        Me.h_extra_noct_mant.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_extra_noct_mant.Name = "h_extra_noct_mant"
        Me.h_extra_noct_mant.Size = New System.Drawing.Size(65, 20)
        Me.h_extra_noct_mant.TabIndex = 24
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(402, 103)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(40, 13)
        Me.Label45.Text = "Huelga"
        '
        'h_huelga
        '
        Me.h_huelga.DecimalPlaces = 2
        Me.h_huelga.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_huelga.Location = New System.Drawing.Point(522, 100)
        Me.h_huelga.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_huelga.Name = "h_huelga"
        Me.h_huelga.Size = New System.Drawing.Size(65, 20)
        Me.h_huelga.TabIndex = 25
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(402, 129)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(58, 13)
        Me.Label44.Text = "Sanciones"
        '
        'h_sanciones
        '
        Me.h_sanciones.DecimalPlaces = 2
        Me.h_sanciones.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.h_sanciones.Location = New System.Drawing.Point(522, 126)
        Me.h_sanciones.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.h_sanciones.Name = "h_sanciones"
        Me.h_sanciones.Size = New System.Drawing.Size(65, 20)
        Me.h_sanciones.TabIndex = 26
        '
        'desbloquear_horas
        '
        Me.desbloquear_horas.Location = New System.Drawing.Point(402, 152)
        Me.desbloquear_horas.Name = "desbloquear_horas"
        Me.desbloquear_horas.Size = New System.Drawing.Size(183, 24)
        Me.desbloquear_horas.TabStop = False
        Me.desbloquear_horas.Text = "Desbloquear horas"
        Me.desbloquear_horas.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(620, 400)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(34, 13)
        Me.Label19.Text = "Notas"
        '
        'notas
        '
        Me.notas.Location = New System.Drawing.Point(620, 418)
        Me.notas.Name = "notas"
        Me.notas.Size = New System.Drawing.Size(630, 50)
        Me.notas.TabIndex = 27
        Me.notas.Text = ""
        '
        'pendiente_rev
        '
        Me.pendiente_rev.AutoSize = True
        Me.pendiente_rev.Location = New System.Drawing.Point(620, 474)
        Me.pendiente_rev.Name = "pendiente_rev"
        Me.pendiente_rev.Size = New System.Drawing.Size(126, 17)
        Me.pendiente_rev.TabIndex = 28
        Me.pendiente_rev.Text = "Pendiente de revisar"
        Me.pendiente_rev.UseVisualStyleBackColor = True
        '
        'guardar
        '
        Me.guardar.Location = New System.Drawing.Point(10, 515)
        Me.guardar.Name = "guardar"
        Me.guardar.Size = New System.Drawing.Size(110, 36)
        Me.guardar.TabIndex = 29
        Me.guardar.Text = "Guardar (F12)"
        Me.guardar.UseVisualStyleBackColor = True
        '
        'cancelar
        '
        Me.cancelar.Location = New System.Drawing.Point(125, 515)
        Me.cancelar.Name = "cancelar"
        Me.cancelar.Size = New System.Drawing.Size(110, 36)
        Me.cancelar.TabIndex = 30
        Me.cancelar.Text = "Cancelar (ESC)"
        Me.cancelar.UseVisualStyleBackColor = True
        '
        'ver_total
        '
        Me.ver_total.Location = New System.Drawing.Point(240, 515)
        Me.ver_total.Name = "ver_total"
        Me.ver_total.Size = New System.Drawing.Size(130, 36)
        Me.ver_total.TabIndex = 31
        Me.ver_total.Text = "Resumen picajes"
        Me.ver_total.UseVisualStyleBackColor = True
        '
        'Importar
        '
        Me.Importar.Location = New System.Drawing.Point(375, 515)
        Me.Importar.Name = "Importar"
        Me.Importar.Size = New System.Drawing.Size(90, 36)
        Me.Importar.TabIndex = 32
        Me.Importar.Text = "Importar"
        Me.Importar.UseVisualStyleBackColor = True
        '
        'ayuda
        '
        Me.ayuda.AutoSize = True
        Me.ayuda.Location = New System.Drawing.Point(560, 527)
        Me.ayuda.Name = "ayuda"
        Me.ayuda.Size = New System.Drawing.Size(37, 13)
        Me.ayuda.TabIndex = 33
        Me.ayuda.TabStop = True
        Me.ayuda.Text = "Ayuda"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(620, 500)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(82, 13)
        Me.Label33.Text = "Último picaje"
        '
        'grid_ult_picaje
        '
        Me.grid_ult_picaje.AllowUserToAddRows = False
        Me.grid_ult_picaje.AllowUserToDeleteRows = False
        Me.grid_ult_picaje.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_ult_picaje.Location = New System.Drawing.Point(620, 518)
        Me.grid_ult_picaje.Name = "grid_ult_picaje"
        Me.grid_ult_picaje.ReadOnly = True
        Me.grid_ult_picaje.RowHeadersVisible = False
        Me.grid_ult_picaje.Size = New System.Drawing.Size(630, 55)
        Me.grid_ult_picaje.TabStop = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgressBar, Me.porcentaje, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(3, 650)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1250, 22)
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ProgressBar
        '
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(300, 16)
        '
        'porcentaje
        '
        Me.porcentaje.Name = "porcentaje"
        Me.porcentaje.Size = New System.Drawing.Size(24, 17)
        Me.porcentaje.Text = "0 %"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'lista_responsables
        '
        Me.lista_responsables.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lista_responsables.FormattingEnabled = True
        Me.lista_responsables.Location = New System.Drawing.Point(95, 67)
        Me.lista_responsables.Name = "lista_responsables"
        Me.lista_responsables.Size = New System.Drawing.Size(320, 95)
        Me.lista_responsables.TabStop = False
        '
        'lista_autocomplete
        '
        Me.lista_autocomplete.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lista_autocomplete.FormattingEnabled = True
        Me.lista_autocomplete.Location = New System.Drawing.Point(95, 101)
        Me.lista_autocomplete.Name = "lista_autocomplete"
        Me.lista_autocomplete.Size = New System.Drawing.Size(320, 95)
        Me.lista_autocomplete.TabStop = False
        '
        'lista_asuntos
        '
        Me.lista_asuntos.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lista_asuntos.FormattingEnabled = True
        Me.lista_asuntos.Location = New System.Drawing.Point(95, 221)
        Me.lista_asuntos.Name = "lista_asuntos"
        Me.lista_asuntos.Size = New System.Drawing.Size(200, 95)
        Me.lista_asuntos.TabStop = False
        '
        'lista_subasuntos
        '
        Me.lista_subasuntos.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lista_subasuntos.FormattingEnabled = True
        Me.lista_subasuntos.Location = New System.Drawing.Point(405, 221)
        Me.lista_subasuntos.Name = "lista_subasuntos"
        Me.lista_subasuntos.Size = New System.Drawing.Size(80, 95)
        Me.lista_subasuntos.TabStop = False
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(3, 3)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 647)
        Me.Splitter1.TabStop = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(10, 15)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(40, 13)
        Me.Label24.Text = "Centro"
        '
        'centro
        '
        Me.centro.Location = New System.Drawing.Point(80, 12)
        Me.centro.Name = "centro"
        Me.centro.Size = New System.Drawing.Size(300, 20)
        Me.centro.TabIndex = 0
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(10, 45)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(52, 13)
        Me.Label27.Text = "Empleado"
        '
        'empleado_mult
        '
        Me.empleado_mult.Location = New System.Drawing.Point(80, 42)
        Me.empleado_mult.Name = "empleado_mult"
        Me.empleado_mult.Size = New System.Drawing.Size(300, 20)
        Me.empleado_mult.TabIndex = 1
        '
        'listado_empleados
        '
        Me.listado_empleados.CheckOnClick = True
        Me.listado_empleados.FormattingEnabled = True
        Me.listado_empleados.Location = New System.Drawing.Point(10, 75)
        Me.listado_empleados.Name = "listado_empleados"
        Me.listado_empleados.Size = New System.Drawing.Size(370, 304)
        Me.listado_empleados.TabIndex = 2
        '
        'info_empleados
        '
        Me.info_empleados.AutoSize = True
        Me.info_empleados.Location = New System.Drawing.Point(390, 55)
        Me.info_empleados.Name = "info_empleados"
        Me.info_empleados.Size = New System.Drawing.Size(10, 13)
        Me.info_empleados.Text = ""
        '
        'emple_select
        '
        Me.emple_select.FormattingEnabled = True
        Me.emple_select.Location = New System.Drawing.Point(390, 75)
        Me.emple_select.Name = "emple_select"
        Me.emple_select.Size = New System.Drawing.Size(250, 303)
        Me.emple_select.TabIndex = 3
        '
        'total_empleados
        '
        Me.total_empleados.Location = New System.Drawing.Point(390, 385)
        Me.total_empleados.Name = "total_empleados"
        Me.total_empleados.ReadOnly = True
        Me.total_empleados.Size = New System.Drawing.Size(50, 20)
        Me.total_empleados.TabStop = False
        '
        'limpiar_empleados
        '
        Me.limpiar_empleados.Location = New System.Drawing.Point(445, 383)
        Me.limpiar_empleados.Name = "limpiar_empleados"
        Me.limpiar_empleados.Size = New System.Drawing.Size(130, 24)
        Me.limpiar_empleados.TabStop = False
        Me.limpiar_empleados.Text = "Limpiar empleados"
        Me.limpiar_empleados.UseVisualStyleBackColor = True
        '
        'calendario
        '
        Me.calendario.Location = New System.Drawing.Point(650, 40)
        Me.calendario.Name = "calendario"
        Me.calendario.Size = New System.Drawing.Size(410, 335)
        Me.calendario.TabIndex = 4
        '
        'new_calendario
        '
        Me.new_calendario.Location = New System.Drawing.Point(660, 383)
        Me.new_calendario.Name = "new_calendario"
        Me.new_calendario.Size = New System.Drawing.Size(130, 24)
        Me.new_calendario.TabStop = False
        Me.new_calendario.Text = "Nuevo calendario"
        Me.new_calendario.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(1070, 15)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(40, 13)
        Me.Label25.Text = "Fechas"
        '
        'listado_fechas
        '
        Me.listado_fechas.FormattingEnabled = True
        Me.listado_fechas.Location = New System.Drawing.Point(1070, 40)
        Me.listado_fechas.Name = "listado_fechas"
        Me.listado_fechas.Size = New System.Drawing.Size(170, 303)
        Me.listado_fechas.TabIndex = 5
        '
        'total_fechas
        '
        Me.total_fechas.Location = New System.Drawing.Point(1070, 350)
        Me.total_fechas.Name = "total_fechas"
        Me.total_fechas.ReadOnly = True
        Me.total_fechas.Size = New System.Drawing.Size(50, 20)
        Me.total_fechas.TabStop = False
        '
        'info_fechas
        '
        Me.info_fechas.AutoSize = True
        Me.info_fechas.Location = New System.Drawing.Point(1125, 353)
        Me.info_fechas.Name = "info_fechas"
        Me.info_fechas.Size = New System.Drawing.Size(10, 13)
        Me.info_fechas.Text = ""
        '
        'limpiar_horas
        '
        Me.limpiar_horas.Location = New System.Drawing.Point(1070, 383)
        Me.limpiar_horas.Name = "limpiar_horas"
        Me.limpiar_horas.Size = New System.Drawing.Size(170, 24)
        Me.limpiar_horas.TabStop = False
        Me.limpiar_horas.Text = "Limpiar fechas"
        Me.limpiar_horas.UseVisualStyleBackColor = True
        '
        'guardar_mult
        '
        Me.guardar_mult.Location = New System.Drawing.Point(10, 420)
        Me.guardar_mult.Name = "guardar_mult"
        Me.guardar_mult.Size = New System.Drawing.Size(110, 36)
        Me.guardar_mult.TabIndex = 6
        Me.guardar_mult.Text = "Guardar (F12)"
        Me.guardar_mult.UseVisualStyleBackColor = True
        '
        'cancel_mult
        '
        Me.cancel_mult.Location = New System.Drawing.Point(125, 420)
        Me.cancel_mult.Name = "cancel_mult"
        Me.cancel_mult.Size = New System.Drawing.Size(110, 36)
        Me.cancel_mult.TabIndex = 7
        Me.cancel_mult.Text = "Cancelar (ESC)"
        Me.cancel_mult.UseVisualStyleBackColor = True
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgressBar2, Me.porcentaje2, Me.ToolStripStatusLabel3})
        Me.StatusStrip2.Location = New System.Drawing.Point(3, 650)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(1250, 22)
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(300, 16)
        '
        'porcentaje2
        '
        Me.porcentaje2.Name = "porcentaje2"
        Me.porcentaje2.Size = New System.Drawing.Size(24, 17)
        Me.porcentaje2.Text = "0 %"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(0, 17)
        '
        'lista_centros
        '
        Me.lista_centros.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lista_centros.FormattingEnabled = True
        Me.lista_centros.Location = New System.Drawing.Point(80, 33)
        Me.lista_centros.Name = "lista_centros"
        Me.lista_centros.Size = New System.Drawing.Size(300, 95)
        Me.lista_centros.TabStop = False
        Me.lista_centros.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'ultimo_picaje_worker
        '
        Me.ultimo_picaje_worker.WorkerSupportsCancellation = True
        '
        'partes_worker
        '
        Me.partes_worker.WorkerSupportsCancellation = True
        '
        'eleccion_empleado_worker
        '
        Me.eleccion_empleado_worker.WorkerSupportsCancellation = True
        '
        'festivo_worker
        '
        Me.festivo_worker.WorkerSupportsCancellation = True
        '
        'recalcularEmpleados_worker
        '
        Me.recalcularEmpleados_worker.WorkerSupportsCancellation = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = ""
        Me.OpenFileDialog1.Filter = "Excel|*.xlsx;*.xls"
        '
        'NuevoParte_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1264, 701)
        Me.Controls.Add(Me.TabPicaje)
        Me.KeyPreview = True
        Me.Name = "NuevoParte_form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Picaje de horas"
        CType(Me.dia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ano, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid_partes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid_picaje_dia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_normales, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_extras, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_festivos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_extras_mantenimiento, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_extras_nocturnas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_noct, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_incapac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_vacaciones, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_compensado, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_medico, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_altaPrev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_faltaInjust, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_sindicales, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_permRet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_permNoRet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_extra_fest_mant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_extra_noct_mant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_huelga, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_sanciones, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid_ult_picaje, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPicaje.ResumeLayout(False)
        Me.TabPage_datos.ResumeLayout(False)
        Me.TabPage_datos.PerformLayout()
        Me.TabPage_multiple.ResumeLayout(False)
        Me.TabPage_multiple.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grupo_informacion.ResumeLayout(False)
        Me.grupo_informacion.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public _idsModificar As New List(Of String)
    Dim meses As New Hashtable
    Dim todosEmpleados As New List(Of String)
    Dim todosAsuntos As New List(Of String)
    Dim todosCentros As New List(Of String)
    Dim todosDelegaciones As New List(Of String)
    Dim tool As New Tools
    Dim multiple As Boolean = False
    Dim seleccionadas As New List(Of String)
    Dim permisos As New Hashtable
    Dim alertaActiva As Boolean = False
    Dim seleccionadoCero As Boolean = False
    Dim camposHoras As New Hashtable
    Dim fecha As String = ""
    Public cod_empleado As Long = 0
    Public id_asunto As Long = 0
    Dim empleado_picaje As String = ""
    Dim id_historico_contrato_old As String = ""
    Dim empleado_old As String = ""
    Dim revision As String = ""
    Dim id_subasunto_old As String = ""
    Dim f_picaje_old As String = ""
    Dim observaciones_old As String = ""
    Dim is_pdte_revisar_old As String = ""
    Dim id_empleado_creacion_old As String = ""
    Dim fh_creacion_picaje_old As String = ""
    Dim id_empleado_mod_old As String = ""
    Dim fh_mod_old As String = ""
    Dim fecha_old As String = ""
    Dim horas_old As New Hashtable
    Dim asunto_old As String = ""
    Dim subasunto_old_num As String = ""
    Dim subasunto_old_letra As String = ""
    Dim subasunto_old_letra_post As String = ""
    Dim centro_trabajo_old As String = ""
    Dim retri_old As String = ""

    Dim d_i_old As String = ""
    Dim cod_RRHH_old As String = ""
    Dim jornada_old As String = ""
    Dim tipos_horas_asunto() As String = {}
    Dim is_festivo As Integer = 0
    Dim mensajeAlerta As Boolean = True
    Dim AsuntoSel As String = ""
    Dim frml As Object = New ventanaLoad
    Dim indiceAyuda As Integer = 1
    Dim emplPick As String = "-1"
    Dim err As New ControlErrores
    Dim tempoCallBack As Threading.TimerCallback = AddressOf estadoArrayError
    Dim tempo As New Threading.Timer(tempoCallBack, Nothing, 0, 1000)
    Dim cod_parteSelect As Integer = -1
    Dim responsableSelect As String = ""
    Dim responsableOld As String = ""
    Dim parteOld As String = ""
    Dim codResponsableOld As String = ""
    Dim buscarAsuntosCerrados As Boolean = False
End Class
