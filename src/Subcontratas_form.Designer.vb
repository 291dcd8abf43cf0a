Partial Class Subcontratas_form
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage_subcontratas = New System.Windows.Forms.TabPage()
        Me.TabPage_empl_subc = New System.Windows.Forms.TabPage()
        Me.TabPage_certificar = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Etts = New System.Windows.Forms.TextBox()
        Me.lock_ett = New System.Windows.Forms.Button()
        Me.Lista_etts = New System.Windows.Forms.ListBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.centro_cotizacion = New System.Windows.Forms.TextBox()
        Me.Lista_centrocotizacion = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ccc = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.subcontrata = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.cb_empresa = New System.Windows.Forms.ComboBox()
        Me.lock_empresa = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pedido = New System.Windows.Forms.TextBox()
        Me.Lista_pedido = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtp_F_pedido_ett = New System.Windows.Forms.DateTimePicker()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.DateTimePicker6 = New System.Windows.Forms.DateTimePicker()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.tb_HorasPrevistas = New System.Windows.Forms.TextBox()
        Me.Guardar_contrato = New System.Windows.Forms.Button()
        Me.bt_nuevo_contrato = New System.Windows.Forms.Button()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.grid_contratos_ett = New System.Windows.Forms.DataGridView()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.dtg_pedidos_cybenor = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lista_subcontratas = New System.Windows.Forms.ListBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.tb_incr_Festivo = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.tb_incr_Nocturna = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.dtp_inicio_condiciones_ett = New System.Windows.Forms.DateTimePicker()
        Me.Condiciones_etts_comision_ett = New System.Windows.Forms.Button()
        Me.Condiciones_etts_por_categoria = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.tb_categorias_portugal = New System.Windows.Forms.TextBox()
        Me.Lista_categorias_portugal = New System.Windows.Forms.ListBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.tb_coste_h_normal = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.tb_hora_hasta14 = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.tb_hora_mas14 = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.tb_porc_incidencia = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.tb_porc_dieta = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.tb_porc_desplazamiento = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Panel_Documentos_Ett = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Numero_document = New System.Windows.Forms.TextBox()
        Me.ChB_Document = New System.Windows.Forms.CheckBox()
        Me.DateTimePicker_inicio = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker_fin = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker3 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker5 = New System.Windows.Forms.DateTimePicker()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.Importar = New System.Windows.Forms.Button()
        Me.Button_Anadir = New System.Windows.Forms.Button()
        Me.Button_Modificar = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Empleado = New System.Windows.Forms.TextBox()
        Me.info_empleados = New System.Windows.Forms.Label()
        Me.Lista_empleados = New System.Windows.Forms.ListBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Pedido_empleados = New System.Windows.Forms.TextBox()
        Me.Lista_pedidos_empleados = New System.Windows.Forms.ListBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.f_alta = New System.Windows.Forms.DateTimePicker()
        Me.lock_f_alta = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.f_baja = New System.Windows.Forms.DateTimePicker()
        Me.lock_f_baja = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.tb_porcentajeJornada = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.tb_idContrato = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.tb_codSSContrato = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.tb_idSubcontrato = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.tb_DirectoIndirecto = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.tb_ObjetoContrato = New System.Windows.Forms.TextBox()
        Me.lb_categoria_empleado = New System.Windows.Forms.Label()
        Me.tb_categorias = New System.Windows.Forms.TextBox()
        Me.Lista_categorias = New System.Windows.Forms.ListBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.cb_Solvirel = New System.Windows.Forms.ComboBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Añadir_contrato_empleado = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.TextBox19 = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.TextBox20 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Coste_hora_empleado = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.bt_preciohora_personal = New System.Windows.Forms.Button()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.bt_incidencias_personal = New System.Windows.Forms.Button()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.tlp_certificar = New System.Windows.Forms.TableLayoutPanel()
        Me.BackgroundWorker_cargarDatos = New System.ComponentModel.BackgroundWorker()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1.SuspendLayout()
        Me.TabPage_subcontratas.SuspendLayout()
        Me.TabPage_empl_subc.SuspendLayout()
        Me.TabPage_certificar.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel_Documentos_Ett.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.tlp_certificar.SuspendLayout()
        CType(Me.grid_contratos_ett, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtg_pedidos_cybenor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage_subcontratas)
        Me.TabControl1.Controls.Add(Me.TabPage_empl_subc)
        Me.TabControl1.Controls.Add(Me.TabPage_certificar)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1060, 760)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage_subcontratas
        '
        Me.TabPage_subcontratas.Controls.Add(Me.Panel1)
        Me.TabPage_subcontratas.Controls.Add(Me.Panel5)
        Me.TabPage_subcontratas.Controls.Add(Me.Panel6)
        Me.TabPage_subcontratas.Controls.Add(Me.Panel_Documentos_Ett)
        Me.TabPage_subcontratas.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_subcontratas.Name = "TabPage_subcontratas"
        Me.TabPage_subcontratas.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_subcontratas.Size = New System.Drawing.Size(1052, 734)
        Me.TabPage_subcontratas.TabIndex = 0
        Me.TabPage_subcontratas.Text = "ETTs y contratos"
        Me.TabPage_subcontratas.UseVisualStyleBackColor = True
        '
        'TabPage_empl_subc
        '
        Me.TabPage_empl_subc.Controls.Add(Me.Panel3)
        Me.TabPage_empl_subc.Controls.Add(Me.Panel2)
        Me.TabPage_empl_subc.Controls.Add(Me.Panel4)
        Me.TabPage_empl_subc.Controls.Add(Me.Panel9)
        Me.TabPage_empl_subc.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_empl_subc.Name = "TabPage_empl_subc"
        Me.TabPage_empl_subc.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_empl_subc.Size = New System.Drawing.Size(1052, 734)
        Me.TabPage_empl_subc.TabIndex = 1
        Me.TabPage_empl_subc.Text = "Empleados ETT"
        Me.TabPage_empl_subc.UseVisualStyleBackColor = True
        '
        'TabPage_certificar
        '
        Me.TabPage_certificar.Controls.Add(Me.tlp_certificar)
        Me.TabPage_certificar.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_certificar.Name = "TabPage_certificar"
        Me.TabPage_certificar.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_certificar.Size = New System.Drawing.Size(1052, 734)
        Me.TabPage_certificar.TabIndex = 2
        Me.TabPage_certificar.Text = "Certificar"
        Me.TabPage_certificar.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label23)
        Me.Panel1.Controls.Add(Me.Etts)
        Me.Panel1.Controls.Add(Me.lock_ett)
        Me.Panel1.Controls.Add(Me.Lista_etts)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.centro_cotizacion)
        Me.Panel1.Controls.Add(Me.Lista_centrocotizacion)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.ccc)
        Me.Panel1.Controls.Add(Me.Label41)
        Me.Panel1.Controls.Add(Me.subcontrata)
        Me.Panel1.Controls.Add(Me.Label58)
        Me.Panel1.Controls.Add(Me.cb_empresa)
        Me.Panel1.Controls.Add(Me.lock_empresa)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.pedido)
        Me.Panel1.Controls.Add(Me.Lista_pedido)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.dtp_F_pedido_ett)
        Me.Panel1.Controls.Add(Me.Label56)
        Me.Panel1.Controls.Add(Me.DateTimePicker6)
        Me.Panel1.Controls.Add(Me.CheckBox6)
        Me.Panel1.Controls.Add(Me.Label57)
        Me.Panel1.Controls.Add(Me.tb_HorasPrevistas)
        Me.Panel1.Controls.Add(Me.Guardar_contrato)
        Me.Panel1.Controls.Add(Me.bt_nuevo_contrato)
        Me.Panel1.Controls.Add(Me.Label29)
        Me.Panel1.Controls.Add(Me.grid_contratos_ett)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.dtg_pedidos_cybenor)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lista_subcontratas)
        Me.Panel1.Location = New System.Drawing.Point(6, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1040, 500)
        Me.Panel1.TabIndex = 0
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(10, 13)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(30, 13)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "ETT:"
        '
        'Etts
        '
        Me.Etts.Location = New System.Drawing.Point(170, 10)
        Me.Etts.Name = "Etts"
        Me.Etts.Size = New System.Drawing.Size(300, 20)
        Me.Etts.TabIndex = 1
        '
        'lock_ett
        '
        Me.lock_ett.Image = Global.ControlDeHoras.My.Resources.Resources.candadoAbierto
        Me.lock_ett.Location = New System.Drawing.Point(476, 8)
        Me.lock_ett.Name = "lock_ett"
        Me.lock_ett.Size = New System.Drawing.Size(24, 24)
        Me.lock_ett.TabIndex = 2
        Me.lock_ett.Text = ""
        Me.lock_ett.UseVisualStyleBackColor = True
        '
        'Lista_etts
        '
        Me.Lista_etts.FormattingEnabled = True
        Me.Lista_etts.Location = New System.Drawing.Point(170, 34)
        Me.Lista_etts.Name = "Lista_etts"
        Me.Lista_etts.Size = New System.Drawing.Size(300, 69)
        Me.Lista_etts.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 113)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(130, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Centro de cotización ETT:"
        '
        'centro_cotizacion
        '
        Me.centro_cotizacion.Location = New System.Drawing.Point(170, 110)
        Me.centro_cotizacion.Name = "centro_cotizacion"
        Me.centro_cotizacion.Size = New System.Drawing.Size(300, 20)
        Me.centro_cotizacion.TabIndex = 5
        '
        'Lista_centrocotizacion
        '
        Me.Lista_centrocotizacion.FormattingEnabled = True
        Me.Lista_centrocotizacion.Location = New System.Drawing.Point(170, 134)
        Me.Lista_centrocotizacion.Name = "Lista_centrocotizacion"
        Me.Lista_centrocotizacion.Size = New System.Drawing.Size(300, 69)
        Me.Lista_centrocotizacion.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 213)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Cuenta de cotización:"
        '
        'ccc
        '
        Me.ccc.Location = New System.Drawing.Point(170, 210)
        Me.ccc.Name = "ccc"
        Me.ccc.ReadOnly = True
        Me.ccc.Size = New System.Drawing.Size(300, 20)
        Me.ccc.TabIndex = 8
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(10, 239)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(67, 13)
        Me.Label41.TabIndex = 9
        Me.Label41.Text = "Subcontrata:"
        '
        'subcontrata
        '
        Me.subcontrata.Location = New System.Drawing.Point(170, 236)
        Me.subcontrata.Name = "subcontrata"
        Me.subcontrata.ReadOnly = True
        Me.subcontrata.Size = New System.Drawing.Size(300, 20)
        Me.subcontrata.TabIndex = 10
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(10, 265)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(84, 13)
        Me.Label58.TabIndex = 11
        Me.Label58.Text = "Empresa matriz:"
        '
        'cb_empresa
        '
        Me.cb_empresa.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_empresa.FormattingEnabled = True
        Me.cb_empresa.Location = New System.Drawing.Point(170, 262)
        Me.cb_empresa.Name = "cb_empresa"
        Me.cb_empresa.Size = New System.Drawing.Size(300, 21)
        Me.cb_empresa.TabIndex = 12
        '
        'lock_empresa
        '
        Me.lock_empresa.Image = Global.ControlDeHoras.My.Resources.Resources.candadoAbierto
        Me.lock_empresa.Location = New System.Drawing.Point(476, 260)
        Me.lock_empresa.Name = "lock_empresa"
        Me.lock_empresa.Size = New System.Drawing.Size(24, 24)
        Me.lock_empresa.TabIndex = 13
        Me.lock_empresa.Text = ""
        Me.lock_empresa.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 292)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(43, 13)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Pedido:"
        '
        'pedido
        '
        Me.pedido.Location = New System.Drawing.Point(170, 289)
        Me.pedido.Name = "pedido"
        Me.pedido.Size = New System.Drawing.Size(300, 20)
        Me.pedido.TabIndex = 15
        '
        'Lista_pedido
        '
        Me.Lista_pedido.FormattingEnabled = True
        Me.Lista_pedido.Location = New System.Drawing.Point(170, 313)
        Me.Lista_pedido.Name = "Lista_pedido"
        Me.Lista_pedido.Size = New System.Drawing.Size(300, 69)
        Me.Lista_pedido.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 392)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Fecha contrato:"
        '
        'dtp_F_pedido_ett
        '
        Me.dtp_F_pedido_ett.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtp_F_pedido_ett.Location = New System.Drawing.Point(170, 389)
        Me.dtp_F_pedido_ett.Name = "dtp_F_pedido_ett"
        Me.dtp_F_pedido_ett.Size = New System.Drawing.Size(130, 20)
        Me.dtp_F_pedido_ett.TabIndex = 18
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(10, 418)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(97, 13)
        Me.Label56.TabIndex = 19
        Me.Label56.Text = "Fecha fin prevista:"
        '
        'DateTimePicker6
        '
        Me.DateTimePicker6.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DateTimePicker6.Location = New System.Drawing.Point(170, 415)
        Me.DateTimePicker6.Name = "DateTimePicker6"
        Me.DateTimePicker6.Size = New System.Drawing.Size(130, 20)
        Me.DateTimePicker6.TabIndex = 20
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Checked = True
        Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox6.Location = New System.Drawing.Point(310, 417)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(90, 17)
        Me.CheckBox6.TabIndex = 21
        Me.CheckBox6.Text = "Con fecha fin"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(10, 444)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(86, 13)
        Me.Label57.TabIndex = 22
        Me.Label57.Text = "Horas previstas:"
        '
        'tb_HorasPrevistas
        '
        Me.tb_HorasPrevistas.Location = New System.Drawing.Point(170, 441)
        Me.tb_HorasPrevistas.Name = "tb_HorasPrevistas"
        Me.tb_HorasPrevistas.Size = New System.Drawing.Size(80, 20)
        Me.tb_HorasPrevistas.TabIndex = 23
        '
        'Guardar_contrato
        '
        Me.Guardar_contrato.Location = New System.Drawing.Point(170, 467)
        Me.Guardar_contrato.Name = "Guardar_contrato"
        Me.Guardar_contrato.Size = New System.Drawing.Size(145, 25)
        Me.Guardar_contrato.TabIndex = 24
        Me.Guardar_contrato.Text = "Guardar contrato"
        Me.Guardar_contrato.UseVisualStyleBackColor = True
        '
        'bt_nuevo_contrato
        '
        Me.bt_nuevo_contrato.Location = New System.Drawing.Point(325, 467)
        Me.bt_nuevo_contrato.Name = "bt_nuevo_contrato"
        Me.bt_nuevo_contrato.Size = New System.Drawing.Size(145, 25)
        Me.bt_nuevo_contrato.TabIndex = 25
        Me.bt_nuevo_contrato.Text = "Nuevo contrato"
        Me.bt_nuevo_contrato.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(510, 10)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(108, 13)
        Me.Label29.TabIndex = 26
        Me.Label29.Text = "Contratos de la ETT:"
        '
        'grid_contratos_ett
        '
        Me.grid_contratos_ett.AllowUserToAddRows = False
        Me.grid_contratos_ett.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_contratos_ett.Location = New System.Drawing.Point(510, 28)
        Me.grid_contratos_ett.Name = "grid_contratos_ett"
        Me.grid_contratos_ett.ReadOnly = True
        Me.grid_contratos_ett.Size = New System.Drawing.Size(520, 230)
        Me.grid_contratos_ett.TabIndex = 27
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(510, 268)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 13)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "Pedidos:"
        '
        'dtg_pedidos_cybenor
        '
        Me.dtg_pedidos_cybenor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dtg_pedidos_cybenor.Location = New System.Drawing.Point(510, 286)
        Me.dtg_pedidos_cybenor.Name = "dtg_pedidos_cybenor"
        Me.dtg_pedidos_cybenor.Size = New System.Drawing.Size(255, 200)
        Me.dtg_pedidos_cybenor.TabIndex = 29
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(775, 268)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Subcontratas:"
        '
        'lista_subcontratas
        '
        Me.lista_subcontratas.FormattingEnabled = True
        Me.lista_subcontratas.Location = New System.Drawing.Point(775, 286)
        Me.lista_subcontratas.Name = "lista_subcontratas"
        Me.lista_subcontratas.Size = New System.Drawing.Size(255, 199)
        Me.lista_subcontratas.TabIndex = 31
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.Label10)
        Me.Panel5.Controls.Add(Me.Label28)
        Me.Panel5.Controls.Add(Me.tb_incr_Festivo)
        Me.Panel5.Controls.Add(Me.Label30)
        Me.Panel5.Controls.Add(Me.tb_incr_Nocturna)
        Me.Panel5.Controls.Add(Me.Label14)
        Me.Panel5.Controls.Add(Me.dtp_inicio_condiciones_ett)
        Me.Panel5.Controls.Add(Me.Condiciones_etts_comision_ett)
        Me.Panel5.Controls.Add(Me.Condiciones_etts_por_categoria)
        Me.Panel5.Controls.Add(Me.Button7)
        Me.Panel5.Location = New System.Drawing.Point(6, 512)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(290, 215)
        Me.Panel5.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(131, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Condiciones comisión ETT"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(6, 34)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(99, 13)
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "Incremento festivo:"
        '
        'tb_incr_Festivo
        '
        Me.tb_incr_Festivo.Location = New System.Drawing.Point(150, 31)
        Me.tb_incr_Festivo.Name = "tb_incr_Festivo"
        Me.tb_incr_Festivo.Size = New System.Drawing.Size(80, 20)
        Me.tb_incr_Festivo.TabIndex = 2
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(6, 60)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(108, 13)
        Me.Label30.TabIndex = 3
        Me.Label30.Text = "Incremento nocturna:"
        '
        'tb_incr_Nocturna
        '
        Me.tb_incr_Nocturna.Location = New System.Drawing.Point(150, 57)
        Me.tb_incr_Nocturna.Name = "tb_incr_Nocturna"
        Me.tb_incr_Nocturna.Size = New System.Drawing.Size(80, 20)
        Me.tb_incr_Nocturna.TabIndex = 4
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 86)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(98, 13)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Inicio condiciones:"
        '
        'dtp_inicio_condiciones_ett
        '
        Me.dtp_inicio_condiciones_ett.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtp_inicio_condiciones_ett.Location = New System.Drawing.Point(150, 83)
        Me.dtp_inicio_condiciones_ett.Name = "dtp_inicio_condiciones_ett"
        Me.dtp_inicio_condiciones_ett.Size = New System.Drawing.Size(120, 20)
        Me.dtp_inicio_condiciones_ett.TabIndex = 6
        '
        'Condiciones_etts_comision_ett
        '
        Me.Condiciones_etts_comision_ett.Location = New System.Drawing.Point(6, 115)
        Me.Condiciones_etts_comision_ett.Name = "Condiciones_etts_comision_ett"
        Me.Condiciones_etts_comision_ett.Size = New System.Drawing.Size(270, 25)
        Me.Condiciones_etts_comision_ett.TabIndex = 7
        Me.Condiciones_etts_comision_ett.Text = "Condiciones comisión ETT"
        Me.Condiciones_etts_comision_ett.UseVisualStyleBackColor = True
        '
        'Condiciones_etts_por_categoria
        '
        Me.Condiciones_etts_por_categoria.Location = New System.Drawing.Point(6, 145)
        Me.Condiciones_etts_por_categoria.Name = "Condiciones_etts_por_categoria"
        Me.Condiciones_etts_por_categoria.Size = New System.Drawing.Size(270, 25)
        Me.Condiciones_etts_por_categoria.TabIndex = 8
        Me.Condiciones_etts_por_categoria.Text = "Condiciones por categoría"
        Me.Condiciones_etts_por_categoria.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(6, 175)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(270, 25)
        Me.Button7.TabIndex = 9
        Me.Button7.Text = "Button7"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.Label25)
        Me.Panel6.Controls.Add(Me.Label42)
        Me.Panel6.Controls.Add(Me.tb_categorias_portugal)
        Me.Panel6.Controls.Add(Me.Lista_categorias_portugal)
        Me.Panel6.Controls.Add(Me.Label36)
        Me.Panel6.Controls.Add(Me.tb_coste_h_normal)
        Me.Panel6.Controls.Add(Me.Label37)
        Me.Panel6.Controls.Add(Me.tb_hora_hasta14)
        Me.Panel6.Controls.Add(Me.Label38)
        Me.Panel6.Controls.Add(Me.tb_hora_mas14)
        Me.Panel6.Controls.Add(Me.Label43)
        Me.Panel6.Controls.Add(Me.tb_porc_incidencia)
        Me.Panel6.Controls.Add(Me.Label40)
        Me.Panel6.Controls.Add(Me.tb_porc_dieta)
        Me.Panel6.Controls.Add(Me.Label39)
        Me.Panel6.Controls.Add(Me.tb_porc_desplazamiento)
        Me.Panel6.Controls.Add(Me.Button5)
        Me.Panel6.Location = New System.Drawing.Point(302, 512)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(460, 215)
        Me.Panel6.TabIndex = 2
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(6, 6)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(131, 13)
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Condiciones por categoría"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(6, 34)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(57, 13)
        Me.Label42.TabIndex = 1
        Me.Label42.Text = "Categoría:"
        '
        'tb_categorias_portugal
        '
        Me.tb_categorias_portugal.Location = New System.Drawing.Point(90, 31)
        Me.tb_categorias_portugal.Name = "tb_categorias_portugal"
        Me.tb_categorias_portugal.Size = New System.Drawing.Size(150, 20)
        Me.tb_categorias_portugal.TabIndex = 2
        '
        'Lista_categorias_portugal
        '
        Me.Lista_categorias_portugal.FormattingEnabled = True
        Me.Lista_categorias_portugal.Location = New System.Drawing.Point(90, 55)
        Me.Lista_categorias_portugal.Name = "Lista_categorias_portugal"
        Me.Lista_categorias_portugal.Size = New System.Drawing.Size(150, 147)
        Me.Lista_categorias_portugal.TabIndex = 3
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(250, 34)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(97, 13)
        Me.Label36.TabIndex = 4
        Me.Label36.Text = "Coste hora normal:"
        '
        'tb_coste_h_normal
        '
        Me.tb_coste_h_normal.Location = New System.Drawing.Point(370, 31)
        Me.tb_coste_h_normal.Name = "tb_coste_h_normal"
        Me.tb_coste_h_normal.Size = New System.Drawing.Size(80, 20)
        Me.tb_coste_h_normal.TabIndex = 5
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(250, 58)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(73, 13)
        Me.Label37.TabIndex = 6
        Me.Label37.Text = "Hora hasta 14:"
        '
        'tb_hora_hasta14
        '
        Me.tb_hora_hasta14.Location = New System.Drawing.Point(370, 55)
        Me.tb_hora_hasta14.Name = "tb_hora_hasta14"
        Me.tb_hora_hasta14.Size = New System.Drawing.Size(80, 20)
        Me.tb_hora_hasta14.TabIndex = 7
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(250, 82)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(83, 13)
        Me.Label38.TabIndex = 8
        Me.Label38.Text = "Hora más de 14:"
        '
        'tb_hora_mas14
        '
        Me.tb_hora_mas14.Location = New System.Drawing.Point(370, 79)
        Me.tb_hora_mas14.Name = "tb_hora_mas14"
        Me.tb_hora_mas14.Size = New System.Drawing.Size(80, 20)
        Me.tb_hora_mas14.TabIndex = 9
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(250, 106)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(71, 13)
        Me.Label43.TabIndex = 10
        Me.Label43.Text = "% incidencia:"
        '
        'tb_porc_incidencia
        '
        Me.tb_porc_incidencia.Location = New System.Drawing.Point(370, 103)
        Me.tb_porc_incidencia.Name = "tb_porc_incidencia"
        Me.tb_porc_incidencia.Size = New System.Drawing.Size(80, 20)
        Me.tb_porc_incidencia.TabIndex = 11
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(250, 130)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(45, 13)
        Me.Label40.TabIndex = 12
        Me.Label40.Text = "% dieta:"
        '
        'tb_porc_dieta
        '
        Me.tb_porc_dieta.Location = New System.Drawing.Point(370, 127)
        Me.tb_porc_dieta.Name = "tb_porc_dieta"
        Me.tb_porc_dieta.Size = New System.Drawing.Size(80, 20)
        Me.tb_porc_dieta.TabIndex = 13
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(250, 154)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(96, 13)
        Me.Label39.TabIndex = 14
        Me.Label39.Text = "% desplazamiento:"
        '
        'tb_porc_desplazamiento
        '
        Me.tb_porc_desplazamiento.Location = New System.Drawing.Point(370, 151)
        Me.tb_porc_desplazamiento.Name = "tb_porc_desplazamiento"
        Me.tb_porc_desplazamiento.Size = New System.Drawing.Size(80, 20)
        Me.tb_porc_desplazamiento.TabIndex = 15
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(370, 180)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(80, 25)
        Me.Button5.TabIndex = 16
        Me.Button5.Text = "Button5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Panel_Documentos_Ett
        '
        Me.Panel_Documentos_Ett.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Documentos_Ett.Controls.Add(Me.Label11)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Numero_document)
        Me.Panel_Documentos_Ett.Controls.Add(Me.ChB_Document)
        Me.Panel_Documentos_Ett.Controls.Add(Me.DateTimePicker_inicio)
        Me.Panel_Documentos_Ett.Controls.Add(Me.DateTimePicker_fin)
        Me.Panel_Documentos_Ett.Controls.Add(Me.DateTimePicker3)
        Me.Panel_Documentos_Ett.Controls.Add(Me.DateTimePicker5)
        Me.Panel_Documentos_Ett.Controls.Add(Me.CheckBox5)
        Me.Panel_Documentos_Ett.Controls.Add(Me.TextBox21)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Importar)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Button_Anadir)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Button_Modificar)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Button8)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Button3)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Button11)
        Me.Panel_Documentos_Ett.Location = New System.Drawing.Point(768, 512)
        Me.Panel_Documentos_Ett.Name = "Panel_Documentos_Ett"
        Me.Panel_Documentos_Ett.Size = New System.Drawing.Size(278, 215)
        Me.Panel_Documentos_Ett.TabIndex = 3
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(78, 13)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Nº documento:"
        '
        'Numero_document
        '
        Me.Numero_document.Location = New System.Drawing.Point(90, 6)
        Me.Numero_document.Name = "Numero_document"
        Me.Numero_document.Size = New System.Drawing.Size(180, 20)
        Me.Numero_document.TabIndex = 1
        '
        'ChB_Document
        '
        Me.ChB_Document.AutoSize = True
        Me.ChB_Document.Location = New System.Drawing.Point(6, 32)
        Me.ChB_Document.Name = "ChB_Document"
        Me.ChB_Document.Size = New System.Drawing.Size(80, 17)
        Me.ChB_Document.TabIndex = 2
        Me.ChB_Document.Text = "Documento"
        Me.ChB_Document.UseVisualStyleBackColor = True
        '
        'DateTimePicker_inicio
        '
        Me.DateTimePicker_inicio.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DateTimePicker_inicio.Location = New System.Drawing.Point(6, 56)
        Me.DateTimePicker_inicio.Name = "DateTimePicker_inicio"
        Me.DateTimePicker_inicio.Size = New System.Drawing.Size(130, 20)
        Me.DateTimePicker_inicio.TabIndex = 3
        '
        'DateTimePicker_fin
        '
        Me.DateTimePicker_fin.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DateTimePicker_fin.Location = New System.Drawing.Point(140, 56)
        Me.DateTimePicker_fin.Name = "DateTimePicker_fin"
        Me.DateTimePicker_fin.Size = New System.Drawing.Size(130, 20)
        Me.DateTimePicker_fin.TabIndex = 4
        '
        'DateTimePicker3
        '
        Me.DateTimePicker3.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DateTimePicker3.Location = New System.Drawing.Point(6, 80)
        Me.DateTimePicker3.Name = "DateTimePicker3"
        Me.DateTimePicker3.Size = New System.Drawing.Size(130, 20)
        Me.DateTimePicker3.TabIndex = 5
        '
        'DateTimePicker5
        '
        Me.DateTimePicker5.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DateTimePicker5.Location = New System.Drawing.Point(140, 80)
        Me.DateTimePicker5.Name = "DateTimePicker5"
        Me.DateTimePicker5.Size = New System.Drawing.Size(130, 20)
        Me.DateTimePicker5.TabIndex = 6
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(140, 32)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox5.TabIndex = 7
        Me.CheckBox5.Text = "CheckBox5"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'TextBox21
        '
        Me.TextBox21.Location = New System.Drawing.Point(6, 104)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(264, 20)
        Me.TextBox21.TabIndex = 8
        '
        'Importar
        '
        Me.Importar.Location = New System.Drawing.Point(6, 130)
        Me.Importar.Name = "Importar"
        Me.Importar.Size = New System.Drawing.Size(85, 25)
        Me.Importar.TabIndex = 9
        Me.Importar.Text = "Importar"
        Me.Importar.UseVisualStyleBackColor = True
        '
        'Button_Anadir
        '
        Me.Button_Anadir.Location = New System.Drawing.Point(96, 130)
        Me.Button_Anadir.Name = "Button_Anadir"
        Me.Button_Anadir.Size = New System.Drawing.Size(85, 25)
        Me.Button_Anadir.TabIndex = 10
        Me.Button_Anadir.Text = "Añadir"
        Me.Button_Anadir.UseVisualStyleBackColor = True
        '
        'Button_Modificar
        '
        Me.Button_Modificar.Location = New System.Drawing.Point(186, 130)
        Me.Button_Modificar.Name = "Button_Modificar"
        Me.Button_Modificar.Size = New System.Drawing.Size(85, 25)
        Me.Button_Modificar.TabIndex = 11
        Me.Button_Modificar.Text = "Modificar"
        Me.Button_Modificar.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(6, 160)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(85, 25)
        Me.Button8.TabIndex = 12
        Me.Button8.Text = "Button8"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(96, 160)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(85, 25)
        Me.Button3.TabIndex = 13
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(186, 160)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(85, 25)
        Me.Button11.TabIndex = 14
        Me.Button11.Text = "Button11"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label26)
        Me.Panel3.Controls.Add(Me.Empleado)
        Me.Panel3.Controls.Add(Me.info_empleados)
        Me.Panel3.Controls.Add(Me.Lista_empleados)
        Me.Panel3.Controls.Add(Me.Label21)
        Me.Panel3.Controls.Add(Me.Pedido_empleados)
        Me.Panel3.Controls.Add(Me.Lista_pedidos_empleados)
        Me.Panel3.Controls.Add(Me.Label19)
        Me.Panel3.Controls.Add(Me.f_alta)
        Me.Panel3.Controls.Add(Me.lock_f_alta)
        Me.Panel3.Controls.Add(Me.Label20)
        Me.Panel3.Controls.Add(Me.f_baja)
        Me.Panel3.Controls.Add(Me.lock_f_baja)
        Me.Panel3.Controls.Add(Me.Label16)
        Me.Panel3.Controls.Add(Me.tb_porcentajeJornada)
        Me.Panel3.Controls.Add(Me.Label17)
        Me.Panel3.Controls.Add(Me.tb_idContrato)
        Me.Panel3.Controls.Add(Me.Label18)
        Me.Panel3.Controls.Add(Me.tb_codSSContrato)
        Me.Panel3.Controls.Add(Me.Label31)
        Me.Panel3.Controls.Add(Me.tb_idSubcontrato)
        Me.Panel3.Controls.Add(Me.Label32)
        Me.Panel3.Controls.Add(Me.tb_DirectoIndirecto)
        Me.Panel3.Controls.Add(Me.Label44)
        Me.Panel3.Controls.Add(Me.tb_ObjetoContrato)
        Me.Panel3.Controls.Add(Me.lb_categoria_empleado)
        Me.Panel3.Controls.Add(Me.tb_categorias)
        Me.Panel3.Controls.Add(Me.Lista_categorias)
        Me.Panel3.Controls.Add(Me.Label53)
        Me.Panel3.Controls.Add(Me.cb_Solvirel)
        Me.Panel3.Controls.Add(Me.Label54)
        Me.Panel3.Controls.Add(Me.TextBox1)
        Me.Panel3.Controls.Add(Me.Label55)
        Me.Panel3.Controls.Add(Me.TextBox4)
        Me.Panel3.Controls.Add(Me.Label59)
        Me.Panel3.Controls.Add(Me.TextBox5)
        Me.Panel3.Controls.Add(Me.Label60)
        Me.Panel3.Controls.Add(Me.TextBox6)
        Me.Panel3.Controls.Add(Me.Añadir_contrato_empleado)
        Me.Panel3.Controls.Add(Me.Button2)
        Me.Panel3.Location = New System.Drawing.Point(6, 6)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(500, 720)
        Me.Panel3.TabIndex = 0
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(10, 13)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(57, 13)
        Me.Label26.TabIndex = 0
        Me.Label26.Text = "Empleado:"
        '
        'Empleado
        '
        Me.Empleado.Location = New System.Drawing.Point(170, 10)
        Me.Empleado.Name = "Empleado"
        Me.Empleado.Size = New System.Drawing.Size(300, 20)
        Me.Empleado.TabIndex = 1
        '
        'info_empleados
        '
        Me.info_empleados.AutoSize = True
        Me.info_empleados.Location = New System.Drawing.Point(10, 36)
        Me.info_empleados.Name = "info_empleados"
        Me.info_empleados.Size = New System.Drawing.Size(0, 13)
        Me.info_empleados.TabIndex = 2
        Me.info_empleados.Text = ""
        '
        'Lista_empleados
        '
        Me.Lista_empleados.FormattingEnabled = True
        Me.Lista_empleados.Location = New System.Drawing.Point(170, 34)
        Me.Lista_empleados.Name = "Lista_empleados"
        Me.Lista_empleados.Size = New System.Drawing.Size(300, 95)
        Me.Lista_empleados.TabIndex = 3
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(10, 141)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(125, 13)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "Pedido del contrato ETT:"
        '
        'Pedido_empleados
        '
        Me.Pedido_empleados.Location = New System.Drawing.Point(170, 138)
        Me.Pedido_empleados.Name = "Pedido_empleados"
        Me.Pedido_empleados.Size = New System.Drawing.Size(300, 20)
        Me.Pedido_empleados.TabIndex = 5
        '
        'Lista_pedidos_empleados
        '
        Me.Lista_pedidos_empleados.FormattingEnabled = True
        Me.Lista_pedidos_empleados.Location = New System.Drawing.Point(170, 162)
        Me.Lista_pedidos_empleados.Name = "Lista_pedidos_empleados"
        Me.Lista_pedidos_empleados.Size = New System.Drawing.Size(300, 69)
        Me.Lista_pedidos_empleados.TabIndex = 6
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(10, 243)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(61, 13)
        Me.Label19.TabIndex = 7
        Me.Label19.Text = "Fecha alta:"
        '
        'f_alta
        '
        Me.f_alta.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.f_alta.Location = New System.Drawing.Point(170, 240)
        Me.f_alta.Name = "f_alta"
        Me.f_alta.Size = New System.Drawing.Size(130, 20)
        Me.f_alta.TabIndex = 8
        '
        'lock_f_alta
        '
        Me.lock_f_alta.Image = Global.ControlDeHoras.My.Resources.Resources.candadoAbierto
        Me.lock_f_alta.Location = New System.Drawing.Point(306, 238)
        Me.lock_f_alta.Name = "lock_f_alta"
        Me.lock_f_alta.Size = New System.Drawing.Size(24, 24)
        Me.lock_f_alta.TabIndex = 9
        Me.lock_f_alta.Text = ""
        Me.lock_f_alta.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(10, 269)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(62, 13)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = "Fecha baja:"
        '
        'f_baja
        '
        Me.f_baja.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.f_baja.Location = New System.Drawing.Point(170, 266)
        Me.f_baja.Name = "f_baja"
        Me.f_baja.Size = New System.Drawing.Size(130, 20)
        Me.f_baja.TabIndex = 11
        '
        'lock_f_baja
        '
        Me.lock_f_baja.Image = Global.ControlDeHoras.My.Resources.Resources.candadoAbierto
        Me.lock_f_baja.Location = New System.Drawing.Point(306, 264)
        Me.lock_f_baja.Name = "lock_f_baja"
        Me.lock_f_baja.Size = New System.Drawing.Size(24, 24)
        Me.lock_f_baja.TabIndex = 12
        Me.lock_f_baja.Text = ""
        Me.lock_f_baja.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(10, 295)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(55, 13)
        Me.Label16.TabIndex = 13
        Me.Label16.Text = "% jornada:"
        '
        'tb_porcentajeJornada
        '
        Me.tb_porcentajeJornada.Location = New System.Drawing.Point(170, 292)
        Me.tb_porcentajeJornada.Name = "tb_porcentajeJornada"
        Me.tb_porcentajeJornada.Size = New System.Drawing.Size(80, 20)
        Me.tb_porcentajeJornada.TabIndex = 14
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(10, 321)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(64, 13)
        Me.Label17.TabIndex = 15
        Me.Label17.Text = "Id contrato:"
        '
        'tb_idContrato
        '
        Me.tb_idContrato.Location = New System.Drawing.Point(170, 318)
        Me.tb_idContrato.Name = "tb_idContrato"
        Me.tb_idContrato.Size = New System.Drawing.Size(150, 20)
        Me.tb_idContrato.TabIndex = 16
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(10, 347)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(92, 13)
        Me.Label18.TabIndex = 17
        Me.Label18.Text = "Cód. SS contrato:"
        '
        'tb_codSSContrato
        '
        Me.tb_codSSContrato.Location = New System.Drawing.Point(170, 344)
        Me.tb_codSSContrato.Name = "tb_codSSContrato"
        Me.tb_codSSContrato.Size = New System.Drawing.Size(150, 20)
        Me.tb_codSSContrato.TabIndex = 18
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(10, 373)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(81, 13)
        Me.Label31.TabIndex = 19
        Me.Label31.Text = "Id subcontrato:"
        '
        'tb_idSubcontrato
        '
        Me.tb_idSubcontrato.Location = New System.Drawing.Point(170, 370)
        Me.tb_idSubcontrato.Name = "tb_idSubcontrato"
        Me.tb_idSubcontrato.Size = New System.Drawing.Size(150, 20)
        Me.tb_idSubcontrato.TabIndex = 20
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(10, 399)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(93, 13)
        Me.Label32.TabIndex = 21
        Me.Label32.Text = "Directo/Indirecto:"
        '
        'tb_DirectoIndirecto
        '
        Me.tb_DirectoIndirecto.FormattingEnabled = True
        Me.tb_DirectoIndirecto.Location = New System.Drawing.Point(170, 396)
        Me.tb_DirectoIndirecto.Name = "tb_DirectoIndirecto"
        Me.tb_DirectoIndirecto.Size = New System.Drawing.Size(80, 21)
        Me.tb_DirectoIndirecto.TabIndex = 22
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(10, 425)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(103, 13)
        Me.Label44.TabIndex = 23
        Me.Label44.Text = "Objeto del contrato:"
        '
        'tb_ObjetoContrato
        '
        Me.tb_ObjetoContrato.Location = New System.Drawing.Point(170, 422)
        Me.tb_ObjetoContrato.Name = "tb_ObjetoContrato"
        Me.tb_ObjetoContrato.Size = New System.Drawing.Size(300, 20)
        Me.tb_ObjetoContrato.TabIndex = 24
        '
        'lb_categoria_empleado
        '
        Me.lb_categoria_empleado.AutoSize = True
        Me.lb_categoria_empleado.Location = New System.Drawing.Point(10, 451)
        Me.lb_categoria_empleado.Name = "lb_categoria_empleado"
        Me.lb_categoria_empleado.Size = New System.Drawing.Size(57, 13)
        Me.lb_categoria_empleado.TabIndex = 25
        Me.lb_categoria_empleado.Text = "Categoría:"
        '
        'tb_categorias
        '
        Me.tb_categorias.Location = New System.Drawing.Point(170, 448)
        Me.tb_categorias.Name = "tb_categorias"
        Me.tb_categorias.Size = New System.Drawing.Size(300, 20)
        Me.tb_categorias.TabIndex = 26
        '
        'Lista_categorias
        '
        Me.Lista_categorias.FormattingEnabled = True
        Me.Lista_categorias.Location = New System.Drawing.Point(170, 472)
        Me.Lista_categorias.Name = "Lista_categorias"
        Me.Lista_categorias.Size = New System.Drawing.Size(300, 69)
        Me.Lista_categorias.TabIndex = 27
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(10, 553)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(45, 13)
        Me.Label53.TabIndex = 28
        Me.Label53.Text = "Label53"
        '
        'cb_Solvirel
        '
        Me.cb_Solvirel.FormattingEnabled = True
        Me.cb_Solvirel.Location = New System.Drawing.Point(170, 550)
        Me.cb_Solvirel.Name = "cb_Solvirel"
        Me.cb_Solvirel.Size = New System.Drawing.Size(150, 21)
        Me.cb_Solvirel.TabIndex = 29
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(10, 579)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(45, 13)
        Me.Label54.TabIndex = 30
        Me.Label54.Text = "Label54"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(170, 576)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(150, 20)
        Me.TextBox1.TabIndex = 31
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(10, 605)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(45, 13)
        Me.Label55.TabIndex = 32
        Me.Label55.Text = "Label55"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(170, 602)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(150, 20)
        Me.TextBox4.TabIndex = 33
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(10, 631)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(45, 13)
        Me.Label59.TabIndex = 34
        Me.Label59.Text = "Label59"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(170, 628)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(150, 20)
        Me.TextBox5.TabIndex = 35
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(10, 657)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(45, 13)
        Me.Label60.TabIndex = 36
        Me.Label60.Text = "Label60"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(170, 654)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(150, 20)
        Me.TextBox6.TabIndex = 37
        '
        'Añadir_contrato_empleado
        '
        Me.Añadir_contrato_empleado.Location = New System.Drawing.Point(170, 685)
        Me.Añadir_contrato_empleado.Name = "Añadir_contrato_empleado"
        Me.Añadir_contrato_empleado.Size = New System.Drawing.Size(180, 25)
        Me.Añadir_contrato_empleado.TabIndex = 38
        Me.Añadir_contrato_empleado.Text = "Añadir contrato empleado"
        Me.Añadir_contrato_empleado.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(356, 685)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(114, 25)
        Me.Button2.TabIndex = 39
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label48)
        Me.Panel2.Controls.Add(Me.TextBox2)
        Me.Panel2.Controls.Add(Me.Label49)
        Me.Panel2.Controls.Add(Me.TextBox3)
        Me.Panel2.Controls.Add(Me.Label50)
        Me.Panel2.Controls.Add(Me.TextBox18)
        Me.Panel2.Controls.Add(Me.Label51)
        Me.Panel2.Controls.Add(Me.TextBox19)
        Me.Panel2.Controls.Add(Me.Label52)
        Me.Panel2.Controls.Add(Me.TextBox20)
        Me.Panel2.Controls.Add(Me.Label15)
        Me.Panel2.Controls.Add(Me.Coste_hora_empleado)
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Controls.Add(Me.CheckBox1)
        Me.Panel2.Controls.Add(Me.CheckBox2)
        Me.Panel2.Controls.Add(Me.CheckBox3)
        Me.Panel2.Controls.Add(Me.CheckBox4)
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Location = New System.Drawing.Point(512, 6)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(260, 330)
        Me.Panel2.TabIndex = 1
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(6, 9)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(45, 13)
        Me.Label48.TabIndex = 0
        Me.Label48.Text = "Label48"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(110, 6)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(140, 20)
        Me.TextBox2.TabIndex = 1
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(6, 35)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(45, 13)
        Me.Label49.TabIndex = 2
        Me.Label49.Text = "Label49"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(110, 32)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(140, 20)
        Me.TextBox3.TabIndex = 3
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(6, 61)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(45, 13)
        Me.Label50.TabIndex = 4
        Me.Label50.Text = "Label50"
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(110, 58)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(140, 20)
        Me.TextBox18.TabIndex = 5
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(6, 87)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(45, 13)
        Me.Label51.TabIndex = 6
        Me.Label51.Text = "Label51"
        '
        'TextBox19
        '
        Me.TextBox19.Location = New System.Drawing.Point(110, 84)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(140, 20)
        Me.TextBox19.TabIndex = 7
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(6, 113)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(45, 13)
        Me.Label52.TabIndex = 8
        Me.Label52.Text = "Label52"
        '
        'TextBox20
        '
        Me.TextBox20.Location = New System.Drawing.Point(110, 110)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(140, 20)
        Me.TextBox20.TabIndex = 9
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 139)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(110, 13)
        Me.Label15.TabIndex = 10
        Me.Label15.Text = "Coste hora empleado:"
        '
        'Coste_hora_empleado
        '
        Me.Coste_hora_empleado.Location = New System.Drawing.Point(150, 136)
        Me.Coste_hora_empleado.Name = "Coste_hora_empleado"
        Me.Coste_hora_empleado.Size = New System.Drawing.Size(80, 20)
        Me.Coste_hora_empleado.TabIndex = 11
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 165)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(45, 13)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Label13"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(6, 188)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox1.TabIndex = 13
        Me.CheckBox1.Text = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(130, 188)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox2.TabIndex = 14
        Me.CheckBox2.Text = "CheckBox2"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(6, 211)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox3.TabIndex = 15
        Me.CheckBox3.Text = "CheckBox3"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(130, 211)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox4.TabIndex = 16
        Me.CheckBox4.Text = "CheckBox4"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 240)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(130, 25)
        Me.Button1.TabIndex = 17
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.DataGridView2)
        Me.Panel4.Controls.Add(Me.Button6)
        Me.Panel4.Location = New System.Drawing.Point(778, 6)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(270, 330)
        Me.Panel4.TabIndex = 2
        '
        'DataGridView2
        '
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Location = New System.Drawing.Point(6, 6)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.Size = New System.Drawing.Size(256, 280)
        Me.DataGridView2.TabIndex = 0
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(6, 294)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(130, 25)
        Me.Button6.TabIndex = 1
        Me.Button6.Text = "Button6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Panel9
        '
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Controls.Add(Me.Panel7)
        Me.Panel9.Controls.Add(Me.Panel8)
        Me.Panel9.Controls.Add(Me.Label33)
        Me.Panel9.Controls.Add(Me.TextBox9)
        Me.Panel9.Controls.Add(Me.Label34)
        Me.Panel9.Controls.Add(Me.TextBox10)
        Me.Panel9.Controls.Add(Me.Label35)
        Me.Panel9.Controls.Add(Me.TextBox11)
        Me.Panel9.Controls.Add(Me.Label4)
        Me.Panel9.Controls.Add(Me.Label5)
        Me.Panel9.Controls.Add(Me.Label6)
        Me.Panel9.Controls.Add(Me.Label8)
        Me.Panel9.Controls.Add(Me.Label22)
        Me.Panel9.Controls.Add(Me.Label24)
        Me.Panel9.Controls.Add(Me.Label27)
        Me.Panel9.Controls.Add(Me.Label45)
        Me.Panel9.Controls.Add(Me.Label46)
        Me.Panel9.Location = New System.Drawing.Point(512, 342)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(536, 136)
        Me.Panel9.TabIndex = 3
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.bt_preciohora_personal)
        Me.Panel7.Location = New System.Drawing.Point(6, 6)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(260, 60)
        Me.Panel7.TabIndex = 0
        '
        'bt_preciohora_personal
        '
        Me.bt_preciohora_personal.Location = New System.Drawing.Point(6, 6)
        Me.bt_preciohora_personal.Name = "bt_preciohora_personal"
        Me.bt_preciohora_personal.Size = New System.Drawing.Size(200, 25)
        Me.bt_preciohora_personal.TabIndex = 0
        Me.bt_preciohora_personal.Text = "Precio hora personal"
        Me.bt_preciohora_personal.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.bt_incidencias_personal)
        Me.Panel8.Location = New System.Drawing.Point(272, 6)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(258, 60)
        Me.Panel8.TabIndex = 1
        '
        'bt_incidencias_personal
        '
        Me.bt_incidencias_personal.Location = New System.Drawing.Point(6, 6)
        Me.bt_incidencias_personal.Name = "bt_incidencias_personal"
        Me.bt_incidencias_personal.Size = New System.Drawing.Size(200, 25)
        Me.bt_incidencias_personal.TabIndex = 0
        Me.bt_incidencias_personal.Text = "Incidencias personal"
        Me.bt_incidencias_personal.UseVisualStyleBackColor = True
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(6, 75)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(45, 13)
        Me.Label33.TabIndex = 2
        Me.Label33.Text = "Label33"
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(52, 72)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(115, 20)
        Me.TextBox9.TabIndex = 3
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(181, 75)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(45, 13)
        Me.Label34.TabIndex = 4
        Me.Label34.Text = "Label34"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(227, 72)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(115, 20)
        Me.TextBox10.TabIndex = 5
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(356, 75)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(45, 13)
        Me.Label35.TabIndex = 6
        Me.Label35.Text = "Label35"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(402, 72)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(115, 20)
        Me.TextBox11.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Label4"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(64, 108)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Label5"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(122, 108)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Label6"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(180, 108)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(45, 13)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Label8"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(238, 108)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(45, 13)
        Me.Label22.TabIndex = 12
        Me.Label22.Text = "Label22"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(296, 108)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(45, 13)
        Me.Label24.TabIndex = 13
        Me.Label24.Text = "Label24"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(354, 108)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(45, 13)
        Me.Label27.TabIndex = 14
        Me.Label27.Text = "Label27"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(412, 108)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(45, 13)
        Me.Label45.TabIndex = 15
        Me.Label45.Text = "Label45"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(470, 108)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(45, 13)
        Me.Label46.TabIndex = 16
        Me.Label46.Text = "Label46"
        '
        'tlp_certificar
        '
        Me.tlp_certificar.ColumnCount = 2
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_certificar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_certificar.Location = New System.Drawing.Point(3, 3)
        Me.tlp_certificar.Name = "tlp_certificar"
        Me.tlp_certificar.RowCount = 2
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlp_certificar.Size = New System.Drawing.Size(1046, 728)
        Me.tlp_certificar.TabIndex = 0
        '
        'BackgroundWorker_cargarDatos
        '
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Subcontratas_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1060, 760)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Subcontratas_form"
        Me.Text = "Subcontratas"
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtg_pedidos_cybenor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid_contratos_ett, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlp_certificar.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel_Documentos_Ett.ResumeLayout(False)
        Me.Panel_Documentos_Ett.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage_certificar.ResumeLayout(False)
        Me.TabPage_empl_subc.ResumeLayout(False)
        Me.TabPage_subcontratas.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_empl_subc As System.Windows.Forms.TabPage
    Friend WithEvents BackgroundWorker_cargarDatos As System.ComponentModel.BackgroundWorker
    Friend WithEvents Panel3 As Panel
    Friend WithEvents f_baja As DateTimePicker
    Friend WithEvents Button2 As Button
    Friend WithEvents Añadir_contrato_empleado As Button
    Friend WithEvents Pedido_empleados As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Lista_pedidos_empleados As ListBox
    Friend WithEvents Etts As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Lista_etts As ListBox
    Friend WithEvents f_alta As DateTimePicker
    Friend WithEvents Empleado As TextBox
    Friend WithEvents Label45 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Lista_empleados As ListBox
    Friend WithEvents Label27 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents TextBox20 As TextBox
    Friend WithEvents TextBox19 As TextBox
    Friend WithEvents TextBox18 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label52 As Label
    Friend WithEvents Label51 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents Label49 As Label
    Friend WithEvents Label48 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents bt_nuevo_contrato As Button
    Friend WithEvents Label15 As Label
    Friend WithEvents Coste_hora_empleado As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents TabPage_subcontratas As TabPage
    Friend WithEvents Panel_Documentos_Ett As Panel
    Friend WithEvents Button8 As Button
    Friend WithEvents Importar As Button
    Friend WithEvents DateTimePicker3 As DateTimePicker
    Friend WithEvents DateTimePicker5 As DateTimePicker
    Friend WithEvents TextBox21 As TextBox
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents Button3 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents DateTimePicker_fin As DateTimePicker
    Friend WithEvents DateTimePicker_inicio As DateTimePicker
    Friend WithEvents Numero_document As TextBox
    Friend WithEvents ChB_Document As CheckBox
    Friend WithEvents Button_Modificar As Button
    Friend WithEvents Button_Anadir As Button
    Friend WithEvents Label14 As Label
    Friend WithEvents dtp_inicio_condiciones_ett As DateTimePicker
    Friend WithEvents Panel1 As Panel
    Friend WithEvents dtg_pedidos_cybenor As DataGridView
    Friend WithEvents Label12 As Label
    Friend WithEvents Guardar_contrato As Button
    Friend WithEvents Panel4 As Panel
    Friend WithEvents DataGridView2 As DataGridView
    Friend WithEvents Button6 As Button
End Class
